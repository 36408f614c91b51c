// Stand-in for AutoCAD's Autodesk.AutoCAD.ApplicationServices.Document: a drawing open in the host, with its
// editor (the command line) and command events.
using System;
using System.Collections;
using Autodesk.AutoCAD.DatabaseServices;
namespace Autodesk.AutoCAD.ApplicationServices
{
    public sealed partial class Document : Runtime.DisposableWrapper
    {
        internal Document(Database db, string name, bool named)
        {
            Database = db; Name = name; IsNamedDrawing = named;
            Editor = new EditorInput.Editor(this);
        }
        public Database Database { get; }
        public EditorInput.Editor Editor { get; }
        public string Name { get; internal set; }
        public bool IsNamedDrawing { get; internal set; }
        public bool IsReadOnly { get; internal set; }
        public bool IsActive => Core.Application.DocumentManager.MdiActiveDocument == this;
        public Hashtable UserData { get; } = new Hashtable();
        public TransactionManager TransactionManager => Database.TransactionManager;
        /// <summary>
        /// Here the handle is a running count from 1, not a native window handle.
        /// </summary>
        public Windows.Window Window { get; } = new Windows.Window { Handle = new IntPtr(++windows) };
        private static int windows;
        /// <summary>
        /// Always NotLocked here, whatever locks are held; AutoCAD reports the document's current
        /// lock mode.
        /// </summary>
        public DocumentLockMode LockMode(bool includeMyLocks = false) => DocumentLockMode.NotLocked;
        /// <summary>
        /// Locks nothing here, unlike AutoCAD's document lock.
        /// </summary>
        public DocumentLock LockDocument() => new DocumentLock();
        public DocumentLock LockDocument(DocumentLockMode lockMode, string globalCommandName, string localCommandName, bool promptIfFails) => new DocumentLock();
        private short dbmod;
        public void PushDbmod() => dbmod = (short)Core.Application.GetSystemVariable("DBMOD");
        public void PopDbmod() => Core.Application.SetSystemVariable("DBMOD", dbmod);
        public string CommandInProgress { get; internal set; } = "";
        /// <summary>Queues command-line input; the host runs it when the current command has ended.</summary>
        public void SendStringToExecute(string command, bool activate, bool wrapUpInactiveDoc, bool echoCommand) => StandIn.Host.Queue(command);
        public void CloseAndDiscard() => Core.Application.DocumentManager.Close(this);
        public void CloseAndSave(string fileName) { Database.Save(fileName); Core.Application.DocumentManager.Close(this); }
        public event CommandEventHandler CommandWillStart;
        public event CommandEventHandler CommandEnded;
        public event CommandEventHandler CommandCancelled;
        public event CommandEventHandler CommandFailed;
        public event UnknownCommandEventHandler UnknownCommand;
        public event DocumentBeginCloseEventHandler BeginDocumentClose;
        public event EventHandler CloseWillStart;
        public event EventHandler ImpliedSelectionChanged;
        internal void RaiseWillStart(string n) { CommandInProgress = n; CommandWillStart?.Invoke(this, new CommandEventArgs(n)); }
        internal void RaiseEnded(string n) { CommandInProgress = ""; CommandEnded?.Invoke(this, new CommandEventArgs(n)); }
        internal void RaiseCancelled(string n) { CommandInProgress = ""; CommandCancelled?.Invoke(this, new CommandEventArgs(n)); }
        internal void RaiseFailed(string n) { CommandInProgress = ""; CommandFailed?.Invoke(this, new CommandEventArgs(n)); }
        internal void RaiseUnknown(string n) => UnknownCommand?.Invoke(this, new UnknownCommandEventArgs(n));
        internal void RaiseImpliedSelectionChanged() => ImpliedSelectionChanged?.Invoke(this, EventArgs.Empty);
        /// <summary>
        /// Nothing can stop the close here, since Veto on these arguments does nothing, whereas in
        /// AutoCAD it cancels closing.
        /// </summary>
        internal void RaiseBeginClose() { BeginDocumentClose?.Invoke(this, new DocumentBeginCloseEventArgs()); CloseWillStart?.Invoke(this, EventArgs.Empty); }
    }
    public partial class DocumentBeginCloseEventArgs : EventArgs { public void Veto() { } }
    public delegate void DocumentBeginCloseEventHandler(object sender, DocumentBeginCloseEventArgs e);
}
