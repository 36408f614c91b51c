// Stand-in for AutoCAD's Autodesk.AutoCAD.GraphicsInterface.Drawable: the base of what can be drawn.
namespace Autodesk.AutoCAD.GraphicsInterface
{
    public abstract partial class Drawable : Runtime.RXObject
    {
        public virtual bool IsPersistent => false;
        public virtual Autodesk.AutoCAD.DatabaseServices.ObjectId Id => Autodesk.AutoCAD.DatabaseServices.ObjectId.Null;
    }
}
