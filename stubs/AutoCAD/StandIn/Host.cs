// Part of the AutoCAD stand-in: what AutoCAD itself does for a plug-in. It opens drawings, NETLOADs plug-in
// assemblies (calling each IExtensionApplication.Initialize and registering every CommandMethod), and runs
// command lines: a line names a command (case-insensitive, a leading "_" or "." ignored) and the command's
// prompts read the next lines. Built-in commands: LIST, SAVE file, ERASE, LINE, RECTANG, TEXT, EATTEDIT,
// CLICK handle (a pick with no command running), QUIT.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using App = Autodesk.AutoCAD.ApplicationServices.Core.Application;
namespace Autodesk.AutoCAD.StandIn
{
    public static partial class Host
    {
        private static readonly Dictionary<string, MethodInfo> commands = new Dictionary<string, MethodInfo>(StringComparer.OrdinalIgnoreCase);
        private static readonly Dictionary<(Document, Type), object> instances = new Dictionary<(Document, Type), object>();
        private static readonly List<Assembly> loaded = new List<Assembly>();
        private static readonly List<string> queued = new List<string>();
        private static readonly List<string> folders = new List<string>();
        /// <summary>Built-in commands that the host program adds: the name, and what runs with the rest of the line.</summary>
        public static readonly Dictionary<string, Action<Document, string>> BuiltIns = new Dictionary<string, Action<Document, string>>(StringComparer.OrdinalIgnoreCase);
        public static IEnumerable<string> CommandNames => commands.Keys.OrderBy(k => k);
        public static bool HasCommand(string name) => commands.ContainsKey(Clean(name));

        static Host()
        {
            AppDomain.CurrentDomain.AssemblyResolve += (s, e) =>
            {
                var name = new AssemblyName(e.Name).Name;
                foreach (var a in AppDomain.CurrentDomain.GetAssemblies()) if (a.GetName().Name == name) return a;
                foreach (var f in folders)
                    foreach (var ext in new[] { ".dll", ".exe" })
                        if (File.Exists(Path.Combine(f, name + ext))) return Assembly.LoadFrom(Path.Combine(f, name + ext));
                return null;
            };
        }

        /// <summary>A new drawing (or the given file) becomes the active document.</summary>
        public static Document Open(string drawing = null) =>
            string.IsNullOrEmpty(drawing) ? App.DocumentManager.Add(QNewTemplateFile) : App.DocumentManager.Open(drawing, false);

        /// <summary>NETLOAD: loads the assembly, starts its IExtensionApplication classes, registers its commands.</summary>
        public static void Load(string path)
        {
            path = Path.GetFullPath(path);
            var folder = Path.GetDirectoryName(path);
            if (!folders.Contains(folder)) folders.Add(folder);
            var asm = Assembly.LoadFrom(path);
            if (loaded.Contains(asm)) return;
            loaded.Add(asm);
            Type[] types;
            try { types = asm.GetTypes(); }
            catch (ReflectionTypeLoadException e) { types = e.Types.Where(t => t != null).ToArray(); }
            foreach (var t in types)
                foreach (var m in t.GetMethods(BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static | BindingFlags.DeclaredOnly))
                {
                    // A method whose signature names a type that this runtime lacks (WPF's, under Mono) is no command.
                    object[] attributes;
                    try { attributes = m.GetCustomAttributes(typeof(CommandMethodAttribute), false); }
                    catch (FileNotFoundException) { continue; }
                    foreach (CommandMethodAttribute a in attributes) commands[Clean(a.GlobalName)] = m;
                }
            foreach (var t in types.Where(t => typeof(IExtensionApplication).IsAssignableFrom(t) && !t.IsAbstract && !t.IsInterface))
            {
                try { ((IExtensionApplication)Activator.CreateInstance(t, true)).Initialize(); }
                catch (System.Exception e) { HostIO.WriteLine("Initialize of " + t.FullName + " failed: " + (e.InnerException ?? e).Message); }
            }
        }

        private static string Clean(string name) => name.Trim().TrimStart('_', '.').TrimStart('_', '.');

