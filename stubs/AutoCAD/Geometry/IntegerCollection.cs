// Stand-in for AutoCAD's Autodesk.AutoCAD.Geometry.IntegerCollection.
using System.Collections.Generic;
namespace Autodesk.AutoCAD.Geometry
{
    public partial class IntegerCollection : List<int>
    {
        public IntegerCollection() { }
        public IntegerCollection(int[] values) : base(values) { }
        public new int Add(int v) { base.Add(v); return Count - 1; }
    }
}
