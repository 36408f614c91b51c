// Stand-in for AutoCAD's Autodesk.Windows.RibbonLabel: a text label of the ribbon.
namespace Autodesk.Windows
{
    public partial class RibbonLabel : RibbonItem
    {
    }
}
