// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.Hatch: a filled area; the net list only
// tells it from other entities.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Hatch : Entity { }
}
