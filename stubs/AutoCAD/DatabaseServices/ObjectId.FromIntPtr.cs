// Part of the stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.ObjectId: an id made from a number, which
// belongs to no database (the null id for 0).
using System;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial struct ObjectId
    {
        public ObjectId(IntPtr oldId) { db = null; handle = oldId.ToInt64(); }
    }
}
