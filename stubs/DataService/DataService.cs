// Stand-in for the maker's two data services that HyDrawCADDataInterface (part 009) talks to over WCF:
// the 32-bit component data service (IHyDrawCAD80032BitDataService, Access data bases behind it) and
// the online data service (IHyDrawDataService). Neither can be had here. This program hosts both, at the
// addresses and with the bindings of HyDrawCAD DataInterface.dll.config, over a small component library
// kept in an XML file (DataService.xml: manufacturers, component types, models and their properties,
// units, pipes and tubes, ports, subsystems, symbol library menus, linked documents). It does the real
// look-ups, inserts, updates and deletes on that file. Only the operations that part 009 calls are here;
// the online service grants no subscription. The library keeps its values in metric units: they go out as
// kept where the client converts them to the drawing's units (model properties, searches, pipes and tubes)
// and come in as the client converted them; a model's data, port sizes and subsystems go out in the unit
// system asked for.
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.ServiceModel;
using System.ServiceModel.Configuration;
using HyDrawSystem;
using UnitType = HyDrawSystem.Utilities.EnumUnitType;

namespace HyDrawDataServiceStandIn
{
    /// <summary>The component library: one DataSet of string columns, loaded from and saved to a file.</summary>
    public static class Library
    {
        static readonly object Gate = new object();
        public static DataSet Data;
        public static string FileName;
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        public static void Load(string fileName)
        {
            FileName = fileName;
            Data = new DataSet("Library");
            Data.ReadXml(fileName);
        }

        public static T Use<T>(Func<DataSet, T> job) { lock (Gate) return job(Data); }

        public static T Change<T>(Func<DataSet, T> job)
        {
            lock (Gate)
            {
                T result = job(Data);
                Data.AcceptChanges();
                Data.WriteXml(FileName);
                return result;
            }
        }

        public static DataTable Table(string name) => Data.Tables[name];

        public static IEnumerable<DataRow> Rows(string table, string column, object value) =>
            Table(table).Rows.Cast<DataRow>().Where(r => string.Equals(r[column].ToString(), System.Convert.ToString(value, Inv), StringComparison.OrdinalIgnoreCase));

        public static int NextID(string table, string column) =>
            Table(table).Rows.Cast<DataRow>().Select(r => int.Parse(r[column].ToString(), Inv)).DefaultIfEmpty(0).Max() + 1;

        public static double Number(string text) =>
            double.TryParse((text ?? "").Replace(',', '.'), NumberStyles.Float, Inv, out double v) ? v : double.NaN;

        /// <summary>A value kept in the library's unit of its category (metric) in the unit system asked for.</summary>
        public static string ToUnitType(string value, string unitCategory, UnitType unitType)
        {
            if (unitType != UnitType.Imperial || string.IsNullOrEmpty(unitCategory) || unitCategory == "0") return value;
            double v = Number(value);
            if (double.IsNaN(v)) return value;
            DataRow category = Rows("UnitCategories", "ID", unitCategory).FirstOrDefault();
            if (category == null) return value;
            return Round(Convert(v, category["MetricUnitID"].ToString(), category["ImperialUnitID"].ToString())).ToString(Inv);
        }

        /// <summary>A value given in the unit system asked for in the library's unit of its category.</summary>
        public static string FromUnitType(string value, string unitCategory, UnitType unitType)
        {
            if (unitType != UnitType.Imperial || string.IsNullOrEmpty(unitCategory) || unitCategory == "0") return value;
            double v = Number(value);
            if (double.IsNaN(v)) return value;
            DataRow category = Rows("UnitCategories", "ID", unitCategory).FirstOrDefault();
            if (category == null) return value;
            return Round(Convert(v, category["ImperialUnitID"].ToString(), category["MetricUnitID"].ToString())).ToString(Inv);
        }

        static double Convert(double v, string fromUnitID, string toUnitID)
        {
            if (fromUnitID == toUnitID) return v;
            string from = Rows("Units", "UnitID", fromUnitID).First()["InternalName"].ToString();
            string to = Rows("Units", "UnitID", toUnitID).First()["InternalName"].ToString();
            if (from == "degreecelsius" && to == "degreefahrenheit") return v * 1.8 + 32;
            if (from == "degreefahrenheit" && to == "degreecelsius") return (v - 32) / 1.8;
            DataRow factor = Table("UnitConversion").Rows.Cast<DataRow>()
                .First(r => r["FromUnitID"].ToString() == fromUnitID && r["ToUnitID"].ToString() == toUnitID);
            return v * Number(factor["MultiplicationFactor"].ToString());
        }

        static double Round(double v) => Math.Round(v, Math.Abs(v) >= 100 ? 0 : Math.Abs(v) >= 10 ? 1 : Math.Abs(v) >= 1 ? 2 : 3);

