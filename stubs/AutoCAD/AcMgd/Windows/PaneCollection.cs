// Stand-in for AutoCAD's Autodesk.AutoCAD.Windows.PaneCollection: the panes of the status bar, in order.
using System.Collections.ObjectModel;
namespace Autodesk.AutoCAD.Windows
{
    public partial class PaneCollection : Collection<Pane>
    {
    }
}
