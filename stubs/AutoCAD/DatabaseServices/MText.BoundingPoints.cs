// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.MText: the corners of its text box.
using System.Linq;
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class MText
    {
        /// <summary>The corners of the text box: top left, top right, bottom left, bottom right.</summary>
        public Point3dCollection GetBoundingPoints()
        {
            var p = BoundingPoints().ToArray(); // bottom left, top right, bottom right, top left
            return new Point3dCollection(new[] { p[3], p[1], p[0], p[2] });
        }
    }
}
