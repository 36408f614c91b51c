// Part of the stand-in for AutoCAD's Autodesk.AutoCAD.Customization.MacroGroupCollection: whether a group of the
// name is there.
using System.Linq;
namespace Autodesk.AutoCAD.Customization
{
    public partial class MacroGroupCollection
    {
        public bool Contains(string name) => this.Any(g => g.Name == name);
    }
}
