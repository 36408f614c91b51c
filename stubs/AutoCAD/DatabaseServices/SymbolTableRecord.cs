// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.SymbolTableRecord.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public abstract partial class SymbolTableRecord : DBObject
    {
        public string Name { get => Get("Name", ""); set => Set("Name", value); }
        public bool IsDependent => Name.Contains("|");
        /// <summary>
        /// Fixed true, even for dependent names.
        /// </summary>
        public bool IsResolved => true;
    }
}
