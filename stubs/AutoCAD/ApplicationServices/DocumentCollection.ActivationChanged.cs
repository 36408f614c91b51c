// Stand-in for AutoCAD's Autodesk.AutoCAD.ApplicationServices.DocumentCollection: the event of document
// activation being switched on or off (the host never switches it, so it is not raised).
namespace Autodesk.AutoCAD.ApplicationServices
{
    public sealed partial class DocumentCollection
    {
#pragma warning disable CS0067
        public event DocumentActivationChangedEventHandler DocumentActivationChanged;
#pragma warning restore CS0067
    }
}
