// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.IdMapping: what a clone operation made of each id.
using System.Collections;
using System.Collections.Generic;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class IdMapping : Runtime.DisposableWrapper, IEnumerable
    {
        private readonly Dictionary<ObjectId, IdPair> pairs = new Dictionary<ObjectId, IdPair>();
        private readonly List<ObjectId> order = new List<ObjectId>();
        public Database DestinationDatabase { get; internal set; }
        public Database OriginalDatabase { get; internal set; }
        public DeepCloneType DeepCloneContext { get; internal set; }
        public DuplicateRecordCloning DuplicateRecordCloning { get; internal set; }
        public IdPair this[ObjectId key] => pairs.TryGetValue(key, out var p) ? p : throw new Runtime.Exception(Runtime.ErrorStatus.KeyNotFound);
        public bool Contains(ObjectId key) => pairs.ContainsKey(key);
        public void Add(IdPair pair) { if (!pairs.ContainsKey(pair.Key)) order.Add(pair.Key); pairs[pair.Key] = pair; }
        public void Delete(ObjectId key) { pairs.Remove(key); order.Remove(key); }
        public IEnumerator GetEnumerator() { foreach (var k in order) yield return pairs[k]; }
    }
    public enum DeepCloneType { Copy = 0, Explode = 1, Block = 2, Xref = 3, Symbol = 4, Wblock = 5, Insert = 6, XrefInsert = 7, InsertCopy = 8, WblockObjects = 9 }
}
