// Stand-in for AutoCAD's Autodesk.Windows.RibbonCombo: a drop-down of items, one of them current.
using System.Collections.ObjectModel;
namespace Autodesk.Windows
{
    public partial class RibbonCombo : RibbonItem
    {
        public Collection<RibbonItem> Items { get; } = new Collection<RibbonItem>();
        public object Current { get; set; }
    }
}
