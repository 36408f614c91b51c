// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.Transaction: opens objects; Commit keeps the
// changes, Abort or Dispose without Commit undoes them.
using System.Collections.Generic;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Transaction : Runtime.RXObject
    {
        internal readonly Dictionary<DBObject, Dictionary<string, object>> Snapshots = new Dictionary<DBObject, Dictionary<string, object>>();
        internal readonly List<DBObject> CreatedObjects = new List<DBObject>();
        private bool ended;
        internal Transaction(TransactionManager tm) { TransactionManager = tm; }
        public TransactionManager TransactionManager { get; }
        public virtual DBObject GetObject(ObjectId id, OpenMode mode) => id.Open(mode, false, false);
        public virtual DBObject GetObject(ObjectId id, OpenMode mode, bool openErased) => id.Open(mode, openErased, false);
        public virtual DBObject GetObject(ObjectId id, OpenMode mode, bool openErased, bool forceOpenOnLockedLayer) => id.Open(mode, openErased, forceOpenOnLockedLayer);
        /// <summary>
        /// With add true this does nothing; AutoCAD's registers the object with the transaction,
        /// which closes it on commit and undoes it on abort.
        /// </summary>
        public virtual void AddNewlyCreatedDBObject(DBObject obj, bool add)
        {
            if (!add && obj.Db != null) obj.Db.Remove(obj);
        }
        public virtual void Commit() { if (ended) return; ended = true; TransactionManager.End(this, true); }
        public virtual void Abort() { if (ended) return; ended = true; TransactionManager.End(this, false); }
        public DBObject[] GetAllObjects() { var l = new List<DBObject>(CreatedObjects); l.AddRange(Snapshots.Keys); return l.ToArray(); }
        protected override void DeleteUnmanagedObject() => Abort();
    }
}
