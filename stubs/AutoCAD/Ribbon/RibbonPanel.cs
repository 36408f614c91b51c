// Stand-in for AutoCAD's Autodesk.Windows.RibbonPanel: a panel shown or not, its items in its source.
using System.Linq;
namespace Autodesk.Windows
{
    public partial class RibbonPanel
    {
        public RibbonPanelSource Source { get; set; }
        public bool IsVisible { get; set; } = true;
        public RibbonItem FindItem(string id) => Source?.Items.FirstOrDefault(i => i.Id == id);
    }
}
