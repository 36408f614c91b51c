// Stand-in for AutoCAD's Autodesk.AutoCAD.GraphicsInterface.Viewport: the host has no screen, so its
// one viewport shows one drawing unit as one pixel.
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.GraphicsInterface
{
    public partial class Viewport
    {
        public Point2d GetNumPixelsInUnitSquare(Point3d point) => new Point2d(1, 1);
    }
}
