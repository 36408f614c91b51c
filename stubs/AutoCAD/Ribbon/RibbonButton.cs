// Stand-in for AutoCAD's Autodesk.Windows.RibbonButton: a button of the ribbon.
namespace Autodesk.Windows
{
    public partial class RibbonButton : RibbonItem
    {
    }
}
