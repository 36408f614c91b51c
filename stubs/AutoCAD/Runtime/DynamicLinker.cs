// Stand-in for AutoCAD's Autodesk.AutoCAD.Runtime.DynamicLinker: loads application modules; a managed module is
// loaded as ExtensionLoader does (the host has no ObjectARX modules).
namespace Autodesk.AutoCAD.Runtime
{
    public sealed partial class DynamicLinker
    {
        internal DynamicLinker() { }
        public bool IsModuleLoaded(string fileName) => ExtensionLoader.IsLoaded(fileName);
        public bool LoadModule(string fileName, bool printit, bool asCmd)
        {
            ExtensionLoader.Load(fileName);
            return true;
        }
    }
}
