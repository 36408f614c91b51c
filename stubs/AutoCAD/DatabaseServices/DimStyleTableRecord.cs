// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.DimStyleTableRecord.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class DimStyleTableRecord : SymbolTableRecord
    {
    }
}
