// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.DynamicBlockReferenceProperty: one property of a
// dynamic block reference. The stand-in has no dynamic blocks, so none is ever listed.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class DynamicBlockReferenceProperty
    {
        public string PropertyName { get; internal set; } = "";
        public object Value { get; set; }
    }
}
