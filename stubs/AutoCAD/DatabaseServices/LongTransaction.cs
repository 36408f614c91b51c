// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.LongTransaction: an in-place reference edit
// session (REFEDIT), with the block definition being edited.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class LongTransaction : DBObject
    {
        public ObjectId OriginBlock { get => Get<ObjectId>("OriginBlock"); set => Set("OriginBlock", value); }
    }
}
