// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.DBObjectCollection.
using System.Collections.Generic;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class DBObjectCollection : List<DBObject>, System.IDisposable
    {
        public new int Add(DBObject o) { base.Add(o); return Count - 1; }
        public void Dispose() { }
    }
}
