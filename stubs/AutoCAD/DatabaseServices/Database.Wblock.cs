// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.Database: objects written into another drawing.
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class Database
    {
        /// <summary>Copies the entities into the model space of outputDatabase, moved so that basePoint becomes its origin.</summary>
        public void Wblock(Database outputDatabase, ObjectIdCollection outObjIds, Point3d basePoint, DuplicateRecordCloning drc)
        {
            var map = new IdMapping { OriginalDatabase = this, DestinationDatabase = outputDatabase, DuplicateRecordCloning = drc };
            var move = Matrix3d.Displacement(basePoint.GetVectorTo(Point3d.Origin));
            foreach (ObjectId id in outObjIds)
                (CloneObject(id.Target, outputDatabase, outputDatabase.CurrentSpaceId, map, drc).Target as Entity)?.TransformBy(move);
        }
    }
}
