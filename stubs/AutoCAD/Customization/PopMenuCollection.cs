// Stand-in for AutoCAD's Autodesk.AutoCAD.Customization.PopMenuCollection: the pop-up menus of a menu group.
using System.Collections.ObjectModel;
namespace Autodesk.AutoCAD.Customization
{
    public partial class PopMenuCollection : Collection<PopMenu>
    {
    }
}
