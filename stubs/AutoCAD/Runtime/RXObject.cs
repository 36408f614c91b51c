// Stand-in for AutoCAD's Autodesk.AutoCAD.Runtime.RXObject.
namespace Autodesk.AutoCAD.Runtime
{
    public abstract partial class RXObject : DisposableWrapper
    {
        public RXClass GetRXClass() => RXClass.GetClass(GetType());
    }
}
