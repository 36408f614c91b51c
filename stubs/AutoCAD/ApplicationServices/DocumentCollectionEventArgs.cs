// Stand-in for AutoCAD's document collection event arguments and handlers.
using System;
namespace Autodesk.AutoCAD.ApplicationServices
{
    public partial class DocumentCollectionEventArgs : EventArgs
    {
        public DocumentCollectionEventArgs(Document d) { Document = d; }
        public Document Document { get; }
    }
    public delegate void DocumentCollectionEventHandler(object sender, DocumentCollectionEventArgs e);
    public partial class DocumentDestroyedEventArgs : EventArgs
    {
        public DocumentDestroyedEventArgs(string fileName) { FileName = fileName; }
        public string FileName { get; }
    }
    public delegate void DocumentDestroyedEventHandler(object sender, DocumentDestroyedEventArgs e);
    public partial class DocumentLockModeChangedEventArgs : EventArgs
    {
        public DocumentLockModeChangedEventArgs(Document d, string command) { Document = d; GlobalCommandName = command; }
        public Document Document { get; }
        public string GlobalCommandName { get; }
        /// <summary>
        /// Does nothing here; in AutoCAD it refuses the lock mode change.
        /// </summary>
        public void Veto() { }
    }
    public delegate void DocumentLockModeChangedEventHandler(object sender, DocumentLockModeChangedEventArgs e);
}
