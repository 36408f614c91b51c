// Stand-in for AutoCAD's Autodesk.AutoCAD.Windows.MenuItemCollection: the items of a context menu or submenu.
using System.Collections.ObjectModel;
namespace Autodesk.AutoCAD.Windows
{
    public partial class MenuItemCollection : Collection<MenuItem>
    {
    }
}
