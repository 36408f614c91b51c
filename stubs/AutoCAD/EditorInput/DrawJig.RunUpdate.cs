// Stand-in for AutoCAD's Autodesk.AutoCAD.EditorInput.DrawJig: after a sample, AutoCAD has the jig draw
// what it shows; the host has no screen, so what is drawn is accepted and not shown.
namespace Autodesk.AutoCAD.EditorInput
{
    public abstract partial class DrawJig
    {
        private sealed class Screen : GraphicsInterface.WorldDraw { }
        internal override void RunUpdate() => WorldDraw(new Screen());
    }
}
