// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.Xrecord: a record of typed values in a dictionary.
using System.Collections.Generic;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Xrecord : DBObject
    {
        public ResultBuffer Data
        {
            get { var l = Get<List<TypedValue>>("Data"); return l == null ? null : new ResultBuffer(l.ToArray()); }
            set => Set("Data", value == null ? null : new List<TypedValue>(value.Values));
        }
        public bool XlateReferences { get => Get("XlateReferences", true); set => Set("XlateReferences", value); }
    }
}
