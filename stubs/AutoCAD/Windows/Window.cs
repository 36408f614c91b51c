// Stand-in for AutoCAD's Autodesk.AutoCAD.Windows.Window (the main window): the host has no window of its own.
using System;
using System.Windows.Forms;
namespace Autodesk.AutoCAD.Windows
{
    public partial class Window : IWin32Window
    {
        public IntPtr Handle => IntPtr.Zero;
        public string Text { get; set; } = "AutoCAD stand-in";
        public bool Visible { get; set; } = true;
        public System.Drawing.Point DeviceIndependentLocation { get; set; }
        public System.Drawing.Size DeviceIndependentSize { get; set; } = new System.Drawing.Size(1024, 768);
        public void Focus() { }
    }
}
