// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.Curve: parameters, distances and closest points
// over the curve's segments (straight lines and circular arcs).
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public abstract partial class Curve : Entity
    {
        /// <summary>A piece of the curve: a line (bulge 0) or an arc given by its bulge (tan of a quarter of its angle).</summary>
        internal partial struct Segment
        {
            public Point3d A, B; public double Bulge;
            public double Angle => 4 * Math.Atan(Bulge);
            public double Length
            {
                get
                {
                    var c = A.DistanceTo(B);
                    if (Bulge == 0) return c;
                    var th = Math.Abs(Angle); return th * c / (2 * Math.Sin(th / 2));
                }
            }
            public Point3d Center
            {
                get
                {
                    var mid = new Point3d((A.X + B.X) / 2, (A.Y + B.Y) / 2, (A.Z + B.Z) / 2);
                    var chord = B - A; var n = new Vector3d(-chord.Y, chord.X, 0).GetNormal();
                    var h = chord.Length / 2 / Math.Tan(Angle / 2);
                    return mid + n * h;
                }
            }
            public Point3d At(double f)
            {
                if (Bulge == 0) return A + (B - A) * f;
                var c = Center;
                return A.RotateBy(Angle * f, Vector3d.ZAxis, c);
            }
        }
        internal virtual List<Segment> Segments() => new List<Segment>();

        public virtual Point3d StartPoint { get => GetPointAtParameter(StartParam); set { } }
        public virtual Point3d EndPoint { get => GetPointAtParameter(EndParam); set { } }
        public virtual double StartParam => 0;
        public virtual double EndParam => Segments().Count;
        public virtual bool Closed { get => false; set { } }
        /// <summary>
        /// Always false, even for a circle, which AutoCAD calls periodic.
        /// </summary>
        public bool IsPeriodic => false;
        public virtual double Area => 0;
        internal override IEnumerable<Point3d> BoundingPoints() =>
            Segments().SelectMany(s => s.Bulge == 0 ? new[] { s.A, s.B } : Enumerable.Range(0, 17).Select(i => s.At(i / 16.0)));

        public virtual Point3d GetPointAtParameter(double value)
        {
            var segs = Segments();
            if (segs.Count == 0) throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput);
            int i = (int)Math.Floor(value); if (i >= segs.Count) i = segs.Count - 1; if (i < 0) i = 0;
            return segs[i].At(value - i);
        }
        public virtual double GetDistanceAtParameter(double value)
        {
            var segs = Segments(); double d = 0;
            for (int i = 0; i < segs.Count; i++)
            {
                if (value >= i + 1) d += segs[i].Length;
                else { d += segs[i].Length * Math.Max(0, value - i); break; }
            }
            return d;
        }
        public virtual double GetParameterAtDistance(double dist)
        {
            var segs = Segments(); double d = 0;
            for (int i = 0; i < segs.Count; i++)
            {
                var l = segs[i].Length;
                if (d + l >= dist) return i + (l == 0 ? 0 : (dist - d) / l);
                d += l;
            }
            throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput);
        }
        public Point3d GetPointAtDist(double dist) => GetPointAtParameter(GetParameterAtDistance(dist));
        public virtual double GetParameterAtPoint(Point3d p)
        {
            var segs = Segments();
            for (int i = 0; i < segs.Count; i++)
            {
                var s = segs[i];
                var f = ClosestFraction(s, p);
                if (s.At(f).DistanceTo(p) < 1e-6) return i + f;
            }
            throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "The point is not on the curve");
        }
        public double GetDistAtPoint(Point3d p) => GetDistanceAtParameter(GetParameterAtPoint(p));
        private static double ClosestFraction(Segment s, Point3d p)
        {
            if (s.Bulge == 0)
            {
                var d = s.B - s.A; var l = d.DotProduct(d);
                return l == 0 ? 0 : Math.Max(0, Math.Min(1, (p - s.A).DotProduct(d) / l));
            }
            double best = 0, bd = double.MaxValue;
            for (int k = 0; k <= 256; k++) { var f = k / 256.0; var dd = s.At(f).DistanceTo(p); if (dd < bd) { bd = dd; best = f; } }
            return best;
        }
        /// <summary>
        /// The extend flag is ignored, so only the curve as drawn is searched; AutoCAD extends the
        /// curve when the flag is true.
        /// </summary>
        public Point3d GetClosestPointTo(Point3d givenPoint, bool extend)
        {
            var segs = Segments(); Point3d best = StartPoint; double bd = double.MaxValue;
            foreach (var s in segs)
            {
                var q = s.At(ClosestFraction(s, givenPoint));
                if (q.DistanceTo(givenPoint) < bd) { bd = q.DistanceTo(givenPoint); best = q; }
            }
            return best;
        }
        /// <summary>
        /// The direction is ignored; AutoCAD first projects the point along it.
        /// </summary>
        public Point3d GetClosestPointTo(Point3d givenPoint, Vector3d direction, bool extend) => GetClosestPointTo(givenPoint, extend);
        public Vector3d GetFirstDerivative(double value)
        {
            var segs = Segments(); int i = Math.Min(Math.Max(0, (int)Math.Floor(value)), segs.Count - 1);
            var s = segs[i];
            if (s.Bulge == 0) return s.B - s.A;
            var r = s.At(value - i) - s.Center;
            return new Vector3d(-r.Y, r.X, 0) * Math.Sign(s.Bulge);
        }
        public Vector3d GetFirstDerivative(Point3d p) => GetFirstDerivative(GetParameterAtPoint(p));
        public virtual Vector3d Normal { get => Get("Normal", Vector3d.ZAxis); set => Set("Normal", value); }
    }
}
