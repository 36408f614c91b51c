// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.IdPair: a source id and its clone.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial struct IdPair
    {
        public IdPair(ObjectId key, ObjectId value, bool isCloned, bool isPrimary = false, bool isOwnerXlated = true)
        { Key = key; Value = value; IsCloned = isCloned; IsPrimary = isPrimary; IsOwnerXlated = isOwnerXlated; }
        public ObjectId Key { get; }
        public ObjectId Value { get; }
        public bool IsCloned { get; }
        public bool IsPrimary { get; }
        public bool IsOwnerXlated { get; }
    }
}
