// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.LayerTable.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class LayerTable : SymbolTable
    {
    }
}
