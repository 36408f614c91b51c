// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.DimStyleTable.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class DimStyleTable : SymbolTable
    {
    }
}
