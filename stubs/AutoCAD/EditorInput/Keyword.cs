// Stand-in for AutoCAD's Autodesk.AutoCAD.EditorInput.Keyword and KeywordCollection: the options a prompt offers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
namespace Autodesk.AutoCAD.EditorInput
{
    public partial class Keyword
    {
        internal Keyword(string global, string local, string display) { GlobalName = global; LocalName = local; DisplayName = display; }
        public string GlobalName { get; set; }
        public string LocalName { get; set; }
        public string DisplayName { get; set; }
        public bool Enabled { get; set; } = true;
        public bool Visible { get; set; } = true;
        public bool IsReadOnly => false;
    }
    public partial class KeywordCollection : IEnumerable
    {
        private readonly List<Keyword> list = new List<Keyword>();
        public void Add(string globalName) => Add(globalName, globalName, globalName);
        public void Add(string globalName, string localName) => Add(globalName, localName, localName);
        public void Add(string globalName, string localName, string displayName) => Add(globalName, localName, displayName, true, true);
        public void Add(string globalName, string localName, string displayName, bool visible, bool enabled) =>
            list.Add(new Keyword(globalName, localName, displayName) { Visible = visible, Enabled = enabled });
        public void Clear() => list.Clear();
        public int Count => list.Count;
        public Keyword this[int i] => list[i];
        public string Default { get; set; } = "";
        /// <summary>
        /// This stub ignores both showNoDefault and Default and returns only the visible display
        /// names in brackets, whereas AutoCAD's GetDisplayString uses the flag.
        /// </summary>
        public string GetDisplayString(bool showNoDefault) => "[" + string.Join("/", list.Where(k => k.Visible).Select(k => k.DisplayName)) + "]";
        public IEnumerator GetEnumerator() => list.GetEnumerator();
        /// <summary>The keyword that the input names: whole name, or the capitals/start of the local or global name.</summary>
        internal Keyword Match(string input)
        {
            if (string.IsNullOrEmpty(input)) return null;
            var s = input.Trim();
            if (s.StartsWith("_")) s = s.Substring(1);
            foreach (var k in list.Where(k => k.Enabled))
                if (string.Equals(k.GlobalName, s, StringComparison.OrdinalIgnoreCase) || string.Equals(k.LocalName, s, StringComparison.OrdinalIgnoreCase)) return k;
            foreach (var k in list.Where(k => k.Enabled))
            {
                var caps = new string((k.LocalName ?? "").Where(char.IsUpper).ToArray());
                if (caps.Length > 0 && string.Equals(caps, s, StringComparison.OrdinalIgnoreCase)) return k;
            }
            var prefixed = list.Where(k => k.Enabled && (k.LocalName ?? "").StartsWith(s, StringComparison.OrdinalIgnoreCase)).ToList();
            return prefixed.Count == 1 ? prefixed[0] : null;
        }
    }
}
