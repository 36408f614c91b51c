// Stand-in for AutoCAD's Autodesk.AutoCAD.Windows.Pane: one pane of the status bar, with its text.
namespace Autodesk.AutoCAD.Windows
{
    public partial class Pane
    {
        public string Text { get; set; } = "";
        public bool Visible { get; set; } = true;
        public bool Enabled { get; set; } = true;
        public PaneStyles Style { get; set; } = PaneStyles.Normal;
    }
}
