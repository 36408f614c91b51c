// Stand-in for AutoCAD's COM application object (Autodesk.AutoCAD.Interop.AcadApplication): the active document
// and a zoom to the drawing's extents, kept in the active viewport's record (the host shows no view).
using System;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.Interop
{
    public partial class AcadApplication
    {
        public AcadDocument ActiveDocument
        {
            get { var d = ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument; return d == null ? null : new AcadDocument(d); }
        }
        public void ZoomExtents()
        {
            var doc = ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            if (doc == null) return;
            var db = doc.Database;
            db.UpdateExt(true);
            if (db.Extmin.X > db.Extmax.X) return;
            var vp = (ViewportTableRecord)doc.Editor.ActiveViewportId.Target;
            double ratio = vp.Width / vp.Height, w = db.Extmax.X - db.Extmin.X, h = db.Extmax.Y - db.Extmin.Y;
            vp.Height = Math.Max(h, w / ratio);
            vp.Width = vp.Height * ratio;
            vp.CenterPoint = new Point2d((db.Extmin.X + db.Extmax.X) / 2, (db.Extmin.Y + db.Extmax.Y) / 2);
        }
    }
}
