// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.ObjectErasedEventArgs and its handler.
using System;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class ObjectErasedEventArgs : EventArgs
    {
        public ObjectErasedEventArgs(DBObject o, bool erased) { DBObject = o; Erased = erased; }
        public DBObject DBObject { get; }
        public bool Erased { get; }
    }
    public delegate void ObjectErasedEventHandler(object sender, ObjectErasedEventArgs e);
}
