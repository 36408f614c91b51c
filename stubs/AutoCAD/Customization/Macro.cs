// Stand-in for AutoCAD's Autodesk.AutoCAD.Customization.Macro: the command text a menu macro runs.
namespace Autodesk.AutoCAD.Customization
{
    public partial class Macro
    {
        public string Command { get; set; }
    }
}
