// Stand-in for AutoCAD's COM enum Autodesk.AutoCAD.Interop.Common.AcRegenType.
namespace Autodesk.AutoCAD.Interop.Common
{
    public enum AcRegenType { acActiveViewport = 0, acAllViewports = 1 }
}
