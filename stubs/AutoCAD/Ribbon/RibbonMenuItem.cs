// Stand-in for AutoCAD's Autodesk.Windows.RibbonMenuItem: an item of a menu button's menu.
namespace Autodesk.Windows
{
    public partial class RibbonMenuItem : RibbonButton
    {
        public RibbonItemCollection Items { get; } = new RibbonItemCollection();
    }
}
