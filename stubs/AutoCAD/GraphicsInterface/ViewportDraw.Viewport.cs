// Stand-in for AutoCAD's Autodesk.AutoCAD.GraphicsInterface.ViewportDraw: the viewport it draws in.
namespace Autodesk.AutoCAD.GraphicsInterface
{
    public abstract partial class ViewportDraw
    {
        public Viewport Viewport { get; } = new Viewport();
    }
}
