// Stand-in for AutoCAD's Autodesk.Windows.ComponentManager (AdWindows): the application's one ribbon. The
// host shows no ribbon (it is WPF); its tabs, panels and items are kept so that code finds what was added.
namespace Autodesk.Windows
{
    public static partial class ComponentManager
    {
        public static RibbonControl Ribbon { get; } = new RibbonControl();
    }
}
