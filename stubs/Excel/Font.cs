// Stand-in for Excel's Microsoft.Office.Interop.Excel.Font: the font of a range's cells.
using OfficeOpenXml.Style;
namespace Microsoft.Office.Interop.Excel
{
    public class Font
    {
        private readonly ExcelFont font;
        internal Font(ExcelFont font) { this.font = font; }

        /// <summary>"Regular", "Bold", "Italic" or "Bold Italic".</summary>
        public object FontStyle
        {
            get => font.Bold ? (font.Italic ? "Bold Italic" : "Bold") : (font.Italic ? "Italic" : "Regular");
            set
            {
                string style = System.Convert.ToString(value);
                font.Bold = style.IndexOf("Bold", System.StringComparison.OrdinalIgnoreCase) >= 0;
                font.Italic = style.IndexOf("Italic", System.StringComparison.OrdinalIgnoreCase) >= 0;
            }
        }

        /// <summary>
        /// Size reads back as EPPlus's float here, where Excel returns a Double.
        /// </summary>
        public object Size { get => font.Size; set => font.Size = System.Convert.ToSingle(value); }
    }
}
