// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection.
using System.Collections.Generic;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class ObjectIdCollection : List<ObjectId>, System.IDisposable
    {
        public ObjectIdCollection() { }
        public ObjectIdCollection(ObjectId[] ids) : base(ids) { }
        public new int Add(ObjectId id) { base.Add(id); return Count - 1; }
        /// <summary>
        /// Empty here; AutoCAD's Dispose frees the native array.
        /// </summary>
        public void Dispose() { }
    }
}
