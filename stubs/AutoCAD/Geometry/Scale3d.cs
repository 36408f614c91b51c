// Stand-in for AutoCAD's Autodesk.AutoCAD.Geometry.Scale3d.
namespace Autodesk.AutoCAD.Geometry
{
    public partial struct Scale3d
    {
        public Scale3d(double s) : this(s, s, s) { }
        public Scale3d(double x, double y, double z) { X = x; Y = y; Z = z; }
        public double X { get; }
        public double Y { get; }
        public double Z { get; }
        public double this[int i] => i == 0 ? X : i == 1 ? Y : Z;
        public bool IsEqualTo(Scale3d s) => System.Math.Abs(X - s.X) < 1e-10 && System.Math.Abs(Y - s.Y) < 1e-10 && System.Math.Abs(Z - s.Z) < 1e-10;
        public override string ToString() => new Point3d(X, Y, Z).ToString();
    }
}
