// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.Database: an in-memory drawing with its symbol
// tables, named objects dictionary, header variables and transactions, saved and read in the stand-in's
// own text format (see DrawingFile).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
namespace Autodesk.AutoCAD.DatabaseServices
{
    public sealed partial class Database : DisposableWrapper
    {
        internal readonly Dictionary<long, DBObject> Objects = new Dictionary<long, DBObject>();
        internal readonly Dictionary<string, object> Header = new Dictionary<string, object>();
        internal long NextHandle = 1;

        public Database() : this(true, false) { }
        /// <summary>
        /// noDocument is ignored in this stub. AutoCAD uses it to decide whether the new database
        /// is tied to a document.
        /// </summary>
        public Database(bool buildDefaultDrawing, bool noDocument)
        {
            TransactionManager = new TransactionManager(this);
            if (buildDefaultDrawing) BuildDefaultDrawing();
        }

        private void BuildDefaultDrawing()
        {
            var nod = new DBDictionary(); AddObject(nod, ObjectId.Null); Header["NOD"] = nod.ObjectId;
            Header["BlockTable"] = NewTable(new BlockTable());
            Header["LayerTable"] = NewTable(new LayerTable());
            Header["TextStyleTable"] = NewTable(new TextStyleTable());
            Header["LinetypeTable"] = NewTable(new LinetypeTable());
            Header["RegAppTable"] = NewTable(new RegAppTable());
            Header["DimStyleTable"] = NewTable(new DimStyleTable());
            var bt = (SymbolTable)BlockTableId.Target;
            Header["ModelSpace"] = bt.Add(new BlockTableRecord { Name = BlockTableRecord.ModelSpace });
            bt.Add(new BlockTableRecord { Name = BlockTableRecord.PaperSpace });
            var lt = (SymbolTable)LinetypeTableId.Target;
            lt.Add(new LinetypeTableRecord { Name = "ByBlock" });
            lt.Add(new LinetypeTableRecord { Name = "ByLayer" });
            var cont = lt.Add(new LinetypeTableRecord { Name = "Continuous", AsciiDescription = "Solid line" });
            Header["CLAYER"] = ((SymbolTable)LayerTableId.Target).Add(new LayerTableRecord { Name = "0", LinetypeObjectId = cont });
            Header["TEXTSTYLE"] = ((SymbolTable)TextStyleTableId.Target).Add(new TextStyleTableRecord { Name = "Standard", FileName = "txt" });
            ((SymbolTable)DimStyleTableId.Target).Add(new DimStyleTableRecord { Name = "Standard" });
            ((SymbolTable)RegAppTableId.Target).Add(new RegAppTableRecord { Name = "ACAD" });
            nod.SetAt("ACAD_GROUP", new DBDictionary());
            nod.SetAt("ACAD_TABLESTYLE", new DBDictionary());
        }
        private ObjectId NewTable(SymbolTable t) { AddObject(t, NamedObjectsDictionaryId); return t.ObjectId; }

        // ---- objects ----
        internal DBObject Lookup(long h) => Objects.TryGetValue(h, out var o) ? o : null;
        internal void AddObject(DBObject o, ObjectId owner)
        {
            // The stub reports InvalidInput here, whereas AutoCAD raises eAlreadyInDb for an
            // object that already belongs to a database.
            if (o.Db != null) throw new Runtime.Exception(ErrorStatus.InvalidInput, "The object is already in a database");
            o.H = NextHandle++;
            o.Db = this;
            Objects[o.H] = o;
            o.F["OwnerId"] = owner;
            TransactionManager.Created(o);
            ObjectAppended?.Invoke(this, new ObjectEventArgs(o));
        }
        internal void Remove(DBObject o) { Objects.Remove(o.H); o.Db = null; ObjectUnappended?.Invoke(this, new ObjectEventArgs(o)); }
        internal void BeforeChange(DBObject o) => TransactionManager.BeforeChange(o);
        internal bool IsNewInTransaction(DBObject o) => TransactionManager.IsCreated(o);
        internal bool IsChangedInTransaction(DBObject o) => TransactionManager.IsChanged(o);
        internal void RaiseErased(DBObject o, bool erased) => ObjectErased?.Invoke(this, new ObjectErasedEventArgs(o, erased));
        internal void RaiseModified(DBObject o) { ObjectModified?.Invoke(this, new ObjectEventArgs(o)); o.RaiseModified(); }

