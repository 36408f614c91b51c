// Stand-in for AutoCAD's Autodesk.AutoCAD.Geometry.Plane.
namespace Autodesk.AutoCAD.Geometry
{
    public partial class Plane
    {
        public Plane() : this(Point3d.Origin, Vector3d.ZAxis) { }
        public Plane(Point3d origin, Vector3d normal) { PointOnPlane = origin; Normal = normal.GetNormal(); }
        public Plane(Point3d origin, Vector3d u, Vector3d v) : this(origin, u.CrossProduct(v)) { }
        public Point3d PointOnPlane { get; }
        public Vector3d Normal { get; }
    }
}
