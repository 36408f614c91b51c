// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.CellContent: the text content of a cell, whose
// colour is the cell's content colour.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class CellContent
    {
        private readonly Cell cell;
        internal CellContent(Cell cell) { this.cell = cell; }
        public Colors.Color ContentColor { get => cell.ContentColor; set => cell.ContentColor = value; }
        public string TextString { get => cell.TextString; set => cell.TextString = value; }
    }
}
