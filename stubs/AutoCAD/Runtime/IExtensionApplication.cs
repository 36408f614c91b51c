// Stand-in for AutoCAD's Autodesk.AutoCAD.Runtime.IExtensionApplication: a plug-in's start and end.
namespace Autodesk.AutoCAD.Runtime
{
    public interface IExtensionApplication
    {
        void Initialize();
        void Terminate();
    }
}
