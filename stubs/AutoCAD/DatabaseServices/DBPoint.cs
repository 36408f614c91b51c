// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.DBPoint.
using System.Collections.Generic;
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class DBPoint : Entity
    {
        public DBPoint() { }
        public DBPoint(Point3d position) { F["Position"] = position; }
        public Point3d Position { get => Get("Position", Point3d.Origin); set => Set("Position", value); }
        internal override IEnumerable<Point3d> BoundingPoints() => new[] { Position };
        public override void TransformBy(Matrix3d m) => Position = Position.TransformBy(m);
    }
}
