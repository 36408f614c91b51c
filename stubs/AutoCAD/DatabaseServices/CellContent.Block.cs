// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.CellContent: a block shown in a cell, with its
// scale and attribute values, kept in the table's custom data of that cell (the actuation chart, 028).
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class CellContent
    {
        private object Data(string key, object none) => cell.T.Bag("Custom").TryGetValue(cell.Where + "|" + key, out var v) ? v : none;
        private void SetData(string key, object value) => cell.T.Bag("Custom", true)[cell.Where + "|" + key] = value;
        public ObjectId BlockTableRecordId { get => (ObjectId)Data("Block", ObjectId.Null); set => SetData("Block", value); }
        public double Scale { get => (double)Data("BlockScale", 1.0); set => SetData("BlockScale", value); }
        public bool IsAutoScale { get => (bool)Data("BlockAutoScale", true); set => SetData("BlockAutoScale", value); }
        /// <summary>The value of the block's attribute that the given attribute definition describes.</summary>
        public void SetBlockAttributeValue(ObjectId attDefId, string value) => SetData("BlockAttribute " + attDefId.Handle, value);
    }
}
