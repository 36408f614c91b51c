// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.Cell: a block attribute value of the cell's first
// content (the actuation chart, 028).
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Cell
    {
        public void SetBlockAttributeValue(ObjectId attDefId, string value) => Contents[0].SetBlockAttributeValue(attDefId, value);
    }
}
