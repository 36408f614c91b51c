// Stand-in for AutoCAD's Autodesk.AutoCAD.Windows.LinetypeDialog: a plain WinForms list of the active
// drawing's linetypes; OK gives the chosen record's id in Linetype.
using System.Linq;
using System.Windows.Forms;
using Autodesk.AutoCAD.DatabaseServices;
namespace Autodesk.AutoCAD.Windows
{
    public partial class LinetypeDialog
    {
        public ObjectId Linetype { get; set; }
        public bool IncludeByBlockByLayer { get; set; }

        public DialogResult ShowDialog()
        {
            var db = ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;
            var table = (LinetypeTable)db.LinetypeTableId.GetObject(OpenMode.ForRead);
            // Lists only the linetypes already in the drawing; unlike AutoCAD's Select Linetype
            // dialog, there is no Load button to bring more in from a linetype file.
            var records = table.Cast<ObjectId>().Select(id => (LinetypeTableRecord)id.GetObject(OpenMode.ForRead))
                .Where(r => IncludeByBlockByLayer || (r.Name != "ByBlock" && r.Name != "ByLayer")).ToList();
            using (var form = new Form { Text = "Select Linetype", Name = "LinetypeDialog", Width = 320, Height = 320 })
            {
                var list = new ListBox { Name = "Linetypes", Dock = DockStyle.Fill };
                list.Items.AddRange(records.Select(r => (object)r.Name).ToArray());
                list.SelectedIndex = records.FindIndex(r => r.ObjectId == Linetype);
                var ok = new Button { Name = "OK", Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
                var cancel = new Button { Name = "Cancel", Text = "Cancel", DialogResult = DialogResult.Cancel, Dock = DockStyle.Bottom };
                form.Controls.AddRange(new Control[] { list, ok, cancel });
                form.AcceptButton = ok; form.CancelButton = cancel;
                var result = form.ShowDialog();
                if (result == DialogResult.OK && list.SelectedIndex >= 0) Linetype = records[list.SelectedIndex].ObjectId;
                return result == DialogResult.OK && list.SelectedIndex >= 0 ? DialogResult.OK : DialogResult.Cancel;
            }
        }
    }
}
