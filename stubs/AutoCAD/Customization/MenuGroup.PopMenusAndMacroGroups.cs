// Part of the stand-in for AutoCAD's Autodesk.AutoCAD.Customization.MenuGroup: its pop-up (right-click) menus and
// a macro group found by name.
using System.Linq;
namespace Autodesk.AutoCAD.Customization
{
    public partial class MenuGroup
    {
        public PopMenuCollection PopMenus { get; } = new PopMenuCollection();
        public MacroGroup FindMacroGroup(string name) => MacroGroups.FirstOrDefault(g => g.Name == name);
    }
}
