// Part of the stand-in for AutoCAD's Autodesk.AutoCAD.Internal.AcAeUtilities: the name of the block open in the
// block editor; the host has no block editor, so none.
namespace Autodesk.AutoCAD.Internal
{
    public static partial class AcAeUtilities
    {
        public static string GetBlockName() => "";
    }
}
