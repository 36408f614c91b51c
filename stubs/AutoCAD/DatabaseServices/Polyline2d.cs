// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.Polyline2d (the old-style 2D polyline). The parts only
// test for it; the stand-in's drawings hold the lightweight Polyline instead.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Polyline2d : Curve { }
}
