// Stand-in for AutoCAD's Autodesk.AutoCAD.Geometry.Line3d: an unbounded line through two points.
namespace Autodesk.AutoCAD.Geometry
{
    public partial class Line3d
    {
        public Line3d() { }
        public Line3d(Point3d p1, Point3d p2) { StartPoint = p1; EndPoint = p2; }
        public Line3d(Point3d p, Vector3d dir) : this(p, p + dir) { }
        public Point3d StartPoint { get; private set; }
        public Point3d EndPoint { get; private set; }
        public Vector3d Direction => (EndPoint - StartPoint).GetNormal();
        public void Set(Point3d p1, Point3d p2) { StartPoint = p1; EndPoint = p2; }
        /// <summary>Intersection with another line in 3D (nearest approach within tolerance); null when none.</summary>
        public Point3d[] IntersectWith(Line3d o)
        {
            Vector3d d1 = EndPoint - StartPoint, d2 = o.EndPoint - o.StartPoint, r = StartPoint - o.StartPoint;
            double a = d1.DotProduct(d1), e = d2.DotProduct(d2), b = d1.DotProduct(d2), c = d1.DotProduct(r), f = d2.DotProduct(r);
            double den = a * e - b * b;
            if (System.Math.Abs(den) < 1e-12) return null;
            double s = (b * f - c * e) / den, t = (a * f - b * c) / den;
            Point3d p = StartPoint + d1 * s, q = o.StartPoint + d2 * t;
            return p.DistanceTo(q) < 1e-8 ? new[] { p } : null;
        }
        /// <summary>
        /// Returns a Point3d here; AutoCAD's returns a PointOnCurve3d.
        /// </summary>
        public Point3d GetClosestPointTo(Point3d p)
        {
            var d = EndPoint - StartPoint; var l = d.DotProduct(d);
            return l == 0 ? StartPoint : StartPoint + d * ((p - StartPoint).DotProduct(d) / l);
        }
        public double GetDistanceTo(Point3d p) => p.DistanceTo(GetClosestPointTo(p));
        public bool IsOn(Point3d p) => GetDistanceTo(p) < 1e-8;
    }
}
