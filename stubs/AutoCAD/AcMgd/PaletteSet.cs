// Stand-in for AutoCAD's Autodesk.AutoCAD.Windows.PaletteSet (acmgd): a floating window of palettes,
// here a WinForms form whose palettes are the controls added to it.
using System.Windows.Forms;
namespace Autodesk.AutoCAD.Windows
{
    public partial class PaletteSet
    {
        private readonly Form window = new Form { ShowInTaskbar = false, FormBorderStyle = FormBorderStyle.SizableToolWindow, Width = 380, Height = 700 };
        public PaletteSet(string name) { window.Text = name; window.Name = name; }
        public string Name => window.Text;
        /// <summary>A palette: the control fills the window (the last one added is on top).</summary>
        public void Add(string name, Control control)
        {
            control.Dock = DockStyle.Fill;
            window.Controls.Add(control);
            control.BringToFront();
        }
        public bool Visible
        {
            get => window.Visible;
            set
            {
                // AutoCAD has one UI thread; a caller here may run on another thread than the one that made the window
                // (the tests' runner moves between threads), and under Mono a form shown or hidden from another thread
                // waits for ever for messages that go to its own thread: the window is made again on this thread.
                if (window.IsHandleCreated && window.InvokeRequired) typeof(Control).GetMethod("RecreateHandle", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(window, null);
                if (value) window.Show(); else window.Hide();
            }
        }
    }
}
