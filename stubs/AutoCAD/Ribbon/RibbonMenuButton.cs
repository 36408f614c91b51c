// Stand-in for AutoCAD's Autodesk.Windows.RibbonMenuButton: a button that drops down a menu of items.
namespace Autodesk.Windows
{
    public partial class RibbonMenuButton : RibbonButton
    {
        public RibbonItemCollection Items { get; } = new RibbonItemCollection();
        public Autodesk.Private.Windows.RibbonListButtonStyle ListButtonStyle { get; set; }
    }
}
