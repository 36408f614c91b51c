// Stand-in for AutoCAD's Autodesk.AutoCAD.Runtime.RXObject: the run-time class of a .NET type.
namespace Autodesk.AutoCAD.Runtime
{
    public abstract partial class RXObject
    {
        public static RXClass GetClass(System.Type type) => RXClass.GetClass(type);
    }
}
