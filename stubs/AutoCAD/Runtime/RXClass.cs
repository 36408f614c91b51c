// Stand-in for AutoCAD's Autodesk.AutoCAD.Runtime.RXClass: run-time class of an object, with its DXF name.
using System;
using System.Collections.Generic;
namespace Autodesk.AutoCAD.Runtime
{
    public partial class RXClass : RXObject
    {
        private static readonly Dictionary<Type, RXClass> Classes = new Dictionary<Type, RXClass>();
        private static readonly Dictionary<string, string> DxfNames = new Dictionary<string, string>
        {
            ["BlockReference"] = "INSERT", ["Line"] = "LINE", ["Polyline"] = "LWPOLYLINE", ["DBText"] = "TEXT",
            ["MText"] = "MTEXT", ["Circle"] = "CIRCLE", ["Arc"] = "ARC", ["DBPoint"] = "POINT",
            ["AttributeReference"] = "ATTRIB", ["AttributeDefinition"] = "ATTDEF", ["Table"] = "ACAD_TABLE",
            ["Ellipse"] = "ELLIPSE", ["Hatch"] = "HATCH", ["Solid"] = "SOLID", ["Xrecord"] = "XRECORD",
            ["DBDictionary"] = "DICTIONARY", ["Leader"] = "LEADER", ["MLeader"] = "MULTILEADER", ["Spline"] = "SPLINE",
            ["Polyline2d"] = "POLYLINE", ["Wipeout"] = "WIPEOUT", ["RotatedDimension"] = "DIMENSION", ["AlignedDimension"] = "DIMENSION",
        };
        private RXClass(Type t) { Type = t; }
        public Type Type { get; }
        /// <summary>
        /// This gives AcDbDBText for DBText, where AutoCAD names it AcDbText.
        /// </summary>
        public string Name => "AcDb" + Type.Name;
        /// <summary>
        /// A type not in the table gets its upper-cased name, so Face gives FACE, not AutoCAD's
        /// 3DFACE.
        /// </summary>
        public string DxfName => DxfNames.TryGetValue(Type.Name, out var n) ? n : Type.Name.ToUpperInvariant();
        public RXClass MyParent => Type.BaseType == null || Type.BaseType == typeof(object) ? null : GetClass(Type.BaseType);
        public bool IsDerivedFrom(RXClass other) => other.Type.IsAssignableFrom(Type);
        public static RXClass GetClass(Type t)
        {
            lock (Classes)
            {
                if (!Classes.TryGetValue(t, out var c)) Classes[t] = c = new RXClass(t);
                return c;
            }
        }
        public override string ToString() => Name;
    }
}