        public static DataTable NewTable(string name, params string[] columns)
        {
            var t = new DataTable(name);
            foreach (string c in columns) t.Columns.Add(c.Contains(':') ? c.Split(':')[0] : c, c.EndsWith(":int") ? typeof(int) : typeof(string));
            return t;
        }

        public static DataTable Copy(string table, string name, IEnumerable<DataRow> rows, params string[] columns)
        {
            DataTable t = NewTable(name, columns);
            foreach (DataRow r in rows) t.Rows.Add(columns.Select(c => (object)(c.EndsWith(":int") ? (object)int.Parse(r[c.Split(':')[0]].ToString(), Inv) : r[c])).ToArray());
            return t;
        }
    }

    [ServiceContract(Name = "IHyDrawCAD80032BitDataService", Namespace = "http://tempuri.org/")]
    public partial interface IHyDrawCAD80032BitDataService
    {
        [OperationContract] void OpenConnection_ComponentData(string DataPath);
        [OperationContract] void CloseConnection_ComponentData();
        [OperationContract] void OpenConnection_SubSystemsData(string SubSytemData, string DataPath);
        [OperationContract] void CloseConnection_SubSystemsData();
        [OperationContract] void OpenConnection_ConnectionLineData(string DataPath);
        [OperationContract] void CloseConnection_ConnectionLineData();
        [OperationContract] void OpenConnection_ExternalPortData(string DataPath);
        [OperationContract] void CloseConnection_ExternalPortData();
        [OperationContract] void OpenConnection_GeometryData(string DataPath);
        [OperationContract] void CloseConnection_GeometryData();
        [OperationContract] void OpenConnection_LibrariesData(string libraryDataPath, string DataPath);
        [OperationContract] void CloseConnection_LibrariesData();
        [OperationContract] DataTable GetManufacturersWithComponentData();
        [OperationContract] DataTable GetManufacturers();
        [OperationContract] int GetCompTypeIDFromCompType(string compType, int ApplicationID);
        [OperationContract] string GetCompTypeFromCompTypeID(int compID);
        [OperationContract] DataTable GetComponentTypesWithSymbol(int applicationID);
        [OperationContract] DataTable GetComponentTypeAcce(int appID);
        [OperationContract] DataTable GetDesignProperties();
        [OperationContract] DataTable GetCompCustProperty(string comTypeId);
        [OperationContract] int getModelCodeIDbyModelCode(string modelCode);
        [OperationContract] DataTable GetModelData(int compTypeId, string modelCode, UnitType UnitType);
        [OperationContract] PropertySpec[] GetModelProperties(string CompleteModelcode, UnitType UnitType);
        [OperationContract] bool UpdateComponentData(PropertySpec[] oCompData, int IDModelCode, ref string strMsg, UnitType UnitType);
        [OperationContract] DataTable GetLinkedCompData_CompTypeID_ManufacturerS(string compTypeId, string[] manufacturers, string modelCode, string symbolName, int libraryID,
            string param1, string param1value1, string param1value2, string param2, string param2value1, string param2value2, string param3, string param3value1, string param3value2,
            string Param1Cond, string Param2Cond, string Param3Cond, UnitType UnitType);
        [OperationContract] DataTable GetLinkDocs(int modelCodeID);
        [OperationContract] bool IsNumericProperty_InternalName(string InternalName);
        [OperationContract] string GetPropertyDisplayname_InternalName_CompData(string internalName);
        [OperationContract] string GetPropertyDisplayname_InternalNameUnitType_CompData(string internalName, UnitType UnitType);
        [OperationContract] int GetDesignPropLinkedModelPropertyID(string DesignPropInternalName);
        [OperationContract] string GetPropertyInternalName(int PropertyID);
        [OperationContract] bool AddSubSystem_subsystemData(PropertySpec[] SubsystemTypePropArray, string DrawingName, string Application, string Category, UnitType UnitType);
        [OperationContract] DataTable SearchSubSystemsForCAD(string CategoryName, string manufacturer, string modelCode, int ApplicationID, UnitType UnitType,
            string param1, string param1value1, string param1value2, string param2, string param2value1, string param2value2, string param3, string param3value1, string param3value2);
        [OperationContract] DataTable GetSubSystems(string Category, string manufacturer, string modelCode, int ApplicationID, UnitType UnitType);
        [OperationContract] int GetSubsystemID(string ModelCode);
        [OperationContract] bool DeleteSubSystem(int subsystemID);
        [OperationContract] DataTable GetConnectionTypes(UnitType UnitType);
        [OperationContract] DataTable GetPipeOrTubeMaterials(string LineType);
        [OperationContract] DataTable SelectPipeOrTubeByPressureAndID(string LineType, string Material, double ID, double pressure, UnitType UnitType);
        [OperationContract] DataTable GetPortType();
        [OperationContract] DataTable GetPortSizeforPortType(string PortType, UnitType UnitType);
        [OperationContract] DataTable GetCategories_GeometryData();
        [OperationContract] DataTable GetMenuData();
        [OperationContract] bool AddMenuItem(int ParentNodeID, string NodeName);
        [OperationContract] bool IsMenuItemExist(int ParentNodeID, string NodeName);
    }

