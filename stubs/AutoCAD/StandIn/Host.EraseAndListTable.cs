// Part of the AutoCAD stand-in's host: AutoCAD's own ERASE command, which erases the selected entities, and
// the rows of a table as LIST shows them (cell texts, a red cell marked with *).
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using System.Linq;
namespace Autodesk.AutoCAD.StandIn
{
    public static partial class Host
    {
        private static void Erase(Document doc)
        {
            doc.RaiseWillStart("ERASE");
            var res = doc.Editor.GetSelection();
            if (res.Status != PromptStatus.OK) { doc.RaiseCancelled("ERASE"); return; }
            using (var tr = doc.TransactionManager.StartTransaction())
            {
                foreach (var id in res.Value.GetObjectIds()) tr.GetObject(id, OpenMode.ForWrite).Erase();
                tr.Commit();
            }
            HostIO.WriteLine(res.Value.Count + " erased");
            doc.RaiseEnded("ERASE");
        }

        private static void ListTable(Table t)
        {
            var red = Colors.Color.FromColor(System.Drawing.Color.Red);
            for (int r = 0; r < t.Rows.Count; r++)
                HostIO.WriteLine("    row " + r + ": " + string.Join(" | ", Enumerable.Range(0, t.Columns.Count)
                    .Select(c => t.Cells[r, c].TextString + (t.Cells[r, c].ContentColor == red ? "*" : ""))));
        }
    }
}
