// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.MText: multi-line text; Text is Contents without
// its format codes. The stand-in's font metric: a character is 0.6 of the height wide.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class MText : Entity
    {
        public string Contents { get => Get("Contents", ""); set => Set("Contents", value); }
        public string Text
        {
            get
            {
                var s = Regex.Replace(Contents, @"\\P", "\n");
                s = Regex.Replace(s, @"\\[A-Za-z][^;\\{}]*;", "");
                return s.Replace("{", "").Replace("}", "");
            }
        }
        public Point3d Location { get => Get("Location", Point3d.Origin); set => Set("Location", value); }
        public double TextHeight { get => Get("TextHeight", 2.5); set => Set("TextHeight", value); }
        public double Width { get => Get("Width", 0.0); set => Set("Width", value); }
        public double Height { get => Get("Height", 0.0); set => Set("Height", value); }
        public double Rotation { get => Get("Rotation", 0.0); set => Set("Rotation", value); }
        public double LineSpacingFactor { get => Get("LineSpacingFactor", 1.0); set => Set("LineSpacingFactor", value); }
        public Vector3d Normal { get => Get("Normal", Vector3d.ZAxis); set => Set("Normal", value); }
        public Vector3d Direction { get => new Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0); set => Rotation = Math.Atan2(value.Y, value.X); }
        public AttachmentPoint Attachment { get => Get("Attachment", AttachmentPoint.TopLeft); set => Set("Attachment", value); }
        /// <summary>
        /// Only sets Attachment and leaves Location as it is, so the text box shifts, unlike
        /// AutoCAD, which also moves the location so the text stays where it was.
        /// </summary>
        public void SetAttachmentMovingLocation(AttachmentPoint value) => Attachment = value;
        public bool BackgroundFill { get => Get<bool>("BackgroundFill"); set => Set("BackgroundFill", value); }
        public bool UseBackgroundColor { get => Get<bool>("UseBackgroundColor"); set => Set("UseBackgroundColor", value); }
        public double BackgroundScaleFactor { get => Get("BackgroundScaleFactor", 1.5); set => Set("BackgroundScaleFactor", value); }
        public ObjectId TextStyleId
        {
            get { var id = Get<ObjectId>("TextStyleId"); return id.IsNull && Db != null ? Db.Textstyle : id; }
            set => Set("TextStyleId", value);
        }
        private string[] Lines => Text.Split('\n');
        public double ActualWidth => Lines.Max(l => l.Length) * TextHeight * 0.6;
        public double ActualHeight => TextHeight * (Lines.Length + (Lines.Length - 1) * 0.667 * LineSpacingFactor);
        internal override IEnumerable<Point3d> BoundingPoints()
        {
            double w = ActualWidth, h = ActualHeight; int a = (int)Attachment;
            double x0 = (a - 1) % 3 == 1 ? -w / 2 : (a - 1) % 3 == 2 ? -w : 0;
            double y0 = a <= 3 ? -h : a <= 6 ? -h / 2 : 0;
            var l = Location; var m = Matrix3d.Rotation(Rotation, Vector3d.ZAxis, l);
            return new[] { new Point3d(l.X + x0, l.Y + y0, l.Z), new Point3d(l.X + x0 + w, l.Y + y0 + h, l.Z),
                           new Point3d(l.X + x0 + w, l.Y + y0, l.Z), new Point3d(l.X + x0, l.Y + y0 + h, l.Z) }.Select(p => p.TransformBy(m));
        }
        public override void TransformBy(Matrix3d m)
        {
            var dir = Direction.TransformBy(m);
            TextHeight *= m.GetScale(); Width *= m.GetScale();
            Location = Location.TransformBy(m);
            var a = Math.Atan2(dir.Y, dir.X); Rotation = a < 0 ? a + 2 * Math.PI : a;
        }
    }
}
