// Stand-in for AutoCAD's Autodesk.AutoCAD.ApplicationServices.DocumentLock (the host runs one command at a time: nothing to lock).
namespace Autodesk.AutoCAD.ApplicationServices
{
    public sealed partial class DocumentLock : Runtime.DisposableWrapper
    {
        internal DocumentLock() { }
    }
    public enum DocumentLockMode { NotLocked = 0, Write = 1, ProtectedAutoWrite = 2, AutoWrite = 4, Read = 8, ExclusiveWrite = 16, ProtectedAutoWriteInBackground = 32 }
}
