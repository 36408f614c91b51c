// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.DwgVersion (the stand-in writes one format whatever is asked).
namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum DwgVersion { Current = 33, Newest = 33, AC1015 = 23, AC1018 = 25, AC1021 = 27, AC1024 = 29, AC1027 = 31, AC1032 = 33, MC0To0 = 0 }
}
