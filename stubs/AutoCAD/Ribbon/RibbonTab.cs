// Stand-in for AutoCAD's Autodesk.Windows.RibbonTab: a tab's panels, found by their source's id.
using System.Collections.ObjectModel;
using System.Linq;
namespace Autodesk.Windows
{
    public partial class RibbonTab
    {
        public string Id { get; set; }
        public Collection<RibbonPanel> Panels { get; } = new Collection<RibbonPanel>();
        public RibbonPanel FindPanel(string id) => Panels.FirstOrDefault(p => p.Source != null && p.Source.Id == id);
    }
}
