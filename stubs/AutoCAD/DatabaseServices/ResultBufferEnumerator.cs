// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.ResultBufferEnumerator.
using System.Collections;
using System.Collections.Generic;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class ResultBufferEnumerator : IEnumerator
    {
        private readonly List<TypedValue> values; private int i = -1;
        internal ResultBufferEnumerator(List<TypedValue> v) { values = v; }
        public TypedValue Current => values[i];
        object IEnumerator.Current => Current;
        public bool MoveNext() => ++i < values.Count;
        public void Reset() => i = -1;
    }
}
