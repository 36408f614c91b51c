// Stand-in for AutoCAD's Autodesk.AutoCAD.EditorInput.SelectionFilter: DXF-coded conditions with AutoCAD's
// wildcards and -4 logic groups (<and and> <or or> <not not> <xor xor>), evaluated on entities.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Autodesk.AutoCAD.DatabaseServices;
namespace Autodesk.AutoCAD.EditorInput
{
    public partial class SelectionFilter
    {
        public SelectionFilter(TypedValue[] value) { values = value ?? new TypedValue[0]; }
        private readonly TypedValue[] values;
        public TypedValue[] GetFilter() => values;

        internal bool Matches(Entity e) { int i = 0; return Group(e, ref i, "and", null); }
        private bool Group(Entity e, ref int i, string op, string end)
        {
            var results = new List<bool>();
            while (i < values.Length)
            {
                var v = values[i++];
                if (v.TypeCode == -4)
                {
                    var s = Convert.ToString(v.Value).Trim().ToLowerInvariant();
                    // AutoCAD applies relational operators to the next condition. This stub skips
                    // those without a leading <, and treats ones such as <= as opening a group.
                    if (s.StartsWith("<")) { var o = s.Substring(1); results.Add(Group(e, ref i, o, o + ">")); continue; }
                    if (s == end) break;
                    continue;
                }
                results.Add(Test(e, v));
            }
            switch (op)
            {
                case "or": return results.Any(x => x);
                case "not": return !results.All(x => x);
                case "xor": return results.Count(x => x) == 1;
                default: return results.All(x => x);
            }
        }
        private static bool Test(Entity e, TypedValue v)
        {
            var s = Convert.ToString(v.Value, System.Globalization.CultureInfo.InvariantCulture);
            switch (v.TypeCode)
            {
                case 0: return Wild(e.GetRXClass().DxfName, s);
                case 2: return e is BlockReference br && Wild(br.Name, s);
                case 8: return Wild(e.Layer, s);
                case 6: return Wild(e.Linetype, s);
                case 62: return e.ColorIndex == Convert.ToInt32(v.Value);
                // The entity is not consulted: any entity passes when the value is 0, unlike
                // AutoCAD, which compares the entity's space.
                case 67: return Convert.ToInt32(v.Value) == 0;
                // AutoCAD compares against the entity's layout name; this stub always compares
                // against Model.
                case 410: return Wild("Model", s);
                case 1: return (e is DBText t && Wild(t.TextString, s)) || (e is MText m && Wild(m.Contents, s));
                case 1001:
                    var x = e.XData;
                    return x != null && x.AsArray().Any(tv => tv.TypeCode == 1001 && Wild(Convert.ToString(tv.Value), s));
                // Unlisted group codes pass every entity here, whereas AutoCAD filters on them.
                default: return true;
            }
        }
        /// <summary>AutoCAD wildcard match: * ? # @ . ~ [..] and comma-separated alternatives, ` escapes.</summary>
        internal static bool Wild(string text, string pattern)
        {
            foreach (var alt in Split(pattern))
            {
                var p = alt; bool neg = p.StartsWith("~"); if (neg) p = p.Substring(1);
                var re = new StringBuilder("^");
                for (int i = 0; i < p.Length; i++)
                {
                    char c = p[i];
                    if (c == '`' && i + 1 < p.Length) { re.Append(Regex.Escape(p[++i].ToString())); continue; }
                    switch (c)
                    {
                        case '*': re.Append(".*"); break;
                        case '?': re.Append('.'); break;
                        case '#': re.Append("[0-9]"); break;
                        case '@': re.Append("[A-Za-z]"); break;
                        case '.': re.Append("[^A-Za-z0-9]"); break;
                        case '[':
                            int j = p.IndexOf(']', i + 1);
                            if (j < 0) { re.Append("\\["); break; }
                            var body = p.Substring(i + 1, j - i - 1); if (body.StartsWith("~")) body = "^" + body.Substring(1);
                            re.Append('[').Append(body.Replace("\\", "\\\\")).Append(']'); i = j; break;
                        default: re.Append(Regex.Escape(c.ToString())); break;
                    }
                }
                re.Append('$');
                if (Regex.IsMatch(text ?? "", re.ToString(), RegexOptions.IgnoreCase) != neg) return true;
            }
            return false;
        }
        private static IEnumerable<string> Split(string p)
        {
            var cur = new StringBuilder();
            for (int i = 0; i < p.Length; i++)
            {
                if (p[i] == '`' && i + 1 < p.Length) { cur.Append(p[i]).Append(p[++i]); continue; }
                if (p[i] == ',') { yield return cur.ToString(); cur.Clear(); continue; }
                cur.Append(p[i]);
            }
            yield return cur.ToString();
        }
    }
}
