// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.DBDictionary: owned objects by key (case-insensitive, sorted).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class DBDictionary : DBObject, IEnumerable
    {
        public DBDictionary() { F["Entries"] = new SortedDictionary<string, ObjectId>(StringComparer.OrdinalIgnoreCase); }
        private SortedDictionary<string, ObjectId> Entries => Get<SortedDictionary<string, ObjectId>>("Entries");
        private SortedDictionary<string, ObjectId> EditEntries()
        {
            Db?.BeforeChange(this);
            return Entries;
        }
        private IEnumerable<KeyValuePair<string, ObjectId>> Live => Entries.Where(kv => !kv.Value.IsErased);
        public int Count => Live.Count();
        public bool Contains(string key) => Entries.TryGetValue(key, out var id) && !id.IsErased;
        public bool Contains(ObjectId id) => Live.Any(kv => kv.Value == id);
        public ObjectId GetAt(string key)
        {
            if (!Contains(key)) throw new Runtime.Exception(Runtime.ErrorStatus.KeyNotFound, key);
            return Entries[key];
        }
        public ObjectId SetAt(string searchKey, DBObject newValue)
        {
            if (Db == null) throw new Runtime.Exception(Runtime.ErrorStatus.NoDatabase);
            if (Entries.TryGetValue(searchKey, out var old) && old != newValue.ObjectId && !old.IsErased) old.Target?.Erase();
            if (newValue.Db == null) Db.AddObject(newValue, ObjectId); else newValue.OwnerId = ObjectId;
            EditEntries()[searchKey] = newValue.ObjectId;
            return newValue.ObjectId;
        }
        internal void SetAtId(string key, ObjectId id) { if (key != null) EditEntries()[key] = id; }
        internal string KeyOf(ObjectId id) => Entries.FirstOrDefault(kv => kv.Value == id).Key;
        public string NameAt(ObjectId id) => KeyOf(id);
        public ObjectId Remove(string key)
        {
            var id = GetAt(key);
            EditEntries().Remove(key);
            return id;
        }
        public void Remove(ObjectId id) { var k = KeyOf(id); if (k == null) throw new Runtime.Exception(Runtime.ErrorStatus.KeyNotFound); EditEntries().Remove(k); }
        public void SetName(string oldName, string newName)
        {
            var id = GetAt(oldName);
            var e = EditEntries(); e.Remove(oldName); e[newName] = id;
        }
        public bool TreatElementsAsHard { get; set; }
        public DbDictionaryEnumerator GetEnumerator() => new DbDictionaryEnumerator(Live.Select(kv => new DBDictionaryEntry(kv.Key, kv.Value)).ToList());
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
        /// <summary>
        /// Gives this dictionary, so erased entries stay hidden, unlike AutoCAD, whose
        /// IncludingErased view lists them too.
        /// </summary>
        public DBDictionary IncludingErased => this;
        public override void Erase(bool erasing)
        {
            base.Erase(erasing);
            foreach (var id in Entries.Values.ToList()) id.Target?.Erase(erasing);
        }
    }
}
