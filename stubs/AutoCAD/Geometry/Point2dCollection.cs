// Stand-in for AutoCAD's Autodesk.AutoCAD.Geometry.Point2dCollection.
using System.Collections.Generic;
namespace Autodesk.AutoCAD.Geometry
{
    public partial class Point2dCollection : List<Point2d>
    {
        public Point2dCollection() { }
        public Point2dCollection(Point2d[] points) : base(points) { }
        public new int Add(Point2d p) { base.Add(p); return Count - 1; }
    }
}
