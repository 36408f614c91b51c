// Stand-in for AutoCAD's Autodesk.AutoCAD.Internal.Utils: the host has one command line and no view, so
// focusing the drawing does nothing, and a new prompt is the command line's own "Command:" prompt.
namespace Autodesk.AutoCAD.Internal
{
    public static partial class Utils
    {
        public static void SetFocusToDwgView() { }
        public static void PostCommandPrompt() { }
    }
}
