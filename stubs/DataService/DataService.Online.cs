// Stand-in for the maker's online data service: its search of the component library, which anyone may view
// (the subscription, which this stand-in never grants, is needed to use a model), with values in the
// fluid power units (psi, gpm, inches) that the imperial unit system asks for.
using System.Data;
using System.Linq;
using System.Runtime.Serialization;
using System.ServiceModel;
using UnitType = HyDrawSystem.Utilities.EnumUnitType;

namespace HyDrawDataServiceStandIn
{
    /// <summary>The online service's unit system, as its contract names it.</summary>
    [DataContract(Name = "Settings.EnumUnitType", Namespace = "http://schemas.datacontract.org/2004/07/HyDrawUtility")]
    public enum SettingsEnumUnitType
    {
        [EnumMember] kMetric = 0,
        [EnumMember] kImperial = 1
    }

    public partial interface IHyDrawDataService
    {
        [OperationContract] DataTable GetLinkedSymbolData2020(string HydrawSerialNo, string[] manufacturer, string modelCode, string symbolName, int libraryID,
            string[] SearchCriteria, string[] SearchCondition, SettingsEnumUnitType UnitType, ref int MaxData, bool IsMyOnlineData, string DiskID);
    }

    public partial class OnlineDataService
    {
        /// <summary>The models that a symbol shows, by manufacturers and model code; SearchCriteria holds a property's name, its
        /// lowest and highest value by threes, SearchCondition their conditions. MaxData is the number of models found.</summary>
        public DataTable GetLinkedSymbolData2020(string HydrawSerialNo, string[] manufacturer, string modelCode, string symbolName, int libraryID,
            string[] SearchCriteria, string[] SearchCondition, SettingsEnumUnitType UnitType, ref int MaxData, bool IsMyOnlineData, string DiskID)
        {
            var unitType = (UnitType)UnitType;
            string[] criteria = new string[9], conditions = new string[3];
            for (int i = 0; i < 9 && i < (SearchCriteria?.Length ?? 0); i++)
                criteria[i] = i % 3 == 0 ? SearchCriteria[i] : Library.FromUnitType(SearchCriteria[i], Category(SearchCriteria[i - i % 3]), unitType);
            for (int i = 0; i < 3 && i < (SearchCondition?.Length ?? 0); i++) conditions[i] = SearchCondition[i];
            DataTable t = library.GetLinkedCompData_CompTypeID_ManufacturerS("", manufacturer, modelCode, symbolName, libraryID, criteria[0], criteria[1], criteria[2],
                criteria[3], criteria[4], criteria[5], criteria[6], criteria[7], criteria[8], conditions[0], conditions[1], conditions[2], HyDrawSystem.Utilities.EnumUnitType.Metric);
            foreach (DataColumn c in t.Columns.Cast<DataColumn>().Where(c => c.DataType == typeof(string)))
                foreach (DataRow r in t.Rows) r[c] = Library.ToUnitType(r[c].ToString(), Category(c.ColumnName), unitType);
            MaxData = t.Rows.Count;
            return t;
        }

        /// <summary>The unit category of a property of the library ("0" for none).</summary>
        static string Category(string internalName) =>
            Library.Use(d => Library.Rows("Properties", "InternalName", internalName ?? "").Select(p => p["UnitCategory"].ToString()).FirstOrDefault() ?? "0");
    }
}
