// Stand-in for AutoCAD's Autodesk.AutoCAD.EditorInput.Editor: the command line. Prompts print to the host's
// output and read the next line of its input: a point "x,y[,z]", a keyword, a number, a string, entities
// by handle ("1F" or "1F@x,y" with the picked point) or "all"; an empty line takes the default,
// "*Cancel*" or the end of the input cancels.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.StandIn;
namespace Autodesk.AutoCAD.EditorInput
{
    public sealed partial class Editor
    {
        private readonly Document doc;
        internal Editor(Document d) { doc = d; }
        public Document Document => doc;
        private Database Db => doc.Database;
        private ObjectId[] implied = new ObjectId[0];
        private ObjectId[] previous = new ObjectId[0];
        private bool picked;
        public Matrix3d CurrentUserCoordinateSystem { get; set; } = Matrix3d.Identity;
        public bool IsQuiescent => doc.CommandInProgress == "";
        public bool UseCommandLineInterface => true;

        public void WriteMessage(string message) => HostIO.Write(message);
        public void WriteMessage(string message, params object[] parameter) => HostIO.Write(parameter == null || parameter.Length == 0 ? message : string.Format(message, parameter));
        /// <summary>
        /// Regen, UpdateScreen, the two viewport updates and PostCommandPrompt do nothing here,
        /// where AutoCAD redraws the display, syncs tiled viewports with the drawing and re-shows
        /// the prompt.
        /// </summary>
        public void Regen() { }
        public void UpdateScreen() { }
        public void UpdateTiledViewportsFromDatabase() { }
        public void UpdateTiledViewportsInDatabase() { }
        /// <summary>
        /// Returns a new record with this stub's default values on each call, not the view on
        /// screen, and SetCurrentView ignores its argument, where AutoCAD changes the view.
        /// </summary>
        public ViewTableRecord GetCurrentView() => new ViewTableRecord();
        public void SetCurrentView(ViewTableRecord value) { }
        public void PostCommandPrompt() { }

        private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        /// <summary>Asks and reads one line; null means cancel.</summary>
        private static string Ask(string message)
        {
            HostIO.Write("\n" + message.TrimStart('\n') + " ");
            var line = HostIO.ReadLine();
            if (line == null || line.Trim().Equals("*Cancel*", StringComparison.OrdinalIgnoreCase)) { HostIO.WriteLine("*Cancel*"); return null; }
            return line.Trim();
        }
        internal static bool TryPoint(string s, out Point3d p)
        {
            p = Point3d.Origin;
            var parts = s.Split(',');
            if (parts.Length < 2 || parts.Length > 3) return false;
            var v = new double[3];
            for (int i = 0; i < parts.Length; i++) if (!double.TryParse(parts[i].Trim(), NumberStyles.Float, Inv, out v[i])) return false;
            p = new Point3d(v); return true;
        }

        public PromptPointResult GetPoint(string message) => GetPoint(new PromptPointOptions(message));
        public PromptPointResult GetPoint(PromptPointOptions options)
        {
            while (true)
            {
                var s = Ask(options.FullMessage);
                if (s == null) return new PromptPointResult(PromptStatus.Cancel, "", Point3d.Origin);
                if (s == "") { if (options.AllowNone) return new PromptPointResult(PromptStatus.None, "", Point3d.Origin); HostIO.WriteLine("Point or option keyword required."); continue; }
                if (s.StartsWith("@") && options.UseBasePoint && TryPoint(s.Substring(1), out var rel)) return new PromptPointResult(PromptStatus.OK, "", options.BasePoint + rel.GetAsVector());
                if (TryPoint(s, out var p)) return new PromptPointResult(PromptStatus.OK, "", p);
                var k = options.Keywords.Match(s);
                if (k != null) return new PromptPointResult(PromptStatus.Keyword, k.GlobalName, Point3d.Origin);
                if (options.AllowArbitraryInput) return new PromptPointResult(PromptStatus.Keyword, s, Point3d.Origin);
                HostIO.WriteLine("Invalid point.");
            }
        }
        public PromptPointResult GetCorner(string message, Point3d basePoint) => GetPoint(new PromptPointOptions(message) { BasePoint = basePoint, UseBasePoint = true });
        public PromptPointResult GetCorner(PromptCornerOptions options) => GetPoint(new PromptPointOptions(options.Message) { BasePoint = options.BasePoint, UseBasePoint = true, AllowNone = options.AllowNone });

