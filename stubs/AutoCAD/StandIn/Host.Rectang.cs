// Part of the AutoCAD stand-in's host: AutoCAD's own RECTANG command, which draws a closed rectangle (a
// polyline of four vertices) from two corners on the current layer and linetype.
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using App = Autodesk.AutoCAD.ApplicationServices.Core.Application;
namespace Autodesk.AutoCAD.StandIn
{
    public static partial class Host
    {
        /// <summary>
        /// Draws a closed four-vertex polyline from two corners; unlike AutoCAD's RECTANG, the
        /// corner prompts offer no options such as Chamfer, Fillet, Width, Area or Dimensions.
        /// </summary>
        private static void Rectang(Document doc)
        {
            doc.RaiseWillStart("RECTANG");
            var first = doc.Editor.GetPoint(new PromptPointOptions("\nSpecify first corner point: "));
            if (first.Status != PromptStatus.OK) { doc.RaiseCancelled("RECTANG"); return; }
            var other = doc.Editor.GetCorner(new PromptCornerOptions("\nSpecify other corner point: ", first.Value));
            if (other.Status != PromptStatus.OK) { doc.RaiseCancelled("RECTANG"); return; }
            Point3d a = first.Value, b = other.Value;
            using (var tr = doc.TransactionManager.StartTransaction())
            {
                var space = (BlockTableRecord)tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite);
                var rectangle = new Polyline();
                var corners = new[] { new Point2d(a.X, a.Y), new Point2d(b.X, a.Y), new Point2d(b.X, b.Y), new Point2d(a.X, b.Y) };
                for (int i = 0; i < corners.Length; i++) rectangle.AddVertexAt(i, corners[i], 0, 0, 0);
                rectangle.Closed = true;
                rectangle.Elevation = a.Z;
                rectangle.SetDatabaseDefaults(doc.Database);
                rectangle.Linetype = (string)App.GetSystemVariable("CELTYPE");
                space.AppendEntity(rectangle);
                tr.AddNewlyCreatedDBObject(rectangle, true);
                tr.Commit();
            }
            doc.RaiseEnded("RECTANG");
        }
    }
}
