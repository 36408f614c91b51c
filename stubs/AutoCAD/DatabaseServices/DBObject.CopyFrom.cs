// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.DBObject: copying another object's data onto this one.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public abstract partial class DBObject
    {
        /// <summary>Takes the other object's data (not its owner, extension dictionary or erased state).</summary>
        public override void CopyFrom(Runtime.RXObject other)
        {
            if (!(other is DBObject o)) return;
            var keep = new[] { "OwnerId", "ExtDict", "Erased" };
            Db?.BeforeChange(this);
            foreach (var k in new System.Collections.Generic.List<string>(F.Keys)) if (System.Array.IndexOf(keep, k) < 0) F.Remove(k);
            foreach (var kv in DrawingFile.CopyFields(o.F)) if (System.Array.IndexOf(keep, kv.Key) < 0) F[kv.Key] = kv.Value;
        }
    }
}
