// Part of the AutoCAD stand-in: one vertex of a lightweight polyline.
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.DatabaseServices
{
    internal partial struct PolylineVertex
    {
        public PolylineVertex(Point2d p, double bulge, double sw, double ew) { Point = p; Bulge = bulge; StartWidth = sw; EndWidth = ew; }
        public Point2d Point; public double Bulge, StartWidth, EndWidth;
    }
}
