Namespace HyDrawDataService

    ''' <summary>
    ''' Client of the online data service. Its contract is the one built in HyDrawDataTestService
    ''' (the same operations and actions), so this client is that client under this namespace's name.
    ''' </summary>
    Public Class HyDrawDataServiceClient
        Inherits HyDrawCAD_DataInterface.HyDrawDataTestService.HyDrawDataServiceClient

        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
    End Class
End Namespace
