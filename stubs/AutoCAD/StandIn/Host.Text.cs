// Part of the AutoCAD stand-in's host: AutoCAD's own TEXT command, which places a single-line text on the
// current layer in the current text style: its start point, its height (asked when the style has none; the
// answer becomes TEXTSIZE), its rotation and the text.
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using System.Globalization;
namespace Autodesk.AutoCAD.StandIn
{
    public static partial class Host
    {
        /// <summary>
        /// Places one DBText from a start point, a height asked only when the style sets none, and
        /// a rotation remembered here as the next default.
        /// </summary>
        private static double textRotation;

        private static void Text(Document doc)
        {
            var db = doc.Database;
            var style = db.Textstyle.IsNull ? null : db.Textstyle.Target as TextStyleTableRecord;
            var height = style != null && style.TextSize > 0 ? style.TextSize : db.Textsize;
            doc.RaiseWillStart("TEXT");
            HostIO.Write("\nCurrent text style:  \"" + (style?.Name ?? "Standard") + "\"  Text height:  " + height.ToString("0.0000", CultureInfo.InvariantCulture) + "  Justify:  Left");
            var start = doc.Editor.GetPoint(new PromptPointOptions("\nSpecify start point of text: "));
            if (start.Status != PromptStatus.OK) { doc.RaiseCancelled("TEXT"); return; }
            if (style == null || style.TextSize == 0)
            {
                var h = doc.Editor.GetDistance(new PromptDistanceOptions("\nSpecify height") { DefaultValue = height, UseDefaultValue = true, BasePoint = start.Value, UseBasePoint = true, AllowZero = false, AllowNegative = false });
                if (h.Status != PromptStatus.OK) { doc.RaiseCancelled("TEXT"); return; }
                db.Textsize = height = h.Value;
            }
            var angle = doc.Editor.GetAngle(new PromptAngleOptions("\nSpecify rotation angle of text") { DefaultValue = textRotation, UseDefaultValue = true });
            if (angle.Status != PromptStatus.OK) { doc.RaiseCancelled("TEXT"); return; }
            textRotation = angle.Value;
            // Only one line is read, whereas AutoCAD's TEXT keeps asking for further lines until
            // an empty one.
            var text = doc.Editor.GetString(new PromptStringOptions("\nEnter text:") { AllowSpaces = true });
            if (text.Status != PromptStatus.OK) { doc.RaiseCancelled("TEXT"); return; }
            if (text.StringResult != "")
                using (var tr = doc.TransactionManager.StartTransaction())
                {
                    var space = (BlockTableRecord)tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite);
                    var t = new DBText { Position = start.Value, Height = height, Rotation = angle.Value, TextString = text.StringResult };
                    if (style != null) t.TextStyleId = style.ObjectId;
                    t.SetDatabaseDefaults(db);
                    space.AppendEntity(t);
                    tr.AddNewlyCreatedDBObject(t, true);
                    tr.Commit();
                }
            doc.RaiseEnded("TEXT");
        }
    }
}
