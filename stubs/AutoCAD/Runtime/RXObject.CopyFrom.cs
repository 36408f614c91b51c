// Stand-in for AutoCAD's Autodesk.AutoCAD.Runtime.RXObject: copying another object's data.
namespace Autodesk.AutoCAD.Runtime
{
    public abstract partial class RXObject
    {
        public virtual void CopyFrom(RXObject other) { }
    }
}
