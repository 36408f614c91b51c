// Stand-in for AutoCAD's Autodesk.AutoCAD.Geometry.Point3dCollection: its enumerator walks the points by
// index, as AutoCAD's does, so a point removed while the collection is walked is no error.
using System.Collections.Generic;
namespace Autodesk.AutoCAD.Geometry
{
    public partial class Point3dCollection
    {
        public new IEnumerator<Point3d> GetEnumerator()
        {
            for (int i = 0; i < Count; i++) yield return this[i];
        }
    }
}
