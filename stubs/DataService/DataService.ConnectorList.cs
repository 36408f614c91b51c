// Part of the data services' stand-in (see DataService.cs): the look-ups of the connector list (part 008),
// over the same library file: whether a connection line's property is a design property, its unit category
// and data type (the library keeps no design properties of connection lines).
using System.Linq;
using System.ServiceModel;

namespace HyDrawDataServiceStandIn
{
    public partial interface IHyDrawCAD80032BitDataService
    {
        [OperationContract] bool IsDesignProperty(string internalName);
        [OperationContract] int GetPropertyUnitCategoryID_Connection_ByInternalName(string InternalName);
        [OperationContract] int GetDesignPropertyUnitCategoryID_Connection_ByInternalName(string InternalName);
        [OperationContract] int GetPropertyDataTypeID_Connection_ByInternalName(string InternalName);
        [OperationContract] int GetDesignPropertyDataTypeID_Connection_ByInternalName(string InternalName);
    }

    public partial class ComponentDataService
    {
        public bool IsDesignProperty(string internalName) => Library.Use(d =>
            new[] { "ConnectionDesignProperties", "DesignProperties" }.Any(t => Library.Table(t) != null && Library.Rows(t, "InternalName", internalName).Any()));

        public int GetPropertyUnitCategoryID_Connection_ByInternalName(string InternalName) => PropertyNumber("ConnectionProperties", "UnitCategory", InternalName);
        public int GetDesignPropertyUnitCategoryID_Connection_ByInternalName(string InternalName) => PropertyNumber("ConnectionDesignProperties", "UnitCategory", InternalName);
        public int GetPropertyDataTypeID_Connection_ByInternalName(string InternalName) => PropertyNumber("ConnectionProperties", "PropertyDataType", InternalName);
        public int GetDesignPropertyDataTypeID_Connection_ByInternalName(string InternalName) => PropertyNumber("ConnectionDesignProperties", "PropertyDataType", InternalName);
    }
}
