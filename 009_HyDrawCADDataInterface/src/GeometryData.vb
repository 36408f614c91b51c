' Serves geometry lookups (categories, geometry tables, file names and details, folder paths, link
' data) from one of two backends, chosen by MDataInterface.UseWCFService: a WCF client to the
' 32-bit data service, or an in-process HyDrawDataManagerForApp.GeometryData. The constructor
' prepares whichever backend the flag selects, and every public query reads the same flag again,
' so the flag must not change between construction and disposal or the query would use a backend
' that was never created. In service mode each query gets its client through
' returnClientHyDraw32BitDataService, which hands back a working client or rebuilds one. Service
' errors are shown in a message box and turned into a default return value. Dispose releases the
' service-side connection and the channel, or disposes the local manager.
Imports System.Data.OleDb
''' <summary>
''' Provides geometry data either through the 32-bit data service or directly from the local data manager.
''' </summary>
Public Class GeometryData
    Implements IDisposable

    ''' <summary>
    ''' Connection used by the private adapter and ExecuteScalar helpers below.
    ''' </summary>
    Private oConn As OleDbConnection
    Private disposedValue As Boolean = False        ' To detect redundant calls
    ''' <summary>
    ''' Title for the connection-failure message boxes.
    ''' </summary>
    Private Const msgCaption As String = "HyDraw Geometry"
    ''' <summary>
    ''' Service client, set only in service mode and replaced by returnClientHyDraw32BitDataService
    ''' when its channel cannot be used as is.
    ''' </summary>
    Private clientHyDraw32BitDataService As HyDrawCAD_DataInterface.HyDraw32BitDataService.HyDrawCAD80032BitDataServiceClient
    ''' <summary>
    ''' Supplies localized message texts by resource key.
    ''' </summary>
    Private oResManager As New RenneRo.ResManager
    ''' <summary>
    ''' Local data manager, created only when the service flag is off, so it stays Nothing in
    ''' service mode.
    ''' </summary>
    Private oGeoData As HyDrawDataManagerForApp.GeometryData
    ''' <summary>
    ''' In service mode this opens the channel and then asks the service to open its geometry
    ''' connection on the utility's data path. Failures are reported, not thrown, and the client is
    ''' left in whatever state it reached for returnClientHyDraw32BitDataService to repair later.
    ''' </summary>
    Public Sub New()
        Dim oUtility As New HyDrawCAD2021_Utility.CUtility
        If HyDrawCAD_DataInterface.MDataInterface.UseWCFService = True Then
            clientHyDraw32BitDataService = HyDrawDataServiceClientConfigurator.GetConfiguredClient32BitService()
            Try
                clientHyDraw32BitDataService.Open()
                clientHyDraw32BitDataService.OpenConnection_GeometryData(oUtility.DataPath.ToString)
            Catch ex As Exception
                ' Exceptions are matched by type name. These two mean the endpoint could not be
                ' reached or answered with the wrong protocol, so the user is told to restart the
                ' service. Any other error, including a NullReferenceException when the
                ' configurator returned Nothing, gets the generic message.
                If ex.GetType.Name = "ProtocolException" Or ex.GetType.Name = "EndpointNotFoundException" Then
                    MsgBox(oResManager.GetString("ErrorInConnectingToWindowsServiceHyDraw32BitDataServicePleaseRestartService"), MsgBoxStyle.OkOnly, msgCaption)
                Else
                    MsgBox(oResManager.GetString("Error") & ex.Message)
                End If
            End Try
        Else
            oGeoData = New HyDrawDataManagerForApp.GeometryData(oUtility.DataPath.ToString, oUtility)
        End If
        oUtility = Nothing
    End Sub
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Cleanup runs once, and the flag is set even when disposing is False, so every later call
        ' does nothing.
        If Not Me.disposedValue Then
            If disposing Then
                If HyDrawCAD_DataInterface.MDataInterface.UseWCFService = True Then
                    If clientHyDraw32BitDataService Is Nothing = False Then
                        Try
                            ' Asks the service to release its geometry connection before the
                            ' channel itself is shut. If this fails the error is reported, but the
                            ' Finally still closes or aborts the channel.
                            clientHyDraw32BitDataService.CloseConnection_GeometryData()
                        Catch ex As Exception
                            MsgBox("Error Dispose Geometry")
                        Finally
                            ' Close is only attempted from Created or Opened; a channel in any
                            ' other state, such as Faulted, is aborted.
                            If clientHyDraw32BitDataService.State = System.ServiceModel.CommunicationState.Created Or clientHyDraw32BitDataService.State = System.ServiceModel.CommunicationState.Opened Then
                                clientHyDraw32BitDataService.Close()
                            Else
                                clientHyDraw32BitDataService.Abort()
                            End If
                        End Try
                    End If
                Else
                    ' In local mode the data manager holds the resources and is disposed here.
                    oGeoData.Dispose()
                End If
                clientHyDraw32BitDataService = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub
    ''' <summary>
    ''' Returns a usable client. An Opened client is returned as is, and a Created one is returned
    ''' after opening it and its geometry connection. A Faulted client is aborted and a Closed one
    ''' dropped; these, any other state, and an exception in the Created branch all fall through to
    ''' building a new client from the configurator. If the configurator gives Nothing, Nothing is
    ''' returned and the caller's Catch reports the resulting exception.
    ''' </summary>
    Public Function returnClientHyDraw32BitDataService() As HyDrawCAD_DataInterface.HyDraw32BitDataService.HyDrawCAD80032BitDataServiceClient
        Try
            If Not clientHyDraw32BitDataService Is Nothing Then

                If clientHyDraw32BitDataService.State = System.ServiceModel.CommunicationState.Opened Then
                    Return clientHyDraw32BitDataService
                ElseIf clientHyDraw32BitDataService.State = System.ServiceModel.CommunicationState.Created Then
                    clientHyDraw32BitDataService.Open()
                    Dim oUtility As New HyDrawCAD2021_Utility.CUtility
                    clientHyDraw32BitDataService.OpenConnection_GeometryData(oUtility.DataPath.ToString)
                    oUtility = Nothing
                    Return clientHyDraw32BitDataService
                ElseIf clientHyDraw32BitDataService.State = System.ServiceModel.CommunicationState.Faulted Then

                    clientHyDraw32BitDataService.Abort()

                ElseIf clientHyDraw32BitDataService.State = System.ServiceModel.CommunicationState.Closed Then

                    clientHyDraw32BitDataService = Nothing

                End If
            End If

        Catch ex As Exception
            MsgBox(oResManager.GetString("Error") & ex.Message)
        End Try
        ' Reached whenever no early return happened above, so the old client is aborted and a
        ' fresh client takes its place.
        If Not clientHyDraw32BitDataService Is Nothing Then clientHyDraw32BitDataService.Abort()
        clientHyDraw32BitDataService = Nothing
        clientHyDraw32BitDataService = HyDrawDataServiceClientConfigurator.GetConfiguredClient32BitService()
        Try
            clientHyDraw32BitDataService.Open()
            Dim oUtility As New HyDrawCAD2021_Utility.CUtility
            clientHyDraw32BitDataService.OpenConnection_GeometryData(oUtility.DataPath.ToString)
            oUtility = Nothing
        Catch ex As Exception
            If ex.GetType.Name = "ProtocolException" Or ex.GetType.Name = "EndpointNotFoundException" Then
                MsgBox(oResManager.GetString("ErrorInConnectingToWindowsServiceHyDraw32BitDataServicePleaseRestartService"), MsgBoxStyle.OkOnly, msgCaption)
            Else
                MsgBox(oResManager.GetString("Error") & ex.Message)
            End If
        End Try
        Return clientHyDraw32BitDataService
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


    Public Function GetLinkDataByModelCodeID(ByVal modelCodeID As Integer) As DataTable
        ' Same pattern as every query below: service mode reports any exception and returns a
        ' default value, while in local mode exceptions from the data manager reach the caller.
        If HyDrawCAD_DataInterface.MDataInterface.UseWCFService = True Then
            Try
                Return returnClientHyDraw32BitDataService.GetLinkDataByModelCodeID_CAD(modelCodeID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oGeoData.GetLinkDataByModelCodeID(modelCodeID)
        End If
    End Function

    Public Function GetFileDetailByID(ByVal ID As Short) As DataTable
        If HyDrawCAD_DataInterface.MDataInterface.UseWCFService = True Then
            Try
                Return returnClientHyDraw32BitDataService().GetFileDetailByID(ID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            ' Local mode calls the manager's GetFileDataByID, while service mode calls
            ' GetFileDetailByID; both take the Short ID.
            Return oGeoData.GetFileDataByID(ID)
        End If
    End Function

    ''' <summary>
    ''' Fills a new DataTable named TableName from the select run over oConn. An OleDbException
    ''' yields Nothing instead of a partly filled table, and any other exception reaches the caller.
    ''' </summary>
    Private Function FillUsingAdapterAndReturnDataTable(ByVal sqlselectCommand As String, ByVal TableName As String) As DataTable
        Dim resultTable As New DataTable(TableName)
        Try
            Using oAdapter As New OleDbDataAdapter(sqlselectCommand, oConn)
                oAdapter.Fill(resultTable)
            End Using
            Return resultTable
        Catch ex As OleDbException
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Both arguments are ByRef, so the backend can write values such as the folder path back into
    ''' the caller's variables.
    ''' </summary>
    Public Function GetFolderPathByFolderID(ByRef PathID As Integer, ByRef FolderPath As String) As Boolean
        If HyDrawCAD_DataInterface.MDataInterface.UseWCFService = True Then
            Try
                Return returnClientHyDraw32BitDataService().GetFolderPathByFolderID(PathID, FolderPath)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                ' Return Nothing in a Boolean function yields False.
                Return Nothing
            End Try
        Else
            Return oGeoData.GetFolderPathByFolderID(PathID, FolderPath)
        End If
    End Function


    Public Function GetFileNameByID(ByVal ID As Short) As String
        If HyDrawCAD_DataInterface.MDataInterface.UseWCFService = True Then
            Try
                Return returnClientHyDraw32BitDataService().GetFileNameByID(ID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                ' This Nothing is a null String, unlike the String.Empty the scalar helper gives.
                Return Nothing
            End Try
        Else
            Return oGeoData.GetFileNameByID(ID)
        End If
    End Function

    ''' <summary>
    ''' Wraps the scalar helper. No result or a failed command gives String.Empty; otherwise the
    ''' value's ToString is returned, so a DBNull also becomes an empty string.
    ''' </summary>
    Private Function GetStringValueUsingCommandExecuteScalar(ByVal sqlCommandText As String) As String
        Dim res As Object = GetValueUsingCommandExecuteScalar(sqlCommandText)

        If res Is Nothing Then
            Return String.Empty
        Else
            Return res.ToString()
        End If
    End Function

    ''' <summary>
    ''' Convert.ToBoolean(Nothing) is False, and a value it cannot convert, such as DBNull or a
    ''' non-boolean string, throws and is caught, so every failure reads as False. A numeric 0 gives
    ''' False and 1 gives True.
    ''' </summary>
    Private Function GetBooleanValueUsingCommandExecuteScalar(ByVal sqlCommandText As String) As Boolean
        Dim res As Object = GetValueUsingCommandExecuteScalar(sqlCommandText)
        Try
            Return Convert.ToBoolean(res)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs the text as a command on oConn and returns the first column of the first row. It
    ''' returns Nothing when there are no rows or the command throws, while a database NULL comes
    ''' back as DBNull.
    ''' </summary>
    Private Function GetValueUsingCommandExecuteScalar(ByVal sqlCommandText As String) As Object
        Dim cmd As OleDbCommand
        Try
            cmd = New OleDbCommand(sqlCommandText, oConn)
            Return cmd.ExecuteScalar()
        Catch ex As Exception
            Return Nothing
        Finally
            cmd = Nothing
        End Try
    End Function
    Public Function isWebFolder(ByVal folderPath As String) As Boolean
        If HyDrawCAD_DataInterface.MDataInterface.UseWCFService = True Then
            Try
                Return returnClientHyDraw32BitDataService().isWebFolder_GeometryData(folderPath)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                ' The result is Boolean, so Nothing reads as False, the same as a folder that is
                ' not a web folder.
                Return Nothing
            End Try
        Else
            Return oGeoData.isWebFolder(folderPath)
        End If
    End Function

    Public Function GetCategories() As DataTable
        If HyDrawCAD_DataInterface.MDataInterface.UseWCFService = True Then
            Try
                Return returnClientHyDraw32BitDataService().GetCategories_GeometryData()
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oGeoData.GetCategories()
        End If
    End Function

    Public Function GetGeometry(ByVal Category As String, ByVal FileName As String) As DataTable
        If HyDrawCAD_DataInterface.MDataInterface.UseWCFService = True Then
            Try
                Return returnClientHyDraw32BitDataService().GetGeometry_GeometryData(Category, FileName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oGeoData.GetGeometry(Category, FileName)
        End If
    End Function

    Public Function GetCategoryID(ByVal Category As String) As Integer
        If HyDrawCAD_DataInterface.MDataInterface.UseWCFService = True Then
            Try
                Return returnClientHyDraw32BitDataService().GetCategoryID_GeometryData(Category)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                ' The result is Integer, so Nothing becomes 0, and a failed lookup cannot be told
                ' apart from an ID of 0.
                Return Nothing
            End Try
        Else
            Return oGeoData.GetCategoryID(Category)
        End If
    End Function

    ''' <summary>
    ''' Convert.ToInt32(Nothing) is 0, and a value it cannot convert throws and is caught, so Return
    ''' Nothing also gives 0. For example, "42" gives 42 and "abc" gives 0.
    ''' </summary>
    Private Function GetIntegerValueUsingCommandExecuteScalar(ByVal sqlCommandText As String) As Integer
        Dim res As Object = GetValueUsingCommandExecuteScalar(sqlCommandText)
        Try
            Return Convert.ToInt32(res)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Wraps the text in single quotes without changing it: abc becomes 'abc', and Nothing becomes
    ''' ''.
    ''' </summary>
    Public Function AddQuotes(ByVal oStr As String) As String
        Return "'" & oStr & "'"
    End Function

End Class
