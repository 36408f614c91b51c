// Stand-in for AutoCAD's Autodesk.AutoCAD.Windows.Window: its state (normal, minimized, maximized); the host shows
// no window, so the state is only kept.
namespace Autodesk.AutoCAD.Windows
{
    public partial class Window
    {
        public enum State { Normal = 0, Minimized = 1, Maximized = 2 }
        public State WindowState { get; set; } = State.Normal;
    }
}
