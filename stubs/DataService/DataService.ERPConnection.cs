// Part of the data services' stand-in (see DataService.cs): the ERP workbook's connection, which part 009's
// ERPInterfaceData opens with the workbook's path and closes when it is done. ReadExcel is given the path
// itself, so the stand-in keeps nothing open between the two.
using System.ServiceModel;

namespace HyDrawDataServiceStandIn
{
    public partial interface IHyDrawCAD80032BitDataService
    {
        [OperationContract] void OpenConnection_ERPInterface(string ERPPath);
        [OperationContract] void CloseConnection_ERPInterface();
    }

    public partial class ComponentDataService
    {
        public void OpenConnection_ERPInterface(string ERPPath) { }
        public void CloseConnection_ERPInterface() { }
    }
}
