// Stand-in for AutoCAD's Autodesk.AutoCAD.ApplicationServices.Application: the right-click menus added for a class
// of objects, the partial menu customization files loaded with the main one, and the end of customizing them.
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Windows;
namespace Autodesk.AutoCAD.ApplicationServices
{
    public static partial class Application
    {
        private static readonly Dictionary<RXClass, List<ContextMenuExtension>> contextMenus = new Dictionary<RXClass, List<ContextMenuExtension>>();

        public static void AddObjectContextMenuExtension(RXClass runtimeClass, ContextMenuExtension extension)
        {
            if (!contextMenus.TryGetValue(runtimeClass, out var list)) contextMenus[runtimeClass] = list = new List<ContextMenuExtension>();
            if (!list.Contains(extension)) list.Add(extension);
        }

        public static void RemoveObjectContextMenuExtension(RXClass runtimeClass, ContextMenuExtension extension)
        {
            if (contextMenus.TryGetValue(runtimeClass, out var list)) list.Remove(extension);
        }

        /// <summary>The items of the right-click menu of an object of the class (the stand-in's, as AutoCAD would show them).</summary>
        public static IEnumerable<MenuItem> ContextMenuItems(RXClass runtimeClass) =>
            contextMenus.Where(p => runtimeClass.IsDerivedFrom(p.Key)).SelectMany(p => p.Value).SelectMany(e => e.MenuItems);

        /// <summary>Adds the file to the main customization's partial files, and its ribbon tabs to the ribbon (LoadPartialMenu).</summary>
        public static void LoadPartialMenu(string fileName)
        {
            var main = new Customization.CustomizationSection(GetSystemVariable("MENUNAME") + ".cuix");
            if (!main.PartialCuiFiles.Contains(fileName)) { main.PartialCuiFiles.Add(fileName); main.Save(); }
            Customization.CustomizationSection.LoadRibbonTabs(fileName, Autodesk.Windows.ComponentManager.Ribbon);
        }

        public static void ReloadAllMenus() { }

        /// <summary>Raised as the menu customization editor closes; the host has none, so it is never raised.</summary>
        public static event System.EventHandler EndCustomizationMode { add { } remove { } }
    }
}
