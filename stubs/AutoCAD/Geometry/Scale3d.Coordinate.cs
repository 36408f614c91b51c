// Stand-in for AutoCAD's Autodesk.AutoCAD.Geometry.Scale3d: a factor by its index (0 X, 1 Y, 2 Z).
namespace Autodesk.AutoCAD.Geometry
{
    public partial struct Scale3d
    {
        public double Coordinate(int index) => index == 0 ? X : index == 1 ? Y : Z;
    }
}
