// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.BlockTableRecord: its draw order table.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class BlockTableRecord
    {
        /// <summary>The block's draw order table, made the first time it is asked for.</summary>
        public ObjectId DrawOrderTableId
        {
            get
            {
                var id = Get<ObjectId>("DrawOrderTable");
                if (id.IsNull && Db != null) { var t = new DrawOrderTable(); Db.AddObject(t, ObjectId); F["DrawOrderTable"] = id = t.ObjectId; }
                return id;
            }
        }
    }
}
