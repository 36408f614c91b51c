// Stand-in for AutoCAD's Autodesk.Private.Windows.RibbonListButtonStyle: how a menu button opens its items.
namespace Autodesk.Private.Windows
{
    public enum RibbonListButtonStyle { Split, SplitButton, Button, Menu, AppRibbonTearoff }
}
