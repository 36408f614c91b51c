// Stand-in for AutoCAD's Autodesk.AutoCAD.Colors.Transparency: an alpha value from 0 (clear) to 255 (opaque).
namespace Autodesk.AutoCAD.Colors
{
    public partial struct Transparency
    {
        public Transparency(byte alpha) { Alpha = alpha; }
        public byte Alpha { get; }
    }
}
