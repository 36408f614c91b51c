// Stand-in for AutoCAD's COM selection sets of a document (Autodesk.AutoCAD.Interop.AcadSelectionSets), by name.
using System.Collections;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using Autodesk.AutoCAD.ApplicationServices;
namespace Autodesk.AutoCAD.Interop
{
    public partial class AcadSelectionSets : IEnumerable
    {
        private static readonly ConditionalWeakTable<Document, AcadSelectionSets> sets = new ConditionalWeakTable<Document, AcadSelectionSets>();
        internal static AcadSelectionSets Of(Document doc) => sets.GetValue(doc, d => new AcadSelectionSets());
        internal readonly List<AcadSelectionSet> Items = new List<AcadSelectionSet>();
        public int Count => Items.Count;
        public IEnumerator GetEnumerator() => Items.ToArray().GetEnumerator();
        public AcadSelectionSet Add(string Name)
        {
            // A name that is already taken throws ArgumentException here, where AutoCAD raises a
            // COMException.
            if (Items.Exists(s => s.Name == Name)) throw new System.ArgumentException("Selection set " + Name + " exists");
            var s = new AcadSelectionSet(this, Name); Items.Add(s); return s;
        }
    }
}
