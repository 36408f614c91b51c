// Stand-in for AutoCAD's COM preferences (Autodesk.AutoCAD.Interop.AcadPreferences): the display preferences that
// the add-in reads and sets (kept for the session; the host draws nothing).
namespace Autodesk.AutoCAD.Interop
{
    public partial class AcadPreferences
    {
        public AcadPreferencesDisplay Display { get; } = new AcadPreferencesDisplay();
    }
    public partial class AcadPreferencesDisplay
    {
        /// <summary>The model space background as an OLE colour (0x00bbggrr); black, as AutoCAD starts.</summary>
        public uint GraphicsWinModelBackgrndColor { get; set; }
    }
}