        public PromptResult GetKeywords(string message, params string[] globalKeywords)
        {
            var o = new PromptKeywordOptions(message);
            foreach (var k in globalKeywords) o.Keywords.Add(k);
            return GetKeywords(o);
        }
        public PromptResult GetKeywords(PromptKeywordOptions options)
        {
            while (true)
            {
                var s = Ask(options.FullMessage);
                if (s == null) return new PromptResult(PromptStatus.Cancel, "");
                if (s == "")
                {
                    if (options.Keywords.Default != "") return new PromptResult(PromptStatus.OK, options.Keywords.Match(options.Keywords.Default)?.GlobalName ?? options.Keywords.Default);
                    if (options.AllowNone) return new PromptResult(PromptStatus.None, "");
                    HostIO.WriteLine("Invalid option keyword."); continue;
                }
                var k = options.Keywords.Match(s);
                if (k != null) return new PromptResult(PromptStatus.OK, k.GlobalName);
                if (options.AllowArbitraryInput) return new PromptResult(PromptStatus.OK, s);
                HostIO.WriteLine("Invalid option keyword.");
            }
        }

        public PromptResult GetString(string message) => GetString(new PromptStringOptions(message));
        public PromptResult GetString(PromptStringOptions options)
        {
            var s = Ask(options.Message + (options.UseDefaultValue && options.DefaultValue != "" ? " <" + options.DefaultValue + ">" : ""));
            if (s == null) return new PromptResult(PromptStatus.Cancel, "");
            if (s == "" && options.UseDefaultValue) return new PromptResult(PromptStatus.OK, options.DefaultValue);
            if (!options.AllowSpaces && s.Contains(" ")) s = s.Substring(0, s.IndexOf(' '));
            return new PromptResult(PromptStatus.OK, s);
        }

