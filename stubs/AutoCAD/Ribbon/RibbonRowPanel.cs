// Stand-in for AutoCAD's Autodesk.Windows.RibbonRowPanel: items laid out in rows inside a panel.
namespace Autodesk.Windows
{
    public partial class RibbonRowPanel : RibbonItem
    {
        public RibbonItemCollection Items { get; } = new RibbonItemCollection();
    }
}
