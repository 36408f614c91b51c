// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.Circle.
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Circle : Curve
    {
        public Circle() { }
        public Circle(Point3d center, Vector3d normal, double radius) { F["Center"] = center; F["Normal"] = normal; F["Radius"] = radius; }
        public Point3d Center { get => Get("Center", Point3d.Origin); set => Set("Center", value); }
        public double Radius { get => Get("Radius", 0.0); set => Set("Radius", value); }
        public double Diameter { get => 2 * Radius; set => Radius = value / 2; }
        public double Circumference => 2 * Math.PI * Radius;
        public override double Area => Math.PI * Radius * Radius;
        public override bool Closed => true;
        /// <summary>
        /// Parameters here run from 0 to 2 over two half arcs; AutoCAD's run from 0 to 2π.
        /// </summary>
        internal override List<Segment> Segments()
        {
            var c = Center; var r = Radius;
            return new List<Segment> { new Segment { A = c + new Vector3d(r, 0, 0), B = c - new Vector3d(r, 0, 0), Bulge = 1 },
                                       new Segment { A = c - new Vector3d(r, 0, 0), B = c + new Vector3d(r, 0, 0), Bulge = 1 } };
        }
        internal override IEnumerable<Point3d> BoundingPoints() => new[] { Center - new Vector3d(Radius, Radius, 0), Center + new Vector3d(Radius, Radius, 0) };
        /// <summary>
        /// Ignores the normal, unlike AutoCAD.
        /// </summary>
        public override void TransformBy(Matrix3d m) { Radius *= m.GetScale(); Center = Center.TransformBy(m); }
    }
}
