// Stand-in for AutoCAD's Autodesk.Windows.RibbonItemResizeStyles: how an item shrinks when the ribbon is narrow.
namespace Autodesk.Windows
{
    public enum RibbonItemResizeStyles { NoResize = 0, HideText = 1, Collapse = 2, ResizeWidth = 4, HideInSlideout = 8, LargePreference = 16 }
}