    [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single, ConcurrencyMode = ConcurrencyMode.Multiple)]
    public partial class ComponentDataService : IHyDrawCAD80032BitDataService
    {
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        // The data path names the client's local data folder; this service keeps its own file.
        public void OpenConnection_ComponentData(string DataPath) { }
        public void CloseConnection_ComponentData() { }
        public void OpenConnection_SubSystemsData(string SubSytemData, string DataPath) { }
        public void CloseConnection_SubSystemsData() { }
        public void OpenConnection_ConnectionLineData(string DataPath) { }
        public void CloseConnection_ConnectionLineData() { }
        public void OpenConnection_ExternalPortData(string DataPath) { }
        public void CloseConnection_ExternalPortData() { }
        public void OpenConnection_GeometryData(string DataPath) { }
        public void CloseConnection_GeometryData() { }
        public void OpenConnection_LibrariesData(string libraryDataPath, string DataPath) { }
        public void CloseConnection_LibrariesData() { }

        public DataTable GetManufacturersWithComponentData() => Library.Use(d =>
            Library.Copy("Manufacturers", "Manufacturers", Library.Table("Manufacturers").Rows.Cast<DataRow>()
                .Where(m => Library.Rows("Models", "Manufacturer", m["Manufacturer"]).Any()), "ManufacturerID:int", "Manufacturer"));

        public DataTable GetManufacturers() => Library.Use(d =>
            Library.Copy("Manufacturers", "Manufacturers", Library.Table("Manufacturers").Rows.Cast<DataRow>(), "ManufacturerID:int", "Manufacturer"));

        static IEnumerable<DataRow> ComponentTypes(int applicationID) => Library.Table("ComponentTypes").Rows.Cast<DataRow>()
            .Where(r => applicationID == 0 || r["ApplicationID"].ToString() == applicationID.ToString(Inv));

        public int GetCompTypeIDFromCompType(string compType, int ApplicationID) => Library.Use(d =>
        {
            DataRow r = ComponentTypes(ApplicationID).FirstOrDefault(t => string.Equals(t["ComponentType"].ToString(), compType, StringComparison.OrdinalIgnoreCase));
            return r == null ? 0 : int.Parse(r["ComponentTypeID"].ToString(), Inv);
        });

        public string GetCompTypeFromCompTypeID(int compID) => Library.Use(d =>
            Library.Rows("ComponentTypes", "ComponentTypeID", compID).Select(r => r["ComponentType"].ToString()).FirstOrDefault() ?? string.Empty);

        public DataTable GetComponentTypesWithSymbol(int applicationID) => Library.Use(d =>
            Library.Copy("ComponentTypes", "ComponentTypes", ComponentTypes(applicationID).Where(r => r["IsAccessory"].ToString() != "True"), "ComponentTypeID:int", "ComponentType"));

        public DataTable GetComponentTypeAcce(int appID) => Library.Use(d =>
            Library.Copy("ComponentTypes", "ComponentTypes", ComponentTypes(appID).Where(r => r["IsAccessory"].ToString() == "True"), "ComponentTypeID:int", "ComponentType"));

        public DataTable GetDesignProperties() => Library.Use(d =>
            Library.Copy("DesignProperties", "DesignProperties", Library.Table("DesignProperties").Rows.Cast<DataRow>(), "DesignPropertyID:int", "InternalName", "DisplayName", "ModelPropertyID:int"));

        /// <summary>The properties that every model has, kept as the model's own columns.</summary>
        static readonly string[] ModelColumns = { "ModelCode", "BaseModel", "PartNumber", "Manufacturer" };

        /// <summary>The type's properties, those that every model has among them (a new accessory of the type takes them all).</summary>
        public DataTable GetCompCustProperty(string comTypeId) => Library.Use(d =>
        {
            var ids = new HashSet<string>(Library.Rows("ComponentTypeProperties", "ComponentTypeID", comTypeId).Select(r => r["PropertyID"].ToString()));
            return Library.Copy("Properties", "Properties", Library.Table("Properties").Rows.Cast<DataRow>().Where(p => ids.Contains(p["PropertyID"].ToString()) || ModelColumns.Contains(p["InternalName"].ToString())),
                "PropertyID:int", "InternalName", "DisplayName", "PropertyDataType:int", "UnitCategory:int", "SortKey:int");
        });

        public int getModelCodeIDbyModelCode(string modelCode) => Library.Use(d =>
            Library.Rows("Models", "ModelCode", modelCode).Select(r => int.Parse(r["ModelCodeID"].ToString(), Inv)).FirstOrDefault());

        static string Value(string modelCodeID, string propertyID) =>
            Library.Table("ModelValues").Rows.Cast<DataRow>().Where(v => v["ModelCodeID"].ToString() == modelCodeID && v["PropertyID"].ToString() == propertyID)
                .Select(v => v["Value"].ToString()).FirstOrDefault() ?? string.Empty;

        /// <summary>The models as rows: ModelCodeID, ModelCode, BaseModel, PartNumber, Manufacturer, the type's properties, DataSheet.</summary>
        static DataTable ModelTable(IEnumerable<DataRow> models, UnitType unitType)
        {
            List<DataRow> list = models.ToList();
            var propertyIDs = new List<string>();
            foreach (DataRow m in list)
                foreach (DataRow p in Library.Rows("ComponentTypeProperties", "ComponentTypeID", m["ComponentTypeID"]))
                    if (!propertyIDs.Contains(p["PropertyID"].ToString())) propertyIDs.Add(p["PropertyID"].ToString());
            List<DataRow> properties = propertyIDs.Select(id => Library.Rows("Properties", "PropertyID", id).First()).ToList();
            DataTable t = Library.NewTable("Models", new[] { "ModelCodeID:int", "ModelCode", "BaseModel", "PartNumber", "Manufacturer" }
                .Concat(properties.Select(p => p["InternalName"].ToString())).Concat(new[] { "DataSheet" }).ToArray());
            foreach (DataRow m in list)
            {
                string id = m["ModelCodeID"].ToString();
                var row = new List<object> { int.Parse(id, Inv), m["ModelCode"], m["BaseModel"], m["PartNumber"], m["Manufacturer"] };
                row.AddRange(properties.Select(p => (object)Library.ToUnitType(Value(id, p["PropertyID"].ToString()), p["UnitCategory"].ToString(), unitType)));
                row.Add(Library.Rows("LinkedDocuments", "ModelCodeID", id).Select(r => r["Path"].ToString()).FirstOrDefault() ?? string.Empty);
                t.Rows.Add(row.ToArray());
            }
            return t;
        }

        /// <summary>A model's data: each column past its ID is a model property (015 makes an accessory's properties of them), so no data sheet.</summary>
        public DataTable GetModelData(int compTypeId, string modelCode, UnitType UnitType) => Library.Use(d =>
        {
            DataTable t = ModelTable(Library.Rows("Models", "ModelCode", modelCode).Where(m => compTypeId == 0 || m["ComponentTypeID"].ToString() == compTypeId.ToString(Inv)), UnitType);
            t.Columns.Remove("DataSheet");
            return t;
        });

        public PropertySpec[] GetModelProperties(string CompleteModelcode, UnitType UnitType) => Library.Use(d =>
        {
            DataRow model = Library.Rows("Models", "ModelCode", CompleteModelcode).FirstOrDefault();
            if (model == null) return new PropertySpec[0];
            string id = model["ModelCodeID"].ToString();
            var specs = new List<PropertySpec>();
            foreach (string column in ModelColumns)
                specs.Add(new PropertySpec(column, Library.Rows("Properties", "InternalName", column).Select(p => p["DisplayName"].ToString()).FirstOrDefault() ?? column, model[column].ToString()));
            foreach (DataRow link in Library.Rows("ComponentTypeProperties", "ComponentTypeID", model["ComponentTypeID"]))
            {
                DataRow p = Library.Rows("Properties", "PropertyID", link["PropertyID"]).First();
                specs.Add(new PropertySpec(p["InternalName"].ToString(), p["DisplayName"].ToString(), Value(id, p["PropertyID"].ToString()))
                {
                    Datatype = (PropertySpec.EnumDataType)int.Parse(p["PropertyDataType"].ToString(), Inv),
                    UnitCategory = int.Parse(p["UnitCategory"].ToString(), Inv),
                    SortKey = int.Parse(p["SortKey"].ToString(), Inv),
                    Displayable = true,
                    Visible = true
                });
            }
            return specs.ToArray();
        });

        public bool UpdateComponentData(PropertySpec[] oCompData, int IDModelCode, ref string strMsg, UnitType UnitType)
        {
            string message = string.Empty;
            bool done = Library.Change(d =>
            {
                DataRow model = Library.Rows("Models", "ModelCodeID", IDModelCode).FirstOrDefault();
                if (model == null) { message = "No model with ID " + IDModelCode; return false; }
                foreach (PropertySpec spec in oCompData ?? new PropertySpec[0])
                {
                    if (model.Table.Columns.Contains(spec.InternalName) && spec.InternalName != "ModelCodeID") { model[spec.InternalName] = spec.Value ?? string.Empty; continue; }
                    DataRow p = Library.Rows("Properties", "InternalName", spec.InternalName).FirstOrDefault();
                    if (p == null) { message += spec.InternalName + " is not a property of the library. "; continue; }
                    string value = spec.Value?.ToString() ?? string.Empty;
                    DataRow v = Library.Table("ModelValues").Rows.Cast<DataRow>()
                        .FirstOrDefault(r => r["ModelCodeID"].ToString() == IDModelCode.ToString(Inv) && r["PropertyID"].ToString() == p["PropertyID"].ToString());
                    if (v == null) Library.Table("ModelValues").Rows.Add(IDModelCode.ToString(Inv), p["PropertyID"].ToString(), value);
                    else v["Value"] = value;
                }
                return message == string.Empty;
            });
            strMsg = message;
            return done;
        }

        static bool Matches(string actual, string condition, string value1, string value2)
        {
            if (string.IsNullOrEmpty(value1)) return true;
            double a = Library.Number(actual), v1 = Library.Number(value1), v2 = Library.Number(value2);
            if (double.IsNaN(a) || double.IsNaN(v1)) return string.Equals(actual, value1, StringComparison.OrdinalIgnoreCase);
            if (!double.IsNaN(v2)) return a >= v1 && a <= v2;
            switch (condition)
            {
                case ">=": return a >= v1;
                case "<=": return a <= v1;
                case ">": return a > v1;
                case "<": return a < v1;
                default: return a == v1;
            }
        }

        public DataTable GetLinkedCompData_CompTypeID_ManufacturerS(string compTypeId, string[] manufacturers, string modelCode, string symbolName, int libraryID,
            string param1, string param1value1, string param1value2, string param2, string param2value1, string param2value2, string param3, string param3value1, string param3value2,
            string Param1Cond, string Param2Cond, string Param3Cond, UnitType UnitType) => Library.Use(d =>
        {
            var filters = new[] { (param1, Param1Cond, param1value1, param1value2), (param2, Param2Cond, param2value1, param2value2), (param3, Param3Cond, param3value1, param3value2) };
            IEnumerable<DataRow> models = Library.Table("Models").Rows.Cast<DataRow>().Where(m =>
                (string.IsNullOrEmpty(compTypeId) || compTypeId == "0" || m["ComponentTypeID"].ToString() == compTypeId)
                && (manufacturers == null || manufacturers.Length == 0 || manufacturers.Contains(m["Manufacturer"].ToString(), StringComparer.OrdinalIgnoreCase))
                && m["ModelCode"].ToString().IndexOf(modelCode ?? string.Empty, StringComparison.OrdinalIgnoreCase) >= 0
                && (string.IsNullOrEmpty(symbolName) || string.Equals(m["SymbolName"].ToString(), symbolName, StringComparison.OrdinalIgnoreCase)));
            DataTable t = ModelTable(models, UnitType.Metric);
            foreach (var (name, condition, value1, value2) in filters)
                if (!string.IsNullOrEmpty(name) && t.Columns.Contains(name))
                    foreach (DataRow r in t.Rows.Cast<DataRow>().ToList())
                        if (!Matches(r[name].ToString(), condition, value1, value2)) t.Rows.Remove(r);
            return t;
        });

        /// <summary>As 009 reads them: ID, file name, document type, its folder, the folder that holds that (the library's
        /// documents folder, a relative one taken from this program's folder, where it is installed), and whether it is a link.</summary>
        public DataTable GetLinkDocs(int modelCodeID) => Library.Use(d =>
        {
            DataTable t = Library.NewTable("LinkedDocuments", "DocumentID:int", "FileName", "Description", "SubFolder", "Folder", "IsLink");
            DataRow folder = Library.Table("DocumentFolders").Rows[0];
            string root = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, folder["FolderPath"].ToString());
            foreach (DataRow r in Library.Rows("LinkedDocuments", "ModelCodeID", modelCodeID))
                t.Rows.Add(int.Parse(r["DocumentID"].ToString(), Inv), Path.GetFileName(r["Path"].ToString()), r["Description"], Path.GetDirectoryName(r["Path"].ToString()), root, folder["IsWebFolder"]);
            return t;
        });

        public bool IsNumericProperty_InternalName(string InternalName) => Library.Use(d =>
            Library.Rows("Properties", "InternalName", InternalName).Any(p => p["PropertyDataType"].ToString() == "2"));

        public string GetPropertyDisplayname_InternalName_CompData(string internalName) => Library.Use(d =>
            Library.Rows("Properties", "InternalName", internalName).Select(p => p["DisplayName"].ToString()).FirstOrDefault() ?? string.Empty);

        /// <summary>The display name alone: 009 adds the unit of the system asked for in braces.</summary>
        public string GetPropertyDisplayname_InternalNameUnitType_CompData(string internalName, UnitType UnitType) => GetPropertyDisplayname_InternalName_CompData(internalName);

        public int GetDesignPropLinkedModelPropertyID(string DesignPropInternalName) => Library.Use(d =>
            Library.Rows("DesignProperties", "InternalName", DesignPropInternalName).Select(r => int.Parse(r["ModelPropertyID"].ToString(), Inv)).FirstOrDefault());

        public string GetPropertyInternalName(int PropertyID) => Library.Use(d =>
            Library.Rows("Properties", "PropertyID", PropertyID).Select(p => p["InternalName"].ToString()).FirstOrDefault() ?? string.Empty);

        // Subsystems: a drawing saved as a subsystem with its properties (values kept in the library's units).
        public bool AddSubSystem_subsystemData(PropertySpec[] SubsystemTypePropArray, string DrawingName, string Application, string Category, UnitType UnitType) => Library.Change(d =>
        {
            var specs = (SubsystemTypePropArray ?? new PropertySpec[0]).ToDictionary(s => s.InternalName, s => s, StringComparer.OrdinalIgnoreCase);
            if (!specs.TryGetValue("ModelCode", out PropertySpec code) || string.IsNullOrEmpty(code.Value as string)) return false;
            if (Library.Rows("SubSystems", "ModelCode", code.Value).Any()) return false;
            string id = Library.NextID("SubSystems", "SubSystemID").ToString(Inv);
            specs.TryGetValue("Manufacturer", out PropertySpec manufacturer);
            Library.Table("SubSystems").Rows.Add(id, code.Value, manufacturer?.Value ?? string.Empty, DrawingName, Application, Category);
            foreach (PropertySpec s in specs.Values)
                Library.Table("SubSystemValues").Rows.Add(id, s.InternalName, s.Name, s.UnitCategory.ToString(Inv), s.Value ?? string.Empty);
            return true;
        });

        static DataTable SubSystemTable(IEnumerable<DataRow> subsystems, UnitType unitType)
        {
            List<DataRow> list = subsystems.ToList();
            var names = new List<string>();
            foreach (DataRow s in list)
                foreach (DataRow v in Library.Rows("SubSystemValues", "SubSystemID", s["SubSystemID"]))
                    if (!names.Contains(v["InternalName"].ToString()) && !new[] { "ModelCode", "Manufacturer" }.Contains(v["InternalName"].ToString())) names.Add(v["InternalName"].ToString());
            DataTable t = Library.NewTable("SubSystems", new[] { "SubSystemID:int", "ModelCode", "Manufacturer", "DrawingName", "Category" }.Concat(names).ToArray());
            foreach (DataRow s in list)
            {
                var row = new List<object> { int.Parse(s["SubSystemID"].ToString(), Inv), s["ModelCode"], s["Manufacturer"], s["DrawingName"], s["Category"] };
                List<DataRow> values = Library.Rows("SubSystemValues", "SubSystemID", s["SubSystemID"]).ToList();
                row.AddRange(names.Select(n => (object)(values.Where(v => v["InternalName"].ToString() == n)
                    .Select(v => Library.ToUnitType(v["Value"].ToString(), v["UnitCategory"].ToString(), unitType)).FirstOrDefault() ?? string.Empty)));
                t.Rows.Add(row.ToArray());
            }
            return t;
        }

        static IEnumerable<DataRow> SubSystems(string category, string manufacturer, string modelCode, int applicationID) =>
            Library.Table("SubSystems").Rows.Cast<DataRow>().Where(s =>
                (string.IsNullOrEmpty(category) || string.Equals(s["Category"].ToString(), category, StringComparison.OrdinalIgnoreCase))
                && (string.IsNullOrEmpty(manufacturer) || string.Equals(s["Manufacturer"].ToString(), manufacturer, StringComparison.OrdinalIgnoreCase))
                && s["ModelCode"].ToString().IndexOf(modelCode ?? string.Empty, StringComparison.OrdinalIgnoreCase) >= 0
                && (applicationID == 0 || Library.Rows("Applications", "ApplicationID", applicationID).Any(a => string.Equals(a["Application"].ToString(), s["Application"].ToString(), StringComparison.OrdinalIgnoreCase))));

        public DataTable SearchSubSystemsForCAD(string CategoryName, string manufacturer, string modelCode, int ApplicationID, UnitType UnitType,
            string param1, string param1value1, string param1value2, string param2, string param2value1, string param2value2, string param3, string param3value1, string param3value2) => Library.Use(d =>
        {
            DataTable t = SubSystemTable(SubSystems(CategoryName, manufacturer, modelCode, ApplicationID), UnitType.Metric);
            foreach (var (name, value1, value2) in new[] { (param1, param1value1, param1value2), (param2, param2value1, param2value2), (param3, param3value1, param3value2) })
                if (!string.IsNullOrEmpty(name) && t.Columns.Contains(name))
                    foreach (DataRow r in t.Rows.Cast<DataRow>().ToList())
                        if (!Matches(r[name].ToString(), "=", value1, value2)) t.Rows.Remove(r);
            return t;
        });

        public DataTable GetSubSystems(string Category, string manufacturer, string modelCode, int ApplicationID, UnitType UnitType) => Library.Use(d =>
            SubSystemTable(SubSystems(Category, manufacturer, modelCode, ApplicationID), UnitType));

        public int GetSubsystemID(string ModelCode) => Library.Use(d =>
            Library.Rows("SubSystems", "ModelCode", ModelCode).Select(s => int.Parse(s["SubSystemID"].ToString(), Inv)).FirstOrDefault());

        public bool DeleteSubSystem(int subsystemID) => Library.Change(d =>
        {
            List<DataRow> rows = Library.Rows("SubSystems", "SubSystemID", subsystemID).Concat(Library.Rows("SubSystemValues", "SubSystemID", subsystemID)).ToList();
            foreach (DataRow r in rows) r.Delete();
            return rows.Count > 0;
        });

        // Connection lines: the line types, and the pipes and tubes (sizes in mm, pressure in bar).
        public DataTable GetConnectionTypes(UnitType UnitType) => Library.Use(d =>
            Library.Copy("ConnectionTypes", "ConnectionTypes", Library.Table("ConnectionTypes").Rows.Cast<DataRow>(), "ConnectionTypeID:int", "InternalName", "DisplayName", "LineType"));

        public DataTable GetPipeOrTubeMaterials(string LineType) => Library.Use(d =>
        {
            DataTable t = Library.NewTable("Materials", "Material");
            foreach (string m in Library.Rows("PipesTubes", "LineType", LineType).Select(r => r["Material"].ToString()).Distinct()) t.Rows.Add(m);
            return t;
        });

        public DataTable SelectPipeOrTubeByPressureAndID(string LineType, string Material, double ID, double pressure, UnitType UnitType) => Library.Use(d =>
        {
            string idMetric = Library.FromUnitType(ID.ToString(Inv), "1", UnitType), pressureMetric = Library.FromUnitType(pressure.ToString(Inv), "2", UnitType);
            IEnumerable<DataRow> rows = Library.Rows("PipesTubes", "LineType", LineType)
                .Where(r => string.Equals(r["Material"].ToString(), Material, StringComparison.OrdinalIgnoreCase)
                    && Library.Number(r["InsideDiameter"].ToString()) >= Library.Number(idMetric) && Library.Number(r["Pressure"].ToString()) >= Library.Number(pressureMetric))
                .OrderBy(r => Library.Number(r["InsideDiameter"].ToString())).ThenBy(r => Library.Number(r["Pressure"].ToString()));
            DataTable t = Library.NewTable("PipesTubes", "PartNumber", "LineType", "Material", "OutsideDiameter", "InsideDiameter", "Pressure");
            foreach (DataRow r in rows)
                t.Rows.Add(r["PartNumber"], r["LineType"], r["Material"], r["OutsideDiameter"], r["InsideDiameter"], r["Pressure"]);
            return t;
        });

        public DataTable GetPortType() => Library.Use(d =>
            Library.Copy("PortTypes", "PortTypes", Library.Table("PortTypes").Rows.Cast<DataRow>(), "PortTypeID:int", "PortType"));

        public DataTable GetPortSizeforPortType(string PortType, UnitType UnitType) => Library.Use(d =>
        {
            DataTable t = Library.NewTable("PortSizes", "PortSize", "Diameter");
            foreach (DataRow r in Library.Rows("PortSizes", "PortType", PortType)) t.Rows.Add(r["PortSize"], Library.ToUnitType(r["Diameter"].ToString(), "1", UnitType));
            return t;
        });

        public DataTable GetCategories_GeometryData() => Library.Use(d =>
            Library.Copy("GeometryCategories", "Categories", Library.Table("GeometryCategories").Rows.Cast<DataRow>(), "CategoryID:int", "Category"));

        // The symbol library's menu tree.
        public DataTable GetMenuData() => Library.Use(d =>
            Library.Copy("LibraryMenu", "Menu", Library.Table("LibraryMenu").Rows.Cast<DataRow>(), "NodeID:int", "ParentNodeID:int", "NodeName"));

        public bool IsMenuItemExist(int ParentNodeID, string NodeName) => Library.Use(d =>
            Library.Rows("LibraryMenu", "ParentNodeID", ParentNodeID).Any(r => string.Equals(r["NodeName"].ToString(), NodeName, StringComparison.OrdinalIgnoreCase)));

        public bool AddMenuItem(int ParentNodeID, string NodeName) => Library.Change(d =>
        {
            if (IsMenuItemExist(ParentNodeID, NodeName)) return false;
            Library.Table("LibraryMenu").Rows.Add(Library.NextID("LibraryMenu", "NodeID").ToString(Inv), ParentNodeID.ToString(Inv), NodeName);
            return true;
        });
    }

    [ServiceContract(Name = "IHyDrawDataService", Namespace = "http://tempuri.org/")]
    public partial interface IHyDrawDataService
    {
        [OperationContract] DataTable GetManufacturersWithComponentDataNew(string HyDrawSerialNo, bool IsUserOnlineData);
        [OperationContract] DataTable GetComponentTypesWithComponentDataNew(string HyDrawSerialNo, bool IsUserOnlineData);
        [OperationContract] bool ValidateUserBySerialNumber(string SerialNumber, ref bool SubscriptionExpireFlag, ref DateTime SubscriptionStartDate, ref DateTime SubscriptionEndDate);
        [OperationContract] bool IsUserOnlineDataAvailable(string SerialNumber);
        [OperationContract] string[] UserLicenseUsed(string SerialNumber, ref bool UserData);
    }

    /// <summary>The online data service: the same library, and no subscription for anyone.</summary>
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single, ConcurrencyMode = ConcurrencyMode.Multiple)]
    public partial class OnlineDataService : IHyDrawDataService
    {
        readonly ComponentDataService library = new ComponentDataService();

        public DataTable GetManufacturersWithComponentDataNew(string HyDrawSerialNo, bool IsUserOnlineData) => library.GetManufacturersWithComponentData();

        public DataTable GetComponentTypesWithComponentDataNew(string HyDrawSerialNo, bool IsUserOnlineData) => library.GetComponentTypesWithSymbol(0);

        public bool ValidateUserBySerialNumber(string SerialNumber, ref bool SubscriptionExpireFlag, ref DateTime SubscriptionStartDate, ref DateTime SubscriptionEndDate)
        {
            SubscriptionExpireFlag = true;
            SubscriptionStartDate = DateTime.MinValue;
            SubscriptionEndDate = DateTime.MinValue;
            return false;
        }

        public bool IsUserOnlineDataAvailable(string SerialNumber) => false;

        public string[] UserLicenseUsed(string SerialNumber, ref bool UserData) { UserData = false; return new string[0]; }
    }

    public static class Program
    {
        /// <summary>Opens both services at the addresses of the config file; returns the hosts to close.</summary>
        public static ServiceHost[] Start(string configFile, string dataFile)
        {
            Library.Load(dataFile);
            var map = new ExeConfigurationFileMap { ExeConfigFilename = configFile };
            Configuration config = ConfigurationManager.OpenMappedExeConfiguration(map, ConfigurationUserLevel.None);
            var group = (ServiceModelSectionGroup)config.GetSectionGroup("system.serviceModel");
            // Client endpoint 0 and 2 are the online (and test) service, endpoint 1 the 32-bit service.
            var online = new ServiceHost(new OnlineDataService());
            var components = new ServiceHost(new ComponentDataService());
            for (int i = 0; i < group.Client.Endpoints.Count; i++)
            {
                ChannelEndpointElement endpoint = group.Client.Endpoints[i];
                // Mono's configuration elements cannot apply themselves to a binding: the values are copied.
                WSHttpBindingElement element = group.Bindings.WSHttpBinding.Bindings[endpoint.BindingConfiguration];
                // Only the security mode, reliable-session switch, maximum received message size,
                // receive and send timeouts and these two reader quotas come from the named
                // binding. Every other setting in the config's binding, such as the open and close
                // timeouts, MaxBufferPoolSize, the remaining reader quotas or the security's
                // credential types, keeps WSHttpBinding's default here. .NET's
                // WSHttpBindingElement.ApplyConfiguration would carry all of them over.
                var binding = new WSHttpBinding(element.Security.Mode, element.ReliableSession.Enabled)
                {
                    MaxReceivedMessageSize = element.MaxReceivedMessageSize,
                    ReceiveTimeout = element.ReceiveTimeout,
                    SendTimeout = element.SendTimeout
                };
                binding.ReaderQuotas.MaxStringContentLength = element.ReaderQuotas.MaxStringContentLength;
                binding.ReaderQuotas.MaxArrayLength = element.ReaderQuotas.MaxArrayLength;
                if (i == 1) components.AddServiceEndpoint(typeof(IHyDrawCAD80032BitDataService), binding, endpoint.Address);
                else online.AddServiceEndpoint(typeof(IHyDrawDataService), binding, endpoint.Address);
            }
            components.Open();
            online.Open();
            return new[] { components, online };
        }

        public static int Main(string[] args)
        {
            string folder = AppDomain.CurrentDomain.BaseDirectory;
            string config = Path.Combine(folder, "HyDrawCAD DataInterface.dll.config"), data = null;
            for (int i = 0; i + 1 < args.Length; i += 2)
            {
                if (args[i] == "--config") config = args[i + 1];
                else if (args[i] == "--data") data = args[i + 1];
            }
            if (data == null)
            {
                string home = Environment.GetEnvironmentVariable("XDG_DATA_HOME");
                if (string.IsNullOrEmpty(home)) home = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".local", "share");
                data = Path.Combine(home, "HyDrawDataService", "DataService.xml");
            }
            if (!File.Exists(data))
            {
                Directory.CreateDirectory(Path.GetDirectoryName(data));
                File.Copy(Path.Combine(folder, "DataService.xml"), data);
            }
            ServiceHost[] hosts = Start(config, data);
            Console.WriteLine("HyDraw data services ready (library " + data + ")");
            // Serves until the process is ended.
            System.Threading.Thread.Sleep(System.Threading.Timeout.Infinite);
            return 0;
        }
    }
}
