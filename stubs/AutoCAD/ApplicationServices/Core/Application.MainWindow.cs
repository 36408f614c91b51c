// Stand-in for AutoCAD's Autodesk.AutoCAD.ApplicationServices.Core.Application: its main window.
namespace Autodesk.AutoCAD.ApplicationServices.Core
{
    public static partial class Application
    {
        public static Windows.Window MainWindow { get; } = new Windows.Window();
    }
}
