// Part of the data services' stand-in (see DataService.cs): what the symbol library's editing side (part 005)
// asks beyond the general data: the library's symbol records (added, dated).
using System;
using System.Data;
using System.Globalization;
using System.Linq;
using System.ServiceModel;

namespace HyDrawDataServiceStandIn
{
    public partial interface IHyDrawCAD80032BitDataService
    {
        [OperationContract] bool AddNewSymbolData(string DrawingName, int NodeID, string path, string compType, string symbolType, bool IsStackable);
        [OperationContract] bool UpdateDateModified(string SymbolName);
    }

    public partial class ComponentDataService
    {
        /// <summary>A new symbol of the library's folder NodeID, last in its order; its type and application by name.</summary>
        public bool AddNewSymbolData(string DrawingName, int NodeID, string path, string compType, string symbolType, bool IsStackable) => Library.Change(d =>
        {
            if (Library.Rows("Symbols", "DrawingName", DrawingName).Any()) return false;
            int application = GetApplicationID(symbolType);
            int order = Library.Rows("Symbols", "NodeID", NodeID).Select(r => int.Parse(r["DisplayOrder"].ToString(), Inv)).DefaultIfEmpty(0).Max() + 1;
            Library.Table("Symbols").Rows.Add(DrawingName, NodeID.ToString(Inv), path, GetCompTypeIDFromCompType(compType, application).ToString(Inv),
                application.ToString(Inv), IsStackable.ToString(), Now(), order.ToString(Inv));
            return true;
        });

        public bool UpdateDateModified(string SymbolName) => Library.Change(d =>
        {
            DataRow r = Library.Rows("Symbols", "DrawingName", SymbolName).FirstOrDefault();
            if (r == null) return false;
            r["DateModified"] = Now();
            return true;
        });

        static string Now() => DateTime.Now.ToString("s", CultureInfo.InvariantCulture);
    }
}
