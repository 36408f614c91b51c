// Stand-in for AutoCAD's Autodesk.AutoCAD.Windows.MenuItem: an item of a context menu, with its icon, submenu
// items and click handlers. PerformClick raises Click as choosing the item does.
using System;
using System.Drawing;
namespace Autodesk.AutoCAD.Windows
{
    public partial class MenuItem
    {
        public MenuItem(string text) { Text = text; }
        public MenuItem(string text, Icon icon) { Text = text; Icon = icon; }
        public string Text { get; set; }
        public Icon Icon { get; set; }
        public bool Enabled { get; set; } = true;
        public bool Visible { get; set; } = true;
        public bool Checked { get; set; }
        public MenuItemCollection MenuItems { get; } = new MenuItemCollection();
        public event EventHandler Click;
        public void PerformClick() => Click?.Invoke(this, EventArgs.Empty);
    }
}
