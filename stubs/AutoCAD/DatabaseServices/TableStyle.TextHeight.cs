// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.TableStyle: the row types given as their integer
// flags, as the hose list (014) passes them.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class TableStyle
    {
        public void SetTextHeight(double height, int rowTypes) => SetTextHeight(height, (RowType)rowTypes);
    }
}
