// Stand-in for the maker's 32-bit component data service: the operations of the accessory dialogs
// (HyDrawCADDataInterface's FLinkedAccessories and FAccessory) over the same library file: the accessories the
// library links to a model, the properties that component types share, and the models of the accessory types or
// of the other types found to add as accessories (values in the library's units, which the client converts).
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.ServiceModel;
using UnitType = HyDrawSystem.Utilities.EnumUnitType;

namespace HyDrawDataServiceStandIn
{
    public partial interface IHyDrawCAD80032BitDataService
    {
        [OperationContract] DataTable GetLinkedAccessoryofSameComponentType(int modelCodeID);
        [OperationContract] DataTable GetAccesCommonProperties(DataTable CompIDTable);
        [OperationContract] DataTable GetCompAccesCommonProperty(int AppID, UnitType UnitType);
        [OperationContract] DataTable GetAcessoryList(int ApplicationID, int compTypeId, string modelCode, string manufacurer, bool ModelsWithSymbols,
            string param1, string param1value1, string param1value2, string param2, string param2value1, string param2value2, string param3, string param3value1, string param3value2,
            UnitType UnitType, string PropCond1, string PropCond2, string PropCond3);
        [OperationContract] DataTable GetComponentListAsAccessory(int ComponentTypeId, string manufacturer, string modelCode,
            string param1, string param1value1, string param1value2, string param2, string param2value1, string param2value2, string param3, string param3value1, string param3value2,
            int ApplicationID, UnitType UnitType, string PropCond1, string PropCond2, string PropCond3);
    }

    public partial class ComponentDataService
    {
        /// <summary>The accessories linked to a model: their component type, model code and quantity.</summary>
        public DataTable GetLinkedAccessoryofSameComponentType(int modelCodeID) => Library.Use(d =>
        {
            DataTable t = Library.NewTable("LinkedAccessories", "ComponentTypeID:int", "ModelCode", "Qty:int");
            foreach (DataRow r in Library.Rows("LinkedAccessories", "ModelCodeID", modelCodeID)) t.Rows.Add(ID(r, "ComponentTypeID"), r["ModelCode"], ID(r, "Quantity"));
            return t;
        });

        /// <summary>The model's codes and manufacturer, and the properties that every component type of the table's
        /// ComponentTypeID column has: their internal and display names.</summary>
        public DataTable GetAccesCommonProperties(DataTable CompIDTable) => Library.Use(d =>
        {
            IEnumerable<string> shared = null;
            foreach (string type in CompIDTable.Rows.Cast<DataRow>().Select(r => r["ComponentTypeID"].ToString()).Distinct())
            {
                var ids = Library.Rows("ComponentTypeProperties", "ComponentTypeID", type).Select(r => r["PropertyID"].ToString()).ToList();
                shared = shared == null ? ids : shared.Intersect(ids).ToList();
            }
            var names = new[] { "ModelCode", "BaseModel", "PartNumber", "Manufacturer" }.Select(c => First("Properties", "InternalName", c))
                .Concat((shared ?? Enumerable.Empty<string>()).Select(id => First("Properties", "PropertyID", id)));
            return Library.Copy("Properties", "Properties", names, "InternalName", "DisplayName");
        });

        /// <summary>The properties that all component types of the application share (all applications for 0).</summary>
        public DataTable GetCompAccesCommonProperty(int AppID, UnitType UnitType) => Library.Use(d =>
        {
            IEnumerable<string> shared = null;
            foreach (DataRow type in ComponentTypes(AppID))
            {
                var ids = Library.Rows("ComponentTypeProperties", "ComponentTypeID", type["ComponentTypeID"]).Select(r => r["PropertyID"].ToString()).ToList();
                shared = shared == null ? ids : shared.Intersect(ids).ToList();
            }
            return Library.Copy("Properties", "Properties", (shared ?? Enumerable.Empty<string>()).Select(id => First("Properties", "PropertyID", id)),
                "PropertyID:int", "InternalName", "DisplayName", "PropertyDataType:int", "UnitCategory:int", "SortKey:int");
        });

        public DataTable GetAcessoryList(int ApplicationID, int compTypeId, string modelCode, string manufacurer, bool ModelsWithSymbols,
            string param1, string param1value1, string param1value2, string param2, string param2value1, string param2value2, string param3, string param3value1, string param3value2,
            UnitType UnitType, string PropCond1, string PropCond2, string PropCond3) =>
            ModelsOfTypes(ApplicationID, compTypeId, true, manufacurer, modelCode,
                new[] { param1, param1value1, param1value2, param2, param2value1, param2value2, param3, param3value1, param3value2, PropCond1, PropCond2, PropCond3 });

        public DataTable GetComponentListAsAccessory(int ComponentTypeId, string manufacturer, string modelCode,
            string param1, string param1value1, string param1value2, string param2, string param2value1, string param2value2, string param3, string param3value1, string param3value2,
            int ApplicationID, UnitType UnitType, string PropCond1, string PropCond2, string PropCond3) =>
            ModelsOfTypes(ApplicationID, ComponentTypeId, false, manufacturer, modelCode,
                new[] { param1, param1value1, param1value2, param2, param2value1, param2value2, param3, param3value1, param3value2, PropCond1, PropCond2, PropCond3 });

        /// <summary>The models of the type given, or else of all the application's accessory (or other) types, found as
        /// GetLinkedCompData_CompTypeID_ManufacturerS finds them, each with its component type.</summary>
        DataTable ModelsOfTypes(int applicationID, int compTypeId, bool accessories, string manufacturer, string modelCode, string[] filters)
        {
            var types = new HashSet<string>(Library.Use(d => ComponentTypes(applicationID)
                .Where(t => compTypeId != 0 ? ID(t, "ComponentTypeID") == compTypeId : t["IsAccessory"].ToString() == accessories.ToString())
                .Select(t => t["ComponentTypeID"].ToString()).ToList()));
            DataTable found = GetLinkedCompData_CompTypeID_ManufacturerS("", string.IsNullOrEmpty(manufacturer) ? null : new[] { manufacturer }, modelCode, "", 0,
                filters[0], filters[1], filters[2], filters[3], filters[4], filters[5], filters[6], filters[7], filters[8], filters[9], filters[10], filters[11], UnitType.Metric);
            found.Columns.Add("ComponentTypeID", typeof(int));
            foreach (DataRow r in found.Rows.Cast<DataRow>().ToList())
            {
                string type = Library.Use(d => Text(First("Models", "ModelCode", r["ModelCode"]), "ComponentTypeID"));
                if (types.Contains(type)) r["ComponentTypeID"] = int.Parse(type, Inv); else found.Rows.Remove(r);
            }
            return found;
        }
    }
}
