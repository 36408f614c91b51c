// Stand-in for AutoCAD's Autodesk.AutoCAD.Runtime.DisposableWrapper: two wrappers are equal when they wrap
// the same object (the dialogs compare the active document with theirs).
namespace Autodesk.AutoCAD.Runtime
{
    public abstract partial class DisposableWrapper
    {
        public static bool operator ==(DisposableWrapper a, DisposableWrapper b) => ReferenceEquals(a, b);
        public static bool operator !=(DisposableWrapper a, DisposableWrapper b) => !ReferenceEquals(a, b);
    }
}