        /// <summary>Input sent to the command line as if typed: a space or a return ends each word (a command name or
        /// an answer), a ^C (character 3) cancels; a word left without an ending is entered too.</summary>
        internal static void Queue(string text)
        {
            var word = new System.Text.StringBuilder();
            foreach (var c in text)
            {
                if (c == ' ' || c == '\r' || c == '\n') { queued.Add(word.ToString()); word.Clear(); }
                else if (c == '\u0003') { if (word.Length > 0) queued.Add(word.ToString()); word.Clear(); queued.Add(Cancel); }
                else word.Append(c);
            }
            if (word.Length > 0) queued.Add(word.ToString());
        }
        private const string Cancel = "*Cancel*";

        /// <summary>Runs one command line; false for an unknown command. Queued input runs after it.</summary>
        public static bool Run(string line)
        {
            var ok = RunOne(line);
            if (line.Trim() == Cancel)   // Esc typed at the Command prompt empties the selection of the picks
            {
                var ed = App.DocumentManager.MdiActiveDocument.Editor;
                ed.SetImpliedSelection((ObjectId[])null);
                ed.RaiseEnteringQuiescentState();
            }
            RunQueued();
            App.RaiseIdle();
            return ok;
        }

        /// <summary>What was sent to the command line runs as typed input: each word left after a command has read
        /// its answers names the next command.</summary>
        private static void RunQueued()
        {
            while (true)
            {
                HostIO.Prepend(queued); queued.Clear();
                var next = HostIO.TakePending();
                if (next == null) return;
                RunOne(next);
            }
        }

        private static bool RunOne(string line)
        {
            var parts = line.Trim().Split(new[] { ' ' }, 2);
            var name = Clean(parts[0]);
            var arg = parts.Length > 1 ? parts[1].Trim() : "";
            var doc = App.DocumentManager.MdiActiveDocument;
            if (name == "") return true;
            switch (name.ToUpperInvariant())
            {
                case "*CANCEL*": HostIO.WriteLine(Cancel); return true;
                case "LIST": List(doc); return true;
                case "SAVE": case "SAVEAS": case "QSAVE":
                    var file = arg;
                    if (file == "" && doc.IsNamedDrawing) file = doc.Name;
                    if (file == "") { HostIO.Write("\nFile name: "); file = HostIO.ReadLine(); }
                    doc.Database.Save(file); doc.Name = Path.GetFullPath(file); doc.IsNamedDrawing = true;
                    HostIO.WriteLine("Saved " + doc.Name); return true;
                case "ERASE": Erase(doc); return true;
                case "LINE": Line(doc); return true;
                case "REGEN": case "REDRAW": case "QUIT": return true;
                case "ZOOM": HostIO.Write("\n[All/Extents/Window/Previous] <real time>: "); HostIO.ReadLine(); return true;
                case "CLICK": if (Click(doc, arg, out _, Convert.ToInt32(App.GetSystemVariable("PICKADD")) != 0)) doc.Editor.RaiseEnteringQuiescentState(); return true;
                case "DBLCLICK": DoubleClick(doc, arg); return true;
                case "EATTEDIT": Eattedit(doc); return true;
                case "RECTANG": case "RECTANGLE": Rectang(doc); return true;
                case "TEXT": case "DTEXT": Text(doc); return true;
            }
            if (BuiltIns.TryGetValue(name, out var builtIn)) { builtIn(doc, arg); return true; }
            if (!commands.TryGetValue(name, out var m))
            {
                doc?.RaiseUnknown(name);
                HostIO.WriteLine("Unknown command \"" + name.ToUpperInvariant() + "\".  Press F1 for help.");
                return false;
            }
            var global = ((CommandMethodAttribute)m.GetCustomAttributes(typeof(CommandMethodAttribute), false)[0]).GlobalName.ToUpperInvariant();
            doc?.RaiseWillStart(global);
            try
            {
                object target = null;
                if (!m.IsStatic)
                {
                    var key = (doc, m.DeclaringType);
                    if (!instances.TryGetValue(key, out target)) instances[key] = target = Activator.CreateInstance(m.DeclaringType, true);
                }
                m.Invoke(target, null);
                doc?.RaiseEnded(global);
            }
            catch (System.Exception e) when (e is TargetInvocationException || e is MissingMethodException)
            {
                // An error in the command, or its class that cannot be made: reported, and the command line goes on.
                var error = e.InnerException ?? e;
                HostIO.WriteLine("\n; error: " + error.GetType().Name + ": " + error.Message);
                doc?.RaiseFailed(global);
            }
            return true;
        }

