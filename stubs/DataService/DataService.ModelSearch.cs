// Part of the data services' stand-in (see DataService.cs): what the model search (part 009's FComponentSelect)
// asks of a criterion's property: the display name of the library's default unit of its unit category in the unit
// system asked for (empty for a property without unit), the unit that the criterion's value is converted to.
using System.ServiceModel;
using UnitType = HyDrawSystem.Utilities.EnumUnitType;

namespace HyDrawDataServiceStandIn
{
    public partial interface IHyDrawCAD80032BitDataService
    {
        [OperationContract] string GetPropertyUnits(string InternalName, UnitType UnitType);
    }

    public partial class ComponentDataService
    {
        public string GetPropertyUnits(string InternalName, UnitType UnitType) => GetDefaultUnit_categoryID(GetPropertyUnitCategoryID_Component(InternalName), UnitType);
    }
}
