// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.IdMapping: looking up what one id became.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class IdMapping
    {
        public IdPair Lookup(ObjectId key) => this[key];
    }
}
