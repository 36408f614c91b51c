// Stand-in for AutoCAD's Autodesk.AutoCAD.Colors.Color: colours compare by value.
namespace Autodesk.AutoCAD.Colors
{
    public sealed partial class Color
    {
        public static bool operator ==(Color a, Color b) => ReferenceEquals(a, b) || (!ReferenceEquals(a, null) && a.Equals(b));
        public static bool operator !=(Color a, Color b) => !(a == b);
    }
}
