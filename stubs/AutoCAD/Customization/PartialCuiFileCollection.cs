// Stand-in for AutoCAD's Autodesk.AutoCAD.Customization.PartialCuiFileCollection: the partial customization files
// loaded with a main one, by their full file names.
using System.Collections.ObjectModel;
namespace Autodesk.AutoCAD.Customization
{
    public partial class PartialCuiFileCollection : Collection<string>
    {
    }
}
