// Stand-in for AutoCAD's Autodesk.AutoCAD.Geometry.Tolerance.
namespace Autodesk.AutoCAD.Geometry
{
    public partial struct Tolerance
    {
        public Tolerance(double equalVector, double equalPoint) { EqualVector = equalVector; EqualPoint = equalPoint; }
        public double EqualVector { get; }
        public double EqualPoint { get; }
        /// <summary>
        /// Both tolerances are fixed at 1e-10 here, while AutoCAD's global tolerance starts with
        /// 1e-12 for vectors.
        /// </summary>
        public static Tolerance Global => new Tolerance(1e-10, 1e-10);
    }
}
