// Stand-in for AutoCAD's Autodesk.AutoCAD.Customization.DoubleClickCmd: the macro, by its element ID, that a
// double-click action runs.
using System.Linq;
namespace Autodesk.AutoCAD.Customization
{
    public partial class DoubleClickCmd
    {
        private readonly DoubleClickAction action;
        public DoubleClickCmd(DoubleClickAction action) { this.action = action; }
        public string MacroID { get; set; } = "";
        public MenuMacroReference MenuMacroReference => new MenuMacroReference(
            action.Owner.MacroGroups.SelectMany(g => g.MenuMacros).FirstOrDefault(m => m.ElementID == MacroID));
    }
}
