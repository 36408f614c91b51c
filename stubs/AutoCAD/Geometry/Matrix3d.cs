// Stand-in for AutoCAD's Autodesk.AutoCAD.Geometry.Matrix3d: a 4x4 affine transform with real math.
using System;
namespace Autodesk.AutoCAD.Geometry
{
    public partial struct Matrix3d
    {
        private readonly double[] m; // row-major 4x4; null means identity

        public Matrix3d(double[] data) { m = (double[])data.Clone(); }
        private double[] M => m ?? new double[] { 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1 };
        public double this[int row, int col] => M[row * 4 + col];
        public double ElementAt(int row, int col) => this[row, col];
        public static Matrix3d Identity => new Matrix3d(new double[] { 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1 });
        /// <summary>
        /// Compares each element within a fixed 1e-10 here; AutoCAD's uses Tolerance.Global.
        /// </summary>
        public bool IsEqualTo(Matrix3d o) { var a = M; var b = o.M; for (int i = 0; i < 16; i++) if (Math.Abs(a[i] - b[i]) > 1e-10) return false; return true; }
        public Vector3d Translation => new Vector3d(M[3], M[7], M[11]);
        public double[] ToArray() => (double[])M.Clone();

        internal Point3d Apply(Point3d p)
        {
            var a = M;
            return new Point3d(a[0] * p.X + a[1] * p.Y + a[2] * p.Z + a[3],
                               a[4] * p.X + a[5] * p.Y + a[6] * p.Z + a[7],
                               a[8] * p.X + a[9] * p.Y + a[10] * p.Z + a[11]);
        }
        internal Vector3d Apply(Vector3d p)
        {
            var a = M;
            return new Vector3d(a[0] * p.X + a[1] * p.Y + a[2] * p.Z,
                                a[4] * p.X + a[5] * p.Y + a[6] * p.Z,
                                a[8] * p.X + a[9] * p.Y + a[10] * p.Z);
        }
        public static Matrix3d operator *(Matrix3d a, Matrix3d b)
        {
            var x = a.M; var y = b.M; var r = new double[16];
            for (int i = 0; i < 4; i++)
                for (int j = 0; j < 4; j++)
                    for (int k = 0; k < 4; k++) r[i * 4 + j] += x[i * 4 + k] * y[k * 4 + j];
            return new Matrix3d(r);
        }
        public Matrix3d PreMultiplyBy(Matrix3d left) => left * this;
        public Matrix3d PostMultiplyBy(Matrix3d right) => this * right;
        /// <summary>Scale of the transform (length of the transformed X axis).</summary>
        public double GetScale() => Apply(Vector3d.XAxis).Length;
        public CoordinateSystem3d CoordinateSystem3d => new CoordinateSystem3d(Apply(Point3d.Origin), Apply(Vector3d.XAxis), Apply(Vector3d.YAxis));
        public Matrix3d Transpose() { var a = M; var r = new double[16]; for (int i = 0; i < 4; i++) for (int j = 0; j < 4; j++) r[i * 4 + j] = a[j * 4 + i]; return new Matrix3d(r); }

        public Matrix3d Inverse()
        {
            var a = M; var inv = new double[16]; var w = (double[])a.Clone();
            for (int i = 0; i < 4; i++) inv[i * 5] = 1;
            for (int c = 0; c < 4; c++)
            {
                int piv = c;
                for (int r = c + 1; r < 4; r++) if (Math.Abs(w[r * 4 + c]) > Math.Abs(w[piv * 4 + c])) piv = r;
                if (Math.Abs(w[piv * 4 + c]) < 1e-300) throw new Autodesk.AutoCAD.Runtime.Exception(Runtime.ErrorStatus.InvalidInput);
                for (int k = 0; k < 4; k++) { var t = w[c * 4 + k]; w[c * 4 + k] = w[piv * 4 + k]; w[piv * 4 + k] = t; t = inv[c * 4 + k]; inv[c * 4 + k] = inv[piv * 4 + k]; inv[piv * 4 + k] = t; }
                var d = w[c * 4 + c];
                for (int k = 0; k < 4; k++) { w[c * 4 + k] /= d; inv[c * 4 + k] /= d; }
                for (int r = 0; r < 4; r++)
                {
                    if (r == c) continue;
                    var f = w[r * 4 + c];
                    for (int k = 0; k < 4; k++) { w[r * 4 + k] -= f * w[c * 4 + k]; inv[r * 4 + k] -= f * inv[c * 4 + k]; }
                }
            }
            return new Matrix3d(inv);
        }