        public event ObjectEventHandler ObjectAppended;
        public event ObjectEventHandler ObjectUnappended;
        public event ObjectEventHandler ObjectReappended;
        public event ObjectEventHandler ObjectModified;
        public event ObjectEventHandler ObjectOpenedForModify;
        public event ObjectErasedEventHandler ObjectErased;
        public event EventHandler BeginSave;
        public event EventHandler SaveComplete;

        public TransactionManager TransactionManager { get; }
        /// <summary>
        /// createIfNotFound and identifier are ignored, so a handle with no object always throws
        /// KeyNotFound. AutoCAD can hand out an id for an unused handle when createIfNotFound is
        /// true.
        /// </summary>
        public ObjectId GetObjectId(bool createIfNotFound, Handle objHandle, int identifier)
        {
            if (Objects.ContainsKey(objHandle.Value)) return new ObjectId(this, objHandle.Value);
            throw new Runtime.Exception(ErrorStatus.KeyNotFound, "No object has the handle " + objHandle);
        }
        public bool TryGetObjectId(Handle objHandle, out ObjectId id)
        {
            id = Objects.ContainsKey(objHandle.Value) ? new ObjectId(this, objHandle.Value) : ObjectId.Null;
            return !id.IsNull;
        }
        public Handle Handseed => new Handle(NextHandle);
        public ObjectId AddDBObject(DBObject o) { AddObject(o, ObjectId.Null); return o.ObjectId; }

        // ---- tables and header ----
        private T H<T>(string key, T def = default(T)) => Header.TryGetValue(key, out var v) && v != null ? (T)v : def;
        public ObjectId NamedObjectsDictionaryId => H<ObjectId>("NOD");
        public ObjectId BlockTableId => H<ObjectId>("BlockTable");
        public ObjectId LayerTableId => H<ObjectId>("LayerTable");
        public ObjectId TextStyleTableId => H<ObjectId>("TextStyleTable");
        public ObjectId LinetypeTableId => H<ObjectId>("LinetypeTable");
        public ObjectId RegAppTableId => H<ObjectId>("RegAppTable");
        public ObjectId DimStyleTableId => H<ObjectId>("DimStyleTable");
        /// <summary>
        /// Always the model space block in this stub. AutoCAD returns the current layout's block
        /// when paper space is active.
        /// </summary>
        public ObjectId CurrentSpaceId => H<ObjectId>("ModelSpace");
        public ObjectId TableStyleDictionaryId => NodEntry("ACAD_TABLESTYLE");
        public ObjectId GroupDictionaryId => NodEntry("ACAD_GROUP");
        private ObjectId NodEntry(string key) { var nod = (DBDictionary)NamedObjectsDictionaryId.Target; return nod != null && nod.Contains(key) ? nod.GetAt(key) : ObjectId.Null; }
        public ObjectId Clayer { get => H<ObjectId>("CLAYER"); set => Header["CLAYER"] = value; }
        public ObjectId Textstyle { get => H<ObjectId>("TEXTSTYLE"); set => Header["TEXTSTYLE"] = value; }
        public ObjectId Celtype { get => H<ObjectId>("CELTYPE"); set => Header["CELTYPE"] = value; }
        public ObjectId Tablestyle { get => H<ObjectId>("CTABLESTYLE"); set => Header["CTABLESTYLE"] = value; }
        public Colors.Color Cecolor { get => H("CECOLOR", Colors.Color.FromColorIndex(Colors.ColorMethod.ByLayer, 256)); set => Header["CECOLOR"] = value; }
        public double Ltscale { get => H("LTSCALE", 1.0); set => Header["LTSCALE"] = value; }
        public double Textsize { get => H("TEXTSIZE", 2.5); set => Header["TEXTSIZE"] = value; }
        public int Pdmode { get => H("PDMODE", 0); set => Header["PDMODE"] = value; }
        public double Pdsize { get => H("PDSIZE", 0.0); set => Header["PDSIZE"] = value; }
        public double Userr1 { get => H("USERR1", 0.0); set => Header["USERR1"] = value; }
        public bool Orthomode { get => H("ORTHOMODE", false); set => Header["ORTHOMODE"] = value; }
        public Point3d Insbase { get => H("INSBASE", Point3d.Origin); set => Header["INSBASE"] = value; }
        public Point3d Extmin => H("EXTMIN", new Point3d(1e20, 1e20, 1e20));
        public Point3d Extmax => H("EXTMAX", new Point3d(-1e20, -1e20, -1e20));
        public string Filename { get; private set; } = "";
        public string OriginalFileName => Filename;

