// Part of the data services' stand-in (see DataService.cs): what the port list (part 020) asks of a list
// column's external port property: its unit category (0 for none).
using System.ServiceModel;

namespace HyDrawDataServiceStandIn
{
    public partial interface IHyDrawCAD80032BitDataService
    {
        [OperationContract] int GetPropertyUnitCategoryID_ExternalPort_ByInternalName(string InternalName);
        [OperationContract] int GetDesignPropertyUnitCategoryID_ExternalPort_ByInternalName(string InternalName);
    }

    public partial class ComponentDataService
    {
        public int GetPropertyUnitCategoryID_ExternalPort_ByInternalName(string InternalName) => Library.Use(d => UnitCategoryOf("PortProperties", "InternalName", InternalName));
        public int GetDesignPropertyUnitCategoryID_ExternalPort_ByInternalName(string InternalName) => Library.Use(d => UnitCategoryOf("PortDesignProperties", "InternalName", InternalName));
    }
}
