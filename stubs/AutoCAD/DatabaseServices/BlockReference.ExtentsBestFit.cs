// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.BlockReference: its best-fit extents.
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class BlockReference
    {
        /// <summary>The extents of what the reference shows (the stand-in's extents are already tight).</summary>
        public Extents3d GeometryExtentsBestFit() => GeometricExtents;
        public Extents3d GeometryExtentsBestFit(Matrix3d parentXform) { var e = GeometricExtents; e.TransformBy(parentXform); return e; }
    }
}
