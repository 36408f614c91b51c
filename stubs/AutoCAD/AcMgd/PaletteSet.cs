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
            set { if (value) window.Show(); else window.Hide(); }
        }
    }
}
