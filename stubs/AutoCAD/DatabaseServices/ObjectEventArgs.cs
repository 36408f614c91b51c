// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.ObjectEventArgs and its handler.
using System;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class ObjectEventArgs : EventArgs
    {
        public ObjectEventArgs(DBObject o) { DBObject = o; }
        public DBObject DBObject { get; }
    }
    public delegate void ObjectEventHandler(object sender, ObjectEventArgs e);
}
