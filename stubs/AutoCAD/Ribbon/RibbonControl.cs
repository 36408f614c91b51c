// Stand-in for AutoCAD's Autodesk.Windows.RibbonControl: the ribbon's tabs, found by their id.
using System.Collections.ObjectModel;
using System.Linq;
namespace Autodesk.Windows
{
    public partial class RibbonControl
    {
        public Collection<RibbonTab> Tabs { get; } = new Collection<RibbonTab>();
        public RibbonTab FindTab(string id) => Tabs.FirstOrDefault(t => t.Id == id);
    }
}
