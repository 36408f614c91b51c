// Stand-in for AutoCAD's Autodesk.Windows.RibbonPanelSource: the id and items of a panel.
using System.Collections.ObjectModel;
namespace Autodesk.Windows
{
    public partial class RibbonPanelSource
    {
        public string Id { get; set; }
        public RibbonItemCollection Items { get; } = new RibbonItemCollection();
    }
}
