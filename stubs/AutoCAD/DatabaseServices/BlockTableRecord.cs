// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.BlockTableRecord: a block definition or a space,
// owning its entities.
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class BlockTableRecord : SymbolTableRecord, IEnumerable
    {
        public const string ModelSpace = "*Model_Space";
        public const string PaperSpace = "*Paper_Space";
        internal List<ObjectId> EntityIds => (Get<List<ObjectId>>("Entities") ?? new List<ObjectId>()).Where(id => !id.IsErased).ToList();

        public ObjectId AppendEntity(Entity entity)
        {
            if (Db == null) throw new Runtime.Exception(Runtime.ErrorStatus.NoDatabase);
            Db.AddObject(entity, ObjectId);
            EditList<ObjectId>("Entities").Add(entity.ObjectId);
            return entity.ObjectId;
        }
        public BlockTableRecordEnumerator GetEnumerator() => new BlockTableRecordEnumerator(EntityIds);
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
        /// <summary>
        /// Gives this record, so erased entities stay hidden, unlike AutoCAD, whose IncludingErased
        /// view lists them too.
        /// </summary>
        public BlockTableRecord IncludingErased => this;
        public Point3d Origin { get => Get("Origin", Point3d.Origin); set => Set("Origin", value); }
        public string Comments { get => Get("Comments", ""); set => Set("Comments", value); }
        public string PathName { get => Get("PathName", ""); set => Set("PathName", value); }
        public bool Explodable { get => Get("Explodable", true); set => Set("Explodable", value); }
        public UnitsValue Units { get => Get("Units", UnitsValue.Undefined); set => Set("Units", value); }
        public bool IsLayout => Name.StartsWith("*Model_Space", System.StringComparison.OrdinalIgnoreCase) || Name.StartsWith("*Paper_Space", System.StringComparison.OrdinalIgnoreCase);
        public bool IsAnonymous => Name.StartsWith("*") && !IsLayout;
        /// <summary>
        /// Always false here, as are the overlay and dynamic-block flags below; AutoCAD reports the
        /// block's real kind.
        /// </summary>
        public bool IsFromExternalReference => false;
        public bool IsFromOverlayReference => false;
        public bool IsDynamicBlock => false;
        public bool HasAttributeDefinitions => EntityIds.Any(id => id.Target is AttributeDefinition);
        /// <summary>
        /// Always null here; AutoCAD gives the layout of a layout block.
        /// </summary>
        public ObjectId LayoutId => ObjectId.Null;
        /// <summary>The block references (not erased, in a block that is not erased) that show this block.</summary>
        public ObjectIdCollection GetBlockReferenceIds(bool directOnly, bool forceValidity)
        {
            var r = new ObjectIdCollection();
            foreach (var o in Db.Objects.Values.OrderBy(x => x.H))
                if (o is BlockReference br && !br.IsErased && br.BlockTableRecord == ObjectId && !br.OwnerId.IsNull && !br.OwnerId.IsErased)
                    r.Add(br.ObjectId);
            return r;
        }
        public ObjectIdCollection GetAnonymousBlockIds() => new ObjectIdCollection();
        public override void Erase(bool erasing)
        {
            base.Erase(erasing);
            foreach (var id in Get<List<ObjectId>>("Entities") ?? new List<ObjectId>()) id.Target?.Erase(erasing);
        }
    }
}
