// Stand-in for AutoCAD's Autodesk.Windows.RibbonItemSize: the size of an item's image.
namespace Autodesk.Windows
{
    public enum RibbonItemSize { Standard, Large }
}
