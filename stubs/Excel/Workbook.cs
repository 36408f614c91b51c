// Stand-in for Excel's Microsoft.Office.Interop.Excel.Workbook: one workbook, an EPPlus package.
using System;
using System.IO;
using OfficeOpenXml;
namespace Microsoft.Office.Interop.Excel
{
    public class Workbook
    {
        private readonly Application app;
        internal readonly ExcelPackage Package;
        internal Workbook(Application app, ExcelPackage package, string fullName)
        {
            this.app = app;
            Package = package;
            FullName = fullName;
            Sheets = new Sheets(this);
        }
        public string FullName { get; private set; }
        public Sheets Sheets { get; }
        public Sheets Worksheets => Sheets;

        /// <summary>Writes the workbook to the file. EPPlus writes the Open XML formats (51, 52) only.</summary>
        public void SaveAs(string Filename, object FileFormat = null)
        {
            int format = FileFormat == null ? (int)XlFileFormat.xlOpenXMLWorkbook : Convert.ToInt32(FileFormat);
            if (format != (int)XlFileFormat.xlOpenXMLWorkbook && format != (int)XlFileFormat.xlOpenXMLWorkbookMacroEnabled)
                throw new NotSupportedException("File format " + format + " cannot be written here; save the workbook as .xlsx.");
            Package.SaveAs(new FileInfo(Filename));
            FullName = Filename;
        }

        /// <summary>
        /// SaveChanges is ignored, so unsaved edits are lost. Excel would save them when it is
        /// true, or ask when it is omitted.
        /// </summary>
        public void Close(object SaveChanges = null)
        {
            app.Workbooks.Items.Remove(this);
            if (app.ActiveWorkbook == this) app.ActiveWorkbook = app.Workbooks.Items.Count > 0 ? app.Workbooks.Items[app.Workbooks.Items.Count - 1] : null;
            Package.Dispose();
        }
    }
}