        private T Number<T>(PromptNumericalOptions o, string defaultText, Func<string, (bool ok, double value)> parse, Func<PromptStatus, string, double, T> make)
        {
            while (true)
            {
                var s = Ask(o.FullMessage + (o.UseDefaultValue ? " <" + defaultText + ">" : ""));
                if (s == null) return make(PromptStatus.Cancel, "", 0);
                if (s == "")
                {
                    if (o.UseDefaultValue) return make(PromptStatus.OK, "", double.Parse(defaultText, Inv));
                    if (o.AllowNone) return make(PromptStatus.None, "", 0);
                    HostIO.WriteLine("Requires a value."); continue;
                }
                var r = parse(s);
                if (r.ok)
                {
                    if (!o.AllowNegative && r.value < 0) { HostIO.WriteLine("Value must be positive."); continue; }
                    if (!o.AllowZero && r.value == 0) { HostIO.WriteLine("Value must be nonzero."); continue; }
                    return make(PromptStatus.OK, "", r.value);
                }
                var k = o.Keywords.Match(s);
                if (k != null) return make(PromptStatus.Keyword, k.GlobalName, 0);
                if (o.AllowArbitraryInput) return make(PromptStatus.Keyword, s, 0);
                HostIO.WriteLine("Requires numeric value.");
            }
        }
        private static (bool, double) ParseDouble(string s) => (double.TryParse(s, NumberStyles.Float, Inv, out var d), d);
        public PromptDoubleResult GetDouble(string message) => GetDouble(new PromptDoubleOptions(message));
        public PromptDoubleResult GetDouble(PromptDoubleOptions o) =>
            Number(o, o.DefaultValue.ToString(Inv), ParseDouble, (st, kw, v) => new PromptDoubleResult(st, kw, v));
        public PromptIntegerResult GetInteger(string message) => GetInteger(new PromptIntegerOptions(message));
        public PromptIntegerResult GetInteger(PromptIntegerOptions o)
        {
            while (true)
            {
                var r = Number(o, o.DefaultValue.ToString(Inv), s => (int.TryParse(s, NumberStyles.Integer, Inv, out var i), i), (st, kw, v) => new PromptIntegerResult(st, kw, (int)v));
                if (r.Status == PromptStatus.OK && (r.Value < o.LowerLimit || r.Value > o.UpperLimit)) { HostIO.WriteLine("Value out of range."); continue; }
                return r;
            }
        }
        public PromptDoubleResult GetDistance(string message) => GetDistance(new PromptDistanceOptions(message));
        public PromptDoubleResult GetDistance(PromptDistanceOptions o) =>
            Number(o, o.DefaultValue.ToString(Inv), s =>
            {
                // Typed distances must be plain invariant-culture decimals; AutoCAD also accepts
                // other unit formats such as feet and inches.
                if (o.UseBasePoint && TryPoint(s, out var p)) return (true, o.BasePoint.DistanceTo(p));
                return ParseDouble(s);
            }, (st, kw, v) => new PromptDoubleResult(st, kw, v));
        /// <summary>An angle typed in degrees, returned in radians.</summary>
        public PromptDoubleResult GetAngle(string message) => GetAngle(new PromptAngleOptions(message));
        public PromptDoubleResult GetAngle(PromptAngleOptions o)
        {
            // Only AllowNone, AllowZero, the default and the keywords carry over; the base point
            // and arbitrary input are dropped, though AutoCAD lets a base point define the angle
            // by a second pick.
            var n = new PromptDoubleOptions(o.Message) { AllowNone = o.AllowNone, AllowZero = o.AllowZero, UseDefaultValue = o.UseDefaultValue, DefaultValue = o.DefaultValue * 180 / Math.PI };
            foreach (Keyword k in o.Keywords) n.Keywords.Add(k.GlobalName, k.LocalName);
            var r = GetDouble(n);
            return new PromptDoubleResult(r.Status, r.StringResult, r.Value * Math.PI / 180);
        }

