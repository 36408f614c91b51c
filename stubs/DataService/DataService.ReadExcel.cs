// Part of the data services' stand-in (see DataService.cs): what the update from Excel (part 004's ERP
// interface) asks: a sheet of the ERP workbook read as a table, as the service's OLE DB query on the
// workbook gives it. The workbook is read with EPPlus; the query understood is "SELECT * FROM [sheet$]".
using System.Data;
using System.IO;
using System.Linq;
using System.ServiceModel;
using System.Text.RegularExpressions;
using OfficeOpenXml;

namespace HyDrawDataServiceStandIn
{
    public partial interface IHyDrawCAD80032BitDataService
    {
        [OperationContract] DataTable ReadExcel(string OSqlString, string ERPPath);
    }

    public partial class ComponentDataService
    {
        static readonly Regex SheetQuery = new Regex(@"^\s*SELECT\s+\*\s+FROM\s+\[(?<sheet>[^\]]+)\$\]\s*$", RegexOptions.IgnoreCase);

        /// <summary>The sheet's rows below its first, which names the columns.</summary>
        public DataTable ReadExcel(string OSqlString, string ERPPath)
        {
            Match query = SheetQuery.Match(OSqlString ?? "");
            if (!query.Success) throw new FaultException("Query not understood: " + OSqlString);
            using (var package = new ExcelPackage(new FileInfo(ERPPath.Replace('\\', '/'))))
            {
                ExcelWorksheet sheet = package.Workbook.Worksheets[query.Groups["sheet"].Value];
                if (sheet == null) throw new FaultException("No sheet " + query.Groups["sheet"].Value + " in " + ERPPath);
                var table = new DataTable("ModelProperties");
                if (sheet.Dimension == null) return table;
                int columns = sheet.Dimension.End.Column;
                for (int c = 1; c <= columns; c++) table.Columns.Add(sheet.Cells[1, c].Text);
                for (int r = 2; r <= sheet.Dimension.End.Row; r++)
                    table.Rows.Add(Enumerable.Range(1, columns).Select(c => (object)sheet.Cells[r, c].Text).ToArray());
                return table;
            }
        }
    }
}
