// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.Arc (counter-clockwise from StartAngle to EndAngle).
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Arc : Curve
    {
        public Arc() { }
        public Arc(Point3d center, double radius, double startAngle, double endAngle) { F["Center"] = center; F["Radius"] = radius; F["StartAngle"] = startAngle; F["EndAngle"] = endAngle; }
        public Arc(Point3d center, Vector3d normal, double radius, double startAngle, double endAngle) : this(center, radius, startAngle, endAngle) { F["Normal"] = normal; }
        public Point3d Center { get => Get("Center", Point3d.Origin); set => Set("Center", value); }
        public double Radius { get => Get("Radius", 0.0); set => Set("Radius", value); }
        public double StartAngle { get => Get("StartAngle", 0.0); set => Set("StartAngle", value); }
        public double EndAngle { get => Get("EndAngle", 0.0); set => Set("EndAngle", value); }
        public double TotalAngle { get { var a = EndAngle - StartAngle; while (a <= 0) a += 2 * Math.PI; return a; } }
        public double Length => Radius * TotalAngle;
        /// <summary>
        /// Points lie in the XY plane through Center whatever Normal is set to, whereas AutoCAD's
        /// Arc lies in the plane of its Normal.
        /// </summary>
        private Point3d At(double angle) => Center + new Vector3d(Radius * Math.Cos(angle), Radius * Math.Sin(angle), 0);
        internal override List<Segment> Segments() => new List<Segment> { new Segment { A = At(StartAngle), B = At(StartAngle + TotalAngle), Bulge = Math.Tan(TotalAngle / 4) } };
        public override void TransformBy(Matrix3d m)
        {
            var s = At(StartAngle).TransformBy(m); var e = At(StartAngle + TotalAngle).TransformBy(m);
            bool mirror = m.Apply(Vector3d.XAxis).CrossProduct(m.Apply(Vector3d.YAxis)).Z < 0;
            Center = Center.TransformBy(m); Radius *= m.GetScale();
            double a1 = Math.Atan2(s.Y - Center.Y, s.X - Center.X), a2 = Math.Atan2(e.Y - Center.Y, e.X - Center.X);
            if (mirror) { var t = a1; a1 = a2; a2 = t; }
            StartAngle = a1 < 0 ? a1 + 2 * Math.PI : a1; EndAngle = a2 < 0 ? a2 + 2 * Math.PI : a2;
        }
    }
}
