// Stand-in for the maker's 32-bit component data service: the operations of its general data (the
// applications, the symbol libraries, and the units: their categories, the default unit of each category in
// each unit system, conversion factors and precisions) that HyDrawCADDataInterface's HyDrawGenData calls, and
// the unit category of a property, over the same library file.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.ServiceModel;
using UnitType = HyDrawSystem.Utilities.EnumUnitType;

namespace HyDrawDataServiceStandIn
{
    public partial interface IHyDrawCAD80032BitDataService
    {
        [OperationContract] void OpenConnection_HyDrawGenData(string DataPath);
        [OperationContract] void CloseConnection_HyDrawGenData();
        [OperationContract] DataTable GetApplications();
        [OperationContract] string[] GetApplicationList();
        [OperationContract] int GetApplicationID(string application);
        [OperationContract] string GetApplicationName(int applicationID);
        [OperationContract] DataTable GetLibraryDetailsList();
        [OperationContract] DataTable GetLibraryDetail(int LibraryID);
        [OperationContract] string GetLibraryName(int libraryID);
        [OperationContract] int GetParentLibraryID(string libraryName);
        [OperationContract] int GetLibraryID(string libraryName);
        [OperationContract] int IsEvalLibrary(string libraryName);
        [OperationContract] DataTable GetUnitsCategories();
        [OperationContract] int GetCategoryIDByInternalName_HydrawData(string Internalname);
        [OperationContract] bool IsUnitCategoryExist_ByCatName(string categoryName);
        [OperationContract] bool IsUnitCategoryExist_ByCatID(int CategoryID);
        [OperationContract] UnitType GetCurrentDataUnitType_HyDrawGen();
        [OperationContract] string GetDefaultUnitID_ByCategoryID(int UnitCategoryID, UnitType UnitType);
        [OperationContract] string GetDefaultUnit_categoryName(string categoryName, UnitType UnitType);
        [OperationContract] string GetDefaultUnit_categoryID(int categoryID, UnitType UnitType);
        [OperationContract] bool SetDefaultUnit(int categoryID, int ImperialUnitID, int MetricUnitID);
        [OperationContract] DataTable GetAllUnits_HydrawData();
        [OperationContract] DataTable GetUnitsByCategoryID_HydrawData(int CategoryID);
        [OperationContract] string GetUnitDisplayName_ByUnitID(int UnitID);
        [OperationContract] string GetUnitDisplayName_ByInternalName(string InternalName);
        [OperationContract] int GetUnitID_HydrawData(string unitStr);
        [OperationContract] int GetUnitIDByInternalName_HydrawDataByInternalName(string InternalName);
        [OperationContract] string GetUnitInternalName_HydrawData(string unitStr);
        [OperationContract] string GetUnitInternalName_HydrawDataByID(int unitid);
        [OperationContract] int GetUnitPrecision_HydrawData(int UnitID);
        [OperationContract] int GetUnitCatIDByUnitID(int UnitID);
        [OperationContract] string GetUnitCatInternalNameByUnitID_HydrawData(int UnitID);
        [OperationContract] double GetUnitConversionFactor_HydrawData(int FromUnitID, int ToUnitID);
        [OperationContract] int GetPropertyUnitCategoryID_Component(string InternalName);
        [OperationContract] int GetPropertyUnitCategoryID(string InternalName);
        [OperationContract] bool IsNumericProperty_SubSystem(string InternalName);
    }

    public partial class ComponentDataService
    {
        public void OpenConnection_HyDrawGenData(string DataPath) { }
        public void CloseConnection_HyDrawGenData() { }

        static int ID(DataRow r, string column) => r == null ? 0 : int.Parse(r[column].ToString(), Inv);
        static string Text(DataRow r, string column) => r == null ? string.Empty : r[column].ToString();
        static DataRow First(string table, string column, object value) => Library.Rows(table, column, value).FirstOrDefault();

        public DataTable GetApplications() => Library.Use(d =>
            Library.Copy("Applications", "Applications", Library.Table("Applications").Rows.Cast<DataRow>(), "Application", "ApplicationID:int"));

