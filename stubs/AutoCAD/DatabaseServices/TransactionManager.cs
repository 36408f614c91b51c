// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.TransactionManager: a stack of transactions,
// each keeping what it changed so that Abort (or Dispose without Commit) rolls the drawing back.
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class TransactionManager : Runtime.RXObject
    {
        internal readonly Database Db;
        internal readonly List<Transaction> Stack = new List<Transaction>();
        internal TransactionManager(Database db) { Db = db; }

        public virtual Transaction StartTransaction() { var t = new Transaction(this); Stack.Add(t); return t; }
        public OpenCloseTransaction StartOpenCloseTransaction() { var t = new OpenCloseTransaction(this); Stack.Add(t); return t; }
        public Transaction TopTransaction => Stack.LastOrDefault();
        public int NumberOfActiveTransactions => Stack.Count;
        /// <summary>
        /// Opens the object whether or not a transaction is active; AutoCAD's GetObject throws when
        /// no transaction is open.
        /// </summary>
        public DBObject GetObject(ObjectId id, OpenMode mode) => id.Open(mode, false, false);
        public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased) => id.Open(mode, openErased, false);
        public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased, bool forceOpenOnLockedLayer) => id.Open(mode, openErased, forceOpenOnLockedLayer);
        /// <summary>
        /// With no open transaction this silently does nothing, where AutoCAD throws.
        /// </summary>
        public void AddNewlyCreatedDBObject(DBObject obj, bool add) => TopTransaction?.AddNewlyCreatedDBObject(obj, add);
        /// <summary>
        /// These three are empty here; AutoCAD queues and flushes display updates for changed
        /// objects.
        /// </summary>
        public void QueueForGraphicsFlush() { }
        public void FlushGraphics() { }
        public void EnableGraphicsFlush(bool doIt) { }

        internal void Created(DBObject o) => TopTransaction?.CreatedObjects.Add(o);
        internal bool IsCreated(DBObject o) => Stack.Any(t => t.CreatedObjects.Contains(o));
        internal bool IsChanged(DBObject o) => Stack.Any(t => t.Snapshots.ContainsKey(o) || t.CreatedObjects.Contains(o));
        internal void BeforeChange(DBObject o)
        {
            var t = TopTransaction;
            if (t == null || t.Snapshots.ContainsKey(o) || t.CreatedObjects.Contains(o)) return;
            t.Snapshots[o] = DrawingFile.CopyFields(o.F);
        }

        internal void End(Transaction t, bool commit)
        {
            int i = Stack.IndexOf(t);
            if (i < 0) return;
            // transactions started inside this one and still open end with it
            for (int j = Stack.Count - 1; j > i; j--) End(Stack[j], commit);
            Stack.RemoveAt(i);
            if (commit)
            {
                var outer = TopTransaction;
                if (outer != null)
                {
                    foreach (var kv in t.Snapshots) if (!outer.Snapshots.ContainsKey(kv.Key) && !outer.CreatedObjects.Contains(kv.Key)) outer.Snapshots[kv.Key] = kv.Value;
                    outer.CreatedObjects.AddRange(t.CreatedObjects);
                }
                else foreach (var o in t.Snapshots.Keys.ToList()) if (o.Db != null) Db.RaiseModified(o);
            }
            else
            {
                foreach (var kv in t.Snapshots) kv.Key.F = kv.Value;
                foreach (var o in t.CreatedObjects) if (o.Db == Db) Db.Remove(o);
            }
        }
    }
}
