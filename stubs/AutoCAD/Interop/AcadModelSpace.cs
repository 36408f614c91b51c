// Stand-in for AutoCAD's COM model space (Autodesk.AutoCAD.Interop.AcadModelSpace): its entities by index.
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Interop.Common;
namespace Autodesk.AutoCAD.Interop
{
    public partial class AcadModelSpace
    {
        private readonly ObjectId[] ids;
        /// <summary>
        /// Reads the current space, not always model space as AutoCAD does.
        /// </summary>
        internal AcadModelSpace(Document doc) =>
            ids = ((BlockTableRecord)doc.Database.CurrentSpaceId.Target).Cast<ObjectId>().Where(i => !i.IsErased).ToArray();
        public int Count => ids.Length;
        public AcadEntity Item(object Index) => new AcadEntity(ids[System.Convert.ToInt32(Index)]);
    }
}
