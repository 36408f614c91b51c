// Stand-in for AutoCAD's Autodesk.Windows.RibbonItemCollection: the items of a panel, row panel or menu.
using System.Collections.ObjectModel;
namespace Autodesk.Windows
{
    public partial class RibbonItemCollection : Collection<RibbonItem>
    {
    }
}
