// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.AttributeReference: an attribute's value on a block reference.
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class AttributeReference : DBText
    {
        public AttributeReference() { }
        public AttributeReference(Point3d position, string text, string tag, ObjectId style)
        { F["Position"] = position; F["TextString"] = text; F["Tag"] = tag; F["TextStyleId"] = style; }
        public string Tag { get => Get("Tag", ""); set => Set("Tag", value?.ToUpperInvariant()); }
        public bool Invisible { get => Get<bool>("Invisible"); set => Set("Invisible", value); }
        public bool IsConstant => Get<bool>("Constant");
        public bool LockPositionInBlock { get => Get<bool>("LockPositionInBlock"); set => Set("LockPositionInBlock", value); }
        /// <summary>
        /// Always false here, whereas AutoCAD gives true for a multiline attribute.
        /// </summary>
        public bool IsMTextAttribute => false;
        public int FieldLength { get => Get("FieldLength", 0); set => Set("FieldLength", value); }
        /// <summary>Takes the definition's properties and text, placed by the block reference's transform.</summary>
        public void SetAttributeFromBlock(AttributeDefinition attDef, Matrix3d blockTransform)
        {
            foreach (var k in new[] { "Layer", "Color", "Linetype", "Height", "Rotation", "WidthFactor", "Oblique", "HorizontalMode", "VerticalMode", "TextStyleId", "Invisible", "Tag", "TextString", "LockPositionInBlock", "Constant" })
                if (attDef.F.TryGetValue(k, out var v)) Set(k, v);
            Position = attDef.Position;
            if (attDef.F.ContainsKey("AlignmentPoint")) AlignmentPoint = attDef.AlignmentPoint;
            TransformBy(blockTransform);
        }
        public void SetAttributeFromBlock(Matrix3d blockTransform) => TransformBy(blockTransform);
        /// <summary>
        /// Empty body here, whereas AutoCAD updates the attribute's multiline text.
        /// </summary>
        public void UpdateMTextAttribute() { }
    }
}