        public static Matrix3d Displacement(Vector3d v) => new Matrix3d(new double[] { 1, 0, 0, v.X, 0, 1, 0, v.Y, 0, 0, 1, v.Z, 0, 0, 0, 1 });

        public static Matrix3d Scaling(double s, Point3d c) =>
            new Matrix3d(new double[] { s, 0, 0, c.X * (1 - s), 0, s, 0, c.Y * (1 - s), 0, 0, s, c.Z * (1 - s), 0, 0, 0, 1 });

        /// <summary>Rotation by angle (radians, counter-clockwise looking down the axis) about an axis through center.</summary>
        public static Matrix3d Rotation(double angle, Vector3d axis, Point3d center)
        {
            var u = axis.GetNormal();
            double c = Math.Cos(angle), s = Math.Sin(angle), t = 1 - c, x = u.X, y = u.Y, z = u.Z;
            var r = new Matrix3d(new double[] {
                t*x*x + c,   t*x*y - s*z, t*x*z + s*y, 0,
                t*x*y + s*z, t*y*y + c,   t*y*z - s*x, 0,
                t*x*z - s*y, t*y*z + s*x, t*z*z + c,   0,
                0, 0, 0, 1 });
            return Displacement(center.GetAsVector()) * r * Displacement(center.GetAsVector().Negate());
        }

        /// <summary>Reflection in a plane.</summary>
        public static Matrix3d Mirroring(Plane p)
        {
            var n = p.Normal.GetNormal();
            double a = n.X, b = n.Y, c = n.Z, d = -n.DotProduct(p.PointOnPlane.GetAsVector());
            return new Matrix3d(new double[] {
                1 - 2*a*a, -2*a*b, -2*a*c, -2*a*d,
                -2*a*b, 1 - 2*b*b, -2*b*c, -2*b*d,
                -2*a*c, -2*b*c, 1 - 2*c*c, -2*c*d,
                0, 0, 0, 1 });
        }
        /// <summary>Reflection in the plane through the line and perpendicular to the XY plane.</summary>
        public static Matrix3d Mirroring(Line3d line)
        {
            var n = line.Direction.CrossProduct(Vector3d.ZAxis);
            return Mirroring(new Plane(line.StartPoint, n));
        }
        public static Matrix3d Mirroring(Point3d p) => Scaling(-1, p);

        /// <summary>Maps the coordinate system (fromOrigin, fromX, fromY, fromZ) onto (toOrigin, toX, toY, toZ).</summary>
        public static Matrix3d AlignCoordinateSystem(Point3d fromOrigin, Vector3d fromX, Vector3d fromY, Vector3d fromZ,
                                                     Point3d toOrigin, Vector3d toX, Vector3d toY, Vector3d toZ)
        {
            var from = Basis(fromOrigin, fromX, fromY, fromZ);
            var to = Basis(toOrigin, toX, toY, toZ);
            return to * from.Inverse();
        }
        private static Matrix3d Basis(Point3d o, Vector3d x, Vector3d y, Vector3d z) =>
            new Matrix3d(new double[] { x.X, y.X, z.X, o.X, x.Y, y.Y, z.Y, o.Y, x.Z, y.Z, z.Z, o.Z, 0, 0, 0, 1 });

        public static Matrix3d PlaneToWorld(Vector3d normal)
        {
            var z = normal.GetNormal();
            if (z.IsEqualTo(Vector3d.ZAxis)) return Identity;
            var x = (Math.Abs(z.X) < 1.0 / 64 && Math.Abs(z.Y) < 1.0 / 64 ? Vector3d.YAxis.CrossProduct(z) : Vector3d.ZAxis.CrossProduct(z)).GetNormal();
            var y = z.CrossProduct(x).GetNormal();
            return Basis(Point3d.Origin, x, y, z);
        }
        public static Matrix3d PlaneToWorld(Plane p) => Displacement(p.PointOnPlane.GetAsVector()) * PlaneToWorld(p.Normal);
        public static Matrix3d WorldToPlane(Vector3d normal) => PlaneToWorld(normal).Inverse();
        public static Matrix3d WorldToPlane(Plane p) => PlaneToWorld(p).Inverse();
        public override string ToString() => string.Join(",", M);
    }
}
