// Stand-in for AutoCAD's COM entity (Autodesk.AutoCAD.Interop.Common.AcadEntity): an entity of the drawing.
using Autodesk.AutoCAD.DatabaseServices;
namespace Autodesk.AutoCAD.Interop.Common
{
    public partial class AcadEntity
    {
        internal AcadEntity(ObjectId id) { ObjectId = id; }
        internal ObjectId ObjectId { get; }
        public string Handle => ObjectId.Handle.ToString();
    }
}
