// Part of the stand-in for AutoCAD's Autodesk.AutoCAD.Geometry.Vector2d: a vector divided by a number.
namespace Autodesk.AutoCAD.Geometry
{
    public partial struct Vector2d
    {
        public static Vector2d operator /(Vector2d a, double f) => new Vector2d(a.X / f, a.Y / f);
    }
}
