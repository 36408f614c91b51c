// Stand-in for AutoCAD's Autodesk.Windows.RibbonRowBreak: a break between the rows of a row panel of the ribbon.
namespace Autodesk.Windows
{
    public partial class RibbonRowBreak : RibbonItem
    {
    }
}
