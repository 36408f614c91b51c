// Stand-in for AutoCAD's Autodesk.Windows.RibbonSeparatorStyle: how a separator looks.
namespace Autodesk.Windows
{
    public enum RibbonSeparatorStyle { Line, Spacer, Space, Invisible }
}
