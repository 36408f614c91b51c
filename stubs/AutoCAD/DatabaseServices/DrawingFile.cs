// Part of the AutoCAD stand-in: its own plain-text (XML) drawing format, written and read for any file
// extension the add-in uses (.dwg, .dwt). Every object is written as its class and its named fields.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.DatabaseServices
{
    internal static partial class DrawingFile
    {
        private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        public static void Save(Database db, string path)
        {
            var root = new XElement("drawing", new XAttribute("format", "autocad-stand-in 1"), new XAttribute("handseed", db.NextHandle.ToString("X")));
            root.Add(new XElement("header", db.Header.Select(kv => Field(kv.Key, kv.Value))));
            foreach (var o in db.Objects.Values.OrderBy(o => o.H))
                root.Add(new XElement("object", new XAttribute("handle", o.H.ToString("X")), new XAttribute("class", o.GetType().FullName),
                    o.F.Where(kv => kv.Value != null).Select(kv => Field(kv.Key, kv.Value))));
            var dir = Path.GetDirectoryName(Path.GetFullPath(path));
            if (!Directory.Exists(dir)) Directory.CreateDirectory(dir);
            new XDocument(root).Save(path);
        }

        public static void Load(Database db, string path)
        {
            XDocument doc;
            // A genuine DWG file is binary rather than XML, so it fails here with
            // InvalidDwgVersion even though AutoCAD would open it.
            try { doc = XDocument.Load(path); }
            catch (Exception e) when (!(e is FileNotFoundException)) { throw new Runtime.Exception(Runtime.ErrorStatus.InvalidDwgVersion, path + ": not a drawing of the stand-in (" + e.Message + ")"); }
            var root = doc.Root;
            db.Objects.Clear();
            db.Header.Clear();
            foreach (var f in root.Element("header").Elements("f")) db.Header[(string)f.Attribute("n")] = Decode(db, f);
            var asm = typeof(DrawingFile).Assembly;
            foreach (var e in root.Elements("object"))
            {
                var t = asm.GetType((string)e.Attribute("class"), true);
                var o = (DBObject)Activator.CreateInstance(t, true);
                o.F.Clear();
                foreach (var f in e.Elements("f")) o.F[(string)f.Attribute("n")] = Decode(db, f);
                o.H = long.Parse((string)e.Attribute("handle"), NumberStyles.HexNumber);
                o.Db = db;
                db.Objects[o.H] = o;
            }
            db.NextHandle = long.Parse((string)root.Attribute("handseed"), NumberStyles.HexNumber);
        }

        private static XElement Field(string name, object v) { var e = Encode(v); e.Name = "f"; e.SetAttributeValue("n", name); return e; }

        private static string D(double d) => d.ToString("R", Inv);
        private static double PD(string s) => double.Parse(s, Inv);
        private static double[] PDs(string s) => s.Split(',').Select(PD).ToArray();

        public static XElement Encode(object v)
        {
            switch (v)
            {
                case null: return new XElement("v", new XAttribute("t", "null"));
                case string s: return new XElement("v", new XAttribute("t", "s"), s);
                case double d: return new XElement("v", new XAttribute("t", "d"), D(d));
                case int i: return new XElement("v", new XAttribute("t", "i"), i);
                case short h: return new XElement("v", new XAttribute("t", "h"), h);
                case long l: return new XElement("v", new XAttribute("t", "l"), l);
                case bool b: return new XElement("v", new XAttribute("t", "b"), b);
                case byte y: return new XElement("v", new XAttribute("t", "y"), y);
                case Point3d p: return new XElement("v", new XAttribute("t", "P"), D(p.X) + "," + D(p.Y) + "," + D(p.Z));
                case Point2d p: return new XElement("v", new XAttribute("t", "p"), D(p.X) + "," + D(p.Y));
                case Vector3d p: return new XElement("v", new XAttribute("t", "V"), D(p.X) + "," + D(p.Y) + "," + D(p.Z));
                case Scale3d p: return new XElement("v", new XAttribute("t", "S"), D(p.X) + "," + D(p.Y) + "," + D(p.Z));
                case Matrix3d m: return new XElement("v", new XAttribute("t", "M"), string.Join(",", m.ToArray().Select(D)));
                case ObjectId id: return new XElement("v", new XAttribute("t", "O"), id.IsNull ? "0" : id.Handle.ToString());
                case Colors.Color c: return new XElement("v", new XAttribute("t", "C"), Colors.Color.Encode(c));
                case Enum en: return new XElement("v", new XAttribute("t", "E"), new XAttribute("type", en.GetType().FullName), Convert.ToInt64(en));
                case byte[] bytes: return new XElement("v", new XAttribute("t", "B"), Convert.ToBase64String(bytes));
                case List<ObjectId> ids: return new XElement("v", new XAttribute("t", "OL"), string.Join(" ", ids.Select(x => x.IsNull ? "0" : x.Handle.ToString())));
                case List<string> strs: return new XElement("v", new XAttribute("t", "SL"), strs.Select(x => new XElement("s", x)));
                case List<TypedValue> tvs: return new XElement("v", new XAttribute("t", "TV"), tvs.Select(x => { var e = Encode(x.Value); e.Name = "tv"; e.SetAttributeValue("c", x.TypeCode); return e; }));
                case SortedDictionary<string, ObjectId> dict: return new XElement("v", new XAttribute("t", "OD"), dict.Select(kv => new XElement("e", new XAttribute("k", kv.Key), kv.Value.Handle.ToString())));
                case List<PolylineVertex> vs: return new XElement("v", new XAttribute("t", "PV"), string.Join(";", vs.Select(x => string.Join(",", new[] { x.Point.X, x.Point.Y, x.Bulge, x.StartWidth, x.EndWidth }.Select(D)))));
                case List<List<string>> grid: return new XElement("v", new XAttribute("t", "G"), grid.Select(r => new XElement("r", r.Select(x => new XElement("s", x)))));
                case Dictionary<string, object> bag: return new XElement("v", new XAttribute("t", "F"), bag.Select(kv => Field(kv.Key, kv.Value)));
                default: throw new NotSupportedException("The stand-in's drawing file cannot hold a " + v.GetType());
            }
        }

        public static object Decode(Database db, XElement e)
        {
            var s = e.Value;
            ObjectId Id(string h) => h == "0" ? ObjectId.Null : new ObjectId(db, long.Parse(h, NumberStyles.HexNumber));
            switch ((string)e.Attribute("t"))
            {
                case "null": return null;
                case "s": return s;
                case "d": return PD(s);
                case "i": return int.Parse(s, Inv);
                case "h": return short.Parse(s, Inv);
                case "l": return long.Parse(s, Inv);
                case "b": return bool.Parse(s);
                case "y": return byte.Parse(s, Inv);
                case "P": return new Point3d(PDs(s));
                case "p": return new Point2d(PDs(s));
                case "V": return new Vector3d(PDs(s));
                case "S": { var a = PDs(s); return new Scale3d(a[0], a[1], a[2]); }
                case "M": return new Matrix3d(PDs(s));
                case "O": return Id(s);
                case "C": return Colors.Color.Decode(s);
                case "E": return Enum.ToObject(typeof(DrawingFile).Assembly.GetType((string)e.Attribute("type"), true), long.Parse(s, Inv));
                case "B": return Convert.FromBase64String(s);
                case "OL": return s.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries).Select(Id).ToList();
                case "SL": return e.Elements("s").Select(x => x.Value).ToList();
                case "TV": return e.Elements("tv").Select(x => new TypedValue((int)x.Attribute("c"), Decode(db, x))).ToList();
                case "OD":
                    {
                        var d = new SortedDictionary<string, ObjectId>(StringComparer.OrdinalIgnoreCase);
                        foreach (var x in e.Elements("e")) d[(string)x.Attribute("k")] = Id(x.Value);
                        return d;
                    }
                case "PV":
                    return s.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries).Select(x => { var a = PDs(x); return new PolylineVertex(new Point2d(a[0], a[1]), a[2], a[3], a[4]); }).ToList();
                case "G": return e.Elements("r").Select(r => r.Elements("s").Select(x => x.Value).ToList()).ToList();
                case "F": return e.Elements("f").ToDictionary(x => (string)x.Attribute("n"), x => Decode(db, x));
                default: throw new NotSupportedException((string)e.Attribute("t"));
            }
        }

        /// <summary>A deep copy of a field bag (lists and dictionaries copied, values shared).</summary>
        public static Dictionary<string, object> CopyFields(Dictionary<string, object> f) => f.ToDictionary(kv => kv.Key, kv => CopyValue(kv.Value));

        public static object CopyValue(object v)
        {
            switch (v)
            {
                case List<ObjectId> l: return new List<ObjectId>(l);
                case List<string> l: return new List<string>(l);
                case List<TypedValue> l: return new List<TypedValue>(l);
                case List<PolylineVertex> l: return new List<PolylineVertex>(l);
                case List<List<string>> g: return g.Select(r => new List<string>(r)).ToList();
                case SortedDictionary<string, ObjectId> d: return new SortedDictionary<string, ObjectId>(d, StringComparer.OrdinalIgnoreCase);
                case Dictionary<string, object> bag: return CopyFields(bag);
                case byte[] b: return b.Clone();
                default: return v;
            }
        }
    }
}