        /// <summary>Sets EXTMIN/EXTMAX to the extents of model space.</summary>
        public void UpdateExt(bool bestFit)
        {
            Extents3d? ext = null;
            foreach (ObjectId id in (BlockTableRecord)CurrentSpaceId.Target)
            {
                if (!(id.Target is Entity e)) continue;
                var x = e.GeometricExtents;
                if (ext == null) ext = x; else { var v = ext.Value; v.AddExtents(x); ext = v; }
            }
            if (ext == null) return;
            Header["EXTMIN"] = ext.Value.MinPoint; Header["EXTMAX"] = ext.Value.MaxPoint;
        }

        /// <summary>The stand-in has no linetype files: a linetype named here is added to the table if missing.</summary>
        public void LoadLineTypeFile(string ltypeName, string fileName)
        {
            var lt = (SymbolTable)LinetypeTableId.Target;
            if (ltypeName == "*") return;
            if (lt.Has(ltypeName)) throw new Runtime.Exception(ErrorStatus.DuplicateRecordName, ltypeName);
            lt.Add(new LinetypeTableRecord { Name = ltypeName, AsciiDescription = ltypeName + " (" + fileName + ")" });
        }

        // ---- files ----
        public void ReadDwgFile(string fileName, FileShare mode, bool allowCPConversion, string password) => Read(fileName);
        public void ReadDwgFile(string fileName, FileOpenMode mode, bool allowCPConversion, string password) => Read(fileName);
        private void Read(string fileName)
        {
            if (!File.Exists(fileName)) throw new Runtime.Exception(ErrorStatus.FileNotFound, fileName);
            DrawingFile.Load(this, fileName);
            Filename = Path.GetFullPath(fileName);
        }
        /// <summary>
        /// Does nothing, because the stub reads the whole file in ReadDwgFile and holds no file
        /// open. AutoCAD's CloseInput loads any objects not yet read and releases the file.
        /// </summary>
        public void CloseInput(bool closeFile) { }
        /// <summary>
        /// The DwgVersion is ignored, and the file is always written in the stub's own format.
        /// AutoCAD writes a DWG of the requested version.
        /// </summary>
        public void SaveAs(string fileName, DwgVersion version) => Save(fileName);
        public void SaveAs(string fileName, bool bBakAndRename, DwgVersion version, object security) => Save(fileName);
        internal void Save(string fileName)
        {
            BeginSave?.Invoke(this, EventArgs.Empty);
            DrawingFile.Save(this, fileName);
            Filename = Path.GetFullPath(fileName);
            SaveComplete?.Invoke(this, EventArgs.Empty);
        }

