// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.TableStyle, RowType and CellMargins: a table style
// kept in the table style dictionary, with the text style, text height and margins of its cell styles
// ("_DATA", "_HEADER", "_TITLE").
using System.Collections.Generic;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class TableStyle : DBObject
    {
        public string Description { get => Get("Description", ""); set => Set("Description", value); }
        public bool IsTitleSuppressed { get => Get<bool>("IsTitleSuppressed"); set => Set("IsTitleSuppressed", value); }
        public void SetTextStyle(ObjectId id, string cellStyle) => Cell(cellStyle + "|TextStyle", id);
        /// <summary>The height for each row type named in the flags (data, header, title).</summary>
        public void SetTextHeight(double height, RowType rowTypes)
        {
            if ((rowTypes & RowType.DataRow) != 0) Cell("_DATA|TextHeight", height);
            if ((rowTypes & RowType.TitleRow) != 0) Cell("_TITLE|TextHeight", height);
            if ((rowTypes & RowType.HeaderRow) != 0) Cell("_HEADER|TextHeight", height);
        }
        public void SetMargin(CellMargins margins, double value, string cellStyle) => Cell(cellStyle + "|Margin" + margins, value);
        public double TextHeight(string cellStyle) => Get<Dictionary<string, object>>("Cells") is var b && b != null && b.TryGetValue(cellStyle + "|TextHeight", out var v) ? (double)v : 0.18;
        private void Cell(string key, object value)
        {
            Db?.BeforeChange(this);
            var b = Get<Dictionary<string, object>>("Cells");
            if (b == null) F["Cells"] = b = new Dictionary<string, object>();
            b[key] = value;
        }
    }
    [System.Flags] public enum RowType { UnknownRow = 0, DataRow = 1, TitleRow = 2, HeaderRow = 4 }
    [System.Flags] public enum CellMargins { Top = 1, Left = 2, Bottom = 4, Right = 8 }
}
