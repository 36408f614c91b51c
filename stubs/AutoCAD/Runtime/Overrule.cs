// Stand-in for AutoCAD's Autodesk.AutoCAD.Runtime.Overrule: the base of overrules. The host draws nothing and
// shows no grips, so an overrule changes nothing it shows; Overruling is the global switch.
namespace Autodesk.AutoCAD.Runtime
{
    public abstract partial class Overrule : RXObject
    {
        public static bool Overruling { get; set; }
    }
}
