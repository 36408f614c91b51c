// Part of the AutoCAD stand-in's host: AutoCAD's own EATTEDIT command, which edits the attributes of a block
// reference: the implied selection's block reference (else one picked), then each attribute asked by its tag,
// its value the default (an empty answer keeps it).
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
namespace Autodesk.AutoCAD.StandIn
{
    public static partial class Host
    {
        private static void Eattedit(Document doc)
        {
            doc.RaiseWillStart("EATTEDIT");
            var implied = doc.Editor.SelectImplied();
            var id = implied.Status == PromptStatus.OK ? implied.Value.GetObjectIds().FirstOrDefault(i => i.Target is BlockReference) : ObjectId.Null;
            doc.Editor.SetImpliedSelection(new ObjectId[0]);
            if (id.IsNull)
            {
                var o = new PromptEntityOptions("\nSelect a block:");
                o.SetRejectMessage("\nSelected object is not a block.");
                o.AddAllowedClass(typeof(BlockReference), false);
                var picked = doc.Editor.GetEntity(o);
                if (picked.Status != PromptStatus.OK) { doc.RaiseCancelled("EATTEDIT"); return; }
                id = picked.ObjectId;
            }
            using (var tr = doc.TransactionManager.StartTransaction())
            {
                var br = (BlockReference)tr.GetObject(id, OpenMode.ForRead);
                if (br.AttributeCollection.Count == 0) HostIO.WriteLine("Selected block has no attributes.");
                foreach (ObjectId aid in br.AttributeCollection)
                {
                    var a = (AttributeReference)tr.GetObject(aid, OpenMode.ForRead);
                    var value = doc.Editor.GetString(new PromptStringOptions("\n" + a.Tag) { AllowSpaces = true, DefaultValue = a.TextString, UseDefaultValue = true });
                    if (value.Status != PromptStatus.OK) { tr.Abort(); doc.RaiseCancelled("EATTEDIT"); return; }
                    if (value.StringResult != a.TextString) { a.UpgradeOpen(); a.TextString = value.StringResult; }
                }
                tr.Commit();
            }
            doc.RaiseEnded("EATTEDIT");
        }
    }
}
