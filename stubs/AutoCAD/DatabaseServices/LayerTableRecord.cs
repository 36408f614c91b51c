// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.LayerTableRecord.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class LayerTableRecord : SymbolTableRecord
    {
        public Colors.Color Color { get => Get("Color", Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, 7)); set => Set("Color", value); }
        public bool IsOff { get => Get<bool>("IsOff"); set => Set("IsOff", value); }
        public bool IsFrozen { get => Get<bool>("IsFrozen"); set => Set("IsFrozen", value); }
        public bool IsLocked { get => Get<bool>("IsLocked"); set => Set("IsLocked", value); }
        public bool IsHidden { get => Get<bool>("IsHidden"); set => Set("IsHidden", value); }
        public bool IsPlottable { get => Get("IsPlottable", true); set => Set("IsPlottable", value); }
        public ObjectId LinetypeObjectId { get => Get<ObjectId>("LinetypeId"); set => Set("LinetypeId", value); }
        public LineWeight LineWeight { get => Get("LineWeight", LineWeight.ByLineWeightDefault); set => Set("LineWeight", value); }
        public string Description { get => Get("Description", ""); set => Set("Description", value); }
    }
}
