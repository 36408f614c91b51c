// Stand-in for AutoCAD's Autodesk.AutoCAD.EditorInput.SelectionSet and SelectedObject.
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
namespace Autodesk.AutoCAD.EditorInput
{
    public partial class SelectionSet : IEnumerable
    {
        private readonly List<SelectedObject> items = new List<SelectedObject>();
        internal SelectionSet(IEnumerable<ObjectId> ids) { foreach (var id in ids) Add(id); }
        internal void Add(ObjectId id) { if (!items.Any(i => i.ObjectId == id)) items.Add(new SelectedObject(id)); }
        public int Count => items.Count;
        public SelectedObject this[int index] => items[index];
        public ObjectId[] GetObjectIds() => items.Select(i => i.ObjectId).ToArray();
        public IEnumerator GetEnumerator() => items.GetEnumerator();
        public static SelectionSet FromObjectIds(ObjectId[] ids) => new SelectionSet(ids);
        public void CopyTo(SelectedObject[] array, int index) => items.CopyTo(array, index);
    }
    public partial class SelectedObject
    {
        public SelectedObject(ObjectId id) { ObjectId = id; }
        public ObjectId ObjectId { get; }
        public SelectionMethod SelectionMethod { get; internal set; } = SelectionMethod.NonGraphical;
    }
    public enum SelectionMethod { NonGraphical = 0, PickPoint = 1, Window = 2, Crossing = 3, Fence = 4, SubEntity = 5, Unavailable = -1 }
}
