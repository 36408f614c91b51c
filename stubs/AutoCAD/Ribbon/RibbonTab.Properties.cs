// Part of the stand-in for AutoCAD's Autodesk.Windows.RibbonTab: its name, title, tag, whether it is the active
// one and shown, and the ribbon it is on.
namespace Autodesk.Windows
{
    public partial class RibbonTab
    {
        public string Name { get; set; }
        public string Title { get; set; }
        public object Tag { get; set; }
        public bool IsActive { get; set; }
        public bool IsVisible { get; set; } = true;
        public bool IsContextualTab { get; set; }
        public RibbonControl RibbonControl => ComponentManager.Ribbon.Tabs.Contains(this) ? ComponentManager.Ribbon : null;
    }
}
