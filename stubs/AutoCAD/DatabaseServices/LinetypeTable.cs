// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.LinetypeTable.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class LinetypeTable : SymbolTable
    {
    }
}
