// Part of the data services' stand-in (see DataService.cs): the look-ups of the parts list (part 019), over the
// same library file: a component property's data type and unit category (a design property's are those of the
// model property it goes with), and whether its data type is the one named Currency. IsDesignProperty
// (DataService.ConnectorList.cs) answers for the component design properties too. Inserting symbols from a parts list:
// the symbol a model (by code or part number) is linked to and its library, and where a library keeps a
// symbol (the folder of its drawing, its application and component type: the "Symbols" table of the one symbol
// library the stand-in keeps, the first that is no sub-system library).
using System;
using System.Data;
using System.Linq;
using System.ServiceModel;

namespace HyDrawDataServiceStandIn
{
    public partial interface IHyDrawCAD80032BitDataService
    {
        [OperationContract] int GetPropertyDataTypeID(string InternalName);
        [OperationContract] int GetDesignPropertyDataTypeID(string InternalName);
        [OperationContract] int GetDesignPropertyUnitCategoryID(string InternalName);
        [OperationContract] bool IsPropertyCurencyType(string InternalName);
        [OperationContract] DataTable GetSymbolNamesFromModelCode(string ModelCode);
        [OperationContract] DataTable GetSymbolNamesFromPartNumber(string PartNumber);
        [OperationContract] DataTable GetSymbolDetailsByDrawingName(string oDrawingName);
    }

    public partial class ComponentDataService
    {
        public int GetPropertyDataTypeID(string InternalName) => PropertyNumber("Properties", "PropertyDataType", InternalName);

        public int GetDesignPropertyDataTypeID(string InternalName) => PropertyNumber("Properties", "PropertyDataType", GetPropertyInternalName(GetDesignPropLinkedModelPropertyID(InternalName)));

        public int GetDesignPropertyUnitCategoryID(string InternalName) => PropertyNumber("Properties", "UnitCategory", GetPropertyInternalName(GetDesignPropLinkedModelPropertyID(InternalName)));

        /// <summary>The library's PropertyDataTypes table names each data type (PropertyDataTypeID, PropertyType).</summary>
        public bool IsPropertyCurencyType(string InternalName) => Library.Use(d =>
        {
            int type = GetPropertyDataTypeID(InternalName);
            return Library.Table("PropertyDataTypes") != null && Library.Rows("PropertyDataTypes", "PropertyDataTypeID", type.ToString(Inv))
                .Any(r => string.Equals(r["PropertyType"].ToString(), "Currency", StringComparison.OrdinalIgnoreCase));
        });

        public DataTable GetSymbolNamesFromModelCode(string ModelCode) => SymbolNames("ModelCode", ModelCode);
        public DataTable GetSymbolNamesFromPartNumber(string PartNumber) => SymbolNames("PartNumber", PartNumber);

        /// <summary>The symbol of each model with that code or part number, and the library holding it (0 when none does).</summary>
        static DataTable SymbolNames(string column, string value) => Library.Use(d =>
        {
            DataTable t = Library.NewTable("Symbols", "SymbolName", "LibraryID:int");
            foreach (DataRow m in Library.Rows("Models", column, value).Where(m => m["SymbolName"].ToString() != ""))
                t.Rows.Add(m["SymbolName"], Library.Rows("Symbols", "DrawingName", m["SymbolName"]).Any()
                    ? int.Parse(Library.Rows("Libraries", "IsSubSystem", "False").First()["LibraryID"].ToString(), Inv) : 0);
            return t;
        });

        public DataTable GetSymbolDetailsByDrawingName(string oDrawingName) => Library.Use(d =>
            Library.Copy("Symbols", "Symbols", Library.Rows("Symbols", "DrawingName", oDrawingName), "DrawingName", "Path", "ApplicationID:int", "ComponentTypeID:int"));
    }
}
