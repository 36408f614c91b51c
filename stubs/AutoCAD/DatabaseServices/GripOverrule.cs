// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.GripOverrule and its grip types: overrides an
// entity's grips. The host shows no grips, so the base members change nothing.
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public abstract partial class GripOverrule : Runtime.Overrule
    {
        public virtual void GetGripPoints(Entity entity, Point3dCollection gripPoints, IntegerCollection snapModes, IntegerCollection geometryIds) { }
        public virtual void GetGripPoints(Entity entity, GripDataCollection grips, double curViewUnitSize, int gripSize, Vector3d curViewDir, GetGripPointsFlags bitFlags) { }
        public virtual void GetStretchPoints(Entity entity, Point3dCollection stretchPoints) { }
        public virtual void MoveGripPointsAt(Entity entity, IntegerCollection indices, Vector3d offset) { }
        public virtual void MoveGripPointsAt(Entity entity, GripDataCollection grips, Vector3d offset, MoveGripPointsFlags bitFlags) { }
        public virtual void MoveStretchPointsAt(Entity entity, IntegerCollection indices, Vector3d offset) { }
        public virtual void OnGripStatusChanged(Entity entity, GripStatus status) { }
    }
    public partial class GripData { public Point3d GripPoint { get; set; } }
    public partial class GripDataCollection : System.Collections.ObjectModel.Collection<GripData> { }
    public enum GripStatus { GripsDone = 0, GripsToBeDeleted = 1, DimDataToBeDeleted = 2 }
    public enum GetGripPointsFlags { GripPointsOnly = 1, CyclableGripsOnly = 2, DynamicDimMode = 4 }
    public enum MoveGripPointsFlags { Osnapped = 1, Polar = 2, Otrack = 4, ZDir = 8, Keyboard = 16, DragModeOff = 32 }
}
