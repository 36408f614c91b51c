// Stand-in for Excel's Microsoft.Office.Interop.Excel.Workbooks: the open workbooks of the application.
using System.Collections.Generic;
using System.IO;
using OfficeOpenXml;
namespace Microsoft.Office.Interop.Excel
{
    public class Workbooks
    {
        private readonly Application app;
        internal readonly List<Workbook> Items = new List<Workbook>();
        internal Workbooks(Application app) { this.app = app; }
        public int Count => Items.Count;

        /// <summary>A new workbook with one sheet, or a copy of the template file when one is given.</summary>
        public Workbook Add(object Template = null)
        {
            ExcelPackage package;
            if (Template is string path && path.Length > 0)
            {
                using (var source = File.OpenRead(path)) package = new ExcelPackage(source);
            }
            else
            {
                package = new ExcelPackage();
                package.Workbook.Worksheets.Add("Sheet1");
            }
            // FullName stays null until SaveAs, where Excel gives an unsaved workbook a name such
            // as Book1.
            return Opened(new Workbook(app, package, null));
        }

        public Workbook Open(string Filename)
        {
            if (!File.Exists(Filename)) throw new FileNotFoundException("'" + Filename + "' could not be found.", Filename);
            return Opened(new Workbook(app, new ExcelPackage(new FileInfo(Filename)), Filename));
        }

        private Workbook Opened(Workbook book)
        {
            Items.Add(book);
            app.ActiveWorkbook = book;
            return book;
        }
    }
}
