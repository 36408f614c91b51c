// Stand-in for AutoCAD's Autodesk.AutoCAD.EditorInput.Editor: the active tiled viewport of model space, a record
// that the drawing keeps (the host shows no viewport).
using Autodesk.AutoCAD.DatabaseServices;
namespace Autodesk.AutoCAD.EditorInput
{
    public sealed partial class Editor
    {
        public ObjectId ActiveViewportId
        {
            get
            {
                if (Db.Header.TryGetValue("ActiveViewport", out var id)) return (ObjectId)id;
                var vp = new ViewportTableRecord { Name = "*Active" };
                return (ObjectId)(Db.Header["ActiveViewport"] = Db.AddDBObject(vp));
            }
        }
    }
}
