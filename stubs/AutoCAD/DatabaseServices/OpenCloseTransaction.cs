// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.OpenCloseTransaction.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class OpenCloseTransaction : Transaction
    {
        internal OpenCloseTransaction(TransactionManager tm) : base(tm) { }
    }
}
