// Stand-in for AutoCAD's Autodesk.AutoCAD.Customization.MacroGroup: a named group of menu macros; a new one
// joins its menu group.
using System.Collections.Generic;
namespace Autodesk.AutoCAD.Customization
{
    public partial class MacroGroup
    {
        public MacroGroup(string name, MenuGroup owner) { Name = name; owner.MacroGroups.Add(this); }
        public string Name { get; set; }
        public List<MenuMacro> MenuMacros { get; } = new List<MenuMacro>();

        public MenuMacro CreateMenuMacro(string name, string command, string tag)
        {
            var m = new MenuMacro(name, command, tag);
            MenuMacros.Add(m);
            return m;
        }
    }
}
