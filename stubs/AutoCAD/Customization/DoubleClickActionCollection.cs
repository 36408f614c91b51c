// Stand-in for AutoCAD's Autodesk.AutoCAD.Customization.DoubleClickActionCollection.
using System.Collections.ObjectModel;
namespace Autodesk.AutoCAD.Customization
{
    public partial class DoubleClickActionCollection : Collection<DoubleClickAction>
    {
        public void Remove(int index) => RemoveAt(index);
    }
}
