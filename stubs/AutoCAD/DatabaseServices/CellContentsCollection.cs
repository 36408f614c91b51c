// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.CellContentsCollection: the contents of a cell (one, its text).
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class CellContentsCollection
    {
        private readonly Cell cell;
        internal CellContentsCollection(Cell cell) { this.cell = cell; }
        public int Count => 1;
        public CellContent this[int index] => index == 0 ? new CellContent(cell) : throw new Runtime.Exception(Runtime.ErrorStatus.InvalidIndex);
    }
}
