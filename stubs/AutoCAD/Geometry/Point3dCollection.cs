// Stand-in for AutoCAD's Autodesk.AutoCAD.Geometry.Point3dCollection.
using System.Collections.Generic;
namespace Autodesk.AutoCAD.Geometry
{
    public partial class Point3dCollection : List<Point3d>
    {
        public Point3dCollection() { }
        public Point3dCollection(Point3d[] points) : base(points) { }
        public new int Add(Point3d p) { base.Add(p); return Count - 1; }
    }
}
