// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.DuplicateRecordCloning.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum DuplicateRecordCloning { NotApplicable = 0, Ignore = 1, Replace = 2, XrefMangleName = 3, MangleName = 4 }
}
