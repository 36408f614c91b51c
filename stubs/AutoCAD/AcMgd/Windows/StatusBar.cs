// Stand-in for AutoCAD's Autodesk.AutoCAD.Windows.StatusBar: the panes of the application's status bar.
// The host draws no status bar; the panes are kept so that a command can add, hide and remove them.
namespace Autodesk.AutoCAD.Windows
{
    public partial class StatusBar
    {
        public PaneCollection Panes { get; } = new PaneCollection();
        public void Update() { }
    }
}
