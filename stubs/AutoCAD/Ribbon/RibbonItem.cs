// Stand-in for AutoCAD's Autodesk.Windows.RibbonItem: an item of a panel, with its id and text.
namespace Autodesk.Windows
{
    public partial class RibbonItem
    {
        public string Id { get; set; }
        public string Text { get; set; }
    }
}