        private ObjectId ByHandle(string h)
        {
            if (!long.TryParse(h.Trim(), NumberStyles.HexNumber, Inv, out var v)) return ObjectId.Null;
            return Db.TryGetObjectId(new Handle(v), out var id) && !id.IsErased ? id : ObjectId.Null;
        }
        public PromptEntityResult GetEntity(string message) => GetEntity(new PromptEntityOptions(message));
        public PromptEntityResult GetEntity(PromptEntityOptions o)
        {
            while (true)
            {
                var s = Ask(o.FullMessage);
                if (s == null) return new PromptEntityResult(PromptStatus.Cancel, "", ObjectId.Null, Point3d.Origin);
                if (s == "") { if (o.AllowNone) return new PromptEntityResult(PromptStatus.None, "", ObjectId.Null, Point3d.Origin); HostIO.WriteLine("Nothing selected."); continue; }
                var k = o.Keywords.Match(s);
                if (k != null) return new PromptEntityResult(PromptStatus.Keyword, k.GlobalName, ObjectId.Null, Point3d.Origin);
                var parts = s.Split('@');
                var id = ByHandle(parts[0]);
                if (id.IsNull || !(id.Target is Entity ent)) { HostIO.WriteLine("No entity has the handle " + parts[0] + "."); continue; }
                if (o.Allowed.Count > 0 && !o.Allowed.Any(a => a.exact ? ent.GetType() == a.type : a.type.IsInstanceOfType(ent)))
                { HostIO.WriteLine(o.RejectMessage); continue; }
                Point3d picked;
                if (parts.Length < 2 || !TryPoint(parts[1], out picked)) picked = DefaultPick(ent);
                return new PromptEntityResult(PromptStatus.OK, "", id, picked);
            }
        }
        private static Point3d DefaultPick(Entity e)
        {
            switch (e)
            {
                case BlockReference b: return b.Position;
                case Curve c: return c.StartPoint;
                case DBText t: return t.Position;
                case MText m: return m.Location;
                case DBPoint p: return p.Position;
                default: var x = e.Bounds; return x?.MinPoint ?? Point3d.Origin;
            }
        }
        /// <summary>"handle" of a block reference, then "/nested handle" of an entity in its block.</summary>
        public PromptNestedEntityResult GetNestedEntity(string message) => GetNestedEntity(new PromptNestedEntityOptions(message));
        public PromptNestedEntityResult GetNestedEntity(PromptNestedEntityOptions o)
        {
            while (true)
            {
                var s = Ask(o.Message);
                if (s == null) return new PromptNestedEntityResult(PromptStatus.Cancel, "", ObjectId.Null, Point3d.Origin, null, Matrix3d.Identity);
                if (s == "" && o.AllowNone) return new PromptNestedEntityResult(PromptStatus.None, "", ObjectId.Null, Point3d.Origin, null, Matrix3d.Identity);
                var parts = s.Split('/');
                var outer = ByHandle(parts[0]);
                if (outer.IsNull) { HostIO.WriteLine("Nothing selected."); continue; }
                if (parts.Length == 1) return new PromptNestedEntityResult(PromptStatus.OK, "", outer, DefaultPick((Entity)outer.Target), null, Matrix3d.Identity);
                var inner = ByHandle(parts[1]);
                if (inner.IsNull) { HostIO.WriteLine("Nothing selected."); continue; }
                var br = outer.Target as BlockReference;
                return new PromptNestedEntityResult(PromptStatus.OK, "", inner, DefaultPick((Entity)inner.Target), new[] { outer }, br?.BlockTransform ?? Matrix3d.Identity);
            }
        }

