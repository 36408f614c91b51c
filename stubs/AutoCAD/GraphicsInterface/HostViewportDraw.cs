// Stand-in for the ViewportDraw that AutoCAD hands to a point monitor: the host's one viewport.
namespace Autodesk.AutoCAD.GraphicsInterface
{
    public partial class HostViewportDraw : ViewportDraw { }
}
