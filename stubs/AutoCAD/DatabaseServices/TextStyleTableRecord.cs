// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.TextStyleTableRecord.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class TextStyleTableRecord : SymbolTableRecord
    {
        public string FileName { get => Get("FileName", ""); set => Set("FileName", value); }
        public string BigFontFileName { get => Get("BigFontFileName", ""); set => Set("BigFontFileName", value); }
        public double TextSize { get => Get("TextSize", 0.0); set => Set("TextSize", value); }
        public double XScale { get => Get("XScale", 1.0); set => Set("XScale", value); }
        public double ObliquingAngle { get => Get("ObliquingAngle", 0.0); set => Set("ObliquingAngle", value); }
        public bool IsShapeFile { get => Get<bool>("IsShapeFile"); set => Set("IsShapeFile", value); }
        /// <summary>
        /// Only the typeface is kept; bold and italic come back false, and character set and pitch
        /// come back 0.
        /// </summary>
        public GraphicsInterface.FontDescriptor Font
        {
            get => new GraphicsInterface.FontDescriptor(Get("Typeface", ""), false, false, 0, 0);
            set => Set("Typeface", value.TypeFace);
        }
    }
}