        // ---- selection ----
        private IEnumerable<ObjectId> SpaceEntities() => ((BlockTableRecord)Db.CurrentSpaceId.Target).EntityIds;
        private PromptSelectionResult Result(IEnumerable<ObjectId> ids, SelectionFilter filter)
        {
            var l = ids.Where(id => filter == null || (id.Target is Entity e && filter.Matches(e))).ToList();
            if (l.Count == 0) return new PromptSelectionResult(PromptStatus.Error, null);
            previous = l.ToArray();
            return new PromptSelectionResult(PromptStatus.OK, new SelectionSet(l));
        }
        public PromptSelectionResult GetSelection() => GetSelection(new PromptSelectionOptions(), null);
        public PromptSelectionResult GetSelection(SelectionFilter filter) => GetSelection(new PromptSelectionOptions(), filter);
        public PromptSelectionResult GetSelection(PromptSelectionOptions options) => GetSelection(options, null);
        public PromptSelectionResult GetSelection(PromptSelectionOptions options, SelectionFilter filter)
        {
            var s = Ask(options.MessageForAdding + (options.Keywords.Count > 0 ? " " + options.Keywords.GetDisplayString(true) : "") + " (handles, or all)");
            if (s == null) return new PromptSelectionResult(PromptStatus.Cancel, null);
            var k = options.Keywords.Match(s);
            if (k != null)
            {
                var set = new SelectionSet(new ObjectId[0]);
                if (options.RaiseKeyword(k.GlobalName, set) && set.Count > 0) return Result(set.GetObjectIds(), filter);
                return new PromptSelectionResult(PromptStatus.Keyword, null);
            }
            IEnumerable<ObjectId> ids;
            if (s.Equals("all", StringComparison.OrdinalIgnoreCase)) ids = SpaceEntities();
            else if (s.Equals("p", StringComparison.OrdinalIgnoreCase) || s.Equals("previous", StringComparison.OrdinalIgnoreCase)) ids = previous.Where(i => !i.IsErased);
            else ids = s.Split(new[] { ' ', ',', ';' }, StringSplitOptions.RemoveEmptyEntries).Select(ByHandle).Where(i => !i.IsNull);
            if (options.SingleOnly) ids = ids.Take(1);
            var r = Result(ids, filter);
            if (r.Status == PromptStatus.Error) HostIO.WriteLine("0 found");
            else HostIO.WriteLine(r.Value.Count + " found");
            return r;
        }
        public PromptSelectionResult SelectAll() => SelectAll(null);
        public PromptSelectionResult SelectAll(SelectionFilter filter) => Result(SpaceEntities(), filter);
        public PromptSelectionResult SelectImplied()
        {
            var r = Result(implied.Where(i => !i.IsErased), null);
            if (picked && r.Value != null) foreach (SelectedObject o in r.Value) o.SelectionMethod = SelectionMethod.PickPoint;
            return r;
        }
        public void SetImpliedSelection(ObjectId[] selectedObjects) { implied = selectedObjects ?? new ObjectId[0]; picked = false; doc.RaiseImpliedSelectionChanged(); }
        /// <summary>A user's pick of the entity (the host's CLICK, DBLCLICK, RCLICK): it becomes the implied selection, picked by point,
        /// or is added to the entities picked before it.</summary>
        internal void Pick(ObjectId id, bool add = false) { implied = add && picked ? implied.Union(new[] { id }).ToArray() : new[] { id }; picked = true; doc.RaiseImpliedSelectionChanged(); }
        public void SetImpliedSelection(SelectionSet selectionSet) => SetImpliedSelection(selectionSet?.GetObjectIds());
        public PromptSelectionResult SelectPrevious() => Result(previous.Where(i => !i.IsErased), null);
        public PromptSelectionResult SelectLast() => Result(SpaceEntities().Reverse().Take(1), null);
        /// <summary>
        /// Compares each entity's X and Y bounding extents with the box, and entities with no
        /// extents are never taken; AutoCAD's crossing test uses the geometry itself, so for
        /// example a diagonal line from 0,0 to 10,10 is taken here by a crossing box from 8,0 to
        /// 10,2, which it never touches.
        /// </summary>
        private IEnumerable<ObjectId> InBox(Point3d a, Point3d b, bool crossing) => SpaceEntities().Where(id =>
        {
            var ext = (id.Target as Entity)?.Bounds;
            if (ext == null) return false;
            double x0 = Math.Min(a.X, b.X), x1 = Math.Max(a.X, b.X), y0 = Math.Min(a.Y, b.Y), y1 = Math.Max(a.Y, b.Y);
            var e = ext.Value;
            return crossing ? e.MinPoint.X <= x1 && e.MaxPoint.X >= x0 && e.MinPoint.Y <= y1 && e.MaxPoint.Y >= y0
                            : e.MinPoint.X >= x0 && e.MaxPoint.X <= x1 && e.MinPoint.Y >= y0 && e.MaxPoint.Y <= y1;
        });
        public PromptSelectionResult SelectWindow(Point3d pt1, Point3d pt2) => SelectWindow(pt1, pt2, null);
        public PromptSelectionResult SelectWindow(Point3d pt1, Point3d pt2, SelectionFilter filter) => Result(InBox(pt1, pt2, false), filter);
        public PromptSelectionResult SelectCrossingWindow(Point3d pt1, Point3d pt2) => SelectCrossingWindow(pt1, pt2, null);
        public PromptSelectionResult SelectCrossingWindow(Point3d pt1, Point3d pt2, SelectionFilter filter) => Result(InBox(pt1, pt2, true), filter);
        /// <summary>
        /// Reduces the polygon to its bounding box, so both polygon selections act as window or
        /// crossing boxes rather than following the polygon's edges as AutoCAD does.
        /// </summary>
        private static Extents3d Box(Point3dCollection pts) { var e = new Extents3d(pts[0], pts[0]); foreach (Point3d p in pts) e.AddPoint(p); return e; }
        public PromptSelectionResult SelectCrossingPolygon(Point3dCollection polygon) => SelectCrossingPolygon(polygon, null);
        public PromptSelectionResult SelectCrossingPolygon(Point3dCollection polygon, SelectionFilter filter) { var b = Box(polygon); return Result(InBox(b.MinPoint, b.MaxPoint, true), filter); }
        public PromptSelectionResult SelectWindowPolygon(Point3dCollection polygon) => SelectWindowPolygon(polygon, null);
        public PromptSelectionResult SelectWindowPolygon(Point3dCollection polygon, SelectionFilter filter) { var b = Box(polygon); return Result(InBox(b.MinPoint, b.MaxPoint, false), filter); }
        public PromptSelectionResult SelectFence(Point3dCollection fence) => SelectFence(fence, null);
        /// <summary>
        /// A fence becomes a crossing box around its points, so entities inside that box that the
        /// fence line misses are also taken; AutoCAD takes only what the fence line crosses.
        /// </summary>
        public PromptSelectionResult SelectFence(Point3dCollection fence, SelectionFilter filter) => SelectCrossingPolygon(fence, filter);
        public PromptSelectionResult SelectAtPoint(Point3d point) => SelectAtPoint(point, null);
        public PromptSelectionResult SelectAtPoint(Point3d point, SelectionFilter filter) => Result(InBox(point, point, true), filter);

