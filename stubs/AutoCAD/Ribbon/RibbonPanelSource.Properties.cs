// Part of the stand-in for AutoCAD's Autodesk.Windows.RibbonPanelSource: a panel's name, title and the button
// that opens its settings (its dialog launcher).
namespace Autodesk.Windows
{
    public partial class RibbonPanelSource
    {
        public string Name { get; set; }
        public string Title { get; set; }
        public RibbonItem DialogLauncher { get; set; }
    }
}
