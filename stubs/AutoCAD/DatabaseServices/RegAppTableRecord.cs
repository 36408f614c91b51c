// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.RegAppTableRecord: a registered XData application name.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class RegAppTableRecord : SymbolTableRecord
    {
    }
}
