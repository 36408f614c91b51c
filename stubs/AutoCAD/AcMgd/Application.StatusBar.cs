// Stand-in for AutoCAD's Autodesk.AutoCAD.ApplicationServices.Application: its status bar.
namespace Autodesk.AutoCAD.ApplicationServices
{
    public static partial class Application
    {
        public static Windows.StatusBar StatusBar { get; } = new Windows.StatusBar();
    }
}
