// Stand-in for AutoCAD's Autodesk.AutoCAD.Runtime.DisposableWrapper: the base of managed wrappers.
using System;
namespace Autodesk.AutoCAD.Runtime
{
    public abstract partial class DisposableWrapper : IDisposable
    {
        public bool IsDisposed { get; private set; }
        /// <summary>
        /// Always zero here, not AutoCAD's native pointer.
        /// </summary>
        public IntPtr UnmanagedObject => IntPtr.Zero;
        public bool AutoDelete { get; set; } = true;
        public void Dispose() { if (IsDisposed) return; IsDisposed = true; DeleteUnmanagedObject(); }
        protected virtual void DeleteUnmanagedObject() { }
    }
}
