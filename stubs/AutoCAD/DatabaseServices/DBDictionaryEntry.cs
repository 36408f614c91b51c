// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.DBDictionaryEntry and the dictionary's enumerator.
using System.Collections;
using System.Collections.Generic;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial struct DBDictionaryEntry
    {
        public DBDictionaryEntry(string key, ObjectId value) { Key = key; Value = value; }
        public string Key { get; }
        public ObjectId Value { get; }
        public ObjectId m_value => Value;
        public string m_key => Key;
    }
    public sealed partial class DbDictionaryEnumerator : IEnumerator
    {
        private readonly List<DBDictionaryEntry> entries; private int i = -1;
        internal DbDictionaryEnumerator(List<DBDictionaryEntry> e) { entries = e; }
        public DBDictionaryEntry Current => entries[i];
        object IEnumerator.Current => Current;
        public bool MoveNext() => ++i < entries.Count;
        public void Reset() => i = -1;
        public void Dispose() { }
    }
}
