// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.DBObject. Every object keeps its state in a
// bag of named fields, so that the stand-in can save, load, clone and roll back any object the same way.
using System;
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public abstract partial class DBObject : GraphicsInterface.Drawable
    {
        internal Dictionary<string, object> F = new Dictionary<string, object>();
        internal Database Db;
        internal long H;
        internal OpenMode OpenedAs = OpenMode.ForWrite;

        internal T Get<T>(string key, T def = default(T)) => F.TryGetValue(key, out var v) && v != null ? (T)v : def;
        internal void Set(string key, object value) { Db?.BeforeChange(this); F[key] = value; }
        /// <summary>A list field, copied before it is changed so that a rollback can restore it.</summary>
        internal List<T> EditList<T>(string key)
        {
            Db?.BeforeChange(this);
            var l = Get<List<T>>(key);
            if (l == null) F[key] = l = new List<T>();
            return l;
        }

        public ObjectId ObjectId => Db == null ? ObjectId.Null : new ObjectId(Db, H);
        public override ObjectId Id => ObjectId;
        public Handle Handle => new Handle(H);
        public Database Database => Db;
        public override bool IsPersistent => Db != null;
        public ObjectId OwnerId { get => Get<ObjectId>("OwnerId"); set => Set("OwnerId", value); }
        public bool IsErased => Get<bool>("Erased");
        public bool IsNewObject => Db == null || Db.IsNewInTransaction(this);
        public bool IsWriteEnabled => OpenedAs == OpenMode.ForWrite;
        /// <summary>
        /// Always true, even for an object that is not open; AutoCAD reports whether it is open for
        /// read.
        /// </summary>
        public bool IsReadEnabled => true;
        public bool IsNotifyEnabled => OpenedAs == OpenMode.ForNotify;
        public bool IsModified => Db != null && Db.IsChangedInTransaction(this);
        /// <summary>
        /// Always false, as is IsCancelling; AutoCAD sets these while undoing or cancelling.
        /// </summary>
        public bool IsUndoing => false;
        public bool IsCancelling => false;
        public void UpgradeOpen() => OpenedAs = OpenMode.ForWrite;
        public void DowngradeOpen() => OpenedAs = OpenMode.ForRead;
        public void UpgradeFromNotify() => OpenedAs = OpenMode.ForWrite;
        public void DowngradeToNotify(bool wasWritable) => OpenedAs = OpenMode.ForNotify;
        /// <summary>
        /// Close and Cancel do nothing here, so OpenedAs stays as it was; AutoCAD closes the object
        /// or drops its changes.
        /// </summary>
        public void Close() { }
        public void Cancel() { }
        public void RecordGraphicsModified(bool setModified) { }
        /// <summary>
        /// Never throws, unlike AutoCAD, which throws eNotOpenForWrite for an object that is not
        /// open for write.
        /// </summary>
        public void AssertWriteEnabled() { }

        public void Erase() => Erase(true);
        public virtual void Erase(bool erasing)
        {
            if (IsErased == erasing) return;
            Set("Erased", erasing);
            Db?.RaiseErased(this, erasing);
            Erased?.Invoke(this, new ObjectErasedEventArgs(this, erasing));
        }
        public event ObjectErasedEventHandler Erased;
        public event EventHandler Modified;
        internal void RaiseModified() => Modified?.Invoke(this, EventArgs.Empty);

        public ObjectId ExtensionDictionary => Get<ObjectId>("ExtDict");
        public void CreateExtensionDictionary()
        {
            if (!ExtensionDictionary.IsNull) return;
            if (Db == null) throw new Runtime.Exception(Runtime.ErrorStatus.NoDatabase);
            var d = new DBDictionary();
            Db.AddObject(d, ObjectId);
            Set("ExtDict", d.ObjectId);
        }
        public void ReleaseExtensionDictionary()
        {
            var id = ExtensionDictionary;
            if (id.IsNull) return;
            id.Target?.Erase();
            Set("ExtDict", ObjectId.Null);
        }

        /// <summary>All XData, app by app. Setting it replaces the sections of the apps it names; an app
        /// with no values after its name loses its section.</summary>
        public ResultBuffer XData
        {
            get
            {
                var l = Get<List<TypedValue>>("XData");
                return l == null || l.Count == 0 ? null : new ResultBuffer(l.ToArray());
            }
            set
            {
                var sections = Sections(Get<List<TypedValue>>("XData"));
                if (value != null)
                    foreach (var s in Sections(value.Values))
                    {
                        sections.RemoveAll(x => string.Equals(x.Key, s.Key, StringComparison.OrdinalIgnoreCase));
                        if (s.Value.Count > 1) sections.Add(s);
                    }
                Set("XData", sections.SelectMany(s => s.Value).ToList());
            }
        }
        public ResultBuffer GetXDataForApplication(string appName)
        {
            var s = Sections(Get<List<TypedValue>>("XData")).FirstOrDefault(x => string.Equals(x.Key, appName, StringComparison.OrdinalIgnoreCase));
            return s.Value == null ? null : new ResultBuffer(s.Value.ToArray());
        }
        private static List<KeyValuePair<string, List<TypedValue>>> Sections(List<TypedValue> values)
        {
            var r = new List<KeyValuePair<string, List<TypedValue>>>();
            if (values == null) return r;
            foreach (var v in values)
            {
                if (v.TypeCode == (short)DxfCode.ExtendedDataRegAppName)
                    r.Add(new KeyValuePair<string, List<TypedValue>>(Convert.ToString(v.Value), new List<TypedValue> { v }));
                else if (r.Count > 0) r[r.Count - 1].Value.Add(v);
            }
            return r;
        }

        /// <summary>A copy of this object, not in any database.</summary>
        public virtual object Clone()
        {
            var c = (DBObject)MemberwiseClone();
            c.F = DrawingFile.CopyFields(F);
            c.F.Remove("ExtDict");
            c.F.Remove("OwnerId");
            c.F.Remove("Erased");
            c.Db = null; c.H = 0;
            c.ClearEvents();
            return c;
        }
        internal virtual void ClearEvents() { Erased = null; Modified = null; }

        public DBObject DeepClone(DBObject owner, IdMapping map, bool isPrimary)
        {
            Db.CloneObject(this, owner.Db, owner.ObjectId, map, DuplicateRecordCloning.Ignore);
            return map[ObjectId].Value.Target;
        }
    }
}
