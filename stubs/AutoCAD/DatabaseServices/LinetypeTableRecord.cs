// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.LinetypeTableRecord.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class LinetypeTableRecord : SymbolTableRecord
    {
        public string AsciiDescription { get => Get("AsciiDescription", ""); set => Set("AsciiDescription", value); }
        public string Comments { get => AsciiDescription; set => AsciiDescription = value; }
        public double PatternLength { get => Get("PatternLength", 0.0); set => Set("PatternLength", value); }
        public int NumDashes { get => Get("NumDashes", 0); set => Set("NumDashes", value); }
    }
}
