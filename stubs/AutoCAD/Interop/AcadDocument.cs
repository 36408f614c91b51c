// Stand-in for AutoCAD's COM document (Autodesk.AutoCAD.Interop.AcadDocument): a drawing's window size, its model
// space, selection sets, commands sent to it, and an export of the view (the host renders nothing: a blank image).
using System.Drawing;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Interop.Common;
namespace Autodesk.AutoCAD.Interop
{
    public partial class AcadDocument
    {
        internal readonly Document Doc;
        internal AcadDocument(Document doc) { Doc = doc; }
        public int Width
        {
            get => Doc.Window.DeviceIndependentSize.Width;
            set => Doc.Window.DeviceIndependentSize = new Size(value, Height);
        }
        public int Height
        {
            get => Doc.Window.DeviceIndependentSize.Height;
            set => Doc.Window.DeviceIndependentSize = new Size(Width, value);
        }
        public void Regen(AcRegenType WhichViewports) { }
        /// <summary>Runs the command at once, its options separated by returns or spaces.</summary>
        public void SendCommand(string Command) =>
            StandIn.Host.RunScripted(Command.Replace('\n', '\r').Split('\r', ' ').Where(t => t != "").ToArray<object>());
        public AcadSelectionSets SelectionSets => AcadSelectionSets.Of(Doc);
        public AcadModelSpace ModelSpace => new AcadModelSpace(Doc);
        /// <summary>Writes FileName with the extension's suffix (e.g. ".bmp"): an image of the window's size.</summary>
        public void Export(string FileName, string Extension, AcadSelectionSet SelectionSet)
        {
            using (var b = new Bitmap(Width, Height))
            {
                using (var g = Graphics.FromImage(b)) g.Clear(Color.White);
                // Through a file stream, which follows MONO_IOMAP as the drawing's own file calls do (libgdiplus,
                // which saves to a file name, does not).
                using (var f = System.IO.File.Create(FileName + "." + Extension.ToLowerInvariant())) b.Save(f, System.Drawing.Imaging.ImageFormat.Bmp);
            }
        }
    }
}
