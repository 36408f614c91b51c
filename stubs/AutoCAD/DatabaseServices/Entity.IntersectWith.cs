// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.Entity: the points where two curves cross.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public abstract partial class Entity
    {
        /// <summary>Adds the points where this curve and the other cross (on both, whatever the option); arcs are
        /// followed as 64 chords each.</summary>
        public void IntersectWith(Entity entityPointer, Intersect intersectType, Point3dCollection points, IntPtr thisGraphicSystemMarker, IntPtr otherGraphicSystemMarker)
        {
            if (!(this is Curve a) || !(entityPointer is Curve b)) return;
            foreach (var p in Chords(a)) foreach (var q in Chords(b))
                {
                    double dx1 = p.Item2.X - p.Item1.X, dy1 = p.Item2.Y - p.Item1.Y, dx2 = q.Item2.X - q.Item1.X, dy2 = q.Item2.Y - q.Item1.Y;
                    var den = dx1 * dy2 - dy1 * dx2;
                    if (Math.Abs(den) < 1e-12) continue;
                    double ex = q.Item1.X - p.Item1.X, ey = q.Item1.Y - p.Item1.Y;
                    double t = (ex * dy2 - ey * dx2) / den, u = (ex * dy1 - ey * dx1) / den;
                    if (t < -1e-9 || t > 1 + 1e-9 || u < -1e-9 || u > 1 + 1e-9) continue;
                    var pt = new Point3d(p.Item1.X + t * dx1, p.Item1.Y + t * dy1, p.Item1.Z);
                    if (!points.Any(x => x.DistanceTo(pt) < 1e-6)) points.Add(pt);
                }
        }
        private static IEnumerable<Tuple<Point3d, Point3d>> Chords(Curve c) =>
            c.Segments().SelectMany(s => s.Bulge == 0 ? new[] { Tuple.Create(s.A, s.B) }
                : Enumerable.Range(0, 64).Select(i => Tuple.Create(s.At(i / 64.0), s.At((i + 1) / 64.0))));
    }
    public enum Intersect { OnBothOperands = 0, ExtendThis = 1, ExtendArgument = 2, ExtendBoth = 3 }
}
