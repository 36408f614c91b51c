// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.DBText: single-line text. The stand-in has no
// fonts; a character is taken as 0.6 of the height wide (times the width factor) for extents.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class DBText : Entity
    {
        public Point3d Position { get => Get("Position", Point3d.Origin); set => Set("Position", value); }
        public Point3d AlignmentPoint { get => Get("AlignmentPoint", Position); set => Set("AlignmentPoint", value); }
        public string TextString { get => Get("TextString", ""); set => Set("TextString", value); }
        public double Height { get => Get("Height", 2.5); set => Set("Height", value); }
        public double Rotation { get => Get("Rotation", 0.0); set => Set("Rotation", value); }
        public double WidthFactor { get => Get("WidthFactor", 1.0); set => Set("WidthFactor", value); }
        public double Oblique { get => Get("Oblique", 0.0); set => Set("Oblique", value); }
        public double Thickness { get => Get("Thickness", 0.0); set => Set("Thickness", value); }
        public Vector3d Normal { get => Get("Normal", Vector3d.ZAxis); set => Set("Normal", value); }
        public bool IsMirroredInX { get => Get<bool>("IsMirroredInX"); set => Set("IsMirroredInX", value); }
        public bool IsMirroredInY { get => Get<bool>("IsMirroredInY"); set => Set("IsMirroredInY", value); }
        public TextHorizontalMode HorizontalMode { get => Get("HorizontalMode", TextHorizontalMode.TextLeft); set => Set("HorizontalMode", value); }
        public TextVerticalMode VerticalMode { get => Get("VerticalMode", TextVerticalMode.TextBase); set => Set("VerticalMode", value); }
        public bool IsDefaultAlignment => HorizontalMode == TextHorizontalMode.TextLeft && VerticalMode == TextVerticalMode.TextBase;
        public AttachmentPoint Justify
        {
            get
            {
                if (IsDefaultAlignment) return AttachmentPoint.BaseLeft;
                int h = (int)HorizontalMode, v = (int)VerticalMode;
                if (HorizontalMode == TextHorizontalMode.TextAlign) return AttachmentPoint.BaseAlign;
                if (HorizontalMode == TextHorizontalMode.TextFit) return AttachmentPoint.BaseFit;
                if (HorizontalMode == TextHorizontalMode.TextMid) return AttachmentPoint.BaseMid;
                if (v == 0) return (AttachmentPoint)(20 + h);
                return (AttachmentPoint)((3 - v) * 3 + 1 + h);
            }
            set
            {
                int j = (int)value;
                if (j >= 1 && j <= 9) { VerticalMode = (TextVerticalMode)(3 - (j - 1) / 3); HorizontalMode = (TextHorizontalMode)((j - 1) % 3); }
                else if (j >= 20 && j <= 22) { VerticalMode = TextVerticalMode.TextBase; HorizontalMode = (TextHorizontalMode)(j - 20); }
                else if (value == AttachmentPoint.BaseAlign) { VerticalMode = TextVerticalMode.TextBase; HorizontalMode = TextHorizontalMode.TextAlign; }
                else if (value == AttachmentPoint.BaseFit) { VerticalMode = TextVerticalMode.TextBase; HorizontalMode = TextHorizontalMode.TextFit; }
                else { VerticalMode = TextVerticalMode.TextBase; HorizontalMode = TextHorizontalMode.TextMid; }
            }
        }
        public ObjectId TextStyleId
        {
            get { var id = Get<ObjectId>("TextStyleId"); return id.IsNull && Db != null ? Db.Textstyle : id; }
            set => Set("TextStyleId", value);
        }
        public string TextStyleName => (TextStyleId.Target as SymbolTableRecord)?.Name ?? "Standard";
        /// <summary>
        /// Does nothing in this stub, so Position and AlignmentPoint stay exactly as they were set.
        /// AutoCAD's AdjustAlignment recomputes the position from the alignment point for text
        /// whose justification is not the default.
        /// </summary>
        public void AdjustAlignment(Database db) { }
        /// <summary>Width of the text by the stand-in's font metric.</summary>
        internal double TextWidth => TextString.Length * Height * 0.6 * WidthFactor;
        internal override IEnumerable<Point3d> BoundingPoints()
        {
            double w = TextWidth, h = Height;
            double x0 = HorizontalMode == TextHorizontalMode.TextCenter || HorizontalMode == TextHorizontalMode.TextMid ? -w / 2 : HorizontalMode == TextHorizontalMode.TextRight ? -w : 0;
            double y0 = VerticalMode == TextVerticalMode.TextTop ? -h : VerticalMode == TextVerticalMode.TextVerticalMid || HorizontalMode == TextHorizontalMode.TextMid ? -h / 2 : 0;
            var basePt = IsDefaultAlignment ? Position : AlignmentPoint;
            var m = Matrix3d.Rotation(Rotation, Vector3d.ZAxis, basePt);
            return new[] { new Point3d(basePt.X + x0, basePt.Y + y0, basePt.Z), new Point3d(basePt.X + x0 + w, basePt.Y + y0, basePt.Z),
                           new Point3d(basePt.X + x0, basePt.Y + y0 + h, basePt.Z), new Point3d(basePt.X + x0 + w, basePt.Y + y0 + h, basePt.Z) }
                   .Select(p => p.TransformBy(m));
        }
        /// <summary>
        /// Only one scale factor and the angle in the XY plane are taken from the matrix, and
        /// Normal, Oblique and the mirror flags stay as they were. AutoCAD's DBText also carries
        /// the normal along and rejects a non-uniform scale with eCannotScaleNonUniformly. For
        /// example, Rotation 0 under a quarter turn about Z maps (1,0,0) to (0,1,0), so Rotation
        /// becomes π/2. A negative angle is lifted by 2π.
        /// </summary>
        public override void TransformBy(Matrix3d m)
        {
            var dir = new Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0).TransformBy(m);
            Height *= m.GetScale();
            Position = Position.TransformBy(m);
            if (F.ContainsKey("AlignmentPoint")) AlignmentPoint = AlignmentPoint.TransformBy(m);
            var a = Math.Atan2(dir.Y, dir.X); Rotation = a < 0 ? a + 2 * Math.PI : a;
        }
    }
}
