// Stand-in for AutoCAD's Autodesk.AutoCAD.Runtime.SystemObjects: the dynamic linker of the application.
namespace Autodesk.AutoCAD.Runtime
{
    public static partial class SystemObjects
    {
        public static DynamicLinker DynamicLinker { get; } = new DynamicLinker();
    }
}
