' Gives the CAD program one entry point for connection-line data. Each call goes either through a
' WCF client to a data service or to an in-process data manager, chosen by
' MDataInterface.UseWCFService. The constructor sets up whichever backend the flag selects. Each
' service branch then gets its client from returnClientHyDraw32BitDataService, which hands back
' the open client or builds, opens and primes a new one with the data path. Service errors are
' shown in a message box and turned into a neutral result such as Nothing, 0, String.Empty or
' False, while local-mode calls let exceptions through. Property sets and pipe/tube tables pass
' through ChangePropValueToCurrentUnit or ChangeTableValuesToCurrentUnitForPipeNTube with the
' caller's unit type before they are returned.
Imports System.Data.OleDb
Imports HyDrawSystem
Imports HyDrawSystem.Utilities
Imports HyDrawCAD_DataInterface.HyDraw32BitDataService
Imports System.ServiceModel

''' <summary>
''' The constructor fills either clientHyDraw32BitDataService or oLineData, based on
''' MDataInterface.UseWCFService at that moment. The methods read the flag again on each call, so
''' the flag is expected to stay the same for the object's life.
''' </summary>
Public Class ConnectionLineData
    Implements IDisposable

    ''' <summary>
    ''' Resource lookup used for every message text and for the Hydraulic and Pneumatic names that
    ''' the application-type checks compare against.
    ''' </summary>
    Private oResManager As RenneRo.ResManager
    ''' <summary>
    ''' In-process data manager, created only when the service flag is off. Dispose(Boolean)
    ''' disposes it and sets it to Nothing.
    ''' </summary>
    Private oLineData As HyDrawDataManagerForApp.ConnectionLineData
    ''' <summary>
    ''' Set once the managed part of Dispose has run, so a second Dispose(True) does not end the
    ''' service session again.
    ''' </summary>
    Private disposed As Boolean = False
    ''' <summary>
    ''' Service client, created only in service mode. returnClientHyDraw32BitDataService may drop it
    ''' and put a new one here, so query code should reach the service through that method rather
    ''' than through this field.
    ''' </summary>
    Private clientHyDraw32BitDataService As HyDrawCAD80032BitDataServiceClient
    Private oShowMessage As Boolean = False
    ''' <summary>
    ''' Created on first request by GetHyDrawGentData and disposed together with this object.
    ''' </summary>
    Private oHyDrawData As HyDrawGenData
    ' Protected implementation of Dispose pattern. 
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the managed half is guarded by the flag. The local managers below are disposed on
        ' any call, and each is set to Nothing so a repeated call finds nothing left to dispose.
        If Not Me.disposed Then
            If disposing Then
                ' Dispose managed resources.
                If MDataInterface.UseWCFService Then
                    If clientHyDraw32BitDataService IsNot Nothing Then
                        Try
                            ' Ends the connection-line session on the service before the channel
                            ' itself is closed. Any error here is swallowed so that the Finally
                            ' block still closes or aborts the channel.
                            clientHyDraw32BitDataService.CloseConnection_ConnectionLineData()
                        Catch ex As Exception
                        Finally
                            ' Close is only called from the Created or Opened states. A Faulted
                            ' channel is aborted, and a Closed channel is left as it is.
                            If clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Created Or _
                               clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Opened Then
                                clientHyDraw32BitDataService.Close()
                            ElseIf clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Faulted Then
                                clientHyDraw32BitDataService.Abort()
                            End If
                        End Try
                    End If
                End If

                ' Cleared even when service mode is off, where the field was never set.
                clientHyDraw32BitDataService = Nothing
                Me.disposed = True
            End If
        End If

        ' Clean up unmanaged resources for classes like the above
        If oLineData IsNot Nothing Then
            oLineData.Dispose()
            oLineData = Nothing
        End If
        If oHyDrawData IsNot Nothing Then
            oHyDrawData.Dispose()
            oHyDrawData = Nothing
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs both the managed cleanup and the cleanup of the local managers.
        Dispose(True)
        ' Tells the runtime that no finalizer pass is needed once cleanup has run.
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' Errors while opening the service are only reported in a message box, so the object is still
    ''' constructed. The next call to returnClientHyDraw32BitDataService then looks at the channel's
    ''' state and either reuses or rebuilds it.
    ''' </summary>
    Public Sub New()
        oResManager = New RenneRo.ResManager

        ' The utility object is needed only to read DataPath, and the local reference is dropped
        ' at the end of the constructor.
        Dim oUtility As New HyDrawCAD2021_Utility.CUtility
        If MDataInterface.UseWCFService Then
            ' The configurator returns a client that is not yet open. Open and then
            ' OpenConnection_ConnectionLineData must follow in that order, so the service has the
            ' data path before any query.
            clientHyDraw32BitDataService = HyDrawDataServiceClientConfigurator.GetConfiguredClient32BitService

            Try
                clientHyDraw32BitDataService.Open()
                clientHyDraw32BitDataService.OpenConnection_ConnectionLineData(oUtility.DataPath.ToString)
            Catch ex As Exception
                ' Exceptions are matched by their simple type name. These two connection failures
                ' get the restart-the-service message, and anything else gets the generic error
                ' text followed by the exception message.
                If ex.GetType().Name = "ProtocolException" Or ex.GetType().Name = "EndpointNotFoundException" Then
                    MsgBox(oResManager.GetString("ErrorInConnectingToWindowsServiceHyDraw32BitDataServicePleaseRestartService"), , oResManager.GetString("HyDrawConnection"))
                Else
                    MsgBox(oResManager.GetString("Error") & ex.Message)
                End If
            End Try
        Else
            ' The local manager receives the same data path the service would get, plus the
            ' utility object itself.
            oLineData = New HyDrawDataManagerForApp.ConnectionLineData(oUtility.DataPath.ToString, oUtility)
        End If

        oUtility = Nothing
    End Sub
    ''' <summary>
    ''' Picks the client by state. An Opened client is returned as is, and a Created one is opened
    ''' and sent the data path first. A Faulted client is aborted and a Closed one dropped; these,
    ''' any other state, a missing client or an exception all fall through to building a new client.
    ''' The new client is returned even if opening it failed, so the caller's own service call may
    ''' then throw and show its message.
    ''' </summary>
    Public Function returnClientHyDraw32BitDataService() As HyDrawCAD80032BitDataServiceClient
        Try
            If clientHyDraw32BitDataService IsNot Nothing Then
                If clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Opened Then
                    Return clientHyDraw32BitDataService
                ElseIf clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Created Then
                    ' A client that is only Created has no session yet, so it must be opened
                    ' before the data path can be sent.
                    clientHyDraw32BitDataService.Open()

                    'Set the Datapath to the service
                    Dim oUtility As New HyDrawCAD2021_Utility.CUtility
                    clientHyDraw32BitDataService.OpenConnection_ConnectionLineData(oUtility.DataPath.ToString)
                    oUtility = Nothing

                    Return clientHyDraw32BitDataService
                ElseIf clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Faulted Then
                    ' An aborted channel cannot be reused, so control falls through to the rebuild
                    ' below.
                    clientHyDraw32BitDataService.Abort()
                ElseIf clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Closed Then
                    clientHyDraw32BitDataService = Nothing
                End If
            End If
        Catch ex As Exception
            ' Any error during reuse or reopening discards the old channel before a new one is
            ' built.
            If clientHyDraw32BitDataService IsNot Nothing Then clientHyDraw32BitDataService.Abort()
            MsgBox(oResManager.GetString("Error") & ex.Message)
        End Try
        ' Reached in every case except the Opened and Created paths, which return earlier.
        clientHyDraw32BitDataService = Nothing
        clientHyDraw32BitDataService = HyDrawDataServiceClientConfigurator.GetConfiguredClient32BitService
        Try
            ' The rebuild repeats the constructor's order: a new configured client is opened and
            ' then told the data path.
            clientHyDraw32BitDataService.Open()

            'Set the Datapath to the service
            Dim oUtility As New HyDrawCAD2021_Utility.CUtility
            clientHyDraw32BitDataService.OpenConnection_ConnectionLineData(oUtility.DataPath.ToString)
            oUtility = Nothing
        Catch ex As Exception
            If ex.GetType().Name = "ProtocolException" Or ex.GetType().Name = "EndpointNotFoundException" Then
                ' Same name-based split as in the constructor, but with a different caption
                ' resource.
                MsgBox(oResManager.GetString("ErrorInConnectingToWindowsServiceHyDraw32BitDataServicePleaseRestartService"), , oResManager.GetString("ConnectionData"))
            Else
                MsgBox(oResManager.GetString("Error") & ex.Message)
            End If
        End Try
        Return clientHyDraw32BitDataService
    End Function
    ''' <summary>
    ''' Pattern for the query methods below. Service mode calls the matching operation on the client
    ''' from returnClientHyDraw32BitDataService and, on any error, shows a message and returns a
    ''' neutral value, here Nothing. Local mode calls oLineData without catching.
    ''' </summary>
    Public Function GetConnectionTypeData(ByVal internalName As String) As DataTable
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetConnectionTypeData(internalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oLineData.GetConnectionTypeData(internalName)
        End If
    End Function

    ''' <summary>
    ''' A service error yields Nothing, so callers have to check the table before reading its rows.
    ''' </summary>
    Public Function GetConnectionTypes(ByVal UnitType As EnumUnitType) As DataTable

        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetConnectionTypes(UnitType)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oLineData.GetConnectionTypes(UnitType)
        End If

    End Function

    ''' <summary>
    ''' A service error returns String.Empty here, while the other string lookups in this class
    ''' return Nothing.
    ''' </summary>
    Public Function GetConnectionInternalName(ByVal displayName As String) As String
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetConnectionInternalName(displayName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return String.Empty
            End Try
        Else
            Return oLineData.GetConnectionInternalName(displayName)
        End If
    End Function

    ''' <summary>
    ''' The service operation receives five arguments and no layer. Only local mode passes
    ''' LineLayer, together with a fixed 1 as its last argument. In service mode a False result can
    ''' also mean a communication error.
    ''' </summary>
    Public Function UpdateConnectionLine(ByVal internalName As String, ByVal ConnectionName As String, ByVal colorStr As String, ByVal lineType As String, ByVal lineWeight As Double, ByVal LineLayer As String) As Boolean
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.UpdateConnectionLine(internalName, ConnectionName, colorStr, lineType, lineWeight)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        Else
            Return oLineData.UpdateConnectionLine(internalName, ConnectionName, colorStr, lineType, lineWeight, LineLayer, 1)
        End If

    End Function

    ''' <summary>
    ''' In service mode the result arrives as a PropertySpec array and is rebuilt into a Properties
    ''' object in array order; a Nothing or empty array gives an empty Properties. If the service
    ''' call itself throws, oTempProperties is still Nothing when it is handed on. Both modes end
    ''' with ChangePropValueToCurrentUnit using the caller's UnitType.
    ''' </summary>
    Public Function GetConnectionProperties(ByVal connectionTypeIntName As String, ByVal UnitType As EnumUnitType) As HyDrawSystem.Properties
        Dim oTempProperties As Properties = Nothing
        If MDataInterface.UseWCFService Then
            Try
                Dim oPropertySpecs() As PropertySpec = returnClientHyDraw32BitDataService.GetConnectionProperties(connectionTypeIntName, UnitType)
                oTempProperties = New Properties
                If Not oPropertySpecs Is Nothing Then
                    If oPropertySpecs.Length > 0 Then
                        Dim i As Short
                        For i = 0 To oPropertySpecs.Length - 1
                            oTempProperties.AddProperty(oPropertySpecs(i))
                        Next
                    End If
                End If
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
            End Try
        Else
            ' This empty Properties is replaced at once by the object that the local manager
            ' returns.
            oTempProperties = New Properties
            oTempProperties = oLineData.GetConnectionPropertiesForApps(connectionTypeIntName, UnitType)
        End If

        Return ChangePropValueToCurrentUnit(oTempProperties, UnitType)
    End Function

    ''' <summary>
    ''' Same shape as GetConnectionProperties, but for the design property set. Specs are copied one
    ''' by one, and a service error before the copy leaves Nothing for the conversion.
    ''' </summary>
    Public Function GetConnectionDesignProperties(ByVal connectionTypeIntName As String, ByVal UnitType As EnumUnitType) As HyDrawSystem.Properties
        Dim oTempProperties As Properties = Nothing
        If MDataInterface.UseWCFService Then

            Try
                Dim oPropertySpecs() As PropertySpec = returnClientHyDraw32BitDataService.GetConnectionDesignProperties(connectionTypeIntName, UnitType)
                oTempProperties = New Properties
                If Not oPropertySpecs Is Nothing Then
                    If oPropertySpecs.Length > 0 Then
                        Dim i As Short
                        For i = 0 To oPropertySpecs.Length - 1
                            oTempProperties.AddProperty(oPropertySpecs(i))
                        Next
                    End If
                End If
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
            End Try
        Else
            oTempProperties = New Properties
            oTempProperties = oLineData.GetConnectionDesignPropertiesForApps(connectionTypeIntName, UnitType)
        End If
        Return ChangePropValueToCurrentUnit(oTempProperties, UnitType)

    End Function


    '--- function to select the LineTypes from the DB (lISTES) -------------
    Public Function GetLineTypes() As DataTable
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetLineTypes()
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            ' The local manager's method is spelled GetLineTyes, while the service operation is
            ' GetLineTypes.
            Return oLineData.GetLineTyes()
        End If

    End Function

    Public Function GetDisplayableModelProperties() As DataTable
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetDisplayableModelProperties_Connection
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oLineData.GetDisplayableModelProperties()
        End If

    End Function


    Public Function GetDisplayableDesignProperties() As DataTable
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetDisplayableDesignProperties_Connection
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oLineData.GetDisplayableDesignProperties()
        End If

    End Function


    ''' <summary>
    ''' Creates the HyDrawGenData on first call and returns the same instance afterwards. Dispose
    ''' disposes it and sets the field back to Nothing, so a call after that would create a new one.
    ''' </summary>
    Private Function GetHyDrawGentData() As HyDrawGenData
        If oHyDrawData Is Nothing Then
            oHyDrawData = New HyDrawGenData
        End If

        Return oHyDrawData

    End Function


    ''' <summary>
    ''' A service error returns Nothing at once and skips the conversion. Otherwise the table is
    ''' converted to UnitType only when it has at least one row, so an empty table comes back
    ''' unchanged.
    ''' </summary>
    Public Function SelectPipeOrTubeByPressureAndID(ByVal LineType As String, ByVal Material As String, ByVal ID As Double, ByVal pressure As Double, ByVal UnitType As EnumUnitType) As DataTable
        Dim oDataTable As New DataTable
        If MDataInterface.UseWCFService Then
            Try
                oDataTable = returnClientHyDraw32BitDataService.SelectPipeOrTubeByPressureAndID(LineType, Material, ID, pressure, UnitType)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            oDataTable = oLineData.SelectPipeOrTubeByPressureAndIDForApps(LineType, Material, ID, pressure, UnitType)
        End If

        If oDataTable.Rows.Count > 0 Then
            ChangeTableValuesToCurrentUnitForPipeNTube(oDataTable, UnitType)
        End If

        Return oDataTable

    End Function


    Public Function GetPipeOrTubeMaterials(ByVal LineType As String) As DataTable
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetPipeOrTubeMaterials(LineType)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oLineData.GetPipeOrTubeMaterials(LineType)
        End If
    End Function

    '---- 20080424 get the connections dispaly properties 

    Public Function GetConnectionDisplayProperties() As DataTable
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetConnectionDisplayProperties
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oLineData.GetDisplayProperties()
        End If
    End Function
    ''' <summary>
    ''' The two GetPropertyDisplayName overloads reach separately named service operations, one
    ''' keyed by PropertyID and one by internal name. Locally both go to overloads of one manager
    ''' method.
    ''' </summary>
    Public Overloads Function GetPropertyDisplayName(ByVal PropertyID As Integer) As String
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetPropertyDisplayName_Connection_PropertyID(PropertyID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oLineData.GetPropertyDisplayName(PropertyID)
        End If
    End Function

    Public Overloads Function GetPropertyDisplayName(ByVal InternalName As String) As String
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetPropertyDisplayName_Connection_InternalName(InternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oLineData.GetPropertyDisplayName(InternalName)
        End If
    End Function


    ''' <summary>
    ''' Integer lookups here and in the methods below return 0 on a service error.
    ''' </summary>
    Public Function GetConnectionTypeID(ByVal InternalName As String) As Integer
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetConnectionTypeID(InternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return 0
            End Try
        Else
            Return oLineData.GetConnectionTypeID(InternalName)
        End If
    End Function

    Public Function GetPropertyID(ByVal displayName As String) As Integer
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetPropertyID(displayName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return 0
            End Try
        Else
            Return oLineData.GetPropertyID(displayName)
        End If
    End Function

    Public Function GetPropertyInternalName(ByVal PropertyID As Integer) As String
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetPropertyInternalName_Connection(PropertyID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oLineData.GetPropertyInternalName(PropertyID)
        End If
    End Function


    Public Function GetDisplayPropertyIDByInternalName(ByVal InternalName As String) As Integer
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetDisplayPropertyIDByInternalName_Connection(InternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return 0
            End Try
        Else
            Return oLineData.GetDisplayPropertyIDByInternalName(InternalName)
        End If
    End Function


    ''' <summary>
    ''' As with GetPropertyDisplayName, each overload reaches its own service operation.
    ''' </summary>
    Public Overloads Function GetDesignPropertyDisplayName(ByVal PropertyID As Integer) As String
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetDesignPropertyDisplayName_Connection(PropertyID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oLineData.GetDesignPropertyDisplayName(PropertyID)
        End If

    End Function

    Public Overloads Function GetDesignPropertyDisplayName(ByVal oInternalName As String) As String
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetDesignPropertyDisplayName_Connection_ByInternalName(oInternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oLineData.GetDesignPropertyDisplayName(oInternalName)
        End If
    End Function

    ''' <summary>
    ''' The two GetDesignPropertyInternalName functions differ only in parameter type. Visual Basic
    ''' resolves them by the argument's type even though neither is marked Overloads.
    ''' </summary>
    Public Function GetDesignPropertyInternalName(ByVal DisplayName As String) As String
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetDesignPropertyInternalName_Connection_DisplayName(DisplayName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oLineData.GetDesignPropertyInternalName(DisplayName)
        End If
    End Function

    Public Function GetDesignPropertyInternalName(ByVal PropertyID As Integer) As String
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetDesignPropertyInternalName_Connection_PropID(PropertyID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oLineData.GetDesignPropertyInternalName(PropertyID)
        End If
    End Function

    ''' <summary>
    ''' GetPropertyUnitCategoryIDFromInternalName also calls this once per name in service mode, so
    ''' each name whose lookup fails there shows its own message box.
    ''' </summary>
    Public Function GetPropertyUnitCategoryID(ByVal InternalName As String) As Integer
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetPropertyUnitCategoryID_Connection_ByInternalName(InternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return 0
            End Try
        Else
            Return oLineData.GetPropertyUnitCategoryID(InternalName)
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing rather than an empty string when the service call fails.
    ''' </summary>
    Public Function GetPropertyUnits(ByVal InternalName As String, ByVal UnitType As EnumUnitType) As String
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetPropertyUnits_Connection(InternalName, UnitType)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oLineData.GetPropertyUnits(InternalName, UnitType)
        End If
    End Function

    Public Function GetDesignPropertyUnitCategoryID(ByVal InternalName As String) As Integer
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetDesignPropertyUnitCategoryID_Connection_ByInternalName(InternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return 0
            End Try
        Else
            Return oLineData.GetDesignPropertyUnitCategoryID(InternalName)
        End If
    End Function

    Public Function GetDesignPropertyUnits(ByVal InternalName As String, ByVal UnitType As EnumUnitType) As String
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetDesignPropertyUnits_Connection(InternalName, UnitType)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oLineData.GetDesignPropertyUnits(InternalName, UnitType)
        End If
    End Function

    Public Function GetConnectionLinkedDisplayProperties(ByVal ConnTypeID As Integer) As DataTable
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetConnectionLinkedDisplayProperties(ConnTypeID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oLineData.GetConnectionLinkedDisplayProperties(ConnTypeID)
        End If
    End Function

    Public Function GetDisplayPropertyInfo(ByVal displayPropID As Integer) As DataTable
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetDisplayPropertyInfo_Connection(displayPropID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oLineData.GetDisplayPropertyInfo(displayPropID)
        End If
    End Function


    Public Function GetPropertyDataTypeID(ByVal InternalName As String) As Integer
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetPropertyDataTypeID_Connection_ByInternalName(InternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return 0
            End Try
        Else
            Return oLineData.GetPropertyDataTypeID(InternalName)
        End If
    End Function

    Public Function GetDesignPropertyDataTypeID(ByVal InternalName As String) As Integer
        If MDataInterface.UseWCFService Then
            Try
                Return returnClientHyDraw32BitDataService.GetDesignPropertyDataTypeID_Connection_ByInternalName(InternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return 0
            End Try
        Else
            Return oLineData.GetDesignPropertyDataTypeID(InternalName)
        End If
    End Function


#Region "Application Specific Properties"

    ''' <summary>
    ''' Chooses the local property query from ApplicationType and ConnectionType. ApplicationType is
    ''' trimmed and compared, ignoring case, with the localized Hydraulic and Pneumatic resource
    ''' strings, and ConnectionType is compared untrimmed with EXTERNAL. For example, " hydraulic "
    ''' with "External" takes the external query, and with "Internal" or any other text the internal
    ''' one. An application type that matches neither name takes the electrical query. A Nothing
    ''' ApplicationType throws on Trim. Only oLineData is used, whatever the service flag says.
    ''' </summary>
    Public Function GetConnectionModelPropertiesTable(ByVal connectionTypeIntName As String, ByVal UnitType As EnumUnitType, ByVal ApplicationType As String, ByVal ConnectionType As String) As HyDrawSystem.Properties
        Dim oTempProperties As Properties = Nothing
        oTempProperties = New Properties
        If (ApplicationType.Trim.ToUpperInvariant = oResManager.GetString("Hydraulic").ToUpperInvariant Or _
            ApplicationType.Trim.ToUpperInvariant = oResManager.GetString("Pneumatic").ToUpperInvariant) Then
            If ConnectionType.ToUpperInvariant = "EXTERNAL" Then
                oTempProperties = oLineData.GetConnectionModelPropertiesForAppsExternal(connectionTypeIntName, UnitType)
            Else
                oTempProperties = oLineData.GetConnectionModelPropertiesForAppsInternal(connectionTypeIntName, UnitType)
            End If
        Else
            oTempProperties = oLineData.GetConnectionModelPropertiesForAppsElectrical(connectionTypeIntName, UnitType)
        End If

        Return ChangePropValueToCurrentUnit(oTempProperties, UnitType)
    End Function

    ''' <summary>
    ''' Same selection as GetConnectionModelPropertiesTable, but for design properties; the result
    ''' is unit-converted in the same way.
    ''' </summary>
    Public Function GetConnectionDesignPropertiesNew(ByVal connectionTypeIntName As String, ByVal UnitType As EnumUnitType, ByVal ApplicationType As String, ByVal ConnectionType As String) As HyDrawSystem.Properties
        Dim oTempProperties As Properties = Nothing
        oTempProperties = New Properties
        If (ApplicationType.Trim.ToUpperInvariant = oResManager.GetString("Hydraulic").ToUpperInvariant Or _
            ApplicationType.Trim.ToUpperInvariant = oResManager.GetString("Pneumatic").ToUpperInvariant) Then
            If ConnectionType.ToUpperInvariant = "EXTERNAL" Then
                oTempProperties = oLineData.GetConnectionDesignPropertiesForAppsExternal(connectionTypeIntName, UnitType)
            Else
                oTempProperties = oLineData.GetConnectionDesignPropertiesForAppsInternal(connectionTypeIntName, UnitType)
            End If
        Else
            oTempProperties = oLineData.GetConnectionDesignPropertiesForAppsNewElectrical(connectionTypeIntName, UnitType)
        End If
        Return ChangePropValueToCurrentUnit(oTempProperties, UnitType)
    End Function

    ''' <summary>
    ''' Same three-way choice, but it returns the linked display properties table without any unit
    ''' conversion.
    ''' </summary>
    Public Function GetConnectionLinkedDisplayPropertiesNew(ByVal ConnTypeID As Integer, ByVal ApplicationType As String, ByVal ConnectionType As String) As DataTable
        If (ApplicationType.Trim.ToUpperInvariant = oResManager.GetString("Hydraulic").ToUpperInvariant Or _
             ApplicationType.Trim.ToUpperInvariant = oResManager.GetString("Pneumatic").ToUpperInvariant) Then
            If ConnectionType.ToUpperInvariant = "EXTERNAL" Then
                Return oLineData.GetConnectionLinkedDisplayPropertiesExternal(ConnTypeID)
            Else
                Return oLineData.GetConnectionLinkedDisplayPropertiesInternal(ConnTypeID)
            End If
        Else
            Return oLineData.GetConnectionLinkedDisplayPropertiesNewElectrical(ConnTypeID)
        End If
    End Function

    Public Function GetConnectionLinkedDisplayPropertiesPhysicalConnectionChanged(ByVal ConnTypeID As Integer, ByVal LineTypeID As Integer) As DataTable
        Return oLineData.GetConnectionLinkedDisplayPropertiesPhysicalConnectionChanged(ConnTypeID, LineTypeID)
    End Function

    ''' <summary>
    ''' Declared without As, so the caller receives the converted Properties typed as Object.
    ''' </summary>
    Public Function GetModelPropertiesForPhysicalConnectionChanged(ByVal UnitType As EnumUnitType, ByVal LineType As String)
        Dim oTempProperties As Properties = Nothing
        oTempProperties = New Properties
        oTempProperties = oLineData.GetConnectionModelPropertiesForPhysicalConnectionChanged(UnitType, LineType)
        Return ChangePropValueToCurrentUnit(oTempProperties, UnitType)
    End Function

    ''' <summary>
    ''' Like the model version, this returns the converted Properties typed as Object.
    ''' </summary>
    Public Function GetDesignPropertiesForPhysicalConnectionChanged(ByVal UnitType As EnumUnitType, ByVal LineType As String)
        Dim oTempProperties As Properties = Nothing
        oTempProperties = New Properties
        oTempProperties = oLineData.GetConnectionDesignPropertiesForPhysicalConnectionChanged(UnitType, LineType)
        Return ChangePropValueToCurrentUnit(oTempProperties, UnitType)
    End Function

    Public Function GetDisplayPropertiesForPhysicalConnectionChanged(ByVal LineType As String) As DataTable
        Return oLineData.GetConnectionDisplayPropertiesPhysicalConnectionChanged(LineType)
    End Function

    ''' <summary>
    ''' Converts units only for a table that is not Nothing and has rows. Nothing or an empty table
    ''' is returned unchanged.
    ''' </summary>
    Public Overloads Function SelectPipeOrTube(ByVal LineType As String, ByVal Material As String, ByVal UnitType As EnumUnitType) As DataTable

        Dim oDataTable As New DataTable
        oDataTable = oLineData.GetPipesOrTubes(LineType, Material)
        If Not oDataTable Is Nothing Then
            If oDataTable.Rows.Count > 0 Then
                ChangeTableValuesToCurrentUnitForPipeNTube(oDataTable, UnitType)
            End If
        End If
        Return oDataTable
    End Function

    ''' <summary>
    ''' Asks the local manager's connection for its schema, and GetSchema needs that connection to
    ''' be open. The four-slot restriction array follows the OLE DB Tables order of catalog, schema,
    ''' table name and table type. Only slot 2 is filled, so the other slots do not filter, and any
    ''' matching row means the table exists.
    ''' </summary>
    Public Function CheckIfTableExists(ByVal TableName As String) As Boolean

        Dim oDataTable As DataTable
        Dim Restrictions(3) As String
        Restrictions(2) = TableName
        oDataTable = oLineData.oConn.GetSchema("Tables", Restrictions)
        If oDataTable.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' No return type is declared, so the manager's result comes back as Object.
    ''' </summary>
    Public Function GetValueOfOtherProperties(ByVal TableName As String, ByVal LineID As Integer)
        Return oLineData.GetValueOfOtherProperties(TableName, LineID)
    End Function

    Public Function GetLineTypeID(ByVal LineType As String) As Integer
        Return oLineData.GetLineTypeID(LineType)
    End Function
    Public Function GetConnectionDisplayName(ByVal ConnInternalName As String)
        Return oLineData.GetConnectionDisplayName(ConnInternalName)
    End Function
    ''' <summary>
    ''' The connection type ID is passed on as text, so 12 becomes "12", while LineTypeID stays an
    ''' Integer.
    ''' </summary>
    Public Function CheckConnTypeLinkWithPhysicalConnectionType(ByVal ConnTypeID As Integer, ByVal LineTypeID As Integer)
        Return oLineData.IsConnTypeLinkedToPhysicalConnectionType(CStr(ConnTypeID), LineTypeID)
    End Function
    ''' <summary>
    ''' Same query and conversion as GetModelPropertiesForPhysicalConnectionChanged, but typed as
    ''' Properties.
    ''' </summary>
    Public Function GetModelPropertiesForUpdateProperties(ByVal UnitType As EnumUnitType, ByVal LineType As String) As HyDrawSystem.Properties
        Dim oTempProperties As Properties = Nothing
        oTempProperties = New Properties
        oTempProperties = oLineData.GetConnectionModelPropertiesForPhysicalConnectionChanged(UnitType, LineType)
        Return ChangePropValueToCurrentUnit(oTempProperties, UnitType)
    End Function
    ''' <summary>
    ''' Same query and conversion as GetDesignPropertiesForPhysicalConnectionChanged, but typed as
    ''' Properties.
    ''' </summary>
    Public Function GetDesignPropertiesForUpdateProperties(ByVal UnitType As EnumUnitType, ByVal LineType As String) As HyDrawSystem.Properties
        Dim oTempProperties As Properties = Nothing
        oTempProperties = New Properties
        oTempProperties = oLineData.GetConnectionDesignPropertiesForPhysicalConnectionChanged(UnitType, LineType)
        Return ChangePropValueToCurrentUnit(oTempProperties, UnitType)
    End Function
    ''' <summary>
    ''' Returns the same table as GetDisplayPropertiesForPhysicalConnectionChanged.
    ''' </summary>
    Public Function GetDisplayPropertiesForUpdateProperties(ByVal LineType As String) As DataTable
        Return oLineData.GetConnectionDisplayPropertiesPhysicalConnectionChanged(LineType)
    End Function
    Public Function GetLineTypeInternalName(ByVal LineType As String) As String
        Return oLineData.GetLineTypeInternalName(LineType)
    End Function
    ''' <summary>
    ''' Service mode builds the table itself. Both columns are added by name only, so both hold
    ''' strings and each category ID is stored as text. There is one row per input name in input
    ''' order, duplicates included, with 0 where the lookup failed; for example {"A","B"} gives two
    ''' rows. Local mode returns the manager's table.
    ''' </summary>
    Public Function GetPropertyUnitCategoryIDFromInternalName(ByVal InternalName() As String) As DataTable
        ' In service mode the unit category of each property is asked for by its name.
        If MDataInterface.UseWCFService Then
            Dim oTable As New DataTable
            oTable.Columns.Add("InternalName") : oTable.Columns.Add("UnitCategory")
            For Each Name As String In InternalName
                oTable.Rows.Add(Name, GetPropertyUnitCategoryID(Name))
            Next
            Return oTable
        End If
        Return oLineData.GetPropertyUnitCategoryIDFromInternalName(InternalName)
    End Function
    ''' <summary>
    ''' Passes the requested property names on to the manager. The conversion rule is the same as in
    ''' the three-argument overload.
    ''' </summary>
    Public Overloads Function SelectPipeOrTube(ByVal LineType As String, ByVal Material As String, _
                                      ByVal UnitType As EnumUnitType, ByVal oProperties() As String) As DataTable
        Dim oDataTable As New DataTable
        oDataTable = oLineData.GetPipesOrTubes(LineType, Material, oProperties)
        If Not oDataTable Is Nothing Then
            If oDataTable.Rows.Count > 0 Then
                ChangeTableValuesToCurrentUnitForPipeNTube(oDataTable, UnitType)
            End If
        End If
        Return oDataTable
    End Function

    Public Function GetDisplayPropertyInfoWithPropDetails(ByVal displayPropID As DataTable) As DataTable
        Return oLineData.GetDisplayPropertyInfoWithPropDetails(displayPropID)
    End Function

    ''' <summary>
    ''' Unlike the other service branches, this call has no Try, so a service error reaches the
    ''' caller instead of showing a message box.
    ''' </summary>
    Public Function isDesignProperty(ByVal internalName As String) As Boolean
        If MDataInterface.UseWCFService Then Return returnClientHyDraw32BitDataService.IsDesignProperty(internalName)
        Return oLineData.isDesignProperty(internalName)
    End Function
#End Region

End Class
