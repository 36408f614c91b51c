// Stand-in for AutoCAD's Autodesk.AutoCAD.ApplicationServices.DocumentCollection: the open drawings.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
namespace Autodesk.AutoCAD.ApplicationServices
{
    public sealed partial class DocumentCollection : IEnumerable
    {
        private readonly List<Document> docs = new List<Document>();
        private Document active;
        internal DocumentCollection() { }
        public Document MdiActiveDocument
        {
            get => active;
            set
            {
                if (active == value) return;
                if (value != null) DocumentToBeActivated?.Invoke(this, new DocumentCollectionEventArgs(value));
                active = value;
                if (value != null) { DocumentActivated?.Invoke(this, new DocumentCollectionEventArgs(value)); DocumentBecameCurrent?.Invoke(this, new DocumentCollectionEventArgs(value)); }
            }
        }
        public Document CurrentDocument { get => active; set => MdiActiveDocument = value; }
        public int Count => docs.Count;
        /// <summary>
        /// Always false here, even inside ExecuteInApplicationContext, which just calls the
        /// callback at once on the caller's thread.
        /// </summary>
        public bool IsApplicationContext => false;
        public bool DocumentActivationEnabled { get; set; } = true;
        public IEnumerator GetEnumerator() => docs.ToList().GetEnumerator();
        public Document GetDocument(Database db) => docs.FirstOrDefault(d => d.Database == db);
        /// <summary>A new drawing, from the template when one is named and exists.</summary>
        public Document Add(string templateFileName)
        {
            var db = new Database(true, false);
            if (!string.IsNullOrEmpty(templateFileName) && File.Exists(templateFileName)) db.ReadDwgFile(templateFileName, FileOpenMode.OpenForReadAndAllShare, true, "");
            return Adopt(new Document(db, "Drawing" + (++untitled) + ".dwg", false));
        }
        private int untitled;
        public Document Open(string fileName) => Open(fileName, false, "");
        public Document Open(string fileName, bool forReadOnly) => Open(fileName, forReadOnly, "");
        public Document Open(string fileName, bool forReadOnly, string password)
        {
            var db = new Database(false, false);
            db.ReadDwgFile(fileName, FileOpenMode.OpenForReadAndAllShare, true, password);
            return Adopt(new Document(db, Path.GetFullPath(fileName), true) { IsReadOnly = forReadOnly });
        }
        private Document Adopt(Document d)
        {
            DocumentCreateStarted?.Invoke(this, new DocumentCollectionEventArgs(d));
            docs.Add(d);
            MdiActiveDocument = d;
            DocumentCreated?.Invoke(this, new DocumentCollectionEventArgs(d));
            return d;
        }
        internal void Close(Document d)
        {
            DocumentToBeDestroyed?.Invoke(this, new DocumentCollectionEventArgs(d));
            docs.Remove(d);
            if (active == d) MdiActiveDocument = docs.LastOrDefault();
            DocumentDestroyed?.Invoke(this, new DocumentDestroyedEventArgs(d.Name));
        }
        public void ExecuteInApplicationContext(ExecuteInApplicationContextCallback callback, object data) => callback(data);
        public event DocumentCollectionEventHandler DocumentCreateStarted;
        public event DocumentCollectionEventHandler DocumentCreated;
        public event DocumentCollectionEventHandler DocumentActivated;
        public event DocumentCollectionEventHandler DocumentBecameCurrent;
        public event DocumentCollectionEventHandler DocumentToBeActivated;
        /// <summary>
        /// Never raised here; AutoCAD raises it before the active document changes.
        /// </summary>
        public event DocumentCollectionEventHandler DocumentToBeDeactivated;
        public event DocumentCollectionEventHandler DocumentToBeDestroyed;
        public event DocumentDestroyedEventHandler DocumentDestroyed;
        public event DocumentLockModeChangedEventHandler DocumentLockModeChanged;
        internal void RaiseLockModeChanged(Document d, string command) => DocumentLockModeChanged?.Invoke(this, new DocumentLockModeChangedEventArgs(d, command));
    }
    public delegate void ExecuteInApplicationContextCallback(object userData);
}