        // ---- jigs ----
        /// <summary>Runs the jig once: its sampler reads the point (or distance, angle) from the input, then it updates.</summary>
        public PromptResult Drag(Jig jig)
        {
            var prompts = new JigPrompts();
            jig.RunSampler(prompts);
            var last = prompts.Last ?? new PromptResult(PromptStatus.Cancel, "");
            // Update runs whenever the last prompt returned OK, whatever the sampler returned; in
            // AutoCAD a NoChange sample skips the update and Cancel ends the drag.
            if (last.Status == PromptStatus.OK) jig.RunUpdate();
            return new PromptResult(last.Status, last.StringResult);
        }
        /// <summary>
        /// The selection and callback are ignored and only a point is read; AutoCAD moves the
        /// selection with the cursor, passing each position to the callback.
        /// </summary>
        public PromptPointResult Drag(SelectionSet selection, string message, DragCallback callback) => GetPoint(message);
        public PromptPointResult Drag(PromptDragOptions options) => GetPoint(new PromptPointOptions(options.Message));

        /// <summary>Runs a command given as its name and answers (strings, numbers, points, ids), as AutoCAD's Command does.</summary>
        public void Command(params object[] parameter) => Host.RunScripted(parameter);
        public event EventHandler EnteringQuiescentState;
        public event EventHandler LeavingQuiescentState;
        public event PointMonitorEventHandler PointMonitor;
        public event PromptSelectionResultEventHandler PromptedForSelection;
        public event SelectionAddedEventHandler SelectionAdded;
    }
    public delegate SamplerStatus DragCallback(Point3d current, ref Matrix3d transformation);
    public partial class PromptDragOptions : PromptOptions
    {
        /// <summary>
        /// The selection and callback are discarded here, where AutoCAD's options keep them for the
        /// drag.
        /// </summary>
        public PromptDragOptions(SelectionSet selection, string message, DragCallback callback) : base(message) { }
    }
    public partial class PointMonitorEventArgs : EventArgs { }
    public delegate void PointMonitorEventHandler(object sender, PointMonitorEventArgs e);
    public partial class PromptSelectionResultEventArgs : EventArgs { }
    public delegate void PromptSelectionResultEventHandler(object sender, PromptSelectionResultEventArgs e);
    public partial class SelectionAddedEventArgs : EventArgs { }
    public delegate void SelectionAddedEventHandler(object sender, SelectionAddedEventArgs e);
}
