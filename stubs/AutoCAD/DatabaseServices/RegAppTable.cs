// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.RegAppTable.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class RegAppTable : SymbolTable
    {
    }
}
