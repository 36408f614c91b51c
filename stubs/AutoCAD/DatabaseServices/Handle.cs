// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.Handle: an object's persistent number, shown in hex.
using System;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial struct Handle : IComparable<Handle>
    {
        public Handle(long value) { Value = value; }
        public long Value { get; }
        public int CompareTo(Handle o) => Value.CompareTo(o.Value);
        public static bool operator ==(Handle a, Handle b) => a.Value == b.Value;
        public static bool operator !=(Handle a, Handle b) => a.Value != b.Value;
        public override bool Equals(object o) => o is Handle h && h.Value == Value;
        public override int GetHashCode() => Value.GetHashCode();
        public override string ToString() => Value.ToString("X");
    }
}
