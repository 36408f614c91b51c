// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.Cell: one cell of a table (its text and content),
// or a whole row when the column is -1.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Cell : CellRange
    {
        private readonly int col;
        internal Cell(Table t, int row, int column) : base(t, row, column < 0 ? 0 : column, row, column < 0 ? t.Grid[0].Count - 1 : column) { col = column; }
        internal override string Where => col < 0 ? $"{R0},-1" : $"{R0},{C0}";
        /// <summary>The cell's text; Nothing for a cell that was never given one.</summary>
        public object Value
        {
            get => T.Grid[R0][C0];
            set { var g = T.EditList<System.Collections.Generic.List<string>>("Grid"); g[R0][C0] = value == null ? null : System.Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture); }
        }
        public string TextString { get => T.Grid[R0][C0] ?? ""; set => Value = value; }
        public CellContentsCollection Contents => new CellContentsCollection(this);
    }
}
