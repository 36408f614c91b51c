// Part of the data services' stand-in (see DataService.cs): the look-ups of the display formats (part 003),
// over the same library file: the unit category of a component's or an external port's property.
using System.Data;
using System.Linq;
using System.ServiceModel;

namespace HyDrawDataServiceStandIn
{
    public partial interface IHyDrawCAD80032BitDataService
    {
        [OperationContract] int GetPropertyUnitCategoryID_Component(string InternalName);
        [OperationContract] int GetPropertyUnitCategoryID_ExternalPort_ByInternalName(string InternalName);
    }

    public partial class ComponentDataService
    {
        /// <summary>The unit category of the table's property of that name; 0 for none.</summary>
        static int UnitCategory(string table, string internalName) => Library.Use(d =>
            Library.Table(table).Columns.Contains("UnitCategory")
                ? Library.Rows(table, "InternalName", internalName).Select(r => int.Parse(r["UnitCategory"].ToString(), Inv)).FirstOrDefault() : 0);

        public int GetPropertyUnitCategoryID_Component(string InternalName) => UnitCategory("Properties", InternalName);
        public int GetPropertyUnitCategoryID_ExternalPort_ByInternalName(string InternalName) => UnitCategory("PortProperties", InternalName);
    }
}
