// Stand-in for Excel's Microsoft.Office.Interop.Excel.Application (Excel.Application): Excel itself, its
// workbooks kept as EPPlus packages. CreateObject("Excel.Application") finds it by its ProgId.
using System.Runtime.InteropServices;
namespace Microsoft.Office.Interop.Excel
{
    [ProgId("Excel.Application")]
    [Guid("00024500-0000-0000-C000-000000000046")]
    public class Application
    {
        public Application() { Workbooks = new Workbooks(this); }
        public bool Visible { get; set; }
        public bool DisplayAlerts { get; set; } = true;
        public Workbooks Workbooks { get; }
        public Workbook ActiveWorkbook { get; internal set; }

        public void Quit()
        {
            foreach (var book in new System.Collections.Generic.List<Workbook>(Workbooks.Items)) book.Close();
        }
    }
}
