// Part of the AutoCAD stand-in's host program: RCLICK handle, a right-click on an entity as AutoCAD does it. The
// entity becomes the implied selection and the right-click menu that add-ins added for its class is listed (a
// submenu's items indented); the next line chooses an item, a submenu's item after a ">" (e.g. Connection>Tank),
// and an empty line closes the menu.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.StandIn;
using Autodesk.AutoCAD.Windows;

namespace AutoCADHost
{
    internal static class RightClick
    {
        internal static void Run(Document doc, string handle)
        {
            if (!Host.Click(doc, handle, out var id)) return;
            var menu = Application.ContextMenuItems(id.ObjectClass).Where(m => m.Visible).ToList();
            foreach (var item in menu)
            {
                HostIO.WriteLine(item.Text);
                foreach (var sub in item.MenuItems.Where(m => m.Visible)) HostIO.WriteLine("  " + sub.Text);
            }
            HostIO.Write("\nMenu item: ");
            var choice = HostIO.ReadLine();
            if (string.IsNullOrWhiteSpace(choice)) return;
            IEnumerable<MenuItem> level = menu;
            MenuItem chosen = null;
            foreach (var name in choice.Split('>'))
            {
                chosen = level.FirstOrDefault(m => m.Text.Equals(name.Trim(), StringComparison.OrdinalIgnoreCase));
                if (chosen == null) { HostIO.WriteLine("No menu item " + choice + "."); return; }
                level = chosen.MenuItems;
            }
            chosen.PerformClick();
        }
    }
}
