// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.Table: a grid of text cells with their content
// colours and the custom data kept on cells, rows and columns. A new table has one row and one column.
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Table : Entity
    {
        public Table() { F["Grid"] = new List<List<string>> { new List<string> { null } }; }
        internal List<List<string>> Grid => Get<List<List<string>>>("Grid");
        public Point3d Position { get => Get("Position", Point3d.Origin); set => Set("Position", value); }
        public ObjectId TableStyle { get => Get<ObjectId>("TableStyle"); set => Set("TableStyle", value); }
        public RowsCollection Rows => new RowsCollection(this);
        public ColumnsCollection Columns => new ColumnsCollection(this);
        /// <summary>All cells; indexed by (row, column), a column of -1 standing for the whole row.</summary>
        public CellRange Cells => new CellRange(this, 0, 0, Grid.Count - 1, Grid[0].Count - 1);
        public void SetSize(int rows, int columns)
        {
            var g = EditList<List<string>>("Grid");
            while (g.Count > rows) g.RemoveAt(g.Count - 1);
            while (g.Count < rows) g.Add(Enumerable.Repeat<string>(null, g[0].Count).ToList());
            foreach (var r in g) { while (r.Count > columns) r.RemoveAt(r.Count - 1); while (r.Count < columns) r.Add(null); }
        }
        /// <summary>
        /// The height argument is ignored here; AutoCAD gives the new rows that height.
        /// </summary>
        public void InsertRows(int row, double height, int rows)
        {
            var g = EditList<List<string>>("Grid");
            for (int i = 0; i < rows; i++) g.Insert(row, Enumerable.Repeat<string>(null, g[0].Count).ToList());
            Shift(row, rows, true);
        }
        /// <summary>
        /// The width argument is ignored here, as the height is in InsertRows.
        /// </summary>
        public void InsertColumns(int col, double width, int columns)
        {
            foreach (var r in EditList<List<string>>("Grid")) for (int i = 0; i < columns; i++) r.Insert(col, null);
            Shift(col, columns, false);
        }
        public void DeleteRows(int row, int rows)
        {
            var g = EditList<List<string>>("Grid");
            g.RemoveRange(row, rows);
            foreach (var bag in new[] { "Custom", "Colors" })
                foreach (var k in Bag(bag).Keys.Where(k => Key(k).Row >= row && Key(k).Row < row + rows).ToList()) Bag(bag, true).Remove(k);
            Shift(row + rows, -rows, true);
        }
        /// <summary>
        /// Does nothing here; AutoCAD recomputes the table's layout.
        /// </summary>
        public void GenerateLayout() { }
        /// <summary>
        /// A fixed 0.25 per row, whatever Row.Height or the cell text, unlike AutoCAD's sum of the
        /// row heights.
        /// </summary>
        public double Height => Grid.Count * 0.25;

        /// <summary>Keys of the custom data and colour bags: "row,column|name", -1 for a whole row or column.</summary>
        internal Dictionary<string, object> Bag(string name, bool edit = false)
        {
            if (edit) Db?.BeforeChange(this);
            var b = Get<Dictionary<string, object>>(name);
            if (b == null) { b = new Dictionary<string, object>(); F[name] = b; }
            return b;
        }
        internal static (int Row, int Col, string Name) Key(string k)
        {
            var p = k.Split(new[] { '|' }, 2); var rc = p[0].Split(',');
            return (int.Parse(rc[0]), int.Parse(rc[1]), p.Length > 1 ? p[1] : "");
        }
        private void Shift(int from, int by, bool rows)
        {
            foreach (var bag in new[] { "Custom", "Colors" })
            {
                var b = Bag(bag, true);
                foreach (var kv in b.ToList())
                {
                    var k = Key(kv.Key); var i = rows ? k.Row : k.Col;
                    if (i < from) continue;
                    b.Remove(kv.Key);
                    b[rows ? $"{i + by},{k.Col}|{k.Name}" : $"{k.Row},{i + by}|{k.Name}"] = kv.Value;
                }
            }
        }
    }
}
