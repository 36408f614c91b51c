// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.SymbolTable: records by name (case-insensitive).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public abstract partial class SymbolTable : DBObject, IEnumerable
    {
        internal List<ObjectId> Records => Get<List<ObjectId>>("Records") ?? new List<ObjectId>();
        private ObjectId Find(string name) => Records.FirstOrDefault(id => !id.IsErased && string.Equals(((SymbolTableRecord)id.Target).Name, name, StringComparison.OrdinalIgnoreCase));
        public bool Has(string key) => !Find(key).IsNull;
        public bool Has(ObjectId id) => Records.Contains(id) && !id.IsErased;
        public ObjectId this[string key]
        {
            get { var id = Find(key); if (id.IsNull) throw new Runtime.Exception(Runtime.ErrorStatus.KeyNotFound, key); return id; }
        }
        public ObjectId Add(SymbolTableRecord value)
        {
            if (Db == null) throw new Runtime.Exception(Runtime.ErrorStatus.NoDatabase);
            if (string.IsNullOrEmpty(value.Name)) throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "A record needs a name");
            if (Has(value.Name)) throw new Runtime.Exception(Runtime.ErrorStatus.DuplicateRecordName, value.Name);
            Db.AddObject(value, ObjectId);
            Append(value);
            return value.ObjectId;
        }
        internal void Append(SymbolTableRecord value) => EditList<ObjectId>("Records").Add(value.ObjectId);
        /// <summary>
        /// Returns this same table, whose enumeration still skips erased records, unlike AutoCAD,
        /// where IncludingErased also yields them.
        /// </summary>
        public SymbolTable IncludingErased => this;
        public SymbolTableEnumerator GetEnumerator() => new SymbolTableEnumerator(Records.Where(id => !id.IsErased).ToList());
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }
}
