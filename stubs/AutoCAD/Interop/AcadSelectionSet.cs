// Stand-in for AutoCAD's COM selection set (Autodesk.AutoCAD.Interop.AcadSelectionSet): named entities of a document.
using System.Collections.Generic;
using Autodesk.AutoCAD.Interop.Common;
namespace Autodesk.AutoCAD.Interop
{
    public partial class AcadSelectionSet
    {
        private readonly AcadSelectionSets owner;
        internal AcadSelectionSet(AcadSelectionSets owner, string name) { this.owner = owner; Name = name; }
        public string Name { get; }
        public List<AcadEntity> Items { get; } = new List<AcadEntity>();
        public int Count => Items.Count;
        public void AddItems(object Items) { foreach (AcadEntity e in (System.Collections.IEnumerable)Items) this.Items.Add(e); }
        public void Delete() => owner.Items.Remove(this);
    }
}
