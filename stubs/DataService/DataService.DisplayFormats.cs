// Part of the data services' stand-in (see DataService.cs): the look-ups of the display formats (part 003),
// over the same library file: the unit category of an external port's property.
using System.Data;
using System.Linq;
using System.ServiceModel;

namespace HyDrawDataServiceStandIn
{
    public partial interface IHyDrawCAD80032BitDataService
    {
        [OperationContract] int GetPropertyUnitCategoryID_ExternalPort_ByInternalName(string InternalName);
    }

    public partial class ComponentDataService
    {
        /// <summary>A number of the table's property of that name (its unit category, data type...); 0 when the
        /// library has no such table, column or property.</summary>
        static int PropertyNumber(string table, string column, string internalName) => Library.Use(d =>
            Library.Table(table) != null && Library.Table(table).Columns.Contains(column)
                ? Library.Rows(table, "InternalName", internalName).Select(r => int.Parse(r[column].ToString(), Inv)).FirstOrDefault() : 0);

        public int GetPropertyUnitCategoryID_ExternalPort_ByInternalName(string InternalName) => PropertyNumber("PortProperties", "UnitCategory", InternalName);
    }
}
