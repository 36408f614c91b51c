// Stand-in for AutoCAD's Autodesk.AutoCAD.Internal.AcAeUtilities: the host has no block editor.
namespace Autodesk.AutoCAD.Internal
{
    public static partial class AcAeUtilities
    {
        public static bool IsInBlockEditor() => false;
    }
}
