// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.Polyline (lightweight polyline in the XY plane).
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Polyline : Curve
    {
        public Polyline() { }
        public Polyline(int vertices) { }
        private List<PolylineVertex> V => Get<List<PolylineVertex>>("Vertices") ?? new List<PolylineVertex>();
        private void Edit(Action<List<PolylineVertex>> a) => a(EditList<PolylineVertex>("Vertices"));
        public int NumberOfVertices => V.Count;
        public void AddVertexAt(int index, Point2d pt, double bulge, double startWidth, double endWidth) =>
            Edit(l => l.Insert(Math.Min(index, l.Count), new PolylineVertex(pt, bulge, startWidth, endWidth)));
        /// <summary>A vertex index past the ends is AutoCAD's eInvalidIndex.</summary>
        private int Checked(int index) => index >= 0 && index < V.Count ? index : throw new Runtime.Exception(Runtime.ErrorStatus.InvalidIndex);
        public void RemoveVertexAt(int index) => Edit(l => l.RemoveAt(Checked(index)));
        public Point2d GetPoint2dAt(int index) => V[Checked(index)].Point;
        public Point3d GetPoint3dAt(int index) { var p = V[Checked(index)].Point; return new Point3d(p.X, p.Y, Elevation); }
        public void SetPointAt(int index, Point2d pt) => Edit(l => { var v = l[Checked(index)]; v.Point = pt; l[index] = v; });
        public double GetBulgeAt(int index) => V[Checked(index)].Bulge;
        public void SetBulgeAt(int index, double bulge) => Edit(l => { var v = l[Checked(index)]; v.Bulge = bulge; l[index] = v; });
        public double GetStartWidthAt(int index) => V[Checked(index)].StartWidth;
        public double GetEndWidthAt(int index) => V[Checked(index)].EndWidth;
        public void SetStartWidthAt(int index, double w) => Edit(l => { var v = l[Checked(index)]; v.StartWidth = w; l[index] = v; });
        public void SetEndWidthAt(int index, double w) => Edit(l => { var v = l[Checked(index)]; v.EndWidth = w; l[index] = v; });
        public override bool Closed { get => Get<bool>("Closed"); set => Set("Closed", value); }
        public double Elevation { get => Get("Elevation", 0.0); set => Set("Elevation", value); }
        public double ConstantWidth
        {
            get => V.Count == 0 ? 0 : V[0].StartWidth;
            set => Edit(l => { for (int i = 0; i < l.Count; i++) { var v = l[i]; v.StartWidth = v.EndWidth = value; l[i] = v; } });
        }
        public double Thickness { get => Get("Thickness", 0.0); set => Set("Thickness", value); }
        public bool Plinegen { get => Get<bool>("Plinegen"); set => Set("Plinegen", value); }
        public double Length => Segments().Sum(s => s.Length);
        public bool IsOnlyLines => V.All(v => v.Bulge == 0);
        public override double Area
        {
            get
            {
                var v = V; double a = 0;
                // Shoelace sum over the vertex points alone, with bulges ignored, so arc segments
                // count as their chords, unlike AutoCAD, whose area includes the arcs.
                for (int i = 0; i < v.Count; i++) { var p = v[i].Point; var q = v[(i + 1) % v.Count].Point; a += p.X * q.Y - q.X * p.Y; }
                return Math.Abs(a) / 2;
            }
        }
        internal override List<Segment> Segments()
        {
            var v = V; var r = new List<Segment>();
            int n = Closed ? v.Count : v.Count - 1;
            for (int i = 0; i < n; i++)
                r.Add(new Segment { A = GetPoint3dAt(i), B = GetPoint3dAt((i + 1) % v.Count), Bulge = v[i].Bulge });
            return r;
        }
        public override Point3d StartPoint { get => V.Count == 0 ? Point3d.Origin : GetPoint3dAt(0); set { if (V.Count > 0) SetPointAt(0, new Point2d(value.X, value.Y)); } }
        public override Point3d EndPoint { get => V.Count == 0 ? Point3d.Origin : Closed ? GetPoint3dAt(0) : GetPoint3dAt(V.Count - 1); set { if (V.Count > 0) SetPointAt(V.Count - 1, new Point2d(value.X, value.Y)); } }
        internal override IEnumerable<Point3d> BoundingPoints() => V.Count == 1 ? new[] { GetPoint3dAt(0) } : base.BoundingPoints();
        public override void TransformBy(Matrix3d m)
        {
            bool mirror = m.Apply(Vector3d.XAxis).CrossProduct(m.Apply(Vector3d.YAxis)).Z < 0;
            var z = Elevation;
            Edit(l =>
            {
                for (int i = 0; i < l.Count; i++)
                {
                    var v = l[i]; var p = new Point3d(v.Point.X, v.Point.Y, z).TransformBy(m);
                    v.Point = new Point2d(p.X, p.Y); if (mirror) v.Bulge = -v.Bulge; l[i] = v;
                }
            });
            Elevation = new Point3d(0, 0, z).TransformBy(m).Z;
        }
    }
}
