// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.BlockTable.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class BlockTable : SymbolTable
    {
    }
}
