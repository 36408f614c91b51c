// Stand-in for the maker's 32-bit component data service: the operations that inserting a symbol (part 015)
// calls, over the same library file: a model's or a component type's properties, its design properties,
// the properties a symbol shows and those of an external port, and what the library links to a model.
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.ServiceModel;
using HyDrawSystem;
using UnitType = HyDrawSystem.Utilities.EnumUnitType;

namespace HyDrawDataServiceStandIn
{
    public partial interface IHyDrawCAD80032BitDataService
    {
        [OperationContract] PropertySpec[] GetPropertiesInsertSymbol(string componentType, string applicationType, UnitType UnitType, string modelcode);
        [OperationContract] PropertySpec[] GetComponentDesignPropertiesInsertSymbol(string componentType, string applicationType, UnitType UnitType);
        [OperationContract] PropertySpec[] GetComponentDesignProperties(string componentType, string applicationType, UnitType UnitType);
        [OperationContract] string GetConnectionInternalName(string displayName);
        [OperationContract] string GetComponentTypeGroupInternalName(string CompType);
        [OperationContract] DataTable GetComponentTypeFromComponentGroup(string ComponentGroupInternalName);
        [OperationContract] string GetComponentCode(int ComponentTypeID);
        [OperationContract] DataTable GetLinkAccessoryData(int modelCodeID);
        [OperationContract] DataTable GetComponentDisplayProperties(int comTypeId);
        [OperationContract] PropertySpec[] GetPortPropertiesInsertSymbol(UnitType UnitType);
        [OperationContract] PropertySpec[] GetPortDesignProperties(UnitType UnitType);
        [OperationContract] DataTable GetLinkDataByModelCodeID_CAD(short modelCodeID);
    }

    public partial class ComponentDataService
    {
        /// <summary>The component type of that name (of the application given by its ID, or of any).</summary>
        static DataRow ComponentTypeRow(string componentType, string applicationType) =>
            ComponentTypes(int.TryParse(applicationType, NumberStyles.Integer, Inv, out int app) ? app : 0)
                .FirstOrDefault(t => string.Equals(t["ComponentType"].ToString(), componentType, StringComparison.OrdinalIgnoreCase));

        static IEnumerable<string> IDs(string table, string column, object value) => Library.Table(table) == null
            ? Enumerable.Empty<string>() : Library.Rows(table, column, value).Select(r => r["PropertyID"].ToString());

        static PropertySpec Spec(DataRow p, string value, bool displayable) =>
            new PropertySpec(p["InternalName"].ToString(), p["DisplayName"].ToString(), value)
            {
                Datatype = (PropertySpec.EnumDataType)int.Parse(p["PropertyDataType"].ToString(), Inv),
                UnitCategory = int.Parse(p["UnitCategory"].ToString(), Inv),
                SortKey = int.Parse(p["SortKey"].ToString(), Inv),
                Displayable = displayable,
                Visible = displayable
            };

        /// <summary>The model's properties (its codes, manufacturer and the type's properties), or the type's with no values
        /// when no model is given; those that the type shows on a symbol are displayable.</summary>
        public PropertySpec[] GetPropertiesInsertSymbol(string componentType, string applicationType, UnitType UnitType, string modelcode) => Library.Use(d =>
        {
            DataRow type = ComponentTypeRow(componentType, applicationType);
            DataRow model = Library.Rows("Models", "ModelCode", modelcode ?? "").FirstOrDefault();
            if (type == null) return new PropertySpec[0];
            var shown = new HashSet<string>(IDs("ComponentTypeDisplayProperties", "ComponentTypeID", type["ComponentTypeID"]));
            var ids = new[] { "ModelCode", "BaseModel", "PartNumber", "Manufacturer" }.Select(c => Library.Rows("Properties", "InternalName", c).First()["PropertyID"].ToString())
                .Concat(IDs("ComponentTypeProperties", "ComponentTypeID", type["ComponentTypeID"])).Distinct();
            return ids.Select(id => Library.Rows("Properties", "PropertyID", id).First()).Select(p =>
            {
                string value = model == null ? "" : model.Table.Columns.Contains(p["InternalName"].ToString()) ? model[p["InternalName"].ToString()].ToString()
                    : Value(model["ModelCodeID"].ToString(), p["PropertyID"].ToString());
                return Spec(p, value, shown.Contains(p["PropertyID"].ToString()));
            }).ToArray();
        });

