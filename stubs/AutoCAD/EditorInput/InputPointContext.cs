// Stand-in for AutoCAD's Autodesk.AutoCAD.EditorInput.InputPointContext: where the cursor's point is
// drawn.
namespace Autodesk.AutoCAD.EditorInput
{
    public partial class InputPointContext
    {
        public GraphicsInterface.ViewportDraw DrawContext { get; } = new GraphicsInterface.HostViewportDraw();
    }
}