        // ---- cloning between and within databases ----
        /// <summary>Defines (or redefines) a block named blockName from the model space of another drawing; an
        /// empty name makes a new anonymous block each time.</summary>
        public ObjectId Insert(string blockName, Database dataBase, bool preserveSourceDatabase)
        {
            var bt = (SymbolTable)BlockTableId.Target;
            BlockTableRecord btr;
            if (bt.Has(blockName))
            {
                btr = (BlockTableRecord)bt[blockName].Target;
                foreach (ObjectId id in btr) id.Target.Erase();
            }
            else { btr = new BlockTableRecord { Name = blockName == "" ? "*U" + NextHandle.ToString("X") : blockName }; bt.Add(btr); }
            btr.Origin = dataBase.Insbase;
            var map = new IdMapping { OriginalDatabase = dataBase, DestinationDatabase = this };
            foreach (ObjectId id in (BlockTableRecord)dataBase.CurrentSpaceId.Target)
                dataBase.CloneObject(id.Target, this, btr.ObjectId, map, DuplicateRecordCloning.Ignore);
            return btr.ObjectId;
        }
        /// <summary>Copies the model space of another drawing into this one's, transformed.</summary>
        public void Insert(Matrix3d transform, Database fromDatabase, bool preserveSourceDatabase)
        {
            var map = new IdMapping { OriginalDatabase = fromDatabase, DestinationDatabase = this };
            foreach (ObjectId id in (BlockTableRecord)fromDatabase.CurrentSpaceId.Target)
            {
                var copy = fromDatabase.CloneObject(id.Target, this, CurrentSpaceId, map, DuplicateRecordCloning.Ignore);
                (copy.Target as Entity)?.TransformBy(transform);
            }
        }
        /// <summary>A new drawing holding a copy of this one.</summary>
        public Database Wblock()
        {
            var db = new Database(false, true);
            db.Header.Clear();
            foreach (var kv in Header) db.Header[kv.Key] = Rebase(kv.Value, db);
            foreach (var o in Objects.Values)
            {
                var c = (DBObject)Activator.CreateInstance(o.GetType(), true);
                c.F = DrawingFile.CopyFields(o.F).ToDictionary(kv => kv.Key, kv => Rebase(kv.Value, db));
                c.H = o.H; c.Db = db; db.Objects[c.H] = c;
            }
            db.NextHandle = NextHandle;
            return db;
        }
        private static object Rebase(object v, Database db)
        {
            switch (v)
            {
                case ObjectId id: return id.IsNull ? id : new ObjectId(db, id.Handle.Value);
                case List<ObjectId> l: return l.Select(x => (ObjectId)Rebase(x, db)).ToList();
                case List<TypedValue> l: return l.Select(x => new TypedValue(x.TypeCode, Rebase(x.Value, db))).ToList();
                case SortedDictionary<string, ObjectId> d: { var r = new SortedDictionary<string, ObjectId>(StringComparer.OrdinalIgnoreCase); foreach (var kv in d) r[kv.Key] = (ObjectId)Rebase(kv.Value, db); return r; }
                case Dictionary<string, object> bag: return bag.ToDictionary(kv => kv.Key, kv => Rebase(kv.Value, db));
                default: return v;
            }
        }
        /// <summary>A new drawing whose model space holds the entities of a block.</summary>
        public Database Wblock(ObjectId blockId)
        {
            var btr = (BlockTableRecord)blockId.Target;
            var ids = new ObjectIdCollection();
            foreach (ObjectId id in btr) ids.Add(id);
            return Wblock(ids, btr.Origin);
        }
        /// <summary>A new drawing whose model space holds copies of the given entities; its base point is basePoint.</summary>
        public Database Wblock(ObjectIdCollection outObjIds, Point3d basePoint)
        {
            var db = new Database(true, true);
            db.Insbase = basePoint;
            var map = new IdMapping { OriginalDatabase = this, DestinationDatabase = db };
            foreach (ObjectId id in outObjIds) CloneObject(id.Target, db, db.CurrentSpaceId, map, DuplicateRecordCloning.Ignore);
            return db;
        }
        /// <summary>
        /// deferTranslation is ignored here and in DeepCloneObjects, so references in the copies
        /// are always translated at once. AutoCAD leaves that translation for later when
        /// deferTranslation is true.
        /// </summary>
        public void WblockCloneObjects(ObjectIdCollection identifiers, ObjectId id, IdMapping mapping, DuplicateRecordCloning cloning, bool deferTranslation)
        {
            mapping.OriginalDatabase = this; mapping.DestinationDatabase = id.Database; mapping.DuplicateRecordCloning = cloning;
            foreach (ObjectId src in identifiers) CloneObject(src.Target, id.Database, id, mapping, cloning);
        }
        public void DeepCloneObjects(ObjectIdCollection identifiers, ObjectId id, IdMapping mapping, bool deferTranslation)
        {
            mapping.OriginalDatabase = this; mapping.DestinationDatabase = id.Database;
            foreach (ObjectId src in identifiers) CloneObject(src.Target, id.Database, id, mapping, DuplicateRecordCloning.Ignore);
        }