        /// <summary>The design properties that go with the type's properties, with no values.</summary>
        public PropertySpec[] GetComponentDesignPropertiesInsertSymbol(string componentType, string applicationType, UnitType UnitType) => Library.Use(d =>
        {
            DataRow type = ComponentTypeRow(componentType, applicationType);
            if (type == null) return new PropertySpec[0];
            var ids = new HashSet<string>(IDs("ComponentTypeProperties", "ComponentTypeID", type["ComponentTypeID"]));
            return Library.Table("DesignProperties").Rows.Cast<DataRow>().Where(r => ids.Contains(r["ModelPropertyID"].ToString())).Select(r =>
            {
                PropertySpec s = Spec(Library.Rows("Properties", "PropertyID", r["ModelPropertyID"]).First(), "", false);
                s.InternalName = r["InternalName"].ToString();
                s.Name = r["DisplayName"].ToString();
                s.DesignProperty = true;
                return s;
            }).ToArray();
        });

        public PropertySpec[] GetComponentDesignProperties(string componentType, string applicationType, UnitType UnitType) =>
            GetComponentDesignPropertiesInsertSymbol(componentType, applicationType, UnitType);

        /// <summary>The internal name of a connection type given by its display or internal name.</summary>
        public string GetConnectionInternalName(string displayName) => Library.Use(d =>
            Library.Table("ConnectionTypes").Rows.Cast<DataRow>().Where(r => string.Equals(r["DisplayName"].ToString(), displayName, StringComparison.OrdinalIgnoreCase)
                || string.Equals(r["InternalName"].ToString(), displayName, StringComparison.OrdinalIgnoreCase)).Select(r => r["InternalName"].ToString()).FirstOrDefault() ?? string.Empty);

        static string TypeColumn(string column, string key, object value) => Library.Use(d =>
            Library.Table("ComponentTypes").Columns.Contains(column) ? Library.Rows("ComponentTypes", key, value).Select(r => r[column].ToString()).FirstOrDefault() ?? "" : "");

        public string GetComponentTypeGroupInternalName(string CompType) => TypeColumn("ComponentGroup", "ComponentType", CompType);

        public string GetComponentCode(int ComponentTypeID) => TypeColumn("ComponentCode", "ComponentTypeID", ComponentTypeID);

        /// <summary>The component types of a group (none where the library keeps no groups).</summary>
        public DataTable GetComponentTypeFromComponentGroup(string ComponentGroupInternalName) => Library.Use(d =>
            Library.Copy("ComponentTypes", "ComponentTypes", Library.Table("ComponentTypes").Columns.Contains("ComponentGroup")
                ? Library.Rows("ComponentTypes", "ComponentGroup", ComponentGroupInternalName) : Enumerable.Empty<DataRow>(), "ComponentType", "ComponentTypeID:int"));

        /// <summary>The accessories the library links to a model: model code, manufacturer, description, part number,
        /// component type and quantity.</summary>
        public DataTable GetLinkAccessoryData(int modelCodeID) => Library.Use(d =>
        {
            string[] columns = { "ModelCode", "Manufacturer", "Description", "PartNumber", "ComponentTypeID:int", "Quantity:int" };
            return Library.Table("LinkedAccessories") == null ? Library.NewTable("LinkedAccessories", columns)
                : Library.Copy("LinkedAccessories", "LinkedAccessories", Library.Rows("LinkedAccessories", "ModelCodeID", modelCodeID), columns);
        });

        /// <summary>Rows of property ID, internal name and display name.</summary>
        static DataTable PropertyRows(string name, IEnumerable<string> ids) =>
            Library.Copy("Properties", name, ids.Select(id => Library.Rows("Properties", "PropertyID", id).First()), "PropertyID:int", "InternalName", "DisplayName");

        public DataTable GetComponentDisplayProperties(int comTypeId) => Library.Use(d => PropertyRows("DisplayProperties", IDs("ComponentTypeDisplayProperties", "ComponentTypeID", comTypeId)));

        /// <summary>The properties of an external port, with no values, all shown on its symbol.</summary>
        public PropertySpec[] GetPortPropertiesInsertSymbol(UnitType UnitType) => Library.Use(d =>
            Library.Table("PortProperties").Rows.Cast<DataRow>().Select(r => new PropertySpec(r["InternalName"].ToString(), r["DisplayName"].ToString(), "") { Displayable = true, Visible = true }).ToArray());

        public PropertySpec[] GetPortDesignProperties(UnitType UnitType) => Library.Use(d =>
            Library.Table("PortDesignProperties").Rows.Cast<DataRow>().Select(r => new PropertySpec(r["InternalName"].ToString(), r["DisplayName"].ToString(), "") { DesignProperty = true }).ToArray());

        /// <summary>The geometries the library links to a model: ID, file name, description, file and folder.</summary>
        public DataTable GetLinkDataByModelCodeID_CAD(short modelCodeID) => Library.Use(d =>
        {
            string[] columns = { "GeometryID:int", "FileName", "Description", "File", "Folder" };
            return Library.Table("LinkedGeometries") == null ? Library.NewTable("LinkedGeometries", columns)
                : Library.Copy("LinkedGeometries", "LinkedGeometries", Library.Rows("LinkedGeometries", "ModelCodeID", modelCodeID), columns);
        });
    }
}
