// Stand-in for Excel's Microsoft.Office.Interop.Excel.Range: a block of cells of an EPPlus worksheet, seen
// as cells, rows or columns.
using System;
using OfficeOpenXml;
namespace Microsoft.Office.Interop.Excel
{
    public class Range
    {
        internal enum Kind { Cells, Rows, Columns }
        private readonly ExcelWorksheet sheet;
        private readonly int row1, col1, row2, col2;
        private readonly Kind kind;
        internal Range(ExcelWorksheet sheet, int row1, int col1, int row2, int col2, Kind kind)
        {
            this.sheet = sheet; this.row1 = row1; this.col1 = col1; this.row2 = row2; this.col2 = col2; this.kind = kind;
        }
        private ExcelRange All => sheet.Cells[row1, col1, row2, col2];
        private Range With(Kind k) => new Range(sheet, row1, col1, row2, col2, k);

        /// <summary>
        /// Range(row, column) is the cell at that place counted from the range's first cell; Range(n) the n-th
        /// row, column or cell (row by row) as the range is seen. Setting it writes the cell's value.
        /// </summary>
        public object this[object RowIndex, object ColumnIndex = null]
        {
            get
            {
                int i = Convert.ToInt32(RowIndex);
                if (ColumnIndex != null && !(ColumnIndex is System.Reflection.Missing))
                {
                    int r = row1 + i - 1, c = col1 + Convert.ToInt32(ColumnIndex) - 1;
                    return new Range(sheet, r, c, r, c, Kind.Cells);
                }
                if (kind == Kind.Rows) return new Range(sheet, row1 + i - 1, col1, row1 + i - 1, col2, Kind.Rows);
                if (kind == Kind.Columns) return new Range(sheet, row1, col1 + i - 1, row2, col1 + i - 1, Kind.Columns);
                int width = col2 - col1 + 1, row = row1 + (i - 1) / width, col = col1 + (i - 1) % width;
                return new Range(sheet, row, col, row, col, Kind.Cells);
            }
            set => ((Range)this[RowIndex, ColumnIndex]).Value = value;
        }

        /// <summary>Range("A1:Z10"): the range of that address on the sheet.</summary>
        public Range this[string Address]
        {
            get
            {
                var a = new ExcelAddress(Address);
                return new Range(sheet, a.Start.Row, a.Start.Column, a.End.Row, a.End.Column, Kind.Cells);
            }
        }

        public Range Cells => With(Kind.Cells);
        public Range Rows => With(Kind.Rows);
        public Range Columns => With(Kind.Columns);
        public Range EntireRow => new Range(sheet, row1, 1, row2, ExcelPackage.MaxColumns, Kind.Rows);
        public int Count => kind == Kind.Rows ? row2 - row1 + 1 : kind == Kind.Columns ? col2 - col1 + 1 : (row2 - row1 + 1) * (col2 - col1 + 1);

        /// <summary>One cell's value, or for several cells a two-dimensional array numbered from 1.</summary>
        public object Value
        {
            get
            {
                if (row1 == row2 && col1 == col2) return sheet.Cells[row1, col1].Value;
                var values = Array.CreateInstance(typeof(object), new[] { row2 - row1 + 1, col2 - col1 + 1 }, new[] { 1, 1 });
                for (int r = row1; r <= row2; r++)
                    for (int c = col1; c <= col2; c++)
                        values.SetValue(sheet.Cells[r, c].Value, r - row1 + 1, c - col1 + 1);
                return values;
            }
            set => All.Value = value;
        }

        public object NumberFormat { get => All.Style.Numberformat.Format; set => All.Style.Numberformat.Format = Convert.ToString(value); }
        public object NumberFormatLocal { get => NumberFormat; set => NumberFormat = value; }
        public Font Font => new Font(All.Style.Font);

        /// <summary>Removes the values and formats of the cells.</summary>
        public object Clear() { All.Clear(); return true; }

        /// <summary>Widens the columns to their contents.</summary>
        public object AutoFit() { All.AutoFitColumns(); return true; }
    }
}
