// Stand-in for AutoCAD's Autodesk.AutoCAD.Customization.MacroGroupCollection.
using System.Collections.ObjectModel;
namespace Autodesk.AutoCAD.Customization
{
    public partial class MacroGroupCollection : Collection<MacroGroup>
    {
        public void Remove(int index) => RemoveAt(index);
    }
}
