// Stand-in for AutoCAD's Autodesk.AutoCAD.Windows.Window: the main window or a drawing's window. The host shows
// none; the handle of the main window is zero, and each drawing's window has its own number to tell it apart.
using System;
using System.Windows.Forms;
namespace Autodesk.AutoCAD.Windows
{
    public partial class Window : IWin32Window
    {
        public IntPtr Handle { get; internal set; }
        public string Text { get; set; } = "AutoCAD stand-in";
        public bool Visible { get; set; } = true;
        public System.Drawing.Point DeviceIndependentLocation { get; set; }
        public System.Drawing.Size DeviceIndependentSize { get; set; } = new System.Drawing.Size(1024, 768);
        public void Focus() { }
    }
}
