// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.ColumnsCollection and Column: the columns of a table.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class ColumnsCollection
    {
        private readonly Table t;
        internal ColumnsCollection(Table t) { this.t = t; }
        public int Count => t.Grid[0].Count;
        public Column this[int index] => index >= 0 && index < Count ? new Column(t, index) : throw new Runtime.Exception(Runtime.ErrorStatus.InvalidIndex);
    }
    public partial class Column : CellRange
    {
        internal Column(Table t, int column) : base(t, 0, column, t.Grid.Count - 1, column) { }
        internal override string Where => $"-1,{C0}";
        /// <summary>
        /// Not stored: each index gives a new column, unlike AutoCAD.
        /// </summary>
        public double Width { get; set; } = 1;
    }
}
