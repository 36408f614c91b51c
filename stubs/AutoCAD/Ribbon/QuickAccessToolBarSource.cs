// Stand-in for AutoCAD's Autodesk.Windows.QuickAccessToolBarSource: the buttons of the quick access toolbar.
namespace Autodesk.Windows
{
    public partial class QuickAccessToolBarSource
    {
        public RibbonItemCollection Items { get; } = new RibbonItemCollection();
    }
}
