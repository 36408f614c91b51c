// Part of the data services' stand-in (see DataService.cs): the look-ups of the parts list (part 019), over the
// same library file: a component property's data type and unit category (a design property's are those of the
// model property it goes with), and whether its data type is the one named Currency. IsDesignProperty
// (DataService.P008.cs) answers for the component design properties too.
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
    }
}
