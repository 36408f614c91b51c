// Stand-in for AutoCAD's Autodesk.AutoCAD.Geometry.LineSegment3d: the bounded line between two points.
namespace Autodesk.AutoCAD.Geometry
{
    public partial class LineSegment3d
    {
        public LineSegment3d(Point3d startPoint, Point3d endPoint) { StartPoint = startPoint; EndPoint = endPoint; }
        public Point3d StartPoint { get; }
        public Point3d EndPoint { get; }
        public double Length => StartPoint.DistanceTo(EndPoint);
    }
}
