Imports HyDrawCAD_DataInterface.HyDraw32BitDataService
Imports HyDrawSystem
Imports HyDrawDataManagerForApp
Imports RenneRo
Imports HyDrawCAD.Settings
Imports System.ServiceModel

''' <summary>
''' Front end for the component library. Each public member forwards either to the 32-bit data
''' service, when UseWCFService() is True, or to a local HyDrawDataManagerForApp.ComponentData.
''' Several members also convert numeric property values between the drawing's unit system and
''' database units on the way. Call Dispose to close the service connection.
''' </summary>
Public Class ComponentData
    Implements IDisposable
    ''' <summary>
    ''' Default caption. The constructor replaces it with the localized "HyDrawComponentData"
    ''' string.
    ''' </summary>
    Private msgCaption As String = "HyDraw Component Data"
    ''' <summary>
    ''' Local back end. The constructor builds it from the CUtility data path and the CUtility
    ''' instance itself. Dispose(Boolean) releases it and sets it to Nothing, whatever the disposing
    ''' flag, so any member called after Dispose finds it empty.
    ''' </summary>
    Private oDataComponent As HyDrawDataManagerForApp.ComponentData
    ''' <summary>
    ''' The current service client. returnClientHyDraw32BitDataService can replace this field with a
    ''' new object, so a reference a caller kept from an earlier call can point to an aborted
    ''' channel. SaveCompDataWCF reads the field directly for one call instead of going through that
    ''' method.
    ''' </summary>
    Private clientHyDraw32BitDataService As HyDraw32BitDataService.HyDrawCAD80032BitDataServiceClient
    ''' <summary>
    ''' Source of every localized message and caption in this class. Field initializers run before
    ''' the constructor body, so the constructor can already read the caption string from it.
    ''' </summary>
    Private oResManager As RenneRo.ResManager = New RenneRo.ResManager()
    Private oShowMessage As Boolean = False
    ''' <summary>
    ''' Shared HyDrawGenData. The unit-conversion members set it, and GetUnitNCategoryDetails reuses
    ''' it.
    ''' </summary>
    Private oHyDrawData As HyDrawGenData
    Private oUnitCategory As DataTable
    Private oUnitsDetails As DataTable
    ''' <summary>
    ''' Reads oDataComponent, which exists only in local mode.
    ''' </summary>
    Public Function ErrorInConnection() As Boolean

        Return oDataComponent.ErrorInDataConnection
    End Function
    ''' <summary>
    ''' Exactly one back end is set up here: the service client in service mode, oDataComponent
    ''' otherwise. The other field stays Nothing. Members that use oDataComponent without a
    ''' UseWCFService() check therefore need local mode.
    ''' </summary>
    Public Sub New()
        ' The caption is loaded before any connection attempt, so the error boxes shown in the
        ' Catch below already carry the localized title rather than the default text.
        msgCaption = oResManager.GetString("HyDrawComponentData")
        ' CUtility supplies the data path for whichever back end is built below. It is dropped
        ' again at the end of the constructor, and later code creates a fresh one whenever it
        ' needs the path.
        Dim oUtility As HyDrawCAD2021_Utility.CUtility = New HyDrawCAD2021_Utility.CUtility
        If UseWCFService() Then
            ' The configurator returns a client built from configuration that is not open yet, so
            ' Open and the component-data connection follow inside the Try. A failure in the
            ' configurator itself is outside that Try and leaves the constructor with the
            ' exception.
            clientHyDraw32BitDataService = HyDrawDataServiceClientConfigurator.GetConfiguredClient32BitService()

            ' A failed connection is reported but not thrown, so the object is still constructed.
            ' Later calls go through returnClientHyDraw32BitDataService, which replaces a faulted
            ' or closed client.
            Try
                clientHyDraw32BitDataService.Open()
                ' Sent after Open, with the same data path the local back end would be given.
                clientHyDraw32BitDataService.OpenConnection_ComponentData(oUtility.DataPath.ToString())

            Catch ex As Exception
                ' A protocol or endpoint error means the Windows service could not be reached and
                ' gets the restart-the-service message. Any other error shows its raw message.
                If ex.GetType.Name = "ProtocolException" Or ex.GetType.Name = "EndpointNotFoundException" Then
                    MsgBox(oResManager.GetString("ErrorInConnectingToWindowsServiceHyDraw32BitDataServicePleaseRestartService"), MsgBoxStyle.OkOnly, msgCaption)
                Else
                    ' Unlike the protocol and endpoint case, this box has neither a caption nor an
                    ' explicit button style, so it uses the MsgBox defaults.
                    MsgBox(oResManager.GetString("ErrorComponentData") & ex.Message)

                End If
            End Try
        Else
            ' In local mode this is the only back end, and clientHyDraw32BitDataService stays
            ' Nothing.
            oDataComponent = New HyDrawDataManagerForApp.ComponentData(oUtility.DataPath.ToString(), oUtility)
        End If
        oUtility = Nothing
    End Sub

    ''' <summary>
    ''' Hands out a usable service client. An Opened client is reused as it is. A Created one is
    ''' opened and given its component-data connection first. Every other case falls through to
    ''' building a new client below: Faulted, Closed, Opening, Closing, no client yet, or an error
    ''' in this block.
    ''' </summary>
    Public Function returnClientHyDraw32BitDataService() As HyDraw32BitDataService.HyDrawCAD80032BitDataServiceClient
        Try
            If Not clientHyDraw32BitDataService Is Nothing Then
                ' Only Opened and Created return early. A Faulted or Closed client is cleaned up
                ' and replaced, never reused.
                If clientHyDraw32BitDataService.State = CommunicationState.Opened Then
                    Return clientHyDraw32BitDataService
                ElseIf clientHyDraw32BitDataService.State = CommunicationState.Created Then
                    ' The channel must be open before OpenConnection_ComponentData can be sent
                    ' over it, so these two calls cannot swap places.
                    clientHyDraw32BitDataService.Open()
                    Dim oUtility As HyDrawCAD2021_Utility.CUtility = New HyDrawCAD2021_Utility.CUtility
                    ' Every client this class opens gets OpenConnection_ComponentData with the
                    ' current data path right after Open: here, in the constructor and in the
                    ' rebuild below.
                    clientHyDraw32BitDataService.OpenConnection_ComponentData(oUtility.DataPath.ToString())
                    oUtility = Nothing
                    Return clientHyDraw32BitDataService
                ElseIf clientHyDraw32BitDataService.State = CommunicationState.Faulted Then
                    ' A faulted WCF channel cannot be closed or used again. Abort tears it down at
                    ' once, and execution then falls through to create a replacement.
                    clientHyDraw32BitDataService.Abort()
                ElseIf clientHyDraw32BitDataService.State = CommunicationState.Closed Then
                    ' A closed WCF channel cannot be reopened, so the reference is dropped and a
                    ' new client is made below.
                    clientHyDraw32BitDataService = Nothing

                End If
            End If

        Catch ex As Exception
            ' The error is shown, but execution still continues to the replacement client below.
            MsgBox(oResManager.GetString("Error") + ex.Message)
        End Try
        ' Reached whenever no early Return happened. The old client is aborted and dropped before
        ' the configurator builds a fresh client.
        If Not clientHyDraw32BitDataService Is Nothing Then clientHyDraw32BitDataService.Abort()
        ' The field is cleared before the configurator runs. If GetConfiguredClient32BitService
        ' throws, the field is left as Nothing rather than the aborted client. That exception is
        ' not caught in this method and goes to the caller, whose own Try shows it.
        clientHyDraw32BitDataService = Nothing
        clientHyDraw32BitDataService = HyDrawDataServiceClientConfigurator.GetConfiguredClient32BitService()
        Try

            clientHyDraw32BitDataService.Open()
            Dim oUtility As HyDrawCAD2021_Utility.CUtility = New HyDrawCAD2021_Utility.CUtility
            clientHyDraw32BitDataService.OpenConnection_ComponentData(oUtility.DataPath.ToString())
            oUtility = Nothing

        Catch ex As Exception
            ' Exception types are matched by name. Any exception with one of these two type names
            ' gets the restart-the-service message; every other error shows its own text.
            If ex.GetType.Name = "ProtocolException" Or ex.GetType.Name = "EndpointNotFoundException" Then
                MsgBox(oResManager.GetString("ErrorInConnectingToWindowsServiceHyDraw32BitDataServicePleaseRestartService"), MsgBoxStyle.OkOnly, msgCaption)
            Else
                MsgBox(oResManager.GetString("Error") + ex.Message)
            End If
        End Try
        ' The new client is returned whether or not Open and OpenConnection_ComponentData
        ' succeeded. Each caller wraps its service call in its own Try.
        Return clientHyDraw32BitDataService

    End Function


#Region " IDisposable Support "
    ''' <summary>
    ''' Set only after a disposing call, so the service connection is closed at most once.
    ''' </summary>
    Private disposed As Boolean = False

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Guards only the service shutdown. A call with disposing False leaves disposed at False,
        ' so a later Dispose(True) still closes the client.
        If Not Me.disposed Then
            If disposing Then

                ' UseWCFService() is asked again here, so the client is closed only if service
                ' mode is still on.
                If UseWCFService() Then
                    If Not clientHyDraw32BitDataService Is Nothing Then
                        Try
                            ' Tells the service to close its component-data connection before the
                            ' channel goes away. Any error is ignored so the Finally can still
                            ' close the channel.
                            clientHyDraw32BitDataService.CloseConnection_ComponentData()
                        Catch ex As Exception

                        Finally
                            ' Close is valid only on a Created or Opened channel. A Faulted
                            ' channel would throw on Close, so it is aborted.
                            If clientHyDraw32BitDataService.State = CommunicationState.Created Or clientHyDraw32BitDataService.State = CommunicationState.Opened Then
                                clientHyDraw32BitDataService.Close()
                            Else
                                clientHyDraw32BitDataService.Abort()
                            End If
                        End Try

                    End If

                End If

                ' Cleared in local mode as well, where it was already Nothing, so after disposal
                ' the field is empty in both modes.
                clientHyDraw32BitDataService = Nothing
                disposed = True
            End If
        End If
        ' Sits outside the disposing check. The Nothing test keeps repeat calls from disposing
        ' twice.
        If Not oDataComponent Is Nothing Then
            oDataComponent.Dispose()
            oDataComponent = Nothing
        End If


    End Sub
    ''' <summary>
    ''' IDisposable entry point. A Using block or an explicit Dispose call both end here and always
    ''' pass True.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Dispose(True) has already released everything, so finalization is not needed.
        System.GC.SuppressFinalize(Me)
    End Sub
#End Region
    ''' <summary>
    ''' Searches accessories. SearchCriteria holds internal-name and value pairs at even and odd
    ''' indices and must have at least 15 elements; SearchCondition must have at least 3. In service
    ''' mode a shorter array throws, is shown as an error, and Nothing is returned. The local path
    ''' takes both arrays whole.
    ''' </summary>
    Public Function GetAcessoryList(ByVal ApplicationID As Integer, ByVal compTypeId As Integer, ByVal modelCode As String, ByVal manufacurer As String, ByVal ModelsWithSymbols As Boolean, ByVal SearchCriteria() As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal SearchCondition() As String) As DataTable
        If UseWCFService() Then
            Try
                ' The service contract takes the search keys as separate parameters, so the arrays
                ' are unpacked here.
                Dim Key1Internalname As String = SearchCriteria(0)
                ' Criteria come in pairs: an even index holds a property internal name and the
                ' next odd index holds its value. Pair n therefore sits at indices 2n-2 and 2n-1.
                ' For example, the third key is SearchCriteria(4) with its value in
                ' SearchCriteria(5).
                Dim Key1value As String = SearchCriteria(1)
                Dim Key2Internalname As String = SearchCriteria(2)
                Dim Key2value As String = SearchCriteria(3)
                Dim Key3Internalname As String = SearchCriteria(4)
                Dim Key3value As String = SearchCriteria(5)
                Dim Key4Internalname As String = SearchCriteria(6)
                Dim Key4value As String = SearchCriteria(7)
                Dim Key5Internalname As String = SearchCriteria(8)
                Dim Key5value As String = SearchCriteria(9)
                Dim Key6Internalname As String = SearchCriteria(10)
                Dim Key6value As String = SearchCriteria(11)
                Dim key7Internalname As String = SearchCriteria(12)
                Dim key7value As String = SearchCriteria(13)
                Dim key8Internalname As String = SearchCriteria(14)

                ' The three conditions are read in order and passed to the service as
                ' Key1Condition, Key2Condition and Key3Condition. An array of two elements throws
                ' on index 2 and goes to the Catch below.
                Dim Key1Condition As String = SearchCondition(0)
                Dim Key2Condition As String = SearchCondition(1)
                Dim Key3Condition As String = SearchCondition(2)

                ' The client is fetched on each request, so a channel that faulted during an
                ' earlier request is replaced before this one is sent. ModelsWithSymbols reaches
                ' only the service; the local overload below does not take it.
                Return returnClientHyDraw32BitDataService().GetAcessoryList(ApplicationID, compTypeId, modelCode, manufacurer, ModelsWithSymbols, Key1Internalname, Key1value, Key2Internalname, Key2value, Key3Internalname, Key3value, Key4Internalname, Key4value, Key5Internalname, UnitType, Key1Condition, Key2Condition, Key3Condition)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try

        Else
            Return oDataComponent.GetAcessoryList(ApplicationID, compTypeId, modelCode, manufacurer, SearchCriteria, UnitType, SearchCondition)
        End If
    End Function
    ''' <summary>
    ''' Like most members in this class, a service error is shown in a message box and turned into a
    ''' default result (Nothing, False, 0 or an empty string) rather than thrown. Callers must check
    ''' for that default.
    ''' </summary>
    Public Function GetModelList(ByVal ApplicationID As Integer, ByVal compTypeId As Integer, ByVal manufacturer As String, ByVal modelCode As String, ByVal ModelsWithSymbols As Boolean, ByVal IsSubsystem As Boolean) As DataTable
        If UseWCFService() Then
            Try
                ' IsSubsystem reaches only the local back end. The service operation takes five
                ' arguments and gets the other five of this method's parameters, in the same
                ' order.
                Return returnClientHyDraw32BitDataService().GetModelList(ApplicationID, compTypeId, manufacturer, modelCode, ModelsWithSymbols)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            ' The local overload takes two more string arguments after IsSubsystem, and they are
            ' passed here as empty strings.
            Return oDataComponent.GetModelList(ApplicationID, compTypeId, manufacturer, modelCode, ModelsWithSymbols, IsSubsystem, "", "")
        End If
    End Function
    Public Function GetComponentData(ByVal ApplicationID As Integer, ByVal compTypeId As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As Data.DataTable
        If UseWCFService() Then
            Try
                ' Unlike GetModelData and the GetLinkedCompData overloads, neither branch converts
                ' the returned table here. UnitType is handed to the back end instead, which
                ' returns the table as it stands.
                Return returnClientHyDraw32BitDataService().GetComponentData(ApplicationID, compTypeId, manufacturer, modelCode, UnitType)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            ' The local call adds a trailing True that the service operation does not take.
            Return oDataComponent.GetComponentData(ApplicationID, compTypeId, manufacturer, modelCode, UnitType, True)
        End If

    End Function
    ''' <summary>
    ''' Only the local result is converted to UnitType here; the service result is returned as
    ''' received.
    ''' </summary>
    Public Function GetModelData(ByVal compTypeId As Integer, ByVal modelCode As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, Optional ByVal IsAccessory As Boolean = False) As Data.DataTable
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetModelData(compTypeId, modelCode, UnitType)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            ' IsAccessory reaches only the local back end.
            Dim oDt As DataTable = oDataComponent.GetModelDataForApp(compTypeId, modelCode, UnitType, IsAccessory)
            ' ChangeTableValuesToCurrentUnit is called as a Sub, and oDt itself is what gets
            ' returned, so any conversion takes effect on that same table object.
            ChangeTableValuesToCurrentUnit(oDt, UnitType)
            Return oDt
        End If

    End Function
    ''' <summary>
    ''' Pass Applivation Id and Boolean value for Subsystem
    ''' </summary>
    ''' <param name="applicationID"></param>
    ''' <param name="IssubSystem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetComponentTypesWithSymbol(ByVal applicationID As Integer, ByVal IssubSystem As Boolean) As DataTable
        If UseWCFService() Then
            Try
                ' IssubSystem reaches only the local back end. The service operation takes just
                ' the application ID.
                Return returnClientHyDraw32BitDataService().GetComponentTypesWithSymbol(applicationID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetComponentTypesWithSymbol(applicationID, IssubSystem)
        End If
    End Function
    Public Function GetComponentTypes(ByVal applicationID As Integer, ByVal IsSubSystem As Boolean) As Data.DataTable
        If UseWCFService() Then
            Try
                ' Service mode sends the same request as GetComponentTypesWithSymbol, so in that
                ' mode both members give the same table for the same applicationID. IsSubSystem is
                ' used only by the local call below.
                Return returnClientHyDraw32BitDataService().GetComponentTypesWithSymbol(applicationID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            ' The local method is GetComponentType, singular. Its third string argument is passed
            ' empty here.
            Return oDataComponent.GetComponentType(applicationID, IsSubSystem, "")
        End If
    End Function
    Public Function GetComponentTypeAcce(ByVal appID As Integer) As Data.DataTable
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetComponentTypeAcce(appID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            ' The service and local members share the name and the single argument.
            Return oDataComponent.GetComponentTypeAcce(appID)
        End If
    End Function
    Public Function GetManufacturersWithComponentData() As Data.DataTable
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetManufacturersWithComponentData()
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            ' Forwarded with no arguments. The result is returned as the back end built it, with
            ' no unit conversion.
            Return oDataComponent.GetManufacturersWithComponentData()
        End If
    End Function
    Public Function GetManufacturers() As Data.DataTable
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetManufacturers()
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetManufacturers()
        End If
    End Function
    Public Function GetModelPropertyValues(ByVal PropInternalName As String) As DataTable
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetModelPropertyValues(PropInternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            ' The local call passes Nothing as its second argument. The service operation takes
            ' only the internal name.
            Return oDataComponent.GetModelPropertyValues(PropInternalName, Nothing)
        End If
    End Function
    ''' <summary>
    ''' Returns the component type's custom properties, appending the primary display unit of the
    ''' chosen system to the DisplayName of numeric ones. Example: a numeric row "Flow" whose
    ''' category's metric primary unit displays as "l/min" becomes "Flow {l/min}" for a metric
    ''' UnitType.
    ''' </summary>
    Public Function GetCompCustProperty(ByVal comTypeId As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As DataTable
        ' Both branches replace this empty table, so the loop below reads whatever the chosen back
        ' end returned. A service error returns before the loop.
        Dim oTemptable As New DataTable
        If UseWCFService() Then
            Try
                ' Only comTypeId is sent to the service. The unit names are appended below in both
                ' modes, from the active document's unit definitions.
                oTemptable = returnClientHyDraw32BitDataService().GetCompCustProperty(comTypeId)

            Catch ex As Exception
                ' A service error ends here, before any unit is appended.
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            oTemptable = oDataComponent.GetCompCustProperty(comTypeId)
        End If
        ' Unit definitions come from the active document, so a document must be open.
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim oHyDrawUnits As New HyDrawCAD2021_Utility.HyDrawUnits(doc, False)
        ' This local oUnitCategory hides the DataTable field of the same name.
        Dim oUnitCategory As HyDrawCAD2021_Utility.HyDrawUnits.Units = oHyDrawUnits.Categories
        ' Also sets the shared oHyDrawData field.
        oHyDrawData = GetHyDrawGentData()
        ' The DisplayName cells are changed in place, so the table returned at the end is the same
        ' object the back end returned, now carrying the unit suffixes.
        For i = 0 To oTemptable.Rows.Count - 1

            Dim internalname As String = oTemptable.Rows(i)("InternalName")
            Dim PropTypeid As String = oTemptable.Rows(i)("PropertyDataType")
            ' PropTypeid is a String, but IsNumericPropertyByDataType takes an Integer. The cell
            ' text is therefore converted implicitly and must be a whole number; text that is not
            ' a number throws out of this method.
            Dim isNumeric As Boolean = IsNumericPropertyByDataType(PropTypeid)

            If isNumeric Then
                ' A numeric row needs a non-null UnitCategory, because DBNull cannot convert to
                ' Integer. A category of 0 or below means the property has no unit.
                Dim UnitCategoryID As Integer = oTemptable.Rows(i)("UnitCategory")
                Dim UnitName As String
                If UnitCategoryID > 0 Then
                    ' UnitCategoryExistByID guards the indexed UnitCategory lookups below, so an
                    ' ID the document does not define leaves the row's DisplayName as it was.
                    If oUnitCategory.UnitCategoryExistByID(UnitCategoryID) Then
                        ' Imperial picks PrimaryUnitImperial. Every other UnitType value falls to
                        ' the metric primary unit.
                        If UnitType = HyDrawSystem.Utilities.EnumUnitType.Imperial Then
                            UnitName = oUnitCategory.UnitCategory(UnitCategoryID).PrimaryUnitImperial
                        Else
                            UnitName = oUnitCategory.UnitCategory(UnitCategoryID).PrimaryUnitMetric
                        End If
                        Dim DisplayUnit As String
                        ' A failed unit lookup is ignored, and the row keeps its plain name.
                        Try
                            DisplayUnit = oUnitCategory.UnitCategory(UnitCategoryID).UnitByInternalName(UnitName).DisplayName
                            ' A blank display unit adds nothing, so no empty "{}" appears.
                            If DisplayUnit.Trim() <> String.Empty Then

                                oTemptable.Rows(i)("DisplayName") = oTemptable.Rows(i)("DisplayName") & " {" & DisplayUnit & "}"
                            End If
                        Catch
                        End Try


                    End If
                End If
            End If
        Next

        Return oTemptable
    End Function
    ''' <summary>
    ''' The table from either back end is converted to UnitType before it is returned.
    ''' </summary>
    Public Function GetCompAccesCommonProperty(ByVal AppID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As DataTable
        Dim oTbl As DataTable
        ' Both branches replace this table. A service error returns Nothing before any conversion.
        Dim opTable As New DataTable
        If UseWCFService() Then
            Try
                ' UnitType goes to the service, and the returned table is still converted below,
                ' the same as the local result.
                opTable = returnClientHyDraw32BitDataService().GetCompAccesCommonProperty(AppID, UnitType)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            ' The local member is GetAccesCommonProperties and takes no UnitType, so for the local
            ' table the conversion below is the only place UnitType is applied.
            opTable = oDataComponent.GetAccesCommonProperties(AppID)
        End If
        ChangeTableValuesToCurrentUnit(opTable, UnitType)
        ' oTbl is only a second name for the converted table; it refers to the same object as
        ' opTable.
        oTbl = opTable
        Return oTbl
    End Function
    Public Function GetCompCommonProperty(ByVal AppID As Integer) As Data.DataTable
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetCompCommonProperty(AppID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            ' Locally this maps to GetCommonProperties. Unlike GetCompAccesCommonProperty, neither
            ' path converts units here.
            Return oDataComponent.GetCommonProperties(AppID)
        End If
    End Function
    Public Function IsPropertyLinkedToComponentType(ByVal ComponentType As String, ByVal PropertyID As Integer, ByVal ApplicationID As Integer) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().IsPropertyLinkedToComponentType(ComponentType, PropertyID, ApplicationID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                ' False stands for both "not linked" and a service error, and the message box is
                ' the only sign of the error.
                Return False
            End Try
        Else
            Return oDataComponent.IsPropertyLinkedToComponentType(ComponentType, PropertyID, ApplicationID)
        End If

    End Function
    Public Function GetProperties() As Data.DataTable
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetProperties()
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            ' GetPropertyDetailsByID filters this table by its PropertyID column in service mode,
            ' so the service table must keep that column.
            Return oDataComponent.GetProperties()
        End If
    End Function
    Public Function GetDesignProperties() As Data.DataTable
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetDesignProperties()
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            ' GetDesignProperties(String) filters this table by its InternalName column in service
            ' mode, so the service table must keep that column.
            Return oDataComponent.GetDesignProperties()
        End If
    End Function
    Public Function GetLinkAccessoryData(ByVal modelCodeID As Integer) As Data.DataTable
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetLinkAccessoryData(modelCodeID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetLinkAccessoryData(modelCodeID)
        End If
    End Function
    Public Function GetLinkDocs(ByVal modelCodeID As Integer) As DataTable
        If UseWCFService() Then
            Try
                ' GetDataSheet(String) makes this same request for its own use and reads the
                ' document columns of the result by position, 1 to 5.
                Return returnClientHyDraw32BitDataService().GetLinkDocs(modelCodeID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetLinkDocs(modelCodeID)
        End If
    End Function
    Public Function GetComponentCategories() As DataTable
        If UseWCFService() Then
            Try
                ' A parameterless forward. The result is not converted on either path.
                Return returnClientHyDraw32BitDataService().GetComponentCategories()
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetComponentCategories()
        End If
    End Function
    Public Function GetSymbolNamesFromBaseModel(ByVal baseModel As String) As DataTable
        If UseWCFService() Then
            Try
                ' Forwarded unchanged to either back end. Nothing comes back only from a service
                ' error.
                Return returnClientHyDraw32BitDataService().GetSymbolNamesFromBaseModel(baseModel)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetSymbolNamesFromBaseModel(baseModel)
        End If
    End Function
    Public Function GetSymbolNamesFromModelCode(ByVal ModelCode As String) As DataTable
        If UseWCFService() Then
            Try
                ' Forwarded unchanged to either back end. The partial-code variant further down
                ' has no service branch.
                Return returnClientHyDraw32BitDataService().GetSymbolNamesFromModelCode(ModelCode)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetSymbolNamesFromModelCode(ModelCode)
        End If
    End Function
    ''' <summary>
    ''' Reads oDataComponent directly, so it needs local mode.
    ''' </summary>
    Public Function GetSymbolNamesFromPartialModelCode(ByVal ModelCode As String) As DataTable

        Return oDataComponent.GetSymbolNamesFromPartialModelCode(ModelCode)

    End Function
    Public Function GetPermanentProperty(ByVal modelCodeID As Integer) As DataTable
        If UseWCFService() Then
            Try
                ' The service operation names carry their parameter names as suffixes, one
                ' operation for each overload of this method. This overload uses the model code
                ' ID.
                Return returnClientHyDraw32BitDataService().GetPermanentProperty_modelCodeID(modelCodeID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetPermanentProperty(modelCodeID)
        End If
    End Function
    Public Function GetPermanentProperty(ByVal CompType As String, ByVal ApplicationID As Integer) As DataTable
        If UseWCFService() Then
            Try
                ' The second overload uses the operation keyed by component type and application
                ' ID.
                Return returnClientHyDraw32BitDataService().GetPermanentProperty_CompType_ApplicationID(CompType, ApplicationID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetPermanentProperty(CompType, ApplicationID)
        End If
    End Function

    ''' <summary>
    ''' The result from either back end goes through ChangeTableValuesToCurrentUnit for UnitType. A
    ''' Nothing result is returned as it is.
    ''' </summary>
    Public Function GetLinkedCompData(ByVal compTypeId As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As Data.DataTable
        Dim oDt As New DataTable
        If UseWCFService() Then
            Try
                ' UnitType is sent to the service and also drives the conversion below, the same
                ' as on the local path.
                oDt = returnClientHyDraw32BitDataService().GetLinkedCompData_CompTypeID_Manufacturer(compTypeId, manufacturer, modelCode, symbolName, libraryID, UnitType)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            oDt = oDataComponent.GetLinkedCompData(compTypeId, manufacturer, modelCode, symbolName, libraryID, UnitType)
        End If
        If Not oDt Is Nothing Then
            ChangeTableValuesToCurrentUnit(oDt, UnitType)
        End If

        Return oDt

    End Function
    ''' <summary>
    ''' Same SearchCriteria (15 elements) and SearchCondition (3 elements) layout as
    ''' GetAcessoryList. The result of either back end is converted to UnitType unless it is
    ''' Nothing.
    ''' </summary>
    Public Function GetLinkedCompData(ByVal compTypeId As String, ByVal manufacturers() As String, ByVal modelCode As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal SearchCriteria() As String, ByVal SearchCondition() As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As Data.DataTable
        Dim oDt As New DataTable
        If UseWCFService() Then
            Try
                Dim Key1Internalname As String = SearchCriteria(0)
                Dim Key1value As String = SearchCriteria(1)
                Dim Key2Internalname As String = SearchCriteria(2)
                Dim Key2value As String = SearchCriteria(3)
                Dim Key3Internalname As String = SearchCriteria(4)
                Dim Key3value As String = SearchCriteria(5)
                Dim Key4Internalname As String = SearchCriteria(6)
                Dim Key4value As String = SearchCriteria(7)
                Dim Key5Internalname As String = SearchCriteria(8)
                Dim Key5value As String = SearchCriteria(9)
                Dim Key6Internalname As String = SearchCriteria(10)
                Dim Key6value As String = SearchCriteria(11)
                Dim key7Internalname As String = SearchCriteria(12)
                Dim key7value As String = SearchCriteria(13)
                Dim key8Internalname As String = SearchCriteria(14)

                Dim Key1Condition As String = SearchCondition(0)
                Dim Key2Condition As String = SearchCondition(1)
                Dim Key3Condition As String = SearchCondition(2)
                ' manufacturers goes to the service as an array. The single-manufacturer overload
                ' uses the GetLinkedCompData_Params operation instead.
                oDt = returnClientHyDraw32BitDataService().GetLinkedCompData_CompTypeID_ManufacturerS(compTypeId, manufacturers, modelCode, symbolName, libraryID, Key1Internalname, Key1value, Key2Internalname, Key2value, Key3Internalname, Key3value, Key4Internalname, Key4value, Key5Internalname, Key1Condition, Key2Condition, Key3Condition, UnitType)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            oDt = oDataComponent.GetLinkedCompData(compTypeId, manufacturers, modelCode, symbolName, libraryID, SearchCriteria, SearchCondition, UnitType)
        End If
        If Not oDt Is Nothing Then
            ChangeTableValuesToCurrentUnit(oDt, UnitType)
        End If

        Return oDt
    End Function
    ''' <summary>
    ''' Same search-array layout as GetAcessoryList, with a single manufacturer. The result is
    ''' converted to UnitType unless it is Nothing.
    ''' </summary>
    Public Function GetLinkedCompData(ByVal compTypeId As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal SearchCriteria() As String, ByVal SearchCondition() As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As Data.DataTable
        Dim oDt As New DataTable
        If UseWCFService() Then
            Try
                Dim Key1Internalname As String = SearchCriteria(0)
                Dim Key1value As String = SearchCriteria(1)
                Dim Key2Internalname As String = SearchCriteria(2)
                Dim Key2value As String = SearchCriteria(3)
                Dim Key3Internalname As String = SearchCriteria(4)
                Dim Key3value As String = SearchCriteria(5)
                Dim Key4Internalname As String = SearchCriteria(6)
                Dim Key4value As String = SearchCriteria(7)
                Dim Key5Internalname As String = SearchCriteria(8)
                Dim Key5value As String = SearchCriteria(9)
                Dim Key6Internalname As String = SearchCriteria(10)
                Dim Key6value As String = SearchCriteria(11)
                Dim key7Internalname As String = SearchCriteria(12)
                Dim key7value As String = SearchCriteria(13)
                Dim key8Internalname As String = SearchCriteria(14)

                Dim Key1Condition As String = SearchCondition(0)
                Dim Key2Condition As String = SearchCondition(1)
                Dim Key3Condition As String = SearchCondition(2)
                oDt = returnClientHyDraw32BitDataService().GetLinkedCompData_Params(compTypeId, manufacturer, modelCode, symbolName, libraryID, Key1Internalname, Key1value, Key2Internalname, Key2value, Key3Internalname, Key3value, Key4Internalname, Key4value, Key5Internalname, Key1Condition, Key2Condition, Key3Condition, UnitType)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            ' The local member for this overload is GetLinkedCompDataForApplicatoion, not
            ' GetLinkedCompData.
            oDt = oDataComponent.GetLinkedCompDataForApplicatoion(compTypeId, manufacturer, modelCode, symbolName, libraryID, SearchCriteria, SearchCondition, UnitType)
        End If
        If Not oDt Is Nothing Then
            ChangeTableValuesToCurrentUnit(oDt, UnitType)
        End If

        Return oDt

    End Function
    Public Function DeleteModelCodeSymbolLink(ByVal modelCodeID As Integer) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().DeleteModelCodeSymbolLink_modelCodeID(modelCodeID)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                ' False covers both a delete that did not happen and a service error, so only the
                ' message box tells them apart.
                Return False
            End Try
        Else
            Return oDataComponent.DeleteModelCodeSymbolLink(modelCodeID)
        End If

    End Function
    Public Function DeleteModelCodeSymbolLink(ByVal SymbolName As String, ByVal LibraryID As Integer) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().DeleteModelCodeSymbolLink_SymbolName(SymbolName, LibraryID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                ' Same result rules as the model-code overload, with the link chosen by symbol
                ' name and library.
                Return False
            End Try
        Else
            Return oDataComponent.DeleteModelCodeSymbolLink(SymbolName, LibraryID)
        End If
    End Function
    ''' <summary>
    ''' The service returns a PropertySpec array, rebuilt here into Properties in the same order. A
    ''' null or empty array gives an empty Properties rather than Nothing. Neither path converts
    ''' values.
    ''' </summary>
    Public Function GetComponentDesignProperties(ByVal componentType As String, ByVal applicationType As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.Properties
        If UseWCFService() Then
            Try
                Dim oPropSpec() As HyDrawSystem.PropertySpec = returnClientHyDraw32BitDataService().GetComponentDesignProperties(componentType, applicationType, UnitType)
                Dim oProperties As HyDrawSystem.Properties = New HyDrawSystem.Properties
                If Not oPropSpec Is Nothing Then
                    If oPropSpec.Length > 0 Then
                        ' The counter is a Short, so indices run up to 32767 at most and the array
                        ' must stay within that range.
                        For iCount As Short = 0 To oPropSpec.Length - 1
                            oProperties.AddProperty(oPropSpec(iCount))
                        Next
                    End If

                End If

                Return oProperties


            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetComponentDesignProperties(componentType, applicationType, UnitType)
        End If


    End Function
    ''' <summary>
    ''' Same rebuild as GetComponentDesignProperties, followed by
    ''' MDataInterface.ChangePropValueToCurrentUnit on both paths.
    ''' </summary>
    Public Function GetComponentDesignPropertiesInsertSymbol(ByVal componentType As String, ByVal applicationType As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.Properties
        ' Created up front so the service branch can fill it; the local branch replaces it with
        ' the manager's own object.
        Dim oProperties As HyDrawSystem.Properties = New HyDrawSystem.Properties
        If UseWCFService() Then
            Try
                Dim oPropSpec() As HyDrawSystem.PropertySpec = returnClientHyDraw32BitDataService().GetComponentDesignPropertiesInsertSymbol(componentType, applicationType, UnitType)
                If Not oPropSpec Is Nothing Then
                    If oPropSpec.Length > 0 Then
                        For iCount As Short = 0 To oPropSpec.Length - 1
                            oProperties.AddProperty(oPropSpec(iCount))
                        Next
                    End If
                End If
                Return MDataInterface.ChangePropValueToCurrentUnit(oProperties, UnitType)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            oProperties = oDataComponent.GetComponentDesignPropertiesInsertSymbol(componentType, applicationType, UnitType)
            Return MDataInterface.ChangePropValueToCurrentUnit(oProperties, UnitType)
        End If


    End Function
    ''' <summary>
    ''' The result of both paths goes through MDataInterface.ChangePropValueToCurrentUnit for
    ''' UnitType.
    ''' </summary>
    Public Function GetModelProperties(ByVal CompleteModelcode As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.Properties
        ' Each branch assigns this variable before it is converted and returned; a service error
        ' leaves through the Catch first.
        Dim oProperties As HyDrawSystem.Properties = Nothing
        If UseWCFService() Then
            Try
                Dim oPropSpec() As HyDrawSystem.PropertySpec = returnClientHyDraw32BitDataService().GetModelProperties(CompleteModelcode, UnitType)
                Dim ModelProperties As HyDrawSystem.Properties = New HyDrawSystem.Properties

                If Not oPropSpec Is Nothing Then
                    If oPropSpec.Length > 0 Then
                        For iCount As Short = 0 To oPropSpec.Length - 1
                            ModelProperties.AddProperty(oPropSpec(iCount))
                        Next
                    End If
                End If
                oProperties = MDataInterface.ChangePropValueToCurrentUnit(ModelProperties, UnitType)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            ' The local member is GetModelPropertiesForApplication. Its result goes through the
            ' same conversion as the rebuilt service result.
            Dim moprop As HyDrawSystem.Properties = oDataComponent.GetModelPropertiesForApplication(CompleteModelcode, UnitType)
            oProperties = MDataInterface.ChangePropValueToCurrentUnit(moprop, UnitType)

        End If
        Return oProperties
    End Function
    ''' <summary>
    ''' modelcode defaults to "" and is passed on unchanged to either back end. The result of both
    ''' paths is converted as in GetModelProperties.
    ''' </summary>
    Public Function GetPropertiesInsertSymbol(ByVal componentType As String, ByVal applicationType As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, Optional ByVal modelcode As String = "") As HyDrawSystem.Properties
        Dim oProperties As HyDrawSystem.Properties = Nothing
        If UseWCFService() Then
            Try
                Dim oPropSpec() As HyDrawSystem.PropertySpec = returnClientHyDraw32BitDataService().GetPropertiesInsertSymbol(componentType, applicationType, UnitType, modelcode)
                Dim ModelProperties As HyDrawSystem.Properties = New HyDrawSystem.Properties

                If Not oPropSpec Is Nothing Then
                    If oPropSpec.Length > 0 Then
                        For iCount As Short = 0 To oPropSpec.Length - 1
                            ModelProperties.AddProperty(oPropSpec(iCount))

                        Next
                    End If
                End If
                oProperties = MDataInterface.ChangePropValueToCurrentUnit(ModelProperties, UnitType)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Dim moprop As HyDrawSystem.Properties = oDataComponent.GetPropertiesInsertSymbol(componentType, applicationType, UnitType, modelcode)
            oProperties = MDataInterface.ChangePropValueToCurrentUnit(moprop, UnitType)

        End If
        Return oProperties
    End Function
    Public Function GetPropertyUnits(ByVal InternalName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String
        If UseWCFService() Then
            Try
                ' The unit text comes from the back end for UnitType. String.Empty on a service
                ' error is the only value this method supplies itself.
                Return returnClientHyDraw32BitDataService().GetPropertyUnits(InternalName, UnitType)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return String.Empty
            End Try
        Else
            Return oDataComponent.GetPropertyUnits(InternalName, UnitType)

        End If
    End Function

    ''' <summary>
    ''' Returns the display name of the primary unit of CategoryID in the chosen system, taken from
    ''' the active document's unit settings. ImperialUnit picks the imperial primary unit; any other
    ''' UnitType picks the metric one.
    ''' </summary>
    Public Function GetPropertyUnitsByCategoryID(ByVal CategoryID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim oHyDrawUnits As New HyDrawCAD2021_Utility.HyDrawUnits(doc, False)
        ' The Nothing check below covers the case where UnitCategory did not return a category for
        ' CategoryID.
        Dim oUnitCategory As HyDrawCAD2021_Utility.HyDrawUnits.UnitCategory = oHyDrawUnits.Categories.UnitCategory(CategoryID)
        If Not oUnitCategory Is Nothing Then
            Dim UnitName As String
            If UnitType = HyDrawSystem.Utilities.EnumUnitType.Imperial Then
                UnitName = oUnitCategory.PrimaryUnitImperial
            Else
                UnitName = oUnitCategory.PrimaryUnitMetric
            End If
            ' Declared without a value, so it stays Nothing unless UnitByInternalName returns a
            ' unit.
            Dim DisplayUnit As String
            ' A failed lookup is ignored and leaves DisplayUnit as Nothing.
            Try
                DisplayUnit = oUnitCategory.UnitByInternalName(UnitName).DisplayName
            Catch
            End Try
            ' When this test fails or the category was missing, no Return runs. The function then
            ' ends with Nothing, the default for String.
            If Not DisplayUnit Is Nothing Then
                Return DisplayUnit
            End If

        End If
    End Function
    Public Function GetDesignPropertyUnitCategoryID(ByVal InternalName As String) As Integer
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetDesignPropertyUnitCategoryID(InternalName)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                ' 0 on a service error, the same value the unit-category checks elsewhere in this
                ' class treat as "no unit".
                Return 0
            End Try
        Else
            Return oDataComponent.GetDesignPropertyUnitCategoryID(InternalName)

        End If
    End Function
    Public Function GetDesignPropertyUnits(ByVal InternalName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetDesignPropertyUnits(InternalName, UnitType)

            Catch ex As Exception

                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return String.Empty
            End Try
        Else
            Return oDataComponent.GetDesignPropertyUnits(InternalName, UnitType)

        End If
    End Function
    Public Function isDataAlreadyMigrated() As Boolean
        If UseWCFService() Then
            Try
                ' Called without parentheses. It is still a call to the service operation, made
                ' once per invocation.
                Return returnClientHyDraw32BitDataService().isDataAlreadyMigrated

            Catch ex As Exception

                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return False
            End Try
        Else
            Return oDataComponent.isDataAlreadyMigrated
        End If
    End Function
    Public Function isDataAlreadyMigratedFor700() As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().isDataAlreadyMigratedFor700

            Catch ex As Exception

                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return False
            End Try
        Else
            ' The local member is isDataAlreadyMigratedIn700, which differs by one word from the
            ' service operation's name.
            Return oDataComponent.isDataAlreadyMigratedIn700
        End If
    End Function
    Public Function IsDesignProperty(ByVal internalName As String) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().IsDesignProperty(internalName)

            Catch ex As Exception

                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return False
            End Try
        Else
            ' VB names are not case-sensitive, so isDesignProperty and IsDesignProperty name the
            ' same local member.
            Return oDataComponent.isDesignProperty(internalName)
        End If
    End Function
    Public Function IsPropertyCurencyType(ByVal InternalName As String) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().IsPropertyCurencyType(InternalName)

            Catch ex As Exception

                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return False
            End Try
        Else
            Return oDataComponent.IsPropertyCurencyType(InternalName)
        End If
    End Function
    ''' <summary>
    ''' Compares a stored data-type number with the YesNo enum value, with no back-end call.
    ''' </summary>
    Public Function IsYesNoProperty(ByVal DataType As Integer) As Boolean
        ' The enum value is widened to Integer so it can be compared with the stored data-type
        ' number.
        Dim formValue As Integer = HyDrawSystem.PropertySpec.EnumDataType.YesNo
        If formValue = DataType Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Compares with the Numerical enum value, with no back-end call. GetCompCustProperty relies on
    ''' it to decide which rows get a unit.
    ''' </summary>
    Public Function IsNumericPropertyByDataType(ByVal DataType As Integer) As Boolean
        ' Same comparison as IsYesNoProperty, against the Numerical member instead.
        Dim formValue As Integer = HyDrawSystem.PropertySpec.EnumDataType.Numerical
        If formValue = DataType Then
            Return True
        Else
            Return False
        End If

    End Function
    Public Function IsNumericProperty(ByVal InternalName As String) As Boolean
        If UseWCFService() Then
            Try
                ' The suffixes _InternalName and _PropID tell the two overloads apart on the
                ' service side.
                Return returnClientHyDraw32BitDataService().IsNumericProperty_InternalName(InternalName)

            Catch ex As Exception

                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return False
            End Try
        Else
            Return oDataComponent.IsNumericProperty(InternalName)
        End If
    End Function
    Public Function IsNumericProperty(ByVal PropID As Integer) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().IsNumericProperty_PropID(PropID)

            Catch ex As Exception

                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return False
            End Try
        Else
            Return oDataComponent.IsNumericProperty(PropID)
        End If
    End Function
    ''' <summary>
    ''' Values are converted to database units on a copy before saving, so oCompData keeps its
    ''' drawing-unit values. With no properties nothing is sent and False is returned.
    ''' </summary>
    Public Function UpdateComponentData(ByVal oCompData As HyDrawSystem.Properties, ByVal IDModelCode As Integer, ByRef strMsg As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As Boolean
        If UseWCFService() Then
            Try
                ' The conversion runs inside the Try, so an error while reading unit definitions
                ' is shown like a service error and returns False.
                Dim oProp As HyDrawSystem.Properties = ChangePropValueToDataBaseUnit(oCompData, UnitType)
                Dim iPropCount As Integer = oProp.PropertyCount
                If iPropCount > 0 Then
                    ' The service takes a PropertySpec array, so the Properties collection is
                    ' flattened by index.
                    Dim oPropSpec(iPropCount - 1) As HyDrawSystem.PropertySpec
                    ' The array above was declared with upper bound iPropCount - 1, which gives
                    ' exactly iPropCount slots; for four properties the indices are 0 to 3.
                    For iCount As Short = 0 To iPropCount - 1
                        oPropSpec(iCount) = oProp(iCount)
                    Next
                    ' strMsg is passed on ByRef, the same as on the local path. SaveCompData shows
                    ' that text when False comes back.
                    Return returnClientHyDraw32BitDataService().UpdateComponentData(oPropSpec, IDModelCode, strMsg, UnitType)
                End If
                Return False
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        Else
            Dim oProp As HyDrawSystem.Properties = ChangePropValueToDataBaseUnit(oCompData, UnitType)
            ' The local back end takes the converted copy as a Properties object rather than an
            ' array.
            Return oDataComponent.UpdateComponentData(oProp, IDModelCode, strMsg, UnitType)
        End If
    End Function

    ''' <summary>
    ''' A Sub, so a failed link shows only as a message box. SaveCompData and SaveCompDataWCF call
    ''' it as their last step.
    ''' </summary>
    Public Sub LinkComponentToSymbol(ByVal symbolname As String, ByVal modelCodeID As Integer, ByVal LibraryID As Integer)
        If UseWCFService() Then
            Try
                returnClientHyDraw32BitDataService().LinkComponentToSymbol(symbolname, modelCodeID, LibraryID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
            End Try
        Else
            oDataComponent.LinkComponentToSymbol(symbolname, modelCodeID, LibraryID)
        End If
    End Sub
    ''' <summary>
    ''' Same conversion and flattening as UpdateComponentData. With no properties False is returned
    ''' and nothing is inserted.
    ''' </summary>
    Public Function InsertCompData(ByVal oCompData As HyDrawSystem.Properties, ByVal compTypeID As Integer, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As Boolean
        If UseWCFService() Then
            Try
                Dim oProp As HyDrawSystem.Properties = ChangePropValueToDataBaseUnit(oCompData, UnitType)
                Dim iPropCount As Integer = oProp.PropertyCount
                If iPropCount > 0 Then
                    Dim oPropSpec(iPropCount - 1) As HyDrawSystem.PropertySpec
                    For iCount As Short = 0 To iPropCount - 1
                        oPropSpec(iCount) = oProp(iCount)
                    Next
                    ' compTypeID and ApplicationID go through unchanged; only property values were
                    ' converted.
                    Return returnClientHyDraw32BitDataService().InsertCompData(oPropSpec, compTypeID, ApplicationID, UnitType)
                End If
                ' Reached only when the converted copy holds no properties.
                Return False
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        Else
            Dim oProp As HyDrawSystem.Properties = ChangePropValueToDataBaseUnit(oCompData, UnitType)
            Return oDataComponent.InsertCompData(oProp, compTypeID, ApplicationID, UnitType)
        End If
    End Function
    Public Function SaveAccessories(ByVal oAccesris As HyDrawSystem.Accessories, ByVal Application As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As Boolean
        If UseWCFService() Then
            Try
                ' In service mode a Nothing collection skips everything and still returns True.
                If Not oAccesris Is Nothing Then
                    oAccesris = ChangePropValueToDataBaseUnit(oAccesris, UnitType)
                    If oAccesris.Count > 0 Then
                        Dim oAccessory As HyDrawSystem.Accessory
                        For Each oAccessory In oAccesris
                            ' Each accessory goes through SaveAccessory, which makes its own copy,
                            ' prompts and saves on its own. SaveAccessory returns nothing, so the
                            ' True below means the loop finished, not that every accessory was
                            ' stored.
                            SaveAccessory(oAccessory, Application, UnitType)
                        Next
                    End If

                End If
                Return True
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return False
            End Try

        Else
            ' Locally the whole collection goes to the manager in one call, and no per-accessory
            ' prompt from this class is shown.
            oAccesris = ChangePropValueToDataBaseUnit(oAccesris, UnitType)
            Return oDataComponent.SaveAccessories(oAccesris, Application, UnitType)
        End If
    End Function
    ''' <summary>
    ''' Saves one accessory. Its model data is copied and converted to database units first. The
    ''' copy is then saved through SaveAccessoryWCF in service mode, or through oDataComponent
    ''' locally. In local mode an unknown component type opens a dialog for choosing a replacement;
    ''' any No or Cancel leaves the library untouched.
    ''' </summary>
    Public Sub SaveAccessory(ByVal oAccesry As HyDrawSystem.Accessory, ByVal Application As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType)
        ' Unit definitions come from the active document, so a document must be open.
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim oHyDrawUnits As New HyDrawCAD2021_Utility.HyDrawUnits(doc, False)
        Dim oUnitCategory As HyDrawCAD2021_Utility.HyDrawUnits.Units = oHyDrawUnits.Categories
        ' Uses a private HyDrawGenData, separate from the shared oHyDrawData field, and disposes
        ' it once conversion is done.
        Dim oHyDrawData As HyDrawGenData = New HyDrawGenData
        Dim oNewModelData As New HyDrawSystem.ModelData
        ' Copies are made so that converting values below leaves the caller's accessory in drawing
        ' units.
        For Each oProp As HyDrawSystem.PropertySpec In oAccesry.ModelData
            ' The copy takes the same nine fields as ChangePropValueToDataBaseUnit. Any other
            ' PropertySpec field starts at its default value.
            Dim oPropSpec As HyDrawSystem.PropertySpec = New HyDrawSystem.PropertySpec()
            oPropSpec.InternalName = oProp.InternalName
            oPropSpec.Name = oProp.Name
            oPropSpec.SortKey = oProp.SortKey
            oPropSpec.Value = oProp.Value
            oPropSpec.Visible = oProp.Visible
            oPropSpec.Datatype = oProp.Datatype
            oPropSpec.Displayable = oProp.Displayable
            oPropSpec.DesignProperty = oProp.DesignProperty
            oPropSpec.UnitCategory = oProp.UnitCategory
            oNewModelData.AddProperty(oPropSpec)
        Next
        Dim UnitName As String
        Dim UnitCategoryID As Integer
        ' Same rules as ChangePropValueToDataBaseUnit: only Numerical values with an existing
        ' UnitCategory above 0 are converted, from the primary unit of the chosen system.
        For Each o As HyDrawSystem.PropertySpec In oNewModelData
            If o.Datatype = HyDrawSystem.PropertySpec.EnumDataType.Numerical Then
                If o.UnitCategory > 0 Then
                    ' The existence check goes through the private HyDrawGenData, while the unit
                    ' names come from the document's categories. A category must be known to both
                    ' for its value to be converted.
                    If oHyDrawData.IsUnitCategoryExist(o.UnitCategory) Then
                        If UnitType = HyDrawSystem.Utilities.EnumUnitType.Imperial Then
                            UnitName = oUnitCategory.UnitCategory(o.UnitCategory).PrimaryUnitImperial
                        Else
                            UnitName = oUnitCategory.UnitCategory(o.UnitCategory).PrimaryUnitMetric
                        End If
                        UnitCategoryID = oUnitCategory.UnitCategory(o.UnitCategory).ID
                        o.Value = oHyDrawData.GetConvertedValueToDBUnit(o.Value, UnitName, UnitCategoryID)
                    Else
                        o.Value = o.Value
                    End If
                Else
                    o.Value = o.Value
                End If
            Else
                o.Value = o.Value
            End If
        Next
        ' Released before any dialog or save. The application lookup further down uses a separate
        ' HyDrawGenData from GetHyDrawGentData.
        oHyDrawData.Dispose()
        oHyDrawData = Nothing

        ' The new accessory carries the converted model data. Only ModelData, LinkedData, ItemID,
        ' ComponentType, Application, NameID and Quantity are taken over.
        Dim oNewAccesoryToTool As HyDrawSystem.Accessory = New HyDrawSystem.Accessory
        Try
            oNewAccesoryToTool.ModelData = oNewModelData
            oNewAccesoryToTool.LinkedData = oAccesry.LinkedData
            oNewAccesoryToTool.ItemID = oAccesry.ItemID
            oNewAccesoryToTool.ComponentType = oAccesry.ComponentType
            oNewAccesoryToTool.Application = oAccesry.Application
            oNewAccesoryToTool.NameID = oAccesry.NameID
            oNewAccesoryToTool.Quantity = oAccesry.Quantity
        Catch
            ' If any assignment throws, the original accessory is saved instead, and its values
            ' were never converted.
            oNewAccesoryToTool = oAccesry
        End Try
        If UseWCFService() Then
            ' Service mode hands over the converted copy. SaveAccessoryWCF runs its own checks for
            ' required fields, the type and overwriting.
            SaveAccessoryWCF(oNewAccesoryToTool, Application, UnitType)
        Else
            Dim NewCompType As String = String.Empty
            ' This HyDrawGenData is used only to turn the application name into its ID.
            Dim oHyDrawApp As HyDrawGenData = GetHyDrawGentData()
            Dim oAppID As Integer = oHyDrawApp.GetApplicationID(Application)
            Dim compTypeId As Integer = GetCompTypeIDFromCompType(oNewAccesoryToTool.ComponentType, oAppID)
            If compTypeId = 0 Then 'component type not found in database
                If MsgBox(oResManager.GetString("ComponentType") & " '" & oNewAccesoryToTool.ComponentType & "' " & oResManager.GetString("IsNotAvailableInLibraryDoYouWantToAssignAnEquivalentComponentType") & "?", MsgBoxStyle.YesNo, msgCaption) = MsgBoxResult.Yes Then
                    SelectComponentType.SetResourceManager(oResManager)
                    ' Accessories open the dialog with True; the component save routines pass
                    ' False.
                    Dim oSel As SelectComponentType = New SelectComponentType(oAppID, True)
                    ' Any result other than OK ends the save with no message.
                    If oSel.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        ' SelectedItem holds a type name, which is looked up again to get the
                        ' replacement's ID.
                        compTypeId = GetCompTypeIDFromCompType(oSel.SelectedItem, oAppID)
                        ' The chosen type's custom properties are the reference list for the check
                        ' below. A type without custom properties ends the save.
                        Dim oCustPropDt As DataTable = GetCompCustProperty(compTypeId, UnitType)
                        Dim oProp As HyDrawSystem.Properties = New HyDrawSystem.Properties
                        If oCustPropDt.Rows.Count > 0 Then
                            For iCount As Integer = 0 To oCustPropDt.Rows.Count - 1
                                Dim oPropSpec As HyDrawSystem.PropertySpec = New HyDrawSystem.PropertySpec()
                                oPropSpec.Displayable = False
                                oPropSpec.InitalValue = String.Empty
                                oPropSpec.ShowList = False
                                ' Columns 1 and 2 are read by position, as internal name and name,
                                ' so the column order of the GetCompCustProperty table matters.
                                ' The other fields are read by column name.
                                oPropSpec.InternalName = oCustPropDt.Rows(iCount)(1)
                                oPropSpec.Name = oCustPropDt.Rows(iCount)(2)
                                oPropSpec.Value = String.Empty
                                ' SortKey, PropertyDataType and UnitCategory are assigned through
                                ' implicit conversion. A DBNull in any of them throws, and this
                                ' method has no Try here, so the exception goes to the caller.
                                oPropSpec.SortKey = oCustPropDt.Rows(iCount)("SortKey")
                                oPropSpec.Datatype = oCustPropDt.Rows(iCount)("PropertyDataType")
                                oPropSpec.UnitCategory = oCustPropDt.Rows(iCount)("UnitCategory")
                                ' Yes/No properties are flagged to show a list.
                                If oPropSpec.Datatype = HyDrawSystem.PropertySpec.EnumDataType.YesNo Then
                                    oPropSpec.ShowList = True
                                End If


                                oProp.AddProperty(oPropSpec)
                            Next
                            ' Collects the names of model properties that the chosen type does not
                            ' have, joined with "; ". For example, missing Flow and Pressure gives
                            ' "Flow; Pressure" with ioPropCounter = 2, which selects the plural
                            ' message.
                            Dim ModelPropNames As String = String.Empty
                            Dim isFound As Boolean = False
                            Dim ioPropCounter As Integer
                            ' Matching is by InternalName. Every model property is checked against
                            ' every custom property.
                            For Each oPropSpec As HyDrawSystem.PropertySpec In oNewAccesoryToTool.ModelData
                                ' Reset for each model property. The inner loop does not stop at
                                ' the first match; it scans the whole reference list every time.
                                isFound = False
                                For Each oCustPropSpec As HyDrawSystem.PropertySpec In oProp
                                    If oPropSpec.InternalName = oCustPropSpec.InternalName Then
                                        isFound = True
                                    End If
                                Next
                                If Not isFound Then
                                    If ModelPropNames = String.Empty Then
                                        ioPropCounter += 1
                                        ModelPropNames = oPropSpec.Name
                                    Else
                                        ioPropCounter += 1
                                        ModelPropNames = ModelPropNames & "; " & oPropSpec.Name
                                    End If

                                End If

                            Next
                            If ModelPropNames <> String.Empty Then
                                ' One missing name uses the singular message and more use the
                                ' plural one. Yes continues the save; No ends it.
                                If ioPropCounter = 1 Then
                                    If MsgBox(oResManager.GetString("ModelProperty") & " '" & ModelPropNames & "' " & oResManager.GetString("IsNotAvailableForComponentType") & " " & oSel.SelectedItem & "." & System.Environment.NewLine & oResManager.GetString("DoYouWantToContinue"), MsgBoxStyle.YesNo, msgCaption) = MsgBoxResult.Yes Then
                                    Else
                                        Exit Sub
                                    End If

                                Else
                                    If MsgBox(oResManager.GetString("ModelProperties") & " '" & ModelPropNames & "' " & oResManager.GetString("IsNotAvailableForComponentType") & " " & oSel.SelectedItem & "." & System.Environment.NewLine & oResManager.GetString("DoYouWantToContinue"), MsgBoxStyle.YesNo, msgCaption) = MsgBoxResult.Yes Then
                                    Else
                                        Exit Sub
                                    End If

                                End If
                            End If

                        Else
                            ' The selected type has no custom properties, so nothing is saved.
                            Exit Sub
                        End If
                        ' Read before oSel is released, because it is the only place the chosen
                        ' type name is kept.
                        NewCompType = oSel.SelectedItem
                        oSel = Nothing
                    Else
                        Exit Sub
                    End If
                End If
            End If

            ' NewCompType is set only when the user picked a replacement type. Otherwise the
            ' accessory keeps its own type.
            If NewCompType <> String.Empty Then
                oNewAccesoryToTool.ComponentType = NewCompType
            End If
            ' The manager saves the converted copy and gets Application and UnitType as passed in.
            oDataComponent.SaveAccessory(oNewAccesoryToTool, Application, UnitType)

        End If
    End Sub
    ''' <summary>
    ''' Service-mode save of an accessory that is already in database units. It checks the required
    ''' fields and maps an unknown component type through the same dialog as SaveAccessory. It asks
    ''' before overwriting an existing model code, then sends the model data as an array. Any error
    ''' is shown, and nothing further is saved.
    ''' </summary>
    Private Sub SaveAccessoryWCF(ByVal oNewAccessory As HyDrawSystem.Accessory, ByVal Application As String, ByVal UnitType As HyDrawCAD2021_Utility.Settings.EnumUnitType)
        Try
            ' Manufacturer, Description, ModelCode and BaseModel must all be non-empty. Or does
            ' not short-circuit, so all four entries are read every time and must exist in
            ' ModelData.
            If oNewAccessory.ModelData.Item("Manufacturer").Value = String.Empty Or oNewAccessory.ModelData.Item("Description").Value = String.Empty Or oNewAccessory.ModelData.Item("ModelCode").Value = String.Empty Or oNewAccessory.ModelData.Item("BaseModel").Value = String.Empty Then
                ' This box uses the localized SaveToLibrary title rather than msgCaption, the same
                ' as the overwrite prompt below.
                MsgBox(oResManager.GetString("ModelCodeModelFamilyManufacturerAndDescriptioNotBeBlank."), MsgBoxStyle.OkOnly, oResManager.GetString("SaveToLibrary"))
                Return
            End If
            Dim NewCompType As String = String.Empty
            ' Looked up before the type prompt. A non-zero ID means the model code is already in
            ' the library.
            Dim ModelCodeID As Integer = getModelCodeIDbyModelCode(oNewAccessory.ModelData.Item("ModelCode").Value)
            ' Turns the application name into the ID that the type lookups need.
            Dim applicationID As Integer = GetHyDrawGentData.GetApplicationID(Application)
            ' Goes through the public wrapper, which in this mode asks the service and turns a
            ' service error into 0. That 0 then triggers the replacement prompt, the same as an
            ' unknown type does.
            Dim compTypeId As Integer = GetCompTypeIDFromCompType(oNewAccessory.ComponentType, applicationID)
            If compTypeId = 0 Then 'component type not found in database
                If MsgBox(oResManager.GetString("ComponentType") & " '" & oNewAccessory.ComponentType & "' " & oResManager.GetString("IsNotAvailableInLibraryDoYouWantToAssignAnEquivalentComponentType") & "?", MsgBoxStyle.YesNo, msgCaption) = MsgBoxResult.Yes Then
                    SelectComponentType.SetResourceManager(oResManager)
                    Dim oSel As SelectComponentType = New SelectComponentType(applicationID, True)
                    If oSel.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        compTypeId = GetCompTypeIDFromCompType(oSel.SelectedItem, applicationID)
                        ' GetCompCustProperty reads the active drawing's unit definitions, so this
                        ' check also needs an open document.
                        Dim oCustPropDt As DataTable = GetCompCustProperty(compTypeId, UnitType)
                        Dim oProp As HyDrawSystem.Properties = New HyDrawSystem.Properties
                        If oCustPropDt.Rows.Count > 0 Then
                            For iCount As Integer = 0 To oCustPropDt.Rows.Count - 1
                                Dim oPropSpec As HyDrawSystem.PropertySpec = New HyDrawSystem.PropertySpec()
                                oPropSpec.Displayable = False
                                oPropSpec.InitalValue = String.Empty
                                oPropSpec.ShowList = False
                                ' Same column positions as in SaveAccessory: columns 1 and 2 are
                                ' read by index and the rest by name.
                                oPropSpec.InternalName = oCustPropDt.Rows(iCount)(1)
                                oPropSpec.Name = oCustPropDt.Rows(iCount)(2)
                                oPropSpec.Value = String.Empty
                                oPropSpec.SortKey = oCustPropDt.Rows(iCount)("SortKey")
                                oPropSpec.Datatype = oCustPropDt.Rows(iCount)("PropertyDataType")
                                oPropSpec.UnitCategory = oCustPropDt.Rows(iCount)("UnitCategory")
                                If oPropSpec.Datatype = HyDrawSystem.PropertySpec.EnumDataType.YesNo Then
                                    oPropSpec.ShowList = True
                                End If

                                oProp.AddProperty(oPropSpec)
                            Next
                            Dim ModelPropNames As String = String.Empty
                            Dim isFound As Boolean = False
                            Dim ioPropCounter As Integer
                            For Each oPropSpec As HyDrawSystem.PropertySpec In oNewAccessory.ModelData
                                isFound = False
                                For Each oCustPropSpec As HyDrawSystem.PropertySpec In oProp
                                    If oPropSpec.InternalName = oCustPropSpec.InternalName Then
                                        isFound = True
                                    End If
                                Next
                                If Not isFound Then
                                    If ModelPropNames = String.Empty Then
                                        ioPropCounter += 1
                                        ModelPropNames = oPropSpec.Name
                                    Else
                                        ioPropCounter += 1
                                        ModelPropNames = ModelPropNames & "; " & oPropSpec.Name
                                    End If
                                End If
                            Next
                            If ModelPropNames <> String.Empty Then
                                If ioPropCounter = 1 Then
                                    If MsgBox(oResManager.GetString("ModelProperty") & " '" & ModelPropNames & "' " & oResManager.GetString("IsNotAvailableForComponentType") & " " & oSel.SelectedItem & "." & System.Environment.NewLine & oResManager.GetString("DoYouWantToContinue"), MsgBoxStyle.YesNo, msgCaption) = MsgBoxResult.Yes Then
                                    Else
                                        Exit Sub
                                    End If

                                Else
                                    If MsgBox(oResManager.GetString("ModelProperties") & " '" & ModelPropNames & "' " & oResManager.GetString("IsNotAvailableForComponentType") & " " & oSel.SelectedItem & "." & System.Environment.NewLine & oResManager.GetString("DoYouWantToContinue"), MsgBoxStyle.YesNo, msgCaption) = MsgBoxResult.Yes Then
                                    Else
                                        Exit Sub
                                    End If
                                End If
                            End If

                        Else
                            Exit Sub
                        End If
                        NewCompType = oSel.SelectedItem
                        oSel = Nothing

                    Else
                        Exit Sub
                    End If
                End If
            End If

            ' Overwriting needs confirmation; No ends the save.
            If ModelCodeID <> 0 Then
                ' Only No stops here; Yes continues to the save.
                If MsgBox(oNewAccessory.ModelData.Item("ModelCode").Value & " " & oResManager.GetString("AlreadyExistsYouWantToOverwrite"), MsgBoxStyle.YesNo, oResManager.GetString("SaveToLibrary")) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
            ' An accessory with no model data sends nothing.
            Dim mCount As Integer = oNewAccessory.ModelData.PropertyCount
            If mCount > 0 Then
                ' The upper bound is mCount - 1, so for mCount = 3 the array holds indices 0, 1
                ' and 2.
                Dim oModPropSpec(mCount - 1) As HyDrawSystem.PropertySpec
                For iCount As Short = 0 To mCount - 1
                    oModPropSpec(iCount) = oNewAccessory.ModelData.Item(iCount)
                Next

                ' The replacement type is applied only now, just before the service call.
                If NewCompType <> String.Empty Then
                    oNewAccessory.ComponentType = NewCompType
                End If
                ' UnitType here has the HyDrawCAD2021_Utility.Settings enum type from this
                ' method's signature and is passed to the service as it is.
                returnClientHyDraw32BitDataService().SaveAccessory(oModPropSpec, oNewAccessory.ComponentType, Application, UnitType)
            End If

        Catch ex As Exception
            MsgBox(oResManager.GetString("Error") & ex.Message)
        End Try


    End Sub
    Public Function GetModelsLinkedByModelFamily(ByVal ComponentTypeIds() As Integer, ByVal manufacturer() As String, ByVal BaseModel As String, ByVal SearchCriteria() As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal SearchCondition() As String) As DataTable
        Dim oDt As New DataTable
        If UseWCFService() Then
            Try
                Dim Key1Internalname As String = SearchCriteria(0)
                Dim Key1value As String = SearchCriteria(1)
                Dim Key2Internalname As String = SearchCriteria(2)
                Dim Key2value As String = SearchCriteria(3)
                Dim Key3Internalname As String = SearchCriteria(4)
                Dim Key3value As String = SearchCriteria(5)
                Dim Key4Internalname As String = SearchCriteria(6)
                Dim Key4value As String = SearchCriteria(7)
                Dim Key5Internalname As String = SearchCriteria(8)
                Dim Key5value As String = SearchCriteria(9)
                Dim Key6Internalname As String = SearchCriteria(10)
                Dim Key6value As String = SearchCriteria(11)
                Dim key7Internalname As String = SearchCriteria(12)
                Dim key7value As String = SearchCriteria(13)
                Dim key8Internalname As String = SearchCriteria(14)

                Dim Key1Condition As String = SearchCondition(0)
                Dim Key2Condition As String = SearchCondition(1)
                Dim Key3Condition As String = SearchCondition(2)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            ' The local call takes the manufacturer array and both search arrays whole.
            oDt = oDataComponent.GetModelsLinkedByModelFamily(ComponentTypeIds, manufacturer, BaseModel, SearchCriteria, ApplicationID, UnitType, SearchCondition)
        End If
        If Not oDt Is Nothing Then
            ChangeTableValuesToCurrentUnit(oDt, UnitType)
        End If
        Return oDt
    End Function
    ''' <summary>
    ''' Same search-array layout as GetAcessoryList. The result is converted to UnitType unless it
    ''' is Nothing.
    ''' </summary>
    Public Function GetModelsLinkedByModelFamily(ByVal ComponentTypeIds() As Integer, ByVal manufacturer As String, ByVal BaseModel As String, ByVal SearchCriteria() As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal SearchCondition() As String) As DataTable
        Dim oDt As New DataTable
        If UseWCFService() Then
            Try
                Dim Key1Internalname As String = SearchCriteria(0)
                Dim Key1value As String = SearchCriteria(1)
                Dim Key2Internalname As String = SearchCriteria(2)
                Dim Key2value As String = SearchCriteria(3)
                Dim Key3Internalname As String = SearchCriteria(4)
                Dim Key3value As String = SearchCriteria(5)
                Dim Key4Internalname As String = SearchCriteria(6)
                Dim Key4value As String = SearchCriteria(7)
                Dim Key5Internalname As String = SearchCriteria(8)
                Dim Key5value As String = SearchCriteria(9)
                Dim Key6Internalname As String = SearchCriteria(10)
                Dim Key6value As String = SearchCriteria(11)
                Dim key7Internalname As String = SearchCriteria(12)
                Dim key7value As String = SearchCriteria(13)
                Dim key8Internalname As String = SearchCriteria(14)

                Dim Key1Condition As String = SearchCondition(0)
                Dim Key2Condition As String = SearchCondition(1)
                Dim Key3Condition As String = SearchCondition(2)
                ' Only ComponentTypeIds(0) is sent to the service, so the array needs at least one
                ' element; the local call below takes the whole array.
                oDt = returnClientHyDraw32BitDataService().GetModelsLinkedByModelFamily(ComponentTypeIds(0), manufacturer, BaseModel, Key1Internalname, Key1value, Key2Internalname, Key2value, Key3Internalname, Key3value, Key4Internalname, Key4value, Key5Internalname, ApplicationID, UnitType, Key1Condition, Key2Condition, Key3Condition)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            oDt = oDataComponent.GetModelsLinkedByModelFamily(ComponentTypeIds, manufacturer, BaseModel, SearchCriteria, ApplicationID, UnitType, SearchCondition)
        End If
        If Not oDt Is Nothing Then
            ChangeTableValuesToCurrentUnit(oDt, UnitType)
        End If
        Return oDt
    End Function
    ''' <summary>
    ''' Same search-array layout as GetAcessoryList. IsMultipleModelFamily is passed ByRef to the
    ''' local back end.
    ''' </summary>
    Public Function GetSearchDataBaseModel(ByVal ComponentTypeIds() As Integer, ByVal manufacturer As String, ByVal modelCode As String, ByVal SearchCriteria() As String, ByVal SearchBy As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal SearchCondition() As String, ByRef IsMultipleModelFamily As Boolean) As DataTable
        Dim oDt As New DataTable
        If UseWCFService() Then
            Try
                Dim Key1Internalname As String = SearchCriteria(0)
                Dim Key1value As String = SearchCriteria(1)
                Dim Key2Internalname As String = SearchCriteria(2)
                Dim Key2value As String = SearchCriteria(3)
                Dim Key3Internalname As String = SearchCriteria(4)
                Dim Key3value As String = SearchCriteria(5)
                Dim Key4Internalname As String = SearchCriteria(6)
                Dim Key4value As String = SearchCriteria(7)
                Dim Key5Internalname As String = SearchCriteria(8)
                Dim Key5value As String = SearchCriteria(9)
                Dim Key6Internalname As String = SearchCriteria(10)
                Dim Key6value As String = SearchCriteria(11)
                Dim key7Internalname As String = SearchCriteria(12)
                Dim key7value As String = SearchCriteria(13)
                Dim key8Internalname As String = SearchCriteria(14)

                Dim Key1Condition As String = SearchCondition(0)
                Dim Key2Condition As String = SearchCondition(1)
                Dim Key3Condition As String = SearchCondition(2)
                ' As in the model-family search, only ComponentTypeIds(0) reaches the service.
                ' IsMultipleModelFamily is not assigned in this branch and keeps the caller's
                ' value.
                oDt = returnClientHyDraw32BitDataService().GetSearchDataBaseModel(ComponentTypeIds(0), manufacturer, modelCode, Key1Internalname, Key1value, Key2Internalname, Key2value, Key3Internalname, Key3value, Key4Internalname, Key4value, Key5Internalname, SearchBy, ApplicationID, UnitType, Key1Condition, Key2Condition, Key3Condition)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            ' Here the manager can set IsMultipleModelFamily through ByRef, and the caller sees
            ' the new value.
            oDt = oDataComponent.GetSearchDataBaseModel(ComponentTypeIds, manufacturer, modelCode, SearchCriteria, SearchBy, ApplicationID, UnitType, SearchCondition, IsMultipleModelFamily)
        End If
        If Not oDt Is Nothing Then
            ChangeTableValuesToCurrentUnit(oDt, UnitType)
        End If

        Return oDt
    End Function
    Public Function GetSearchDataBaseModel(ByVal ComponentTypeIds() As Integer, ByVal manufacturer() As String, ByVal modelCode As String, ByVal SearchCriteria() As String, ByRef SearchBy As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal SearchCondition() As String, ByRef IsMultipleModelFamily As Boolean) As DataTable
        Dim oDt As New DataTable
        If UseWCFService() Then
            Try
                Dim Key1Internalname As String = SearchCriteria(0)
                Dim Key1value As String = SearchCriteria(1)
                Dim Key2Internalname As String = SearchCriteria(2)
                Dim Key2value As String = SearchCriteria(3)
                Dim Key3Internalname As String = SearchCriteria(4)
                Dim Key3value As String = SearchCriteria(5)
                Dim Key4Internalname As String = SearchCriteria(6)
                Dim Key4value As String = SearchCriteria(7)
                Dim Key5Internalname As String = SearchCriteria(8)
                Dim Key5value As String = SearchCriteria(9)
                Dim Key6Internalname As String = SearchCriteria(10)
                Dim Key6value As String = SearchCriteria(11)
                Dim key7Internalname As String = SearchCriteria(12)
                Dim key7value As String = SearchCriteria(13)
                Dim key8Internalname As String = SearchCriteria(14)

                Dim Key1Condition As String = SearchCondition(0)
                Dim Key2Condition As String = SearchCondition(1)
                Dim Key3Condition As String = SearchCondition(2)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            ' The local argument order differs from the single-manufacturer overload: SearchBy and
            ' ApplicationID come before SearchCriteria here, and SearchBy is ByRef in this
            ' overload.
            oDt = oDataComponent.GetSearchDataBaseModel(ComponentTypeIds, manufacturer, modelCode, SearchBy, ApplicationID, UnitType, SearchCriteria, SearchCondition, IsMultipleModelFamily)
        End If
        If Not oDt Is Nothing Then
            ChangeTableValuesToCurrentUnit(oDt, UnitType)
        End If

        Return oDt
    End Function
    ''' <summary>
    ''' Returns a new Properties that holds copies of the given PropertySpec objects, with numeric
    ''' values converted to database units. The caller's objects keep their drawing-unit values.
    ''' oProp is typed Object and enumerated late-bound, so each element must be a PropertySpec.
    ''' </summary>
    Private Function ChangePropValueToDataBaseUnit(ByVal oProp As Object, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As Object
        ' Unit definitions come from the active document, so a document must be open.
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim oHyDrawUnits As New HyDrawCAD2021_Utility.HyDrawUnits(doc, False)
        Dim oUnitCategory As HyDrawCAD2021_Utility.HyDrawUnits.Units = oHyDrawUnits.Categories
        ' Also sets the shared oHyDrawData field, which GetUnitNCategoryDetails later reuses.
        oHyDrawData = GetHyDrawGentData()
        ' The result collection. The objects passed in are only read.
        Dim oProperties As New HyDrawSystem.Properties
        ' Only these nine fields are copied. Any other PropertySpec field starts at its default
        ' value in the copy.
        For Each oPropSpec As HyDrawSystem.PropertySpec In oProp
            Dim oNewPropSpec As New HyDrawSystem.PropertySpec
            oNewPropSpec.InternalName = oPropSpec.InternalName
            oNewPropSpec.Name = oPropSpec.Name
            oNewPropSpec.SortKey = oPropSpec.SortKey
            oNewPropSpec.Value = oPropSpec.Value
            oNewPropSpec.Visible = oPropSpec.Visible
            oNewPropSpec.Datatype = oPropSpec.Datatype
            oNewPropSpec.Displayable = oPropSpec.Displayable
            oNewPropSpec.DesignProperty = oPropSpec.DesignProperty
            oNewPropSpec.UnitCategory = oPropSpec.UnitCategory

            oProperties.AddProperty(oNewPropSpec)
        Next
        Dim UnitName As String
        Dim UnitCategoryID As Integer
        ' A value is converted only when its type is Numerical, its UnitCategory is above 0 and
        ' that category exists. Every other value passes through unchanged.
        For Each o As HyDrawSystem.PropertySpec In oProperties
            If o.Datatype = HyDrawSystem.PropertySpec.EnumDataType.Numerical Then
                If o.UnitCategory > 0 Then
                    If oHyDrawData.IsUnitCategoryExist(o.UnitCategory) Then
                        ' The value is taken to be in the primary unit of the chosen system.
                        ' ImperialUnit uses PrimaryUnitImperial; any other UnitType uses
                        ' PrimaryUnitMetric.
                        If UnitType = HyDrawSystem.Utilities.EnumUnitType.Imperial Then
                            UnitName = oUnitCategory.UnitCategory(o.UnitCategory).PrimaryUnitImperial
                        Else
                            UnitName = oUnitCategory.UnitCategory(o.UnitCategory).PrimaryUnitMetric
                        End If
                        UnitCategoryID = oUnitCategory.UnitCategory(o.UnitCategory).ID
                        ' GetConvertedValueToDBUnit receives the value, its source unit name and
                        ' the category ID, and returns the value in database units.
                        o.Value = oHyDrawData.GetConvertedValueToDBUnit(o.Value, UnitName, UnitCategoryID)
                    Else
                        o.Value = o.Value
                    End If
                Else
                    o.Value = o.Value
                End If
            Else
                o.Value = o.Value
            End If


        Next
        ' Returned as Object. Callers that store it in a Properties variable rely on its runtime
        ' type, which is Properties here.
        Return oProperties
    End Function
    Public Function GetDocPath(ByVal documentID As Integer) As String()
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetDocPath(documentID)

            Catch ex As Exception

                MsgBox(oResManager.GetString("Error") + ex.Message)
                ' Nothing on a service error, not an empty array, so callers must test for Nothing
                ' before reading elements.
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetDocPath(documentID)

        End If
    End Function
    Public Function GetComponentCode(ByVal ComponentTypeID As Integer) As String
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetComponentCode(ComponentTypeID)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                ' String.Empty on a service error. GetComponentCodeFromComponentType passes this
                ' value on in service mode.
                Return String.Empty
            End Try
        Else
            Return oDataComponent.GetComponentCode(ComponentTypeID)

        End If
    End Function
    Public Function GetDisplayableModelProperties(ByVal ComponentTypeID As Integer) As DataTable
        If UseWCFService() Then
            Try
                ' Forwarded unchanged to either back end, with no unit conversion.
                Return returnClientHyDraw32BitDataService().GetDisplayableModelProperties(ComponentTypeID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetDisplayableModelProperties(ComponentTypeID)
        End If
    End Function
    Public Function GetDisplayableDesignProperties(ByVal ComponentTypeID As Integer) As DataTable
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetDisplayableDesignProperties(ComponentTypeID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetDisplayableDesignProperties(ComponentTypeID)
        End If
    End Function
    Public Function GetCompTypeFromCompTypeID(ByVal compID As Integer) As String
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetCompTypeFromCompTypeID(compID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                ' String.Empty on a service error. GetPropertiesInsertSymbolByID and
                ' GetComponentDesignPropertiesInsertSymbolByID then pass that empty text on as the
                ' component type.
                Return String.Empty
            End Try
        Else
            Return oDataComponent.GetCompTypeFromCompTypeID(compID)
        End If
    End Function
    ''' <summary>
    ''' modelCodeID is a String here and is forwarded as given. 0 is returned on a service error.
    ''' </summary>
    Public Function GetCompTypeIdByModelCodeID(ByVal modelCodeID As String) As Integer
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetCompTypeIdByModelCodeID(modelCodeID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return 0
            End Try
        Else
            Return oDataComponent.GetCompTypeIdByModelCodeID(modelCodeID)
        End If
    End Function
    Public Function GetComponentModelProperties(ByVal comTypeId() As Integer) As DataTable
        ' There is no mode check here; the local manager is called directly.
        Return oDataComponent.GetComponentModelProperties(comTypeId)

    End Function
    ''' <summary>
    ''' Adds the unit in braces when the property has a unit category. For example, "Pressure" with
    ''' a category whose metric primary unit displays as "bar" gives "Pressure {bar}". Category 0
    ''' returns the name alone.
    ''' </summary>
    Public Function GetPropertyDisplayname(ByVal internalName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String
        Dim DisplayName As String
        If UseWCFService() Then
            Try
                ' The braces are added below in both modes, after the plain display name has come
                ' from the back end.
                DisplayName = returnClientHyDraw32BitDataService().GetPropertyDisplayname_InternalNameUnitType_CompData(internalName, UnitType)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                ' This overload returns Nothing on a service error, whereas the one-argument
                ' overload returns String.Empty.
                Return Nothing
            End Try
        Else
            DisplayName = oDataComponent.GetPropertyDisplayname(internalName, UnitType)
        End If
        ' The category comes from GetPropertyUnitCategoryID(String), which uses whichever back end
        ' is active.
        Dim UnitCatID As Integer = GetPropertyUnitCategoryID(internalName)
        If UnitCatID = 0 Then
            Return DisplayName
        Else
            Dim UnitCat As String = GetPropertyUnitsByCategoryID(UnitCatID, UnitType)
            ' GetPropertyUnitsByCategoryID can give Nothing, which concatenates as empty text. In
            ' that case "Pressure" becomes "Pressure {}".
            Return DisplayName & " {" & UnitCat & "}"
        End If

    End Function
    ''' <summary>
    ''' Plain display name with no unit suffix, forwarded to either back end.
    ''' </summary>
    Public Function GetPropertyDisplayname(ByVal internalName As String) As String
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetPropertyDisplayname_InternalName_CompData(internalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return String.Empty
            End Try
        Else
            Return oDataComponent.GetPropertyDisplayname(internalName)

        End If
    End Function
    Public Function GetPropertyDisplayname(ByVal propertyID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String
        Dim DisplayName As String
        If UseWCFService() Then
            Try
                DisplayName = returnClientHyDraw32BitDataService().GetPropertyDisplayname_propertyID_CompData(propertyID, UnitType)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return String.Empty
            End Try
        Else
            DisplayName = oDataComponent.GetPropertyDisplayname(propertyID, UnitType)
        End If
        ' GetPropertyUnitCategoryID(Integer) always reads oDataComponent.
        Dim UnitCatID As Integer = GetPropertyUnitCategoryID(propertyID)
        If UnitCatID = 0 Then
            Return DisplayName
        Else
            Dim UnitCat As String = GetPropertyUnitsByCategoryID(UnitCatID, UnitType)
            ' Same formatting as the String overload. For a name "Flow" whose category's unit
            ' displays as "l/min" the result is "Flow {l/min}".
            Return DisplayName & " {" & UnitCat & "}"
        End If
    End Function
    Public Function GetPropertyInternalName(ByVal PropertyID As Integer) As String
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetPropertyInternalName(PropertyID)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return String.Empty
            End Try
        Else
            ' String.Empty on a service error.
            Return oDataComponent.GetPropertyInternalName(PropertyID)
        End If
    End Function
    Public Function GetDesignPropSearchOperator(ByVal DesignPropInternalName As String) As String
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetDesignPropSearchOperator(DesignPropInternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return String.Empty
            End Try
        Else
            Return oDataComponent.GetDesignPropSearchOperator(DesignPropInternalName)

        End If
    End Function
    Public Function GetDesignPropSearchDeviation(ByVal DesignPropInternalName As String) As Double
        If UseWCFService() Then
            Try
                ' 0.0 on a service error, which a caller cannot tell apart from a stored deviation
                ' of zero.
                Return returnClientHyDraw32BitDataService().GetDesignPropSearchDeviation(DesignPropInternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return 0.0
            End Try
        Else
            Return oDataComponent.GetDesignPropSearchDeviation(DesignPropInternalName)
        End If
    End Function
    Public Function GetDesignPropLinkedModelPropertyID(ByVal DesignPropInternalName As String) As Integer
        If UseWCFService() Then
            Try
                ' 0 on a service error.
                Return returnClientHyDraw32BitDataService().GetDesignPropLinkedModelPropertyID(DesignPropInternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return 0
            End Try
        Else
            Return oDataComponent.GetDesignPropLinkedModelPropertyID(DesignPropInternalName)
        End If
    End Function
    Public Function GetPropertyID(ByVal displayName As String) As Integer
        If UseWCFService() Then
            Try
                ' The lookup key is the display name, passed to either back end as given.
                Return returnClientHyDraw32BitDataService().GetPropertyID(displayName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return 0
            End Try
        Else
            Return oDataComponent.GetPropertyID(displayName)
        End If
    End Function
    ''' <summary>
    ''' Returns 0 both when the type is not in the library and on a service error. The save routines
    ''' treat 0 as an unknown type and offer a replacement.
    ''' </summary>
    Public Function GetCompTypeIDFromCompType(ByVal compType As String, ByVal ApplicationID As Integer) As Integer
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetCompTypeIDFromCompType(compType, ApplicationID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return 0
            End Try
        Else
            Return oDataComponent.GetCompTypeIDFromCompType(compType, ApplicationID)

        End If
    End Function
    ''' <summary>
    ''' Returns 0 both when the model code is not in the library and on a service error. The save
    ''' routines treat 0 as a new model.
    ''' </summary>
    Public Function getModelCodeIDbyModelCode(ByVal modelCode As String) As Integer
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().getModelCodeIDbyModelCode(modelCode)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return 0
            End Try
        Else
            Return oDataComponent.getModelCodeIDbyModelCode(modelCode)
        End If
    End Function
    Public Function GetPropertyDataTypeID(ByVal InternalName As String) As Integer
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetPropertyDataTypeID(InternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return 0
            End Try
        Else
            ' 0 on a service error.
            Return oDataComponent.GetPropertyDataTypeID(InternalName)
        End If
    End Function
    Public Function GetDesignPropertyDataTypeID(ByVal InternalName As String) As Integer
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetDesignPropertyDataTypeID(InternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return 0
            End Try
        Else
            Return oDataComponent.GetDesignPropertyDataTypeID(InternalName)
        End If
    End Function
    Public Function GetPropertyUnitCategoryID(ByVal InternalName As String) As Integer
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetPropertyUnitCategoryID_Component(InternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                ' 0 on a service error matches the no-unit case in GetPropertyDisplayname, which
                ' then returns the name without braces.
                Return 0
            End Try
        Else
            Return oDataComponent.GetPropertyUnitCategoryID(InternalName)
        End If
    End Function
    ''' <summary>
    ''' Saves a component's model data and links it to a symbol. Service mode goes to
    ''' SaveCompDataWCF. Locally the steps run in this order: resolve the component type (with a
    ''' replacement dialog if it is unknown), insert or update the model, read its ID back, and link
    ''' it to SymbolName in the parent library of LibraryName.
    ''' </summary>
    Public Sub SaveCompData(ByVal SymbolName As String, ByVal compData As HyDrawSystem.Properties, ByVal componentType As String, ByVal LibraryName As String, ByVal ApplicationType As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType)
        If UseWCFService() Then
            ' Service mode skips everything below, including the HyDrawGenData created in the
            ' local branch.
            SaveCompDataWCF(SymbolName, compData, componentType, LibraryName, ApplicationType, UnitType)
        Else
            ' Created before the Try so the Finally can dispose it on every exit.
            Dim oHyDrawApp As HyDrawGenData = New HyDrawGenData
            Try
            ' The application ID is needed both for the type lookup and for InsertCompData.
            Dim oAppID As Integer = oHyDrawApp.GetApplicationID(ApplicationType)
            Dim NewCompType As String = String.Empty
            Dim oAccessoryAdded As Boolean = False
            Dim oLastCompType As String = String.Empty
            ' compData must contain a ModelCode entry. The model code is the key that decides
            ' between insert and update.
            Dim modelcode As String = compData.Item("ModelCode").Value
            ' 0 means the model code is new, which selects InsertCompData below; any other value
            ' leads to the overwrite prompt.
            Dim modelCodeID As Integer = getModelCodeIDbyModelCode(modelcode)
            Dim compTypeId As Integer = GetCompTypeIDFromCompType(componentType, oAppID)

            If compTypeId = 0 Then 'component type not found in database
                If MsgBox(oResManager.GetString("ComponentType") & " " & componentType & " " & oResManager.GetString("IsNotAvailableInLibraryDoYouWantToAssignAnEquivalentComponentType") & "?", MsgBoxStyle.YesNo, msgCaption) = MsgBoxResult.Yes Then
                    SelectComponentType.SetResourceManager(oResManager)
                    Dim oSel As SelectComponentType = New SelectComponentType(oAppID, False)
                    If oSel.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        compTypeId = GetCompTypeIDFromCompType(oSel.SelectedItem, oAppID)
                        ' The replacement type's insert-symbol properties are the reference list
                        ' for the missing-property check.
                        Dim oProp As HyDrawSystem.Properties = GetPropertiesInsertSymbol(oSel.SelectedItem, ApplicationType, UnitType)

                        Dim ModelPropNames As String = String.Empty
                        Dim isFound As Boolean = False
                        Dim ioPropCounter As Integer
                        ' For example, if compData holds ModelCode, Pressure and Weight and the
                        ' replacement type lacks Weight, ModelPropNames ends as the Name of the
                        ' Weight entry and ioPropCounter is 1, which selects the singular message.
                        For Each oPropSpec As HyDrawSystem.PropertySpec In compData
                            isFound = False
                            For Each oCustPropSpec As HyDrawSystem.PropertySpec In oProp
                                If oPropSpec.InternalName = oCustPropSpec.InternalName Then
                                    isFound = True
                                End If
                            Next
                            If Not isFound Then
                                If ModelPropNames = String.Empty Then
                                    ioPropCounter += 1
                                    ModelPropNames = oPropSpec.Name
                                Else
                                    ioPropCounter += 1
                                    ModelPropNames = ModelPropNames & "; " & oPropSpec.Name
                                End If

                            End If

                        Next
                        If ModelPropNames <> String.Empty Then
                            If ioPropCounter = 1 Then
                                If MsgBox(oResManager.GetString("ModelProperty") & " " & ModelPropNames & " " & oResManager.GetString("IsNotAvailableForComponentType") & " " & oSel.SelectedItem & "." & System.Environment.NewLine & oResManager.GetString("DoYouWantToContinue"), MsgBoxStyle.YesNo, msgCaption) = MsgBoxResult.Yes Then
                                Else
                                    ' Declining leaves the library untouched, and the Finally
                                    ' still disposes oHyDrawApp.
                                    Exit Sub
                                End If

                            Else
                                If MsgBox(oResManager.GetString("ModelProperties") & " " & ModelPropNames & " " & oResManager.GetString("IsNotAvailableForComponentType") & " " & oSel.SelectedItem & "." & System.Environment.NewLine & oResManager.GetString("DoYouWantToContinue"), MsgBoxStyle.YesNo, msgCaption) = MsgBoxResult.Yes Then
                                Else
                                    Exit Sub
                                End If

                            End If
                        End If
                    Else
                        Exit Sub
                    End If
                    ' Only compTypeId carries the replacement type forward. InsertCompData uses
                    ' it; the update path does not.
                    oSel = Nothing
                Else
                    Exit Sub
                End If
            End If

            ' An existing model code is updated only after the user confirms. Declining skips the
            ' update, but the symbol link below still runs with the existing ID.
            If modelCodeID <> 0 Then
                ' This prompt uses a fixed localized text and, unlike the accessory prompt, does
                ' not include the model code.
                If MsgBox(oResManager.GetString("ModelCodeRlreadyExistsYouWantToOverwrite"), MsgBoxStyle.YesNo, msgCaption) = MsgBoxResult.Yes Then
                    Dim IsErrorinUpdating As String = String.Empty
                    ' IsErrorinUpdating is passed ByRef and shown when the update returns False.
                    If Not UpdateComponentData(compData, modelCodeID, IsErrorinUpdating, UnitType) Then
                        MsgBox(IsErrorinUpdating, MsgBoxStyle.OkOnly, msgCaption)
                    End If
                End If
            Else
                ' InsertCompData converts to database units itself, so compData stays in drawing
                ' units here.
                InsertCompData(compData, compTypeId, oAppID, UnitType)
            End If
            ' InsertCompData returns only a Boolean, so the ID of a newly inserted model is looked
            ' up again by model code before linking.
            modelCodeID = getModelCodeIDbyModelCode(modelcode)
            ' GetParentLibraryID maps the library name to the ID the link is stored under.
            LinkComponentToSymbol(SymbolName, modelCodeID, oHyDrawApp.GetParentLibraryID(LibraryName))
            Finally
            ' This HyDrawGenData was created in this method and is released here on every exit.
            oHyDrawApp.Dispose()
            oHyDrawApp = Nothing
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Service-mode version of SaveCompData, with the same order of steps. The application and
    ''' library lookups need the service's HyDrawGenData connection, so it is opened first and
    ''' closed last.
    ''' </summary>
    Public Sub SaveCompDataWCF(ByVal SymbolName As String, ByVal compData As HyDrawSystem.Properties, ByVal componentType As String, ByVal LibraryName As String, ByVal ApplicationType As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType)
        ' Set only once OpenConnection_HyDrawGenData has returned. If that call throws, the flag
        ' stays False and the Finally does not try to close the connection.
        Dim genDataConnectionOpened As Boolean = False
        Try
            ' Used here only for its data path.
            Dim oGenDAta As HyDrawCAD2021_Utility.CUtility = New HyDrawCAD2021_Utility.CUtility
            ' Uses the field directly rather than returnClientHyDraw32BitDataService, so the
            ' client must already exist and be open.
            clientHyDraw32BitDataService.OpenConnection_HyDrawGenData(oGenDAta.DataPath.ToString())
            genDataConnectionOpened = True
            oGenDAta = Nothing
            ' returnClientHyDraw32BitDataService may build a new client, and a client built there
            ' receives OpenConnection_ComponentData but not OpenConnection_HyDrawGenData.
            Dim oApplicationid As Integer = returnClientHyDraw32BitDataService().GetApplicationID(ApplicationType)
            Dim modelcode As String = String.Empty
            Dim oAccessoryAdded As Boolean = False
            Dim oLastCompType As String = String.Empty
            ' compData must contain a ModelCode entry. If it has none, this line throws; the Catch
            ' shows the error and the Finally still closes the connection.
            modelcode = compData.Item("ModelCode").Value
            ' These two lookups call the service directly rather than through the wrappers, so
            ' their errors reach this method's Catch instead of turning into 0.
            Dim modelCodeID As Integer = returnClientHyDraw32BitDataService().getModelCodeIDbyModelCode(modelcode)
            Dim compTypeId As Integer = returnClientHyDraw32BitDataService().GetCompTypeIDFromCompType(componentType, oApplicationid)

            If compTypeId = 0 Then 'component type not found in database
                If MsgBox(oResManager.GetString("ComponentType") & " " & componentType & " " & oResManager.GetString("IsNotAvailableInLibraryDoYouWantToAssignAnEquivalentComponentType") & "?", MsgBoxStyle.YesNo, msgCaption) = MsgBoxResult.Yes Then
                    SelectComponentType.SetResourceManager(oResManager)
                    Dim oSel As SelectComponentType = New SelectComponentType(oApplicationid, False)
                    If oSel.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        ' From here on the lookups go through the public wrappers, which choose
                        ' the service themselves.
                        compTypeId = GetCompTypeIDFromCompType(oSel.SelectedItem, oApplicationid)
                        Dim oProp As HyDrawSystem.Properties = GetPropertiesInsertSymbol(oSel.SelectedItem, ApplicationType, UnitType)

                        Dim ModelPropNames As String = String.Empty
                        Dim isFound As Boolean = False
                        Dim ioPropCounter As Integer
                        For Each oPropSpec As HyDrawSystem.PropertySpec In compData
                            isFound = False
                            For Each oCustPropSpec As HyDrawSystem.PropertySpec In oProp
                                If oPropSpec.InternalName = oCustPropSpec.InternalName Then
                                    isFound = True
                                End If
                            Next
                            If Not isFound Then
                                If ModelPropNames = String.Empty Then
                                    ioPropCounter += 1
                                    ModelPropNames = oPropSpec.Name
                                Else
                                    ioPropCounter += 1
                                    ModelPropNames = ModelPropNames & "; " & oPropSpec.Name
                                End If

                            End If

                        Next
                        If ModelPropNames <> String.Empty Then
                            If ioPropCounter = 1 Then
                                If MsgBox(oResManager.GetString("ModelProperty") & " " & ModelPropNames & " " & oResManager.GetString("IsNotAvailableForComponentType") & " " & oSel.SelectedItem & "." & System.Environment.NewLine & oResManager.GetString("DoYouWantToContinue"), MsgBoxStyle.YesNo, msgCaption) = MsgBoxResult.Yes Then
                                Else
                                    Exit Sub
                                End If

                            Else
                                If MsgBox(oResManager.GetString("ModelProperties") & " " & ModelPropNames & " " & oResManager.GetString("IsNotAvailableForComponentType") & " " & oSel.SelectedItem & "." & System.Environment.NewLine & oResManager.GetString("DoYouWantToContinue"), MsgBoxStyle.YesNo, msgCaption) = MsgBoxResult.Yes Then
                                Else
                                    Exit Sub
                                End If

                            End If
                        End If
                    Else
                        Exit Sub
                    End If
                    oSel = Nothing
                Else
                    Exit Sub
                End If
            End If

            If modelCodeID <> 0 Then
                If MsgBox(oResManager.GetString("ModelCodeRlreadyExistsYouWantToOverwrite"), MsgBoxStyle.YesNo, msgCaption) = MsgBoxResult.Yes Then
                    Dim IsErrorinUpdating As String = String.Empty
                    If Not UpdateComponentData(compData, modelCodeID, IsErrorinUpdating, UnitType) Then
                        MsgBox(IsErrorinUpdating, MsgBoxStyle.OkOnly, msgCaption)
                    End If
                End If
            Else
                ' InsertCompData goes to the service in this mode and converts compData to
                ' database units itself.
                InsertCompData(compData, compTypeId, oApplicationid, UnitType)
            End If
            ' Read again because InsertCompData gives no ID back.
            modelCodeID = returnClientHyDraw32BitDataService().getModelCodeIDbyModelCode(modelcode)
            Dim LibID As String = Nothing
            LibID = returnClientHyDraw32BitDataService().GetParentLibraryID(LibraryName)
            ' The service returns the library ID as a String. CInt throws if it is not numeric,
            ' which sends control to the Catch below.
            LinkComponentToSymbol(SymbolName, modelCodeID, CInt(LibID))

        Catch ex As Exception
            ' Errors from any step, including the direct service calls, end here in one message;
            ' the Finally runs after it.
            MsgBox(oResManager.GetString("Error") & ex.Message)
        Finally
            ' Runs on every exit once the connection was opened, including early exits and errors.
            If genDataConnectionOpened Then
                Try
                    ' Errors on close are ignored, so a failure here cannot replace the earlier
                    ' exit or error with a new exception.
                    returnClientHyDraw32BitDataService().CloseConnection_HyDrawGenData()
                Catch
                End Try
            End If
        End Try
    End Sub
    Public Function GetSymbolsLinkedToModelCodeAndCompType(ByVal ModelCode As String, ByVal ComponentTypeID As String) As DataTable
        ' Local manager only. A three-argument overload with LibraryID appears further down.
        Return oDataComponent.GetSymbolsLinkedToModelCodeAndCompType(ModelCode, ComponentTypeID)
    End Function
    ''' <summary>
    ''' Returns "0" in local mode and on any service error, without a message.
    ''' </summary>
    Public Function GetInstanceInfo() As String
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetInstanceInfo()
            Catch ex As Exception
                Return "0"
            End Try

        End If
        Return "0"
    End Function
    ''' <summary>
    ''' Looks up the model's linked documents and picks a data-sheet path through the shared
    ''' overload. A service error is shown and returns Nothing; a model with no linked documents
    ''' gives an empty string.
    ''' </summary>
    Public Function GetDataSheet(ByVal modelCode As String) As String
        Dim oDt As DataTable
        ' The model code ID is resolved first, through whichever back end is active.
        Dim modelCodeID As Integer = getModelCodeIDbyModelCode(modelCode)
        If UseWCFService() Then
            Try
                ' A model code that is not found gives ID 0, which is still sent to GetLinkDocs.
                oDt = returnClientHyDraw32BitDataService().GetLinkDocs(modelCodeID)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else

            oDt = oDataComponent.GetLinkDocs(modelCodeID)
        End If

        ' Both branches end in the shared overload, so the path-building and selection rules sit
        ' in one place.
        Return GetDataSheet(oDt)
    End Function
    ''' <summary>
    ''' Picks one document path from a linked-documents table. In each row, column 4 is the base
    ''' folder or address, 3 the sub-path, 1 the file name, 2 the document type and 5 whether it is
    ''' a link. The first row whose type is "DATA SHEET" (in any case) wins. If there is none, the
    ''' first row's path is returned. A null or empty table gives an empty string.
    ''' </summary>
    Friend Shared Function GetDataSheet(ByVal propLinkedData As DataTable) As String
        GetDataSheet = String.Empty
        ' Holds the path from row 0 until the loop ends. It stays empty for a null or empty table.
        Dim FirstDataSheet As String = String.Empty
        If Not propLinkedData Is Nothing Then
            If propLinkedData.Rows.Count > 0 Then
                Dim OFileName As String
                Dim OFileType As String
                Dim strcompleteName As String
                Dim filePath As String
                Dim isLink As Boolean
                ' Columns 1 to 5 must be non-null in every row read, because DBNull cannot be
                ' assigned to these String and Boolean variables.
                For i As Integer = 0 To propLinkedData.Rows.Count - 1
                    OFileName = propLinkedData.Rows(i)(1)
                    OFileType = propLinkedData.Rows(i)(2)
                    filePath = propLinkedData.Rows(i)(3)
                    ' Starts as the base folder or address and is extended step by step below.
                    strcompleteName = propLinkedData.Rows(i)(4)
                    isLink = propLinkedData.Rows(i)(5)
                    ' Files are joined with "\" and links with "/", adding a separator only where
                    ' neither side has one. File example: "C:\Docs", "Pumps" and "p1.pdf" give
                    ' "C:\Docs\Pumps\p1.pdf". Link example: "srv/docs", "/pumps" and "a.pdf" give
                    ' "srv/docs/pumps/a.pdf".
                    If Not isLink Then
                        If Not filePath.StartsWith("\") Then
                            strcompleteName = strcompleteName & "\" & filePath
                        Else
                            strcompleteName = strcompleteName & filePath
                        End If
                        ' The trailing-separator test runs after the join. So "C:\Docs" with
                        ' "Pumps\" gives "C:\Docs\Pumps\" with no second backslash, and an empty
                        ' sub-path gives "C:\Docs\" before the file name is added.
                        If Not strcompleteName.EndsWith("\") Then
                            strcompleteName = strcompleteName & "\"
                        End If
                    Else
                        If Not filePath.StartsWith("/") Then
                            strcompleteName = strcompleteName & "/" & filePath
                        Else
                            strcompleteName = strcompleteName & filePath
                        End If
                        If Not strcompleteName.EndsWith("/") Then
                            strcompleteName = strcompleteName & "/"
                        End If
                    End If

                    strcompleteName = strcompleteName & OFileName
                    ' The type test ignores case, so "Data Sheet" and "data sheet" both match, but
                    ' "DataSheet" without the space does not.
                    If OFileType.ToUpperInvariant = "DATA SHEET" Then
                        Return strcompleteName
                    Else
                        ' Only row 0 is kept as the fallback. Later rows that are not data sheets
                        ' are ignored.
                        If i = 0 Then
                            FirstDataSheet = strcompleteName
                        End If
                    End If
                Next


            End If
        End If
        Return FirstDataSheet
    End Function
    Public Function GetDisplayProperties() As DataTable
        If UseWCFService() Then
            Try
                ' Called without parentheses; the service operation is still invoked once per
                ' call.
                Return returnClientHyDraw32BitDataService().GetDisplayProperties

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetDisplayProperties

        End If
    End Function
    Public Function DeleteDisplayPropertyCompTypelink(ByVal compTypeID As Integer, ByVal propertyID As Integer) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().DeleteDisplayPropertyCompTypelink(compTypeID, propertyID)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return False
            End Try
        Else
            Return oDataComponent.DeleteDisplayPropertyCompTypelink(compTypeID, propertyID)

        End If
    End Function
    ''' <summary>
    ''' oTrans reaches only the local back end, so the service call takes no part in that
    ''' transaction.
    ''' </summary>
    Public Function LinkDisplayPropertyToComponent(ByVal comTypeId As Integer, ByVal DisplayName As String, ByVal isVisible As Boolean, ByVal oTrans As OleDb.OleDbTransaction) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().LinkDisplayPropertyToComponent_comTypeId(comTypeId, DisplayName, isVisible)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return False
            End Try
        Else
            Return oDataComponent.LinkDisplayPropertyToComponent(comTypeId, DisplayName, isVisible, oTrans)

        End If
    End Function
    Public Function GetComponentDisplayProperties(ByVal comTypeId As Integer) As DataTable
        If UseWCFService() Then
            Try
                ' The String overload further down uses this one in service mode, after turning
                ' the type name into an ID.
                Return returnClientHyDraw32BitDataService().GetComponentDisplayProperties(comTypeId)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetComponentDisplayProperties(comTypeId)

        End If
    End Function
    Public Function GetDisplayPropertyID(ByVal displayName As String) As Integer
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetDisplayPropertyID(displayName)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                ' 0 on a service error.
                Return 0
            End Try
        Else
            Return oDataComponent.GetDisplayPropertyID(displayName)

        End If
    End Function
    Public Function GetDisplayPropertyInternalName(ByVal displayName As String) As String
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetDisplayPropertyInternalName(displayName)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                ' Nothing on a service error, whereas GetPropertyInternalName returns
                ' String.Empty, so callers must test for Nothing here.
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetDisplayPropertyInternalName(displayName)

        End If
    End Function
    Public Function GetDisplayPropertyDisplayName(ByVal InternalName As String) As String
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetDisplayPropertyDisplayName(InternalName)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetDisplayPropertyDisplayName(InternalName)

        End If
    End Function
    Public Function GetDesignPropertyDisplayName(ByVal PropID As Integer) As String
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetDesignPropertyDisplayName(PropID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetDesignPropertyDisplayName(PropID)
        End If
    End Function
    Public Function GetDesignPropertyDisplayName(ByVal OInternalName As String) As String
        If UseWCFService() Then
            Try
                ' The service names this operation with a _Component suffix; the Integer overload
                ' uses the plain name.
                Return returnClientHyDraw32BitDataService().GetDesignPropertyDisplayName_Component(OInternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetDesignPropertyDisplayName(OInternalName)
        End If
    End Function
    Public Function GetDesignPropertyInternalName(ByVal displayName As String) As String
        If UseWCFService() Then
            Try
                ' The service operations for the two overloads carry _displayName and _PropID
                ' suffixes.
                Return returnClientHyDraw32BitDataService().GetDesignPropertyInternalName_displayName(displayName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetDesignPropertyInternalName(displayName)
        End If
    End Function
    Public Function GetDesignPropertyInternalName(ByVal PropID As Integer) As String
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetDesignPropertyInternalName_PropID(PropID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetDesignPropertyInternalName(PropID)
        End If
    End Function

    ''' <summary>
    ''' Declared without a return type, so it returns Object; a service error gives Nothing. oTrans
    ''' is used only on the local path.
    ''' </summary>
    Public Function LinkDisplayPropertyToComponent(ByVal displayPropID As Integer, ByVal ComponentTypeID As Integer, ByVal isVisible As Boolean, ByVal oTrans As OleDb.OleDbTransaction)
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().LinkDisplayPropertyToComponent_displayPropID(displayPropID, ComponentTypeID, isVisible)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.LinkDisplayPropertyToComponent(displayPropID, ComponentTypeID, isVisible, oTrans)

        End If
    End Function
    ''' <summary>
    ''' Returns Object; a service error gives Nothing.
    ''' </summary>
    Public Function AddComponentDisplayProperty(ByVal displayPropID As Integer, ByVal ComponentTypeID As Integer, ByVal isVisible As Boolean)
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().AddComponentDisplayProperty(displayPropID, ComponentTypeID, isVisible)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.AddComponentDisplayProperty(displayPropID, ComponentTypeID, isVisible)

        End If
    End Function
    ''' <summary>
    ''' oTrans is used only on the local path, as in LinkDisplayPropertyToComponent.
    ''' </summary>
    Public Function AddDisplayPropertyInfo(ByVal displayPropID As Integer, ByVal PropertyID As Integer, ByVal isDesignProp As Boolean, ByVal Prefix As String, ByVal Suffix As String, ByVal ShowUnit As Boolean, ByVal PropIndex As Integer, ByVal oTrans As OleDb.OleDbTransaction)
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().AddDisplayPropertyInfo(displayPropID, PropertyID, isDesignProp, Prefix, Suffix, ShowUnit, PropIndex)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.AddDisplayPropertyInfo(displayPropID, PropertyID, isDesignProp, Prefix, Suffix, ShowUnit, PropIndex, oTrans)

        End If
    End Function
    ''' <summary>
    ''' Same service call as the overload with oTrans; only the local call differs, and it takes no
    ''' transaction.
    ''' </summary>
    Public Function AddDisplayPropertyInfo(ByVal displayPropID As Integer, ByVal PropertyID As Integer, ByVal isDesignProp As Boolean, ByVal Prefix As String, ByVal Suffix As String, ByVal ShowUnit As Boolean, ByVal PropIndex As Integer)
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().AddDisplayPropertyInfo(displayPropID, PropertyID, isDesignProp, Prefix, Suffix, ShowUnit, PropIndex)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.AddDisplayPropertyInfo(displayPropID, PropertyID, isDesignProp, Prefix, Suffix, ShowUnit, PropIndex)

        End If
    End Function
    ''' <summary>
    ''' oTrans is used only on the local path; the service overload takes just the two names.
    ''' </summary>
    Public Function AddDisplayProperty(ByVal Name As String, ByVal IntName As String, ByVal oTrans As OleDb.OleDbTransaction)
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().AddDisplayProperty(Name, IntName)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.AddDisplayProperty(Name, IntName, oTrans)

        End If
    End Function
    ''' <summary>
    ''' The local call uses the two-argument overload and passes no transaction.
    ''' </summary>
    Public Function AddDisplayProperty(ByVal Name As String, ByVal IntName As String)
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().AddDisplayProperty(Name, IntName)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.AddDisplayProperty(Name, IntName)

        End If
    End Function
    Public Function UpdateDisplayProperty(ByVal Name As String, ByVal PropertyID As Integer)
        If UseWCFService() Then
            Try
                ' Returns Object: the back end's result, or Nothing on a service error.
                Return returnClientHyDraw32BitDataService().UpdateDisplayProperty(Name, PropertyID)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.UpdateDisplayProperty(Name, PropertyID)

        End If
    End Function
    Public Function IsDisplayPropertyLinkedToComponentType(ByVal comptypeID As Integer, ByVal PropertyID As Integer) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().IsDisplayPropertyLinkedToComponentType(comptypeID, PropertyID)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return False
            End Try
        Else
            Return oDataComponent.IsDisplayPropertyLinkedToComponentType(comptypeID, PropertyID)

        End If
    End Function
    Public Function UpdateDisplayPropertyInfo(ByVal displayPropID As Integer, ByVal PropertyID As Integer, ByVal isDesignProp As Boolean, ByVal Prefix As String, ByVal Suffix As String, ByVal ShowUnit As Boolean, ByVal PropIndex As Integer)
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().UpdateDisplayPropertyInfo(displayPropID, PropertyID, isDesignProp, Prefix, Suffix, ShowUnit, PropIndex)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.UpdateDisplayPropertyInfo(displayPropID, PropertyID, isDesignProp, Prefix, Suffix, ShowUnit, PropIndex)

        End If
    End Function
    Public Function DeleteDisplayPropertyInfo(ByVal DisplayPropID As Integer, ByVal PropertyIndex As Integer) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().DeleteDisplayPropertyInfo(DisplayPropID, PropertyIndex)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return False
            End Try
        Else
            Return oDataComponent.DeleteDisplayPropertyInfo(DisplayPropID, PropertyIndex)

        End If
    End Function
    ''' <summary>
    ''' In this Boolean function Nothing converts to False, so a service error reads as "does not
    ''' exist".
    ''' </summary>
    Public Function DisplayPropertyInfoExist(ByVal DisplayPropID As Integer, ByVal PropertyIndex As Integer) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().DisplayPropertyInfoExist(DisplayPropID, PropertyIndex)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.DisplayPropertyInfoExist(DisplayPropID, PropertyIndex)

        End If
    End Function
    Public Function GetDisplayPropertyInfo(ByVal displayPropID As Integer) As DataTable
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetDisplayPropertyInfo(displayPropID)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetDisplayPropertyInfo(displayPropID)

        End If
    End Function
    Public Function GetDocumentDescriptions() As DataTable
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetDocumentDescriptions

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetDocumentDescriptions

        End If
    End Function
    Public Function GetDocuments(ByVal DocCategory As String, ByVal FileName As String) As DataTable
        If UseWCFService() Then
            Try
                ' The service operation carries a _ComponentData suffix; the local member takes
                ' the same two arguments.
                Return returnClientHyDraw32BitDataService().GetDocuments_ComponentData(DocCategory, FileName)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetDocuments(DocCategory, FileName)

        End If
    End Function
    Public Function GetComponentTypeGroup() As DataTable
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetComponentTypeGroup

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetComponentTypeGroup

        End If
    End Function
    Public Function GetComponentTypeGroup(ByVal ApplicationId As Integer, ByVal IsAccessory As Boolean, ByVal IsSubSystem As Boolean) As DataTable
        If UseWCFService() Then
            Try
                ' ApplicationId, IsAccessory and IsSubSystem reach only the local back end. The
                ' service request is the same as the parameterless overload's.
                Return returnClientHyDraw32BitDataService().GetComponentTypeGroup

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetComponentTypeGroup(ApplicationId, IsAccessory, IsSubSystem)

        End If
    End Function
    Public Function GetComponentTypeGroupName(ByVal CompType As String) As String
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetComponentTypeGroupName(CompType)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetComponentTypeGroupName(CompType)

        End If
    End Function
    Public Function GetComponentTypeGroupInternalName(ByVal CompType As String) As String
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetComponentTypeGroupInternalName(CompType)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetComponentTypeGroupInternalName(CompType)

        End If
    End Function
    Public Function GetComponentTypeFromComponentGroup(ByVal ComponentGroupInternalName As String) As DataTable
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetComponentTypeFromComponentGroup(ComponentGroupInternalName)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetComponentTypeFromComponentGroup(ComponentGroupInternalName)

        End If
    End Function
    Public Function GetComponentTypeFromComponentGroup(ByVal ComponentGroupInternalName As String, ByVal ApplicationID As Integer) As DataTable
        If UseWCFService() Then
            Try
                ' ApplicationID reaches only the local back end, which uses
                ' GetCompTypeFromCompGroupAndAppID. The service request is the same as the
                ' one-argument overload's.
                Return returnClientHyDraw32BitDataService().GetComponentTypeFromComponentGroup(ComponentGroupInternalName)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetCompTypeFromCompGroupAndAppID(ComponentGroupInternalName, ApplicationID)

        End If
    End Function
    Public Function GetPumpMount() As DataTable

        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetPumpMount()

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetPumpMount()
        End If


    End Function

    Public Function GetMotorFrameSize() As DataTable
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetMotorFrameSize()

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetMotorFrameSize()
        End If
    End Function

    ''' <summary>
    ''' oUnit is not sent to the service. The result of either back end is converted to oUnit here
    ''' unless it is Nothing.
    ''' </summary>
    Public Function SelectPumpMotorAdaptor(ByVal FTFLength As Double, ByVal Framesize As String, ByVal pumpmount As String, ByVal appid As Integer, oUnit As HyDrawCAD2021_Utility.Settings.EnumUnitType) As DataTable
        Dim oDt As DataTable = Nothing
        If UseWCFService() Then
            Try
                oDt = returnClientHyDraw32BitDataService().SelectPumpMotorAdaptor(FTFLength, Framesize, pumpmount, appid)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try

        Else

            ' The four lookup arguments go to the manager unchanged, and the conversion below uses
            ' oUnit.
            oDt = oDataComponent.SelectPumpMotorAdaptor(FTFLength, Framesize, pumpmount, appid)

        End If
        If Not oDt Is Nothing Then

            ChangeTableValuesToCurrentUnit(oDt, oUnit)

        End If
        Return oDt
    End Function
    Public Function GetSymbolNamesFromPartNumber(ByVal PartNumber As String) As DataTable
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetSymbolNamesFromPartNumber(PartNumber)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetSymbolNamesFromPartNumber(PartNumber)
        End If

    End Function
    ''' <summary>
    ''' Same search-array layout as GetAcessoryList.
    ''' </summary>
    Public Function GetModelsLinkedByPartNumber(ByVal ComponentTypeId As Integer, ByVal manufacturer As String, ByVal PartNumber As String, ByVal SearchCriteria() As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal SearchCondition() As String) As DataTable
        Dim oDt As New DataTable
        If UseWCFService() Then
            Try
                Dim Key1Internalname As String = SearchCriteria(0)
                Dim Key1value As String = SearchCriteria(1)
                Dim Key2Internalname As String = SearchCriteria(2)
                Dim Key2value As String = SearchCriteria(3)
                Dim Key3Internalname As String = SearchCriteria(4)
                Dim Key3value As String = SearchCriteria(5)
                Dim Key4Internalname As String = SearchCriteria(6)
                Dim Key4value As String = SearchCriteria(7)
                Dim Key5Internalname As String = SearchCriteria(8)
                Dim Key5value As String = SearchCriteria(9)
                Dim Key6Internalname As String = SearchCriteria(10)
                Dim Key6value As String = SearchCriteria(11)
                Dim key7Internalname As String = SearchCriteria(12)
                Dim key7value As String = SearchCriteria(13)
                Dim key8Internalname As String = SearchCriteria(14)

                Dim Key1Condition As String = SearchCondition(0)
                Dim Key2Condition As String = SearchCondition(1)
                Dim Key3Condition As String = SearchCondition(2)
                ' ComponentTypeId is a single Integer here, so no array element is picked, unlike
                ' the model-family search.
                oDt = returnClientHyDraw32BitDataService().GetModelsLinkedByPartNumber(ComponentTypeId, manufacturer, PartNumber, Key1Internalname, Key1value, Key2Internalname, Key2value, Key3Internalname, Key3value, Key4Internalname, Key4value, Key5Internalname, ApplicationID, UnitType, Key1Condition, Key2Condition, Key3Condition)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            oDt = oDataComponent.GetModelsLinkedByPartNumber(ComponentTypeId, manufacturer, PartNumber, SearchCriteria, ApplicationID, UnitType, SearchCondition)
        End If
        ' A service error has already returned before this line, so only a table from a back end
        ' reaches the conversion.
        ChangeTableValuesToCurrentUnit(oDt, UnitType)
        Return oDt
    End Function
    Public Function GetLinkedCompDataByPartNumber(ByVal compTypeId As String, ByVal manufacturer() As String, ByVal PartNumber As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal SearchCriteria() As String, ByVal SearchCondition() As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As Data.DataTable
        Dim oDt As New DataTable
        If UseWCFService() Then
            Try
                Dim Key1Internalname As String = SearchCriteria(0)
                Dim Key1value As String = SearchCriteria(1)
                Dim Key2Internalname As String = SearchCriteria(2)
                Dim Key2value As String = SearchCriteria(3)
                Dim Key3Internalname As String = SearchCriteria(4)
                Dim Key3value As String = SearchCriteria(5)
                Dim Key4Internalname As String = SearchCriteria(6)
                Dim Key4value As String = SearchCriteria(7)
                Dim Key5Internalname As String = SearchCriteria(8)
                Dim Key5value As String = SearchCriteria(9)
                Dim Key6Internalname As String = SearchCriteria(10)
                Dim Key6value As String = SearchCriteria(11)
                Dim key7Internalname As String = SearchCriteria(12)
                Dim key7value As String = SearchCriteria(13)
                Dim key8Internalname As String = SearchCriteria(14)

                Dim Key1Condition As String = SearchCondition(0)
                Dim Key2Condition As String = SearchCondition(1)
                Dim Key3Condition As String = SearchCondition(2)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            ' Both part-number overloads use GetLinkedCompDataForApplicatoionByPartNumber locally;
            ' this one passes the manufacturer array.
            oDt = oDataComponent.GetLinkedCompDataForApplicatoionByPartNumber(compTypeId, manufacturer, PartNumber, symbolName, libraryID, SearchCriteria, SearchCondition, UnitType)

        End If
        ChangeTableValuesToCurrentUnit(oDt, UnitType)
        Return oDt
    End Function
    ''' <summary>
    ''' Same search-array layout as GetAcessoryList.
    ''' </summary>
    Public Function GetLinkedCompDataByPartNumber(ByVal compTypeId As String, ByVal manufacturer As String, ByVal PartNumber As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal SearchCriteria() As String, ByVal SearchCondition() As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As Data.DataTable
        Dim oDt As New DataTable
        If UseWCFService() Then
            Try
                Dim Key1Internalname As String = SearchCriteria(0)
                Dim Key1value As String = SearchCriteria(1)
                Dim Key2Internalname As String = SearchCriteria(2)
                Dim Key2value As String = SearchCriteria(3)
                Dim Key3Internalname As String = SearchCriteria(4)
                Dim Key3value As String = SearchCriteria(5)
                Dim Key4Internalname As String = SearchCriteria(6)
                Dim Key4value As String = SearchCriteria(7)
                Dim Key5Internalname As String = SearchCriteria(8)
                Dim Key5value As String = SearchCriteria(9)
                Dim Key6Internalname As String = SearchCriteria(10)
                Dim Key6value As String = SearchCriteria(11)
                Dim key7Internalname As String = SearchCriteria(12)
                Dim key7value As String = SearchCriteria(13)
                Dim key8Internalname As String = SearchCriteria(14)

                Dim Key1Condition As String = SearchCondition(0)
                Dim Key2Condition As String = SearchCondition(1)
                Dim Key3Condition As String = SearchCondition(2)
                ' manufacturer goes to the service as a single string here.
                oDt = returnClientHyDraw32BitDataService().GetLinkedCompDataByPartNumber(compTypeId, manufacturer, PartNumber, symbolName, libraryID, Key1Internalname, Key1value, Key2Internalname, Key2value, Key3Internalname, Key3value, Key4Internalname, Key4value, Key5Internalname, Key1Condition, Key2Condition, Key3Condition, UnitType)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            oDt = oDataComponent.GetLinkedCompDataForApplicatoionByPartNumber(compTypeId, manufacturer, PartNumber, symbolName, libraryID, SearchCriteria, SearchCondition, UnitType)

        End If
        ChangeTableValuesToCurrentUnit(oDt, UnitType)
        Return oDt
    End Function

    ''' <summary>
    ''' Same search-array layout as GetAcessoryList. Neither path converts units here.
    ''' </summary>
    Public Function GetComponentListAsAccessory(ByVal ComponentTypeId As Integer, ByVal manufacturer As String, ByVal modelCode As String, ByVal SearchCriteria() As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal SearchCondition() As String) As DataTable
        If UseWCFService() Then
            Try
                Dim Key1Internalname As String = SearchCriteria(0)
                Dim Key1value As String = SearchCriteria(1)
                Dim Key2Internalname As String = SearchCriteria(2)
                Dim Key2value As String = SearchCriteria(3)
                Dim Key3Internalname As String = SearchCriteria(4)
                Dim Key3value As String = SearchCriteria(5)
                Dim Key4Internalname As String = SearchCriteria(6)
                Dim Key4value As String = SearchCriteria(7)
                Dim Key5Internalname As String = SearchCriteria(8)
                Dim Key5value As String = SearchCriteria(9)
                Dim Key6Internalname As String = SearchCriteria(10)
                Dim Key6value As String = SearchCriteria(11)
                Dim key7Internalname As String = SearchCriteria(12)
                Dim key7value As String = SearchCriteria(13)
                Dim key8Internalname As String = SearchCriteria(14)

                Dim Key1Condition As String = SearchCondition(0)
                Dim Key2Condition As String = SearchCondition(1)
                Dim Key3Condition As String = SearchCondition(2)
                Return returnClientHyDraw32BitDataService().GetComponentListAsAccessory(ComponentTypeId, manufacturer, modelCode, Key1Internalname, Key1value, Key2Internalname, Key2value, Key3Internalname, Key3value, Key4Internalname, Key4value, Key5Internalname, ApplicationID, UnitType, Key1Condition, Key2Condition, Key3Condition)


            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetComponentListAsAccessory(ComponentTypeId, manufacturer, modelCode, SearchCriteria, ApplicationID, UnitType, SearchCondition)
        End If

    End Function
    Public Function GetLinkedAccessoryofSameComponentType(ByVal modelCodeID As Integer) As DataTable
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetLinkedAccessoryofSameComponentType(modelCodeID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetLinkedAccessoryofSameComponentType(modelCodeID)
        End If
    End Function
    Public Function GetAccesCommonProperties(ByVal CompIDTable As DataTable) As DataTable

        If UseWCFService() Then
            Try
                ' The whole table of IDs is sent with the request, so it must be serializable by
                ' the service contract.
                Return returnClientHyDraw32BitDataService().GetAccesCommonProperties(CompIDTable)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else
            Return oDataComponent.GetAccesCommonProperties(CompIDTable)
        End If

    End Function
    Public Function UpdateTableSize(ByVal TableName As String, ByVal ColumnName As String, ByVal datatype As String, ByVal Size As Double) As Boolean
        If UseWCFService() Then
            Try
                ' TableName, ColumnName, datatype and Size are forwarded as given. False comes
                ' back on a service error.
                Return returnClientHyDraw32BitDataService().UpdateTableSize(TableName, ColumnName, datatype, Size)

            Catch ex As Exception


                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return False
            End Try
        Else
            Return oDataComponent.UpdateTableSize(TableName, ColumnName, datatype, Size)
        End If
    End Function
    ''' <summary>
    ''' The members from here that call oDataComponent without a UseWCFService() check need local
    ''' mode.
    ''' </summary>
    Public Function GetCavities(Optional ByVal Definedby As String = "", Optional ByVal Name As String = "") As DataTable
        Return oDataComponent.GetCavities(Definedby, Name)
    End Function
    Public Function GetCavitiesDefinedBy() As DataTable
        Return oDataComponent.GetCavitiesDefinedBy()

    End Function
    Public Function SelectOrificeData(ByVal ApplicationID As Integer, ByVal oCompID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As DataTable
        ' UnitType goes to the local manager, and no conversion is done here.
        Return oDataComponent.SelectOrificeData(ApplicationID, oCompID, UnitType)
    End Function
    Public Function GetComponentGroupInternalName(ByVal CompGroupName As String) As String
        ' The argument is forwarded unchanged to a local member with a different name.
        Return oDataComponent.GetComponentTypeGroupFromCompGroupInternalName(CompGroupName)
    End Function

    Public Function GetComponentTypeWithPartialName(ByVal ApplicationId As Integer, ByVal IsSubSystem As Boolean, ByVal PartialCompType As String) As Data.DataTable
        Return oDataComponent.GetComponentTypeWithPartialName(ApplicationId, IsSubSystem, PartialCompType)
    End Function

    Public Function GetComponentTypeWithPartialName(ByVal IsSubSystem As Boolean, ByVal PartialCompType As String) As Data.DataTable
        ' Without ApplicationId, the manager's two-argument overload is used.
        Return oDataComponent.GetComponentTypeWithPartialName(IsSubSystem, PartialCompType)
    End Function

    Public Function GetIdByComponentTypeGroupInternalName(ByVal CompType As String) As String
        Return oDataComponent.GetIdByComponentTypeGroupInternalName(CompType)
    End Function

    Public Function GetCompTypeIdByCompTypeGroupId(ByVal CompGrpId As Integer) As Data.DataTable
        Return oDataComponent.GetCompTypeIdByCompTypeGroupId(CompGrpId)
    End Function

    Public Function GetModelDataLinkedToSymbol(ByVal symbolName As String, ByVal LibraryID As Integer) As Data.DataTable
        Return oDataComponent.GetModelDataLinkedToSymbol(symbolName, LibraryID)
    End Function
    Public Function GetModelDataLinkedToSymbolMultModelFamily(ByVal symbolName As String, ByVal LibraryID As Integer, ByRef IsmultFamily As Boolean) As Data.DataTable
        Return oDataComponent.GetModelDataLinkedToSymbolMultModelFamily(symbolName, LibraryID, IsmultFamily)
    End Function
    Public Function UpdatetoCAD2018(Optional oPath As String = "") As Boolean
        Return oDataComponent.UpdatetoCAD2018(oPath)
    End Function

    Public Function UpdatetoCAD2020(Optional oPath As String = "") As Boolean
        Return oDataComponent.UpdatetoCAD2019(oPath)
    End Function

    Public Function GetMediumCode(ByVal componentGroup As String)
        ' Declared without a return type, so the result comes back as Object.
        Return oDataComponent.GetMediumCode(componentGroup)
    End Function

    Public Function GetComponentCodeFromComponentType(ByVal componentType As String)
        ' In service mode the code comes from two wrapper calls: the type name is turned into an
        ' ID with application ID 0, then the ID into its code. A failed lookup gives 0, and that 0
        ' is then sent to GetComponentCode.
        If UseWCFService() Then Return GetComponentCode(GetCompTypeIDFromCompType(componentType, 0))
        Return oDataComponent.GetComponentCodeFromComponentType(componentType)
    End Function

    Public Function GetPropertyUnitCategoryIDFromInternalName(ByVal InternalName() As String) As Data.DataTable
        ' In service mode the unit category and display name of each property are asked for by its name.
        If UseWCFService() Then
            Dim oTable As New DataTable
            ' The three columns are untyped, so they hold strings, and the integer category is
            ' stored as text: category 5 becomes "5".
            oTable.Columns.Add("InternalName") : oTable.Columns.Add("UnitCategory") : oTable.Columns.Add("DisplayName")
            For Each Name As String In InternalName
                ' Each name makes two service requests, so N names make 2N calls. A failed lookup
                ' stores 0 or an empty display name and shows its own message box.
                oTable.Rows.Add(Name, GetPropertyUnitCategoryID(Name), GetPropertyDisplayname(Name))
            Next
            Return oTable
        End If
        Return oDataComponent.GetPropertyUnitCategoryIDFromInternalName(InternalName)
    End Function

    Public Function GetPropertiesInsertSymbolByID(ByVal ComonentID As Integer, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, Optional ByVal modelcode As String = "") As HyDrawSystem.Properties
        ' In service mode the ID becomes a type name and the application ID becomes its text, and
        ' the String-based overload is used; for ApplicationID 3, applicationType is "3".
        If UseWCFService() Then Return GetPropertiesInsertSymbol(GetCompTypeFromCompTypeID(ComonentID), CStr(ApplicationID), UnitType, modelcode)
        Dim oProperties As HyDrawSystem.Properties = oDataComponent.GetPropertiesInsertSymbolByID(ComonentID, ApplicationID, UnitType, modelcode)
        Return ChangePropValueToCurrentUnit(oProperties, UnitType)
    End Function

    Public Function GetComponentDesignPropertiesInsertSymbolByID(ByVal componentTypeID As Integer, ByVal applicationTypeID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.Properties
        ' Same conversion of arguments as GetPropertiesInsertSymbolByID before the String-based
        ' overload is called.
        If UseWCFService() Then Return GetComponentDesignPropertiesInsertSymbol(GetCompTypeFromCompTypeID(componentTypeID), CStr(applicationTypeID), UnitType)
        Dim oProperties As HyDrawSystem.Properties = New HyDrawSystem.Properties
        oProperties = oDataComponent.GetComponentDesignPropertiesInsertSymbolByID(componentTypeID, applicationTypeID, UnitType)
        Return ChangePropValueToCurrentUnit(oProperties, UnitType)
    End Function

    ''' <summary>
    ''' Looks up unit categories and unit details for every column of oTempTable, taking the column
    ''' names as property internal names. Results come back through the ByRef parameters. An empty
    ''' table returns early and leaves them unchanged.
    ''' </summary>
    Public Sub GetUnitNCategoryDetails(ByVal oTempTable As DataTable, ByRef oUnitCategory As DataTable, ByRef oUnitsDetails As DataTable)
        If oTempTable.Rows.Count = 0 Then
            Exit Sub
        End If
        ' The upper bound Columns.Count - 1 gives one slot per column; a table with columns Flow
        ' and Weight gives a two-element array.
        Dim Properties(oTempTable.Columns.Count - 1) As String
        Dim PropertyName As String
        For c As Integer = 0 To oTempTable.Columns.Count - 1
            PropertyName = oTempTable.Columns(c).ColumnName
            Properties(c) = PropertyName
        Next
        ' Reached only when the table has rows but no columns.
        If Properties.Length = 0 Then
            Exit Sub
        End If

        ' In service mode this builds the table one row at a time through the service; locally it
        ' is one manager call.
        oUnitCategory = GetPropertyUnitCategoryIDFromInternalName(Properties)
        ' Reuses oHyDrawData if a conversion has already set it; otherwise gets one from
        ' MDataInterface.
        If oHyDrawData Is Nothing Then
            oHyDrawData = MDataInterface.GetHyDrawGentData()
        End If
        oUnitsDetails = oHyDrawData.GetUnitDetailsForProperties(oUnitCategory)


    End Sub

    Public Function GetComponentDesignPropertiesInsertSymbol(ByVal componentTypeID As Integer, ByVal applicationTypeID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.Properties
        Dim oProperties As HyDrawSystem.Properties = New HyDrawSystem.Properties
        ' This Integer overload has no mode check. It asks the local manager by ID and converts
        ' the result.
        oProperties = oDataComponent.GetComponentDesignPropertiesInsertSymbolByID(componentTypeID, applicationTypeID, UnitType)
        Return ChangePropValueToCurrentUnit(oProperties, UnitType)
    End Function

    Public Function GetComponentDesignPropertiesByID(ByVal ComponentType As String, ByVal applicationTypeID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.Properties
        Dim oProperties As HyDrawSystem.Properties = New HyDrawSystem.Properties
        ' Calls the local GetComponentDesignProperties with the type name and the application ID,
        ' then converts the result.
        oProperties = oDataComponent.GetComponentDesignProperties(ComponentType, applicationTypeID, UnitType)
        Return ChangePropValueToCurrentUnit(oProperties, UnitType)
    End Function

    Public Function GetPropertyUnitCategoryID(ByVal PropertyID As Integer) As Integer
        Return oDataComponent.GetPropertyUnitCategoryID(PropertyID)
    End Function

    Public Function GetCompTypeIDFromCompType(ByVal CompType() As String, ByVal ApplicationID As Integer) As Integer
        Return oDataComponent.GetCompTypeIDFromCompType(CompType, ApplicationID)
    End Function

    Public Function GetDisplayPropertyInfoWithPropDetails(ByVal displayPropID As DataTable) As DataTable
        Return oDataComponent.GetDisplayPropertyInfoWithPropDetails(displayPropID)
    End Function

    Public Function GetDisplayPropertyIDByInternalName(ByVal InternalName As String) As Integer
        Return oDataComponent.GetDisplayPropertyIDByInternalName(InternalName)
    End Function

    Public Function GetComponentDisplayProperties(ByVal ComponentType As String, ByVal ApplicationId As Integer) As DataTable
        ' Service mode turns the name into an ID first. A failed lookup gives ID 0, which is then
        ' sent on.
        If UseWCFService() Then Return GetComponentDisplayProperties(GetCompTypeIDFromCompType(ComponentType, ApplicationId))
        Return oDataComponent.GetComponentDisplayProperties(ComponentType, ApplicationId)

    End Function

    Public Function GetPropertiesInsertSymbol(ByVal componentType As String, ByVal ApplicationId As Integer, ByVal unitType As HyDrawSystem.Utilities.EnumUnitType, Optional ByVal modelcode As String = "") As HyDrawSystem.Properties
        ' In service mode the application ID is sent as its text to the String overload, which
        ' then goes to the service.
        If UseWCFService() Then Return GetPropertiesInsertSymbol(componentType, CStr(ApplicationId), unitType, modelcode)
        Dim oProperties As HyDrawSystem.Properties = oDataComponent.GetPropertiesInsertSymbol(componentType, ApplicationId, unitType, modelcode)
        Return ChangePropValueToCurrentUnit(oProperties, unitType)
    End Function

    Public Function GetComponentDesignPropertiesInsertSymbol(ByVal componentType As String, ByVal ApplicationID As Integer, ByVal unitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.Properties
        If UseWCFService() Then Return GetComponentDesignPropertiesInsertSymbol(componentType, CStr(ApplicationID), unitType)
        Dim oProperties As HyDrawSystem.Properties = oDataComponent.GetComponentDesignPropertiesInsertSymbol(componentType, ApplicationID, unitType)
        Return ChangePropValueToCurrentUnit(oProperties, unitType)
    End Function

    Public Function GetPropertyDetailsByID(ByVal PropertyID As Integer) As Data.DataTable
        ' Service mode fetches every property and keeps the rows whose PropertyID text equals the
        ' number's text, for example "12" for 12.
        If UseWCFService() Then Return RowsWhere(GetProperties(), "PropertyID", PropertyID)
        Return oDataComponent.GetPropertyDetailsByID(PropertyID)
    End Function

    ''' <summary>
    ''' Same formatting as the other overloads, for when the name and category are already known;
    ''' there is no back-end call.
    ''' </summary>
    Public Function GetPropertyDisplayname(ByVal DisplayName As String, ByVal UnitCatID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String
        If UnitCatID = 0 Then
            Return DisplayName
        Else
            Dim UnitCat As String = GetPropertyUnitsByCategoryID(UnitCatID, UnitType)
            Return DisplayName & " {" & UnitCat & "}"
        End If

    End Function

    Public Function GetDesignProperties(ByVal InternalName As String) As Data.DataTable
        ' The match ignores case, so "flow" finds a row holding "Flow".
        If UseWCFService() Then Return RowsWhere(GetDesignProperties(), "InternalName", InternalName)
        Return oDataComponent.GetDesignProperties(InternalName)
    End Function

    ''' <summary>
    ''' The rows of a table that the service sends whose column holds the value: in service mode, what
    ''' the local data's query by that column gives.
    ''' </summary>
    Private Function RowsWhere(ByVal oTable As DataTable, ByVal Column As String, ByVal Value As Object) As DataTable
        ' Clone copies the columns and constraints but no rows, so the result starts empty with
        ' the same schema.
        Dim oRows As DataTable = oTable.Clone()
        For Each oRow As DataRow In oTable.Rows
            ' Both sides are compared as text, so Column must exist in oTable and Value must not
            ' be Nothing. A DBNull cell becomes an empty string and matches only an empty value.
            If String.Equals(oRow(Column).ToString(), Value.ToString(), StringComparison.OrdinalIgnoreCase) Then oRows.ImportRow(oRow)
        Next
        Return oRows
    End Function
    Public Function GetTableData(ByVal TableName As String) As DataTable
        ' Local manager only; TableName is passed as given.
        Return oDataComponent.GetTableData(TableName)
    End Function
    Public Function GetMasterTableByModelFamily(ByVal ModelFamily As String, ByVal TableName As String) As DataTable
        Return oDataComponent.GetMasterTableByModelFamily(ModelFamily, TableName)
    End Function
    Public Function GetMasterTableByComponentType(ByVal CompType As String, ByVal TableName As String) As DataTable
        Return oDataComponent.GetMasterTableByComponentType(CompType, TableName)
    End Function
    Public Function GetComponentTypeNames(ByVal ComponentTypeID As DataTable) As DataTable
        Return oDataComponent.GetComponentTypeNames(ComponentTypeID)
    End Function
    Public Function GetSymbolsLinkedToModelCodeAndCompType(ByVal ModelCode As String, ByVal ComponentTypeID As String, ByVal LibraryID As Integer) As DataTable
        Return oDataComponent.GetSymbolsLinkedToModelCodeAndCompType(ModelCode, ComponentTypeID, LibraryID)
    End Function
    Public Function GetSymbolsLinkedToBaseModelManufacturerNCompTypeID(ByVal Manfacturer As String, ByVal CompTypeID() As Integer, ByVal baseModel As String) As DataTable
        Return oDataComponent.GetSymbolsLinkedToBaseModelManufacturerNCompTypeID(Manfacturer, CompTypeID, baseModel)
    End Function
    ''' <summary>
    ''' ModelFamily and PartNumber reach only the local back end. The service request is the same as
    ''' the five-argument overload's.
    ''' </summary>
    Public Function GetComponentData(ByVal ApplicationID As Integer, ByVal compTypeId As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal ModelFamily As String, ByVal PartNumber As String) As Data.DataTable
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService().GetComponentData(ApplicationID, compTypeId, manufacturer, modelCode, UnitType)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") + ex.Message)
                Return Nothing
            End Try
        Else

            ' The local overload takes ModelFamily before UnitType and PartNumber last.
            Return oDataComponent.GetComponentData(ApplicationID, compTypeId, manufacturer, modelCode, ModelFamily, UnitType, True, PartNumber)
        End If

    End Function
    Public Function GetPropertiesInsertSymbolByPartNumber(ByVal componentType As String, ByVal applicationType As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal PartNumber As String) As HyDrawSystem.Properties
        ' Local only: the part-number lookup runs in the manager, and the result is converted like
        ' the other insert-symbol reads.
        Dim oProperties As HyDrawSystem.Properties = oDataComponent.GetPropertiesInsertSymbolByPartNumber(componentType, applicationType, UnitType, PartNumber)
        Return ChangePropValueToCurrentUnit(oProperties, UnitType)
    End Function
End Class
