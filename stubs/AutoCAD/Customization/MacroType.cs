// Stand-in for AutoCAD's Autodesk.AutoCAD.Customization.MacroType: what a macro is for.
namespace Autodesk.AutoCAD.Customization
{
    public enum MacroType { Any = 0, Image = 1, Menu = 2, Toolbar = 3 }
}
