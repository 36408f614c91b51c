Imports RenneRo
Public Class ERPInterfaceData
    Implements IDisposable
    Private oResManager As New ResManager
    Private clientHyDraw32BitDataService As HyDraw32BitDataService.HyDrawCAD80032BitDataServiceClient
    Private oDataPath As String
    Private OERPExcelPath As String
    ' Flag: Has Dispose already been called? 
    Private disposed As Boolean = False
    Private oERPInterface As HyDrawDataManagerForApp.ERPInterface
    Public Function ReadExcel(ByVal sqlReadExcel As String) As DataTable
        If MDataInterface.UseWCFService() = True Then
            Try
                Return returnClientHyDraw32BitDataService.ReadExcel(sqlReadExcel, OERPExcelPath)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oERPInterface.ReadExcel(sqlReadExcel)
        End If
    End Function

    ''' <summary>
    ''' Reuses the current client while it is Opened and opens it when only Created. A Faulted
    ''' client is aborted and a Closed one dropped. Any other state, or an exception here, falls
    ''' through to building a fresh client below.
    ''' </summary>
    Public Function returnClientHyDraw32BitDataService() As HyDraw32BitDataService.HyDrawCAD80032BitDataServiceClient
        Try
            If clientHyDraw32BitDataService IsNot Nothing Then
                If clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Opened Then
                    Return clientHyDraw32BitDataService
                ElseIf clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Created Then
                    clientHyDraw32BitDataService.Open()
                    clientHyDraw32BitDataService.OpenConnection_ERPInterface(OERPExcelPath)
                    Return clientHyDraw32BitDataService
                ElseIf clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Faulted Then
                    clientHyDraw32BitDataService.Abort()
                ElseIf clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Closed Then
                    clientHyDraw32BitDataService = Nothing
                End If
            End If
        Catch ex As Exception
            MsgBox(oResManager.GetString("Error") & ex.Message)
        End Try
        ' Every path that did not return above ends here, aborts the old client and replaces it
        ' with a newly configured one.
        If Not clientHyDraw32BitDataService Is Nothing Then clientHyDraw32BitDataService.Abort()
        clientHyDraw32BitDataService = Nothing
        clientHyDraw32BitDataService = HyDrawDataServiceClientConfigurator.GetConfiguredClient32BitService()
        Try
            clientHyDraw32BitDataService.Open()
            clientHyDraw32BitDataService.OpenConnection_ERPInterface(OERPExcelPath)
        Catch ex As Exception
            ' These two exception types mean the service could not be reached, so the user is
            ' asked to restart it. Any other failure shows the raw message instead.
            If ex.GetType().Name = "ProtocolException" Or ex.GetType().Name = "EndpointNotFoundException" Then
                MsgBox(oResManager.GetString("ErrorInConnectingToWindowsServiceHyDraw32BitDataServicePleaseRestartService"), MsgBoxStyle.OkOnly, "ERP Interface")
            Else
                MsgBox(oResManager.GetString("Error") & ex.Message)
            End If
        End Try
        ' The client is returned even when opening failed. A call made on it then throws, and the
        ' Catch in ReadExcel turns that into a message and Nothing.
        Return clientHyDraw32BitDataService
    End Function
    Public Sub New(ByVal oERPPath As String)
        OERPExcelPath = oERPPath

        ' With the service on, oERPInterface stays Nothing and every read goes through the client.
        ' Otherwise ReadExcel relies on the local reader created below.
        If UseWCFService() = True Then
            clientHyDraw32BitDataService = HyDrawDataServiceClientConfigurator.GetConfiguredClient32BitService()
            Try
                clientHyDraw32BitDataService.Open()
                clientHyDraw32BitDataService.OpenConnection_ERPInterface(OERPExcelPath)
            Catch ex As Exception
                If ex.GetType().Name = "ProtocolException" Or ex.GetType().Name = "EndpointNotFoundException" Then
                    MsgBox(oResManager.GetString("ErrorInConnectingToWindowsServiceHyDraw32BitDataServicePleaseRestartService"), MsgBoxStyle.OkOnly, "ERP Interface")
                Else
                    MsgBox(oResManager.GetString("ErrorComponentData") & ex.Message)
                End If
            End Try
        Else
            oERPInterface = New HyDrawDataManagerForApp.ERPInterface(OERPExcelPath)
        End If
    End Sub
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ' Dispose(disposing As Boolean) executes in two distinct scenarios. 
    ' If disposing equals true, the method has been called directly 
    ' or indirectly by a user's code. Managed and unmanaged resources 
    ' can be disposed. 
    ' If disposing equals false, the method has been called by the 
    ' runtime from inside the finalizer and you should not reference 
    ' other objects. Only unmanaged resources can be disposed. 
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Check to see if Dispose has already been called. 
        If Not Me.disposed Then
            ' If disposing equals true, dispose all managed 
            ' and unmanaged resources. 
            If disposing Then
                ' Dispose managed resources.
                If UseWCFService() = True Then
                    If Not clientHyDraw32BitDataService Is Nothing Then
                        Try
                            ' A failure here is ignored so that the Finally block still closes the
                            ' channel.
                            clientHyDraw32BitDataService.CloseConnection_ERPInterface()

                        Catch ex As Exception

                        Finally
                            ' Close is attempted only in Created or Opened. Any other state, such
                            ' as Faulted, is aborted.
                            If clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Created Or clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Opened Then
                                clientHyDraw32BitDataService.Close()
                            Else
                                clientHyDraw32BitDataService.Abort()
                            End If
                        End Try
                    End If
                End If
                clientHyDraw32BitDataService = Nothing
                ' Note disposing has been done.
                disposed = True

            End If
        End If
        ' This sits outside the disposed check. Setting the field to Nothing makes a repeated call
        ' do nothing.
        If Not oERPInterface Is Nothing Then
            oERPInterface.Dispose()
            oERPInterface = Nothing
        End If
    End Sub
End Class
