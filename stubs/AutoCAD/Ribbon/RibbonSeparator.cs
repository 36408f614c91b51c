// Stand-in for AutoCAD's Autodesk.Windows.RibbonSeparator: a line or space between a panel's items.
namespace Autodesk.Windows
{
    public partial class RibbonSeparator : RibbonItem
    {
        public RibbonSeparatorStyle SeparatorStyle { get; set; }
    }
}
