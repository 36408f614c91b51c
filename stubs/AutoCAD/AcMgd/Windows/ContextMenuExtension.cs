// Stand-in for AutoCAD's Autodesk.AutoCAD.Windows.ContextMenuExtension: items an add-in puts on the right-click
// menu of objects of a class. The host shows no menus; the items are kept with their click handlers.
namespace Autodesk.AutoCAD.Windows
{
    public partial class ContextMenuExtension
    {
        public string Title { get; set; }
        public MenuItemCollection MenuItems { get; } = new MenuItemCollection();
    }
}
