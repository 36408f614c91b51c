// Stand-in for Excel's Microsoft.Office.Interop.Excel.Worksheet: one EPPlus worksheet of a workbook.
using OfficeOpenXml;
namespace Microsoft.Office.Interop.Excel
{
    public class Worksheet
    {
        private readonly Workbook book;
        internal readonly ExcelWorksheet Sheet;
        internal Worksheet(Workbook book, ExcelWorksheet sheet) { this.book = book; Sheet = sheet; }

        /// <summary>All cells of the sheet; Cells(row, column) is one cell.</summary>
        public Range Cells => new Range(Sheet, 1, 1, ExcelPackage.MaxRows, ExcelPackage.MaxColumns, Range.Kind.Cells);

        /// <summary>Range("A1:Z10") (Range["A1:Z10"] in C#) is the range of that address.</summary>
        public Range Range => Cells;

        /// <summary>From the first to the last cell in use (A1 on an empty sheet).</summary>
        public Range UsedRange
        {
            get
            {
                var d = Sheet.Dimension;
                return d == null ? new Range(Sheet, 1, 1, 1, 1, Range.Kind.Cells)
                                 : new Range(Sheet, d.Start.Row, d.Start.Column, d.End.Row, d.End.Column, Range.Kind.Cells);
            }
        }

        /// <summary>Saves the workbook that holds this sheet.</summary>
        public void SaveAs(string Filename, object FileFormat = null, object Password = null, object WriteResPassword = null,
            object ReadOnlyRecommended = null, object CreateBackup = null, object AddToMru = null, object TextCodepage = null,
            object TextVisualLayout = null, object Local = null) => book.SaveAs(Filename, FileFormat);
    }
}
