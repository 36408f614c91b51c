// Part of the stand-in for AutoCAD's Autodesk.Windows.RibbonControl: its active tab, contextual tabs shown and
// hidden, and the layout and mouse events of the WPF control it is in AutoCAD. With nothing shown there is no
// layout pass and no mouse: they are never raised, and the mouse event carries plain EventArgs (WPF's input
// types are not there under Mono).
using System;
namespace Autodesk.Windows
{
    public partial class RibbonControl
    {
        public RibbonTab ActiveTab { get; set; }

        public void ShowContextualTab(RibbonTab tab, bool hideOtherContextualTabs, bool activate)
        {
            tab.IsContextualTab = true;
            tab.IsVisible = true;
            if (activate) { tab.IsActive = true; ActiveTab = tab; }
        }

        public void HideContextualTab(RibbonTab tab)
        {
            tab.IsVisible = false;
            tab.IsActive = false;
            if (ActiveTab == tab) ActiveTab = null;
        }

        public event EventHandler LayoutUpdated { add { } remove { } }
        public event EventHandler MouseEnter { add { } remove { } }
    }
}
