// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices.Table: the name of its table style, as the
// actuation chart (028) reads it.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class Table
    {
        /// <summary>The key of the table style in the drawing's table style dictionary; "" when it has none.</summary>
        public string TableStyleName =>
            Db == null || TableStyle.IsNull ? "" : ((DBDictionary)Db.TableStyleDictionaryId.GetObject(OpenMode.ForRead)).NameAt(TableStyle) ?? "";
    }
}
