// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.SymbolTableEnumerator.
using System.Collections;
using System.Collections.Generic;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class SymbolTableEnumerator : IEnumerator
    {
        private readonly List<ObjectId> ids; private int i = -1;
        internal SymbolTableEnumerator(List<ObjectId> list) { ids = list; }
        public ObjectId Current => ids[i];
        object IEnumerator.Current => Current;
        public bool MoveNext() => ++i < ids.Count;
        public void Reset() => i = -1;
        public void Dispose() { }
    }
}