        /// <summary>Editor.Command: the first value names the command, the others answer its prompts.</summary>
        internal static void RunScripted(object[] values)
        {
            if (values == null || values.Length == 0) return;
            HostIO.Prepend(values.Skip(1).Select(Answer));
            RunOne(Convert.ToString(values[0], CultureInfo.InvariantCulture));
        }
        private static string Answer(object v)
        {
            switch (v)
            {
                case Point3d p: return p.X.ToString("R", CultureInfo.InvariantCulture) + "," + p.Y.ToString("R", CultureInfo.InvariantCulture) + "," + p.Z.ToString("R", CultureInfo.InvariantCulture);
                case ObjectId id: return id.Handle.ToString();
                case IFormattable f: return f.ToString(null, CultureInfo.InvariantCulture);
                default: return Convert.ToString(v);
            }
        }

        /// <summary>Runs command lines from the host's input until QUIT or its end.</summary>
        public static void Loop()
        {
            while (true)
            {
                RunQueued();
                HostIO.Write("\nCommand: ");
                var line = HostIO.ReadLine();
                if (line == null || line.Trim().Equals("QUIT", StringComparison.OrdinalIgnoreCase)) break;
                Run(line);
            }
            App.RaiseQuit();
        }

        /// <summary>LIST: every entity of model space with its layer, position, block, attributes and XData.</summary>
        public static void List(Document doc)
        {
            var ms = (BlockTableRecord)doc.Database.CurrentSpaceId.Target;
            int n = 0;
            foreach (ObjectId id in ms)
            {
                var e = (Entity)id.Target; n++;
                var s = e.GetRXClass().DxfName + " handle " + e.Handle + " layer \"" + e.Layer + "\"" + (e.Visible ? "" : " hidden");
                switch (e)
                {
                    case BlockReference b: s += " block \"" + b.Name + "\" at " + b.Position + " rotation " + Deg(b.Rotation) + " scale " + b.ScaleFactors; break;
                    case Line l: s += " from " + l.StartPoint + " to " + l.EndPoint; break;
                    case Polyline p: s += " vertices " + string.Join(" ", Enumerable.Range(0, p.NumberOfVertices).Select(i => p.GetPoint2dAt(i).ToString())) + (p.Closed ? " closed" : ""); break;
                    case Circle c: s += " center " + c.Center + " radius " + c.Radius.ToString(CultureInfo.InvariantCulture); break;
                    case Arc a: s += " center " + a.Center + " radius " + a.Radius.ToString(CultureInfo.InvariantCulture); break;
                    case DBText t: s += " \"" + t.TextString + "\" at " + t.Position; break;
                    case MText t: s += " \"" + t.Contents + "\" at " + t.Location; break;
                    case DBPoint p: s += " at " + p.Position; break;
                }
                HostIO.WriteLine(s);
                if (e is BlockReference br)
                    foreach (ObjectId aid in br.AttributeCollection)
                    {
                        var a = (AttributeReference)aid.Target;
                        HostIO.WriteLine("    attribute " + a.Tag + " = \"" + a.TextString + "\"" + (a.Invisible ? " (invisible)" : ""));
                    }
                if (e is Table tb) ListTable(tb);
                var x = e.XData;
                if (x != null) HostIO.WriteLine("    xdata " + XDataText(x.AsArray()));
            }
            HostIO.WriteLine(n + " entities in model space");
        }
        /// <summary>XData as code=value; consecutive binary chunks are joined and shown as their UTF-8 text.</summary>
        private static string XDataText(TypedValue[] values)
        {
            var parts = new List<string>();
            for (int i = 0; i < values.Length; i++)
            {
                if (!(values[i].Value is byte[]))
                {
                    parts.Add(values[i].TypeCode + "=" + Convert.ToString(values[i].Value, CultureInfo.InvariantCulture));
                    continue;
                }
                var bytes = new List<byte>();
                int code = values[i].TypeCode;
                for (; i < values.Length && values[i].Value is byte[] b; i++) bytes.AddRange(b);
                i--;
                var text = System.Text.Encoding.UTF8.GetString(bytes.ToArray());
                parts.Add(code + "=" + (text.All(c => !char.IsControl(c) || char.IsWhiteSpace(c)) ? "\"" + text.Replace("\r", "").Replace("\n", " ") + "\"" : "<" + bytes.Count + " bytes>"));
            }
            return string.Join(" ", parts);
        }
        private static string Deg(double r) => (r * 180 / Math.PI).ToString("0.##", CultureInfo.InvariantCulture);
    }
}
