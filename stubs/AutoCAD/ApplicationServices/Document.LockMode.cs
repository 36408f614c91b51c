// Stand-in for AutoCAD's Autodesk.AutoCAD.ApplicationServices.Document: a lock in a given mode.
namespace Autodesk.AutoCAD.ApplicationServices
{
    public sealed partial class Document
    {
        public DocumentLock LockDocument(DocumentLockMode lockMode) => new DocumentLock();
    }
}
