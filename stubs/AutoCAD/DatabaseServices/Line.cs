// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.Line.
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Line : Curve
    {
        public Line() { }
        public Line(Point3d pointer1, Point3d pointer2) { F["StartPoint"] = pointer1; F["EndPoint"] = pointer2; }
        public override Point3d StartPoint { get => Get("StartPoint", Point3d.Origin); set => Set("StartPoint", value); }
        public override Point3d EndPoint { get => Get("EndPoint", Point3d.Origin); set => Set("EndPoint", value); }
        public Vector3d Delta => EndPoint - StartPoint;
        public double Length => Delta.Length;
        public double Angle { get { var a = Math.Atan2(Delta.Y, Delta.X); return a < 0 ? a + 2 * Math.PI : a; } }
        public double Thickness { get => Get("Thickness", 0.0); set => Set("Thickness", value); }
        internal override List<Segment> Segments() => new List<Segment> { new Segment { A = StartPoint, B = EndPoint } };
        public override void TransformBy(Matrix3d m) { StartPoint = StartPoint.TransformBy(m); EndPoint = EndPoint.TransformBy(m); }
    }
}
