// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.TextStyleTable.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class TextStyleTable : SymbolTable
    {
    }
}
