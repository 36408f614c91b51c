// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.ResultBuffer: two buffers are equal when they hold the same values.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class ResultBuffer
    {
        public static bool operator ==(ResultBuffer a, ResultBuffer b) => ReferenceEquals(a, b) || (a is object && a.Equals(b));
        public static bool operator !=(ResultBuffer a, ResultBuffer b) => !(a == b);
    }
}
