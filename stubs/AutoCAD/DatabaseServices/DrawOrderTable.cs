// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.DrawOrderTable: the order in which a block's
// entities are drawn, which is the order the block lists them in.
using System.Linq;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class DrawOrderTable : DBObject
    {
        internal DrawOrderTable() { }
        private BlockTableRecord Block => (BlockTableRecord)OwnerId.Target;
        /// <summary>Draws these entities last (over the others), in the order given.</summary>
        public void MoveToTop(ObjectIdCollection objectIds)
        {
            var l = Block.EditList<ObjectId>("Entities");
            var ids = objectIds.Cast<ObjectId>().Where(l.Contains).ToList();
            foreach (var id in ids) { l.Remove(id); l.Add(id); }
        }
        public void MoveToBottom(ObjectIdCollection objectIds)
        {
            var l = Block.EditList<ObjectId>("Entities");
            var ids = objectIds.Cast<ObjectId>().Where(l.Contains).ToList();
            foreach (var id in ids) l.Remove(id);
            l.InsertRange(0, ids);
        }
    }
}
