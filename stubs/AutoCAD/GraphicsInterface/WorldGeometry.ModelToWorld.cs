// Stand-in for AutoCAD's Autodesk.AutoCAD.GraphicsInterface.WorldGeometry: the transform from the drawn
// object's coordinates to the world; model space is drawn as it is.
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.GraphicsInterface
{
    public partial class WorldGeometry
    {
        public Matrix3d ModelToWorldTransform => Matrix3d.Identity;
    }
}
