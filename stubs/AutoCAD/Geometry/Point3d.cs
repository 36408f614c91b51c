// Stand-in for AutoCAD's Autodesk.AutoCAD.Geometry.Point3d: a 3D point with real math.
using System;
using System.Globalization;
namespace Autodesk.AutoCAD.Geometry
{
    public partial struct Point3d : IFormattable
    {
        public Point3d(double x, double y, double z) { X = x; Y = y; Z = z; }
        public Point3d(double[] xyz) : this(xyz[0], xyz[1], xyz.Length > 2 ? xyz[2] : 0) { }
        /// <summary>
        /// The plane is ignored: the point keeps its X and Y with Z set to 0, where AutoCAD places
        /// it by the plane's origin and axes.
        /// </summary>
        public Point3d(Plane plane, Point2d p) : this(p.X, p.Y, 0) { }
        public double X { get; }
        public double Y { get; }
        public double Z { get; }
        public double this[int i] => i == 0 ? X : i == 1 ? Y : Z;
        public static Point3d Origin => new Point3d(0, 0, 0);
        public double DistanceTo(Point3d p) => (p - this).Length;
        public Vector3d GetVectorTo(Point3d p) => p - this;
        public Vector3d GetAsVector() => new Vector3d(X, Y, Z);
        public Point3d TransformBy(Matrix3d m) => m.Apply(this);
        public Point3d Add(Vector3d v) => this + v;
        public Point3d Subtract(Vector3d v) => this - v;
        public Point3d MultiplyBy(double f) => new Point3d(X * f, Y * f, Z * f);
        public Point3d DivideBy(double f) => new Point3d(X / f, Y / f, Z / f);
        public Point3d RotateBy(double angle, Vector3d axis, Point3d center) => TransformBy(Matrix3d.Rotation(angle, axis, center));
        public Point3d ScaleBy(double f, Point3d center) => center + (this - center) * f;
        public Point3d Mirror(Plane p) => TransformBy(Matrix3d.Mirroring(p));
        /// <summary>
        /// Drops Z and ignores the plane, where AutoCAD gives the point's coordinates in the
        /// plane's own axes.
        /// </summary>
        public Point2d Convert2d(Plane p) => new Point2d(X, Y);
        public bool IsEqualTo(Point3d p) => IsEqualTo(p, Tolerance.Global);
        public bool IsEqualTo(Point3d p, Tolerance t) => DistanceTo(p) <= t.EqualPoint;
        public double[] ToArray() => new[] { X, Y, Z };
        public static Point3d operator +(Point3d p, Vector3d v) => new Point3d(p.X + v.X, p.Y + v.Y, p.Z + v.Z);
        public static Point3d operator -(Point3d p, Vector3d v) => new Point3d(p.X - v.X, p.Y - v.Y, p.Z - v.Z);
        public static Vector3d operator -(Point3d a, Point3d b) => new Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z);
        public static Point3d operator *(Matrix3d m, Point3d p) => m.Apply(p);
        public static Point3d operator *(double f, Point3d p) => p.MultiplyBy(f);
        public static Point3d operator *(Point3d p, double f) => p.MultiplyBy(f);
        public static Point3d operator /(Point3d p, double f) => p.DivideBy(f);
        public static bool operator ==(Point3d a, Point3d b) => a.IsEqualTo(b);
        public static bool operator !=(Point3d a, Point3d b) => !a.IsEqualTo(b);
        public override bool Equals(object o) => o is Point3d p && p == this;
        public override int GetHashCode() => X.GetHashCode() ^ Y.GetHashCode() ^ Z.GetHashCode();
        public override string ToString() => Format(X, Y, Z, null, null);
        public string ToString(string format, IFormatProvider p) => Format(X, Y, Z, format, p);
        public string ToString(IFormatProvider p) => Format(X, Y, Z, null, p);
        internal static string Format(double x, double y, double z, string f, IFormatProvider p)
        {
            p = p ?? CultureInfo.InvariantCulture;
            return "(" + x.ToString(f, p) + "," + y.ToString(f, p) + "," + z.ToString(f, p) + ")";
        }
    }
}
