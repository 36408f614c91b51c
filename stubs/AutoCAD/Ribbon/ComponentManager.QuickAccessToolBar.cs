// Part of the stand-in for AutoCAD's Autodesk.Windows.ComponentManager: the quick access toolbar, and the event
// raised as ribbon items are made (the ribbon of the stand-in exists from the start, so it is never raised).
using System;
namespace Autodesk.Windows
{
    public static partial class ComponentManager
    {
        public static QuickAccessToolBarSource QuickAccessToolBar { get; } = new QuickAccessToolBarSource();
        public static event EventHandler<RibbonItemEventArgs> ItemInitialized { add { } remove { } }
    }
}
