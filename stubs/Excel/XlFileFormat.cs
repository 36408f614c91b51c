// Stand-in for Excel's Microsoft.Office.Interop.Excel.XlFileFormat: the file format codes SaveAs takes.
namespace Microsoft.Office.Interop.Excel
{
    public enum XlFileFormat
    {
        xlOpenXMLWorkbook = 51,
        xlOpenXMLWorkbookMacroEnabled = 52,
        xlExcel8 = 56,
        xlWorkbookDefault = 51
    }
}
