// Stand-in for AutoCAD's Autodesk.AutoCAD.ApplicationServices.Application: letting waiting window messages run.
namespace Autodesk.AutoCAD.ApplicationServices
{
    public static partial class Application
    {
        public static void DoEvents() => System.Windows.Forms.Application.DoEvents();
    }
}
