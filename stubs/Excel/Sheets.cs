// Stand-in for Excel's Microsoft.Office.Interop.Excel.Sheets: the worksheets of a workbook, numbered from 1.
using OfficeOpenXml;
namespace Microsoft.Office.Interop.Excel
{
    public class Sheets
    {
        private readonly Workbook book;
        internal Sheets(Workbook book) { this.book = book; }
        private ExcelWorksheets Items => book.Package.Workbook.Worksheets;
        public int Count => Items.Count;

        /// <summary>The sheet of that number (from 1) or name.</summary>
        public object this[object Index]
        {
            get
            {
                var sheet = Index is string name ? Items[name] : Items[System.Convert.ToInt32(Index)];
                if (sheet == null) throw new System.ArgumentException("No sheet " + Index + ".");
                return new Worksheet(book, sheet);
            }
        }

        /// <summary>
        /// Excel inserts a new sheet before the active one, but this stub appends it after the last
        /// sheet.
        /// </summary>
        public object Add()
        {
            int n = Count + 1;
            while (Items["Sheet" + n] != null) n++;
            return new Worksheet(book, Items.Add("Sheet" + n));
        }
    }
}
