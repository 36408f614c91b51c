// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.ResultBuffer: a list of TypedValues (XData, Xrecord data, filters).
using System.Collections;
using System.Collections.Generic;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class ResultBuffer : Runtime.DisposableWrapper, IEnumerable
    {
        internal readonly List<TypedValue> Values = new List<TypedValue>();
        public ResultBuffer() { }
        public ResultBuffer(params TypedValue[] values) { Values.AddRange(values); }
        /// <summary>Binary data is copied in, as AutoCAD copies each value into its own buffer.</summary>
        public void Add(TypedValue value) => Values.Add(value.Value is byte[] b ? new TypedValue(value.TypeCode, b.Clone()) : value);
        public void Add(object value) => Values.Add((TypedValue)value);
        public TypedValue[] AsArray() => Values.ToArray();
        public ResultBufferEnumerator GetEnumerator() => new ResultBufferEnumerator(Values);
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
        public override string ToString() => "(" + string.Join(" ", Values) + ")";
        public override bool Equals(object o) => o is ResultBuffer r && r.Values.Count == Values.Count && System.Linq.Enumerable.SequenceEqual(r.Values, Values);
        public override int GetHashCode() => Values.Count;
    }
}
