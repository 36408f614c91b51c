// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.ObjectId: a reference to an object of a database.
using System;
using Autodesk.AutoCAD.Runtime;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial struct ObjectId : IComparable<ObjectId>
    {
        private readonly Database db;
        private readonly long handle;
        internal ObjectId(Database database, long h) { db = database; handle = h; }
        public static ObjectId Null => default(ObjectId);
        public bool IsNull => db == null || handle == 0;
        internal DBObject Target => IsNull ? null : db.Lookup(handle);
        public bool IsValid => Target != null;
        public bool IsErased => Target?.IsErased ?? false;
        /// <summary>
        /// Same as IsErased here, unlike AutoCAD, where it is also true when an owner of the object
        /// is erased.
        /// </summary>
        public bool IsEffectivelyErased => IsErased;
        public bool IsResident => IsValid;
        public bool IsWellBehaved => IsValid;
        public Handle Handle => new Handle(IsNull ? 0 : handle);
        public Database Database => db;
        public Database OriginalDatabase => db;
        public RXClass ObjectClass => Target == null ? null : RXClass.GetClass(Target.GetType());
        public IntPtr OldIdPtr => new IntPtr(handle);
        public long OldId => handle;
        /// <summary>Opens the object without a transaction (the old Open/Close way).</summary>
        public DBObject GetObject(OpenMode mode) => Open(mode, false, false);
        public DBObject GetObject(OpenMode mode, bool openErased) => Open(mode, openErased, false);
        public DBObject GetObject(OpenMode mode, bool openErased, bool forceOpenOnLockedLayer) => Open(mode, openErased, forceOpenOnLockedLayer);
        public DBObject Open(OpenMode mode) => Open(mode, false, false);
        public DBObject Open(OpenMode mode, bool openErased) => Open(mode, openErased, false);
        /// <summary>
        /// forceOpenOnLockedLayer is ignored and layers are not checked, unlike AutoCAD, which
        /// refuses to open an entity on a locked layer for write unless that flag is true.
        /// </summary>
        public DBObject Open(OpenMode mode, bool openErased, bool forceOpenOnLockedLayer)
        {
            if (IsNull) throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.NullObjectId);
            var o = Target;
            if (o == null) throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.InvalidObjectId);
            if (o.IsErased && !openErased) throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.WasErased);
            o.OpenedAs = mode;
            return o;
        }
        public int CompareTo(ObjectId o) => handle.CompareTo(o.handle);
        public static bool operator ==(ObjectId a, ObjectId b) => a.Equals(b);
        public static bool operator !=(ObjectId a, ObjectId b) => !a.Equals(b);
        public static bool operator <(ObjectId a, ObjectId b) => a.handle < b.handle;
        public static bool operator >(ObjectId a, ObjectId b) => a.handle > b.handle;
        public override bool Equals(object o) => o is ObjectId i && (IsNull ? i.IsNull : (i.db == db && i.handle == handle));
        public override int GetHashCode() => IsNull ? 0 : handle.GetHashCode();
        public override string ToString() => "(" + (IsNull ? "0" : handle.ToString()) + ")";
    }
}