        public string[] GetApplicationList() => Library.Use(d => Library.Table("Applications").Rows.Cast<DataRow>().Select(r => r["Application"].ToString()).ToArray());

        public int GetApplicationID(string application) => Library.Use(d => ID(First("Applications", "Application", application), "ApplicationID"));

        public string GetApplicationName(int applicationID) => Library.Use(d => Text(First("Applications", "ApplicationID", applicationID), "Application"));

        // The symbol libraries: a library's folder, its menu data base, its parent and whether it is an evaluation library.
        static readonly string[] LibraryColumns = { "LibraryID:int", "LibraryName", "ParentLibraryID:int", "SymbolLibraryPath", "DataBaseName", "IsSubSystem", "IsEval:int", "ApplicationID:int" };

        public DataTable GetLibraryDetailsList() => Library.Use(d => Library.Copy("Libraries", "Libraries", Library.Table("Libraries").Rows.Cast<DataRow>(), LibraryColumns));

        public DataTable GetLibraryDetail(int LibraryID) => Library.Use(d => Library.Copy("Libraries", "Libraries", Library.Rows("Libraries", "LibraryID", LibraryID), LibraryColumns));

        public string GetLibraryName(int libraryID) => Library.Use(d => Text(First("Libraries", "LibraryID", libraryID), "LibraryName"));

        public int GetParentLibraryID(string libraryName) => Library.Use(d => ID(First("Libraries", "LibraryName", libraryName), "ParentLibraryID"));

        public int GetLibraryID(string libraryName) => Library.Use(d => ID(First("Libraries", "LibraryName", libraryName), "LibraryID"));

        public int IsEvalLibrary(string libraryName) => Library.Use(d => ID(First("Libraries", "LibraryName", libraryName), "IsEval"));

        // Unit categories: the library keeps a category's values in its default unit of the current unit system;
        // a category's row names its default units by ID and by display name.
        static DataRow Category(object id) => First("UnitCategories", "ID", id);

        static DataRow CategoryByName(string name) => First("UnitCategories", "InternalName", name);

        static string DefaultUnitID(DataRow category, UnitType unitType) => Text(category, unitType == UnitType.Imperial ? "ImperialUnitID" : "MetricUnitID");

        public DataTable GetUnitsCategories() => Library.Use(d =>
        {
            DataTable t = Library.NewTable("UnitCategories", "UnitCategoryID:int", "Name", "InternalName", "CurrentUnitType:int", "UnitIDImperial:int", "UnitIDMetric:int", "ImperialUnit", "MetricUnit");
            foreach (DataRow c in Library.Table("UnitCategories").Rows)
                t.Rows.Add(ID(c, "ID"), c["InternalName"], c["InternalName"], ID(c, "CurrentUnitType"), ID(c, "ImperialUnitID"), ID(c, "MetricUnitID"),
                    Text(First("Units", "UnitID", c["ImperialUnitID"]), "DisplayName"), Text(First("Units", "UnitID", c["MetricUnitID"]), "DisplayName"));
            return t;
        });

        public int GetCategoryIDByInternalName_HydrawData(string Internalname) => Library.Use(d => ID(CategoryByName(Internalname), "ID"));

        public bool IsUnitCategoryExist_ByCatName(string categoryName) => Library.Use(d => CategoryByName(categoryName) != null);

        public bool IsUnitCategoryExist_ByCatID(int CategoryID) => Library.Use(d => Category(CategoryID) != null);

        public UnitType GetCurrentDataUnitType_HyDrawGen() => Library.Use(d => (UnitType)ID(Library.Table("UnitCategories").Rows.Cast<DataRow>().FirstOrDefault(), "CurrentUnitType"));

        public string GetDefaultUnitID_ByCategoryID(int UnitCategoryID, UnitType UnitType) => Library.Use(d => DefaultUnitID(Category(UnitCategoryID), UnitType));

        public string GetDefaultUnit_categoryName(string categoryName, UnitType UnitType) => Library.Use(d =>
            Text(First("Units", "UnitID", DefaultUnitID(CategoryByName(categoryName), UnitType)), "DisplayName"));

