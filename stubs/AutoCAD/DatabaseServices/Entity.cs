// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.Entity: layer, colour, linetype, visibility,
// extents and transforms of what a block or space holds.
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public abstract partial class Entity : DBObject
    {
        public string Layer { get => Get("Layer", "0"); set => Set("Layer", value); }
        public ObjectId LayerId
        {
            get { var t = Db?.LayerTableId.Target as SymbolTable; return t != null && t.Has(Layer) ? t[Layer] : ObjectId.Null; }
            set => Layer = ((SymbolTableRecord)value.Target).Name;
        }
        public string Linetype { get => Get("Linetype", "ByLayer"); set => Set("Linetype", value); }
        public ObjectId LinetypeId
        {
            get { var t = Db?.LinetypeTableId.Target as SymbolTable; return t != null && t.Has(Linetype) ? t[Linetype] : ObjectId.Null; }
            set => Linetype = ((SymbolTableRecord)value.Target).Name;
        }
        public double LinetypeScale { get => Get("LinetypeScale", 1.0); set => Set("LinetypeScale", value); }
        public LineWeight LineWeight { get => Get("LineWeight", LineWeight.ByLayer); set => Set("LineWeight", value); }
        public Color Color { get => Get("Color", Color.FromColorIndex(ColorMethod.ByLayer, 256)); set => Set("Color", value); }
        public int ColorIndex
        {
            get => Color.ColorIndex;
            set => Color = value == 256 ? Color.FromColorIndex(ColorMethod.ByLayer, 256) : value == 0 ? Color.FromColorIndex(ColorMethod.ByBlock, 0) : Color.FromColorIndex(ColorMethod.ByAci, (short)value);
        }
        public bool Visible { get => Get("Visible", true); set => Set("Visible", value); }
        public ObjectId BlockId => OwnerId;
        public string BlockName => (OwnerId.Target as BlockTableRecord)?.Name ?? "";

        /// <summary>The points that bound the entity (in world coordinates).</summary>
        internal virtual IEnumerable<Point3d> BoundingPoints() => Enumerable.Empty<Point3d>();
        public virtual Extents3d GeometricExtents
        {
            get
            {
                var pts = BoundingPoints().ToList();
                if (pts.Count == 0) throw new Runtime.Exception(Runtime.ErrorStatus.NotApplicable, "The entity has no extents");
                var e = new Extents3d(pts[0], pts[0]);
                foreach (var p in pts) e.AddPoint(p);
                return e;
            }
        }
        public virtual Extents3d? Bounds { get { try { return GeometricExtents; } catch (Runtime.Exception) { return null; } } }
        public virtual void TransformBy(Matrix3d transform) { }
        public Entity GetTransformedCopy(Matrix3d transform) { var c = (Entity)Clone(); c.TransformBy(transform); return c; }
        public virtual void Explode(DBObjectCollection entitySet) => throw new Runtime.Exception(Runtime.ErrorStatus.NotApplicable, GetType().Name + " cannot be exploded");

        public void SetDatabaseDefaults() => SetDatabaseDefaults(HostApplicationServices.WorkingDatabase);
        public void SetDatabaseDefaults(Database db)
        {
            if (db == null) return;
            if (!db.Clayer.IsNull) Layer = ((SymbolTableRecord)db.Clayer.Target).Name;
            Color = db.Cecolor;
        }
        public void SetPropertiesFrom(Entity e) { Layer = e.Layer; Color = e.Color; Linetype = e.Linetype; LinetypeScale = e.LinetypeScale; LineWeight = e.LineWeight; Visible = e.Visible; }
        public void Highlight() { }
        public void Unhighlight() { }
        public void Draw() { }

        /// <summary>After a clone into another drawing, the layer and linetype named here exist there too.</summary>
        internal void EnsureNamedRecords(Database source)
        {
            Ensure(source.LayerTableId, Db.LayerTableId, Layer);
            if (Linetype != "ByLayer" && Linetype != "ByBlock") Ensure(source.LinetypeTableId, Db.LinetypeTableId, Linetype);
        }
        private void Ensure(ObjectId srcTable, ObjectId dstTable, string name)
        {
            var dst = (SymbolTable)dstTable.Target;
            if (dst.Has(name)) return;
            var src = (SymbolTable)srcTable.Target;
            if (src.Has(name)) src.Db.CloneObject(src[name].Target, Db, dstTable, new IdMapping(), DuplicateRecordCloning.Ignore);
            else dst.Add(name == "0" || dst is LayerTable ? (SymbolTableRecord)new LayerTableRecord { Name = name } : new LinetypeTableRecord { Name = name });
        }
    }
}