        /// <summary>Clones src into dest under owner: what it owns is cloned with it, what it refers to is looked up
        /// (symbol table records by name, cloned when missing) or kept within one database.</summary>
        internal ObjectId CloneObject(DBObject src, Database dest, ObjectId ownerId, IdMapping map, DuplicateRecordCloning drc)
        {
            if (src == null) return ObjectId.Null;
            if (map.Contains(src.ObjectId)) return map[src.ObjectId].Value;
            var owner = ownerId.Target;
            if (src is SymbolTableRecord rec && owner is SymbolTable table && table.Has(rec.Name) && (drc != DuplicateRecordCloning.Replace || dest == this))
            {
                map.Add(new IdPair(src.ObjectId, table[rec.Name], false));
                return table[rec.Name];
            }
            var copy = (DBObject)src.Clone();
            foreach (var k in new[] { "Entities", "Records", "Attributes" }) copy.F.Remove(k);
            if (copy.F.ContainsKey("Entries")) copy.F["Entries"] = new SortedDictionary<string, ObjectId>(StringComparer.OrdinalIgnoreCase);
            ObjectId result;
            if (src is SymbolTableRecord r2 && owner is SymbolTable t2 && t2.Has(r2.Name))
            {   // Replace: the existing record takes the source's fields
                var existing = t2[r2.Name].Target;
                foreach (var kv in copy.F) existing.Set(kv.Key, kv.Value);
                existing.Set("OwnerId", ownerId);
                copy = existing; result = existing.ObjectId;
            }
            else
            {
                dest.AddObject(copy, ownerId);
                result = copy.ObjectId;
                switch (owner)
                {
                    case SymbolTable t when copy is SymbolTableRecord: t.Append((SymbolTableRecord)copy); break;
                    case BlockReference br when copy is AttributeReference: br.EditList<ObjectId>("Attributes").Add(result); break;
                    case BlockTableRecord b when copy is Entity: b.EditList<ObjectId>("Entities").Add(result); break;
                    case DBDictionary d when src.OwnerId.Target is DBDictionary sd: d.SetAtId(sd.KeyOf(src.ObjectId), result); break;
                }
            }
            map.Add(new IdPair(src.ObjectId, result, true, owner != null && !(owner is SymbolTable)));
            foreach (var k in new[] { "Entities", "Records", "Attributes" })
                foreach (var child in src.Get<List<ObjectId>>(k) ?? new List<ObjectId>())
                    if (!child.IsErased) CloneObject(child.Target, dest, result, map, drc);
            var entries = src.Get<SortedDictionary<string, ObjectId>>("Entries");
            if (entries != null)
                foreach (var kv in entries) CloneObject(kv.Value.Target, dest, result, map, drc);
            if (!src.ExtensionDictionary.IsNull)
                copy.Set("ExtDict", CloneObject(src.ExtensionDictionary.Target, dest, result, map, drc));
            foreach (var k in copy.F.Keys.ToList())
                if (k != "OwnerId" && k != "ExtDict" && k != "Entities" && k != "Records" && k != "Attributes" && k != "Entries")
                    copy.F[k] = Translate(copy.F[k], dest, map, drc);
            if (dest != this && copy is Entity e) e.EnsureNamedRecords(this);
            return result;
        }
        private object Translate(object v, Database dest, IdMapping map, DuplicateRecordCloning drc)
        {
            switch (v)
            {
                case ObjectId id: return TranslateId(id, dest, map, drc);
                case List<TypedValue> l: return l.Select(x => new TypedValue(x.TypeCode, Translate(x.Value, dest, map, drc))).ToList();
                case List<ObjectId> l: return l.Select(x => TranslateId(x, dest, map, drc)).ToList();
                default: return v;
            }
        }
        private ObjectId TranslateId(ObjectId id, Database dest, IdMapping map, DuplicateRecordCloning drc)
        {
            if (id.IsNull) return id;
            if (map.Contains(id)) return map[id].Value;
            if (id.Database == dest) return id;
            if (id.Target is SymbolTableRecord rec && rec.OwnerId.Target is SymbolTable t)
                return CloneObject(rec, dest, dest.TableLike(t), map, drc);
            return ObjectId.Null;
        }
        internal ObjectId TableLike(SymbolTable t) =>
            t is BlockTable ? BlockTableId : t is LayerTable ? LayerTableId : t is TextStyleTable ? TextStyleTableId :
            t is LinetypeTable ? LinetypeTableId : t is RegAppTable ? RegAppTableId : DimStyleTableId;

        protected override void DeleteUnmanagedObject() { }
    }
}
