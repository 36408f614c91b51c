// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.RowsCollection and Row: the rows of a table.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class RowsCollection
    {
        private readonly Table t;
        internal RowsCollection(Table t) { this.t = t; }
        public int Count => t.Grid.Count;
        public Row this[int index] => index >= 0 && index < Count ? new Row(t, index) : throw new Runtime.Exception(Runtime.ErrorStatus.InvalidIndex);
    }
    public partial class Row : CellRange
    {
        internal Row(Table t, int row) : base(t, row, 0, row, t.Grid[0].Count - 1) { }
        internal override string Where => $"{R0},-1";
        /// <summary>
        /// Kept on this Row object only, and each indexer call makes a new Row; the table's Height
        /// ignores it.
        /// </summary>
        public double Height { get; set; } = 0.25;
    }
}
