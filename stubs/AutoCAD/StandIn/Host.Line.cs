// Part of the AutoCAD stand-in's host: AutoCAD's own LINE command, which draws lines from point to point on
// the current layer and linetype until the points end (an empty answer or a cancel).
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using App = Autodesk.AutoCAD.ApplicationServices.Core.Application;
namespace Autodesk.AutoCAD.StandIn
{
    public static partial class Host
    {
        private static void Line(Document doc)
        {
            doc.RaiseWillStart("LINE");
            var first = doc.Editor.GetPoint(new PromptPointOptions("\nSpecify first point: "));
            if (first.Status != PromptStatus.OK) { doc.RaiseCancelled("LINE"); return; }
            var from = first.Value;
            while (true)
            {
                var next = doc.Editor.GetPoint(new PromptPointOptions("\nSpecify next point: ") { AllowNone = true, UseBasePoint = true, BasePoint = from });
                if (next.Status != PromptStatus.OK) break;
                using (var tr = doc.TransactionManager.StartTransaction())
                {
                    var space = (BlockTableRecord)tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite);
                    var line = new Line(from, next.Value);
                    line.SetDatabaseDefaults(doc.Database);
                    line.Linetype = (string)App.GetSystemVariable("CELTYPE");
                    space.AppendEntity(line);
                    tr.AddNewlyCreatedDBObject(line, true);
                    tr.Commit();
                }
                from = next.Value;
            }
            doc.RaiseEnded("LINE");
        }
    }
}
