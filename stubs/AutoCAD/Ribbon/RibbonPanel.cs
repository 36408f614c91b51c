// Stand-in for AutoCAD's Autodesk.Windows.RibbonPanel: a panel shown or not, its items in its source. An item is
// found by its id among the source's items and, as AutoCAD finds them, those of its row panels.
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.Windows
{
    public partial class RibbonPanel
    {
        public RibbonPanelSource Source { get; set; }
        public bool IsVisible { get; set; } = true;
        public RibbonItem FindItem(string id) => Source == null ? null : Find(Source.Items, id);

        private static RibbonItem Find(IEnumerable<RibbonItem> items, string id) =>
            items.Select(i => i.Id == id ? i : i is RibbonRowPanel row ? Find(row.Items, id) : null).FirstOrDefault(i => i != null);
    }
}
