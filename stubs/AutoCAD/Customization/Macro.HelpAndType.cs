// Part of the stand-in for AutoCAD's Autodesk.AutoCAD.Customization.Macro: its help text and type.
namespace Autodesk.AutoCAD.Customization
{
    public partial class Macro
    {
        public string HelpString { get; set; }
        public MacroType MacroType { get; set; }
    }
}
