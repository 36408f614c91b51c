// Stand-in for AutoCAD's Autodesk.AutoCAD.Runtime.DisposableWrapper: the Dispose(disposing) that derived
// wrappers override.
namespace Autodesk.AutoCAD.Runtime
{
    public abstract partial class DisposableWrapper
    {
        protected virtual void Dispose(bool disposing) { }
    }
}
