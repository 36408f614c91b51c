// Stand-in for AutoCAD's Autodesk.AutoCAD.ApplicationServices.LongTransactionManager: the reference edit
// session of each document. The host has no REFEDIT command, so no document has one open.
using System.Collections.Generic;
using Autodesk.AutoCAD.DatabaseServices;
namespace Autodesk.AutoCAD.ApplicationServices
{
    public sealed partial class LongTransactionManager
    {
        internal readonly Dictionary<Document, ObjectId> Current = new Dictionary<Document, ObjectId>();
        public ObjectId CurrentLongTransactionFor(Document document) => Current.TryGetValue(document, out var id) ? id : ObjectId.Null;
    }
}
