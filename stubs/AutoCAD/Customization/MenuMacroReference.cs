// Stand-in for AutoCAD's Autodesk.AutoCAD.Customization.MenuMacroReference: a reference to a menu macro.
namespace Autodesk.AutoCAD.Customization
{
    public partial class MenuMacroReference
    {
        private readonly MenuMacro target;
        internal MenuMacroReference(MenuMacro target) { this.target = target; }
        public Macro Macro => target?.macro;
    }
}