        public string GetDefaultUnit_categoryID(int categoryID, UnitType UnitType) => Library.Use(d =>
            Text(First("Units", "UnitID", DefaultUnitID(Category(categoryID), UnitType)), "DisplayName"));

        public bool SetDefaultUnit(int categoryID, int ImperialUnitID, int MetricUnitID) => Library.Change(d =>
        {
            DataRow c = Category(categoryID);
            if (c == null || First("Units", "UnitID", ImperialUnitID) == null || First("Units", "UnitID", MetricUnitID) == null) return false;
            c["ImperialUnitID"] = ImperialUnitID.ToString(Inv);
            c["MetricUnitID"] = MetricUnitID.ToString(Inv);
            return true;
        });

        // Units: found by their ID, their display name or their internal name.
        static readonly string[] UnitColumns = { "UnitID:int", "CategoryID:int", "DisplayName", "InternalName", "UnitPrecision:int" };

        public DataTable GetAllUnits_HydrawData() => Library.Use(d => Library.Copy("Units", "Units", Library.Table("Units").Rows.Cast<DataRow>(), UnitColumns));

        public DataTable GetUnitsByCategoryID_HydrawData(int CategoryID) => Library.Use(d =>
            Library.Copy("Units", "Units", Library.Rows("Units", "CategoryID", CategoryID), "DisplayName", "UnitID:int", "InternalName", "UnitPrecision:int"));

        public string GetUnitDisplayName_ByUnitID(int UnitID) => Library.Use(d => Text(First("Units", "UnitID", UnitID), "DisplayName"));

        public string GetUnitDisplayName_ByInternalName(string InternalName) => Library.Use(d => Text(First("Units", "InternalName", InternalName), "DisplayName"));

        public int GetUnitID_HydrawData(string unitStr) => Library.Use(d => ID(First("Units", "DisplayName", unitStr), "UnitID"));

        public int GetUnitIDByInternalName_HydrawDataByInternalName(string InternalName) => Library.Use(d => ID(First("Units", "InternalName", InternalName), "UnitID"));

        public string GetUnitInternalName_HydrawData(string unitStr) => Library.Use(d => Text(First("Units", "DisplayName", unitStr), "InternalName"));

        public string GetUnitInternalName_HydrawDataByID(int unitid) => Library.Use(d => Text(First("Units", "UnitID", unitid), "InternalName"));

        public int GetUnitPrecision_HydrawData(int UnitID) => Library.Use(d => ID(First("Units", "UnitID", UnitID), "UnitPrecision"));

        public int GetUnitCatIDByUnitID(int UnitID) => Library.Use(d => ID(First("Units", "UnitID", UnitID), "CategoryID"));

        public string GetUnitCatInternalNameByUnitID_HydrawData(int UnitID) => Library.Use(d =>
            Text(Category(ID(First("Units", "UnitID", UnitID), "CategoryID")), "InternalName"));

        /// <summary>The factor that a value in the first unit is multiplied by to give it in the second; 1 for the same unit.</summary>
        public double GetUnitConversionFactor_HydrawData(int FromUnitID, int ToUnitID) => Library.Use(d => FromUnitID == ToUnitID ? 1 :
            Library.Table("UnitConversion").Rows.Cast<DataRow>().Where(r => ID(r, "FromUnitID") == FromUnitID && ID(r, "ToUnitID") == ToUnitID)
                .Select(r => Library.Number(r["MultiplicationFactor"].ToString())).FirstOrDefault());

        // The unit category of a property of the library; 0 for none (connection lines and ports: DataService.ConnectorList/DisplayFormats).
        public int GetPropertyUnitCategoryID_Component(string InternalName) => Library.Use(d => ID(First("Properties", "InternalName", InternalName), "UnitCategory"));

        public int GetPropertyUnitCategoryID(string InternalName) => GetPropertyUnitCategoryID_Component(InternalName);

        public bool IsNumericProperty_SubSystem(string InternalName) => IsNumericProperty_InternalName(InternalName);
    }
}
