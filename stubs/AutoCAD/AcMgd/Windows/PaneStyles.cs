// Stand-in for AutoCAD's Autodesk.AutoCAD.Windows.PaneStyles: how a status-bar pane is drawn.
namespace Autodesk.AutoCAD.Windows
{
    public enum PaneStyles
    {
        Normal = 1,
        PlainText = 2,
        Stretch = 4,
        Command = 8
    }
}
