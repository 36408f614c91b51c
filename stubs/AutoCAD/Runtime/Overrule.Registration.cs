// Stand-in for AutoCAD's Autodesk.AutoCAD.Runtime.Overrule: registering an overrule for a class, and the
// XData filter that limits it to the entities carrying that application's XData. The host draws nothing
// and shows no grips, so the registered overrules are kept and not called.
using System.Collections.Generic;
namespace Autodesk.AutoCAD.Runtime
{
    public abstract partial class Overrule
    {
        private static readonly List<KeyValuePair<RXClass, Overrule>> Registered = new List<KeyValuePair<RXClass, Overrule>>();
        public string XDataFilter { get; private set; }
        public static void AddOverrule(RXClass targetClass, Overrule overrule, bool addAtHead)
        {
            var pair = new KeyValuePair<RXClass, Overrule>(targetClass, overrule);
            if (addAtHead) Registered.Insert(0, pair); else Registered.Add(pair);
        }
        public static void RemoveOverrule(RXClass targetClass, Overrule overrule) =>
            Registered.RemoveAll(p => p.Key == targetClass && p.Value == overrule);
        public void SetXDataFilter(string appName) => XDataFilter = appName;
    }
}
