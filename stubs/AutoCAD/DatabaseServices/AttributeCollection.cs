// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.AttributeCollection: the attributes a block reference owns.
using System.Collections;
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class AttributeCollection : IEnumerable
    {
        private readonly BlockReference owner;
        internal AttributeCollection(BlockReference br) { owner = br; }
        private List<ObjectId> Ids => (owner.Get<List<ObjectId>>("Attributes") ?? new List<ObjectId>()).Where(id => !id.IsErased).ToList();
        public int Count => Ids.Count;
        public ObjectId this[int index] => Ids[index];
        public ObjectId AppendAttribute(AttributeReference attribute)
        {
            if (owner.Db == null) throw new Runtime.Exception(Runtime.ErrorStatus.NoDatabase, "Append the block reference to a block first");
            owner.Db.AddObject(attribute, owner.ObjectId);
            owner.EditList<ObjectId>("Attributes").Add(attribute.ObjectId);
            return attribute.ObjectId;
        }
        public bool IsReadOnly => false;
        public IEnumerator GetEnumerator() => Ids.GetEnumerator();
    }
}
