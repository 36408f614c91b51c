// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.BlockReference: an insert of a block, placed by
// position, rotation and scale, owning its attributes.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class BlockReference : Entity
    {
        public BlockReference() { }
        public BlockReference(Point3d position, ObjectId blockTableRecord) { F["Position"] = position; F["BlockId"] = blockTableRecord; }
        public Point3d Position { get => Get("Position", Point3d.Origin); set => Set("Position", value); }
        public double Rotation { get => Get("Rotation", 0.0); set => Set("Rotation", value); }
        public Scale3d ScaleFactors { get => Get("ScaleFactors", new Scale3d(1)); set => Set("ScaleFactors", value); }
        public Vector3d Normal { get => Get("Normal", Vector3d.ZAxis); set => Set("Normal", value); }
        public ObjectId BlockTableRecord { get => Get<ObjectId>("BlockId"); set => Set("BlockId", value); }
        public ObjectId DynamicBlockTableRecord => BlockTableRecord;
        public ObjectId AnonymousBlockTableRecord => ObjectId.Null;
        /// <summary>
        /// Always false, and the dynamic and anonymous record ids above never differ from the plain
        /// block, whereas AutoCAD reports dynamic block inserts and their anonymous records.
        /// </summary>
        public bool IsDynamicBlock => false;
        public string Name => (BlockTableRecord.Target as BlockTableRecord)?.Name ?? "";
        public AttributeCollection AttributeCollection => new AttributeCollection(this);
        public DynamicBlockReferencePropertyCollection DynamicBlockReferencePropertyCollection => new DynamicBlockReferencePropertyCollection();
        /// <summary>
        /// Fixed values here, whereas AutoCAD works them out from the block's units and the
        /// drawing's.
        /// </summary>
        public UnitsValue BlockUnit => UnitsValue.Undefined;
        public double UnitFactor => 1;
        /// <summary>
        /// Built only from position, rotation about Z and scale, so Normal is ignored, unlike
        /// AutoCAD, which includes the reference's normal.
        /// </summary>
        public Matrix3d BlockTransform
        {
            get
            {
                var s = ScaleFactors;
                var origin = (BlockTableRecord.Target as BlockTableRecord)?.Origin ?? Point3d.Origin;
                var scale = new Matrix3d(new double[] { s.X, 0, 0, 0, 0, s.Y, 0, 0, 0, 0, s.Z, 0, 0, 0, 0, 1 });
                return Matrix3d.Displacement(Position.GetAsVector()) * Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Point3d.Origin) * scale
                       * Matrix3d.Displacement(origin.GetAsVector().Negate());
            }
        }
        internal override IEnumerable<Point3d> BoundingPoints()
        {
            var pts = new List<Point3d>();
            if (BlockTableRecord.Target is BlockTableRecord btr)
            {
                var m = BlockTransform;
                foreach (var id in btr.EntityIds)
                    if (id.Target is Entity e && !(e is AttributeDefinition))
                    {
                        var ext = e.Bounds;
                        if (ext == null) continue;
                        var x = ext.Value; x.TransformBy(m); pts.Add(x.MinPoint); pts.Add(x.MaxPoint);
                    }
            }
            foreach (ObjectId id in AttributeCollection)
                if (id.Target is AttributeReference a && !a.Invisible && a.TextString.Length > 0) pts.AddRange(a.BoundingPoints());
            if (pts.Count == 0) pts.Add(Position);
            return pts;
        }
        public override void TransformBy(Matrix3d m)
        {
            var x = new Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0).TransformBy(m);
            var y = new Vector3d(-Math.Sin(Rotation), Math.Cos(Rotation), 0).TransformBy(m);
            var s = ScaleFactors; var k = m.GetScale();
            bool mirror = x.CrossProduct(y).Z < 0;
            Position = Position.TransformBy(m);
            var a = Math.Atan2(x.Y, x.X);
            if (mirror) { a += Math.PI; ScaleFactors = new Scale3d(-s.X * k, s.Y * k, s.Z * k); }
            else ScaleFactors = new Scale3d(s.X * k, s.Y * k, s.Z * k);
            a %= 2 * Math.PI; Rotation = a < 0 ? a + 2 * Math.PI : a;
            foreach (ObjectId id in AttributeCollection) (id.Target as Entity)?.TransformBy(m);
        }
        /// <summary>Copies of the block's entities (its attribute definitions too), placed by this reference; its attribute references are not part of them.</summary>
        public override void Explode(DBObjectCollection entitySet)
        {
            if (!(BlockTableRecord.Target is BlockTableRecord btr)) return;
            var m = BlockTransform;
            foreach (var id in btr.EntityIds)
            {
                var e = (Entity)id.Target;
                var c = (Entity)e.Clone(); c.TransformBy(m);
                if (c.Layer == "0") c.Layer = Layer;
                entitySet.Add(c);
            }
        }
        public void ExplodeToOwnerSpace()
        {
            var set = new DBObjectCollection(); Explode(set);
            var owner = (BlockTableRecord)OwnerId.Target;
            foreach (Entity e in set) owner.AppendEntity(e);
        }
        public override void Erase(bool erasing)
        {
            base.Erase(erasing);
            foreach (var id in Get<List<ObjectId>>("Attributes") ?? new List<ObjectId>()) id.Target?.Erase(erasing);
        }
        /// <summary>
        /// Empty body here, whereas AutoCAD resets a dynamic block's properties to their defaults.
        /// </summary>
        public void ResetBlock() { }
        public void RecordGraphicsModified() { }
    }
}
