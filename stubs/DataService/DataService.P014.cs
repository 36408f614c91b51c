// Part of the data services' stand-in (see DataService.cs): what the hose list (part 014) asks of a list
// column's property: whether it is a design property, and the unit category of a model or design property
// (a design property takes the category of the model property it stands for; 0 for none).
using System.Data;
using System.Linq;
using System.ServiceModel;

namespace HyDrawDataServiceStandIn
{
    public partial interface IHyDrawCAD80032BitDataService
    {
        [OperationContract] bool IsDesignProperty(string internalName);
        [OperationContract] int GetPropertyUnitCategoryID_Component(string InternalName);
        [OperationContract] int GetDesignPropertyUnitCategoryID(string InternalName);
    }

    public partial class ComponentDataService
    {
        public bool IsDesignProperty(string internalName) => Library.Use(d => Library.Rows("DesignProperties", "InternalName", internalName).Any());

        public int GetPropertyUnitCategoryID_Component(string InternalName) => Library.Use(d => UnitCategoryOf("Properties", "InternalName", InternalName));

        public int GetDesignPropertyUnitCategoryID(string InternalName) => Library.Use(d =>
            Library.Rows("DesignProperties", "InternalName", InternalName).Select(r => UnitCategoryOf("Properties", "PropertyID", r["ModelPropertyID"])).FirstOrDefault());

        /// <summary>The unit category of the table's row whose column holds the value; 0 when none or the table keeps none.</summary>
        static int UnitCategoryOf(string table, string column, object value) =>
            Library.Table(table).Columns.Contains("UnitCategory")
                ? Library.Rows(table, column, value).Select(r => int.TryParse(r["UnitCategory"].ToString(), out int c) ? c : 0).FirstOrDefault()
                : 0;
    }
}
