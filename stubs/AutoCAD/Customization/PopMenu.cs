// Stand-in for AutoCAD's Autodesk.AutoCAD.Customization.PopMenu: a pop-up menu, found by its aliases (such as
// OBJECT_ACAD_TABLE, the right-click menu of tables); a new one joins its menu group.
using System.Collections.Generic;
using System.Collections.Specialized;
namespace Autodesk.AutoCAD.Customization
{
    public partial class PopMenu
    {
        public PopMenu(string name, StringCollection aliases, string tag, MenuGroup owner)
        {
            Name = name; Aliases = aliases ?? new StringCollection(); ElementID = tag;
            owner.PopMenus.Add(this);
        }
        public string Name { get; set; }
        public string ElementID { get; set; }
        public StringCollection Aliases { get; }
        public List<PopMenuItem> PopMenuItems { get; } = new List<PopMenuItem>();
    }
}
