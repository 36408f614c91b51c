// Part of the data services' stand-in (see DataService.cs): what the port list (part 020) asks of a list
// column that is no model property of an external port: the unit category of the port design property.
using System.ServiceModel;

namespace HyDrawDataServiceStandIn
{
    public partial interface IHyDrawCAD80032BitDataService
    {
        [OperationContract] int GetDesignPropertyUnitCategoryID_ExternalPort_ByInternalName(string InternalName);
    }

    public partial class ComponentDataService
    {
        public int GetDesignPropertyUnitCategoryID_ExternalPort_ByInternalName(string InternalName) => PropertyNumber("PortDesignProperties", "UnitCategory", InternalName);
    }
}
