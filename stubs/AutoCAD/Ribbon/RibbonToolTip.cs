// Stand-in for AutoCAD's Autodesk.Windows.RibbonToolTip: the title and text shown over a ribbon item (never shown here).
namespace Autodesk.Windows
{
    public partial class RibbonToolTip
    {
        public string Title { get; set; }
        public object Content { get; set; }
        public string Command { get; set; }
        public object ExpandedContent { get; set; }
        public bool IsHelpEnabled { get; set; }
    }
}
