// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.BlockTableRecordEnumerator: disposable, as a Using block needs.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class BlockTableRecordEnumerator : System.IDisposable { }
}
