// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.AttributeDefinition: an attribute's tag, prompt and default text in a block.
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class AttributeDefinition : DBText
    {
        public AttributeDefinition() { }
        public AttributeDefinition(Point3d position, string text, string tag, string prompt, ObjectId style)
        { F["Position"] = position; F["TextString"] = text; F["Tag"] = tag; F["Prompt"] = prompt; F["TextStyleId"] = style; }
        public string Tag { get => Get("Tag", ""); set => Set("Tag", value?.ToUpperInvariant()); }
        public string Prompt { get => Get("Prompt", ""); set => Set("Prompt", value); }
        public bool Invisible { get => Get<bool>("Invisible"); set => Set("Invisible", value); }
        public bool Constant { get => Get<bool>("Constant"); set => Set("Constant", value); }
        public bool Verifiable { get => Get<bool>("Verifiable"); set => Set("Verifiable", value); }
        public bool Preset { get => Get<bool>("Preset"); set => Set("Preset", value); }
        public bool LockPositionInBlock { get => Get<bool>("LockPositionInBlock"); set => Set("LockPositionInBlock", value); }
        /// <summary>
        /// Always false here, whereas AutoCAD gives true for a multiline attribute definition.
        /// </summary>
        public bool IsMTextAttributeDefinition => false;
        public int FieldLength { get => Get("FieldLength", 0); set => Set("FieldLength", value); }
    }
}
