// Part of the data services' stand-in (see DataService.cs): the look-ups of the settings dialog (part 026),
// over the same library file: the properties that lists, search criteria and display settings offer.
using System.Data;
using System.Linq;
using System.ServiceModel;

namespace HyDrawDataServiceStandIn
{
    public partial interface IHyDrawCAD80032BitDataService
    {
        [OperationContract] DataTable GetProperties();
        [OperationContract] DataTable GetDisplayProperties();
        [OperationContract] string GetDesignPropertyDisplayName_Component(string OInternalName);
        [OperationContract] bool isDataAlreadyMigratedFor700();
        [OperationContract] DataTable GetProperties_ExternalPort();
        [OperationContract] DataTable GetDisplayProperties_ExternalPort();
        [OperationContract] DataTable GetPortDesignProperties_InternalName();
        [OperationContract] DataTable GetConnectionDisplayProperties();
    }

    public partial class ComponentDataService
    {
        static DataTable Named(string table) => Library.Use(d =>
            Library.Copy(table, table, Library.Table(table).Rows.Cast<DataRow>(), "PropertyID:int", "InternalName", "DisplayName"));

        /// <summary>Every component property; the library keeps no master lists, so none is looked up in one.</summary>
        public DataTable GetProperties() => Library.Use(d =>
        {
            DataTable t = Library.Copy("Properties", "Properties", Library.Table("Properties").Rows.Cast<DataRow>(), "PropertyID:int", "InternalName", "DisplayName", "PropertyDataType:int", "UnitCategory");
            t.Columns.Add("UseMasterList", typeof(bool));
            t.Columns.Add("TableName", typeof(string));
            foreach (DataRow r in t.Rows) { r["UseMasterList"] = false; r["TableName"] = ""; }
            return t;
        });

        public DataTable GetDisplayProperties() => Named("Properties");

        public string GetDesignPropertyDisplayName_Component(string OInternalName) => Library.Use(d =>
            Library.Rows("DesignProperties", "InternalName", OInternalName).Select(p => p["DisplayName"].ToString()).FirstOrDefault() ?? string.Empty);

        /// <summary>The library file is written in the current layout.</summary>
        public bool isDataAlreadyMigratedFor700() => true;

        public DataTable GetProperties_ExternalPort() => Named("PortProperties");
        public DataTable GetDisplayProperties_ExternalPort() => Named("PortProperties");
        public DataTable GetPortDesignProperties_InternalName() => Named("PortDesignProperties");
        public DataTable GetConnectionDisplayProperties() => Named("ConnectionProperties");
    }
}
