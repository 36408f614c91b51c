// Part of the stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.LinetypeTableRecord: the length of one of
// its dashes (kept as text in the record's list "DashLengths"; the stand-in's linetypes have none).
using System.Globalization;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class LinetypeTableRecord
    {
        public double DashLengthAt(int index)
        {
            var dashes = Get<System.Collections.Generic.List<string>>("DashLengths", null);
            if (dashes == null || index < 0 || index >= dashes.Count) throw new Runtime.Exception(Runtime.ErrorStatus.InvalidIndex);
            return double.Parse(dashes[index], CultureInfo.InvariantCulture);
        }
    }
}
