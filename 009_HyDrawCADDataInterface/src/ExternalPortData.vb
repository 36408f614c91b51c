Imports System.Data
Imports HyDrawSystem
''' <summary>
''' Exposes the external-port library to the add-in. Each call goes either to the 32-bit WCF
''' service or to the local library object, depending on UseWCFService().
''' </summary>
Public Class ExternalPortData
       Implements IDisposable

       Private oResManager As New RenneRo.ResManager
       ''' <summary>
       ''' Field initializers run in declaration order, so oResManager must stay declared above
       ''' this line or GetString is called on Nothing.
       ''' </summary>
       Dim msgCaption As String = oResManager.GetString("HyDrawExternalPorts")
       Dim oPortData As HyDrawDataManagerForApp.ExternalPortData
       Private disposed As Boolean = False

       Private clientHyDraw32BitDataService As HyDraw32BitDataService.HyDrawCAD80032BitDataServiceClient
       Private oShowMessage As Boolean = False

       ''' <summary>
       ''' The WCF client is closed only when disposing is True and the service is in use. disposed
       ''' is set only on that path, so a later Dispose(False) can still run the oPortData release
       ''' below.
       ''' </summary>
       Protected Overridable Sub Dispose(ByVal disposing As Boolean)
           If Not disposed Then
               If disposing Then
                   ' Cleanup managed resources here.
                   If MDataInterface.UseWCFService() Then
                       If Not Me.clientHyDraw32BitDataService Is Nothing Then
                           Try
                               ' The service-side connection is closed first, while the channel
                               ' can still carry the call. Closing the channel first would make
                               ' this call fail.
                               Me.clientHyDraw32BitDataService.CloseConnection_ExternalPortData()
                           Catch ex As Exception
                               MsgBox("Error Dispose Port")
                           Finally
                               ' Close is called only from Created or Opened, because WCF throws
                               ' when Close is called on a Faulted channel. Any other state, or
                               ' a failed Close, aborts the client and the field is cleared below.
                               If (Me.clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Created) Or (Me.clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Opened) Then
                                   Try
                                       Me.clientHyDraw32BitDataService.Close()
                                   Catch
                                       Me.clientHyDraw32BitDataService.Abort()
                                   End Try
                               Else
                                   Me.clientHyDraw32BitDataService.Abort()
                               End If
                           End Try
                       End If
                   End If
                   Me.clientHyDraw32BitDataService = Nothing
                   ' Set disposed to True, indicating that Dispose has been called
                   ' so the code above will not be called again if Dispose is
                   ' called later
                   disposed = True
               End If
           End If
           ' This runs outside the disposing check, so the local library object is released on
           ' every call, including Dispose(False). Setting it to Nothing makes a second call do
           ' nothing.
           If Not oPortData Is Nothing Then
               oPortData.Dispose()
               oPortData = Nothing
           End If
       End Sub

       Public Sub Dispose() Implements IDisposable.Dispose
           Dispose(True)
           ' Prevent finalization code for this object from executing a second time.
           GC.SuppressFinalize(Me)
       End Sub
       Public Sub New()

           Dim oUtility As New HyDrawCAD2021_Utility.CUtility
           ' Only one source is created: the WCF client or oPortData, never both. Every method
           ' below checks UseWCFService() again, so its answer must not change during this
           ' object's life, or the other member will be Nothing.
           If UseWCFService() Then
               Me.clientHyDraw32BitDataService = HyDrawDataServiceClientConfigurator.GetConfiguredClient32BitService()

               Try
                   Me.clientHyDraw32BitDataService.Open()
                   ' The service is given the same DataPath the local branch uses, so both
                   ' sources read the same library.
                   Me.clientHyDraw32BitDataService.OpenConnection_ExternalPortData(oUtility.DataPath.ToString)
               Catch ex As Exception
                   ' Exception types are matched by their simple name, not by type, so any
                   ' exception with one of these names gets the restart-the-service message. The
                   ' client stays assigned even after a failure, and
                   ' returnClientHyDraw32BitDataService rebuilds it on first use.
                   If ex.GetType.Name = "ProtocolException" Or ex.GetType.Name = "EndpointNotFoundException" Then
                       MsgBox(oResManager.GetString("ErrorInConnectingToWindowsServiceHyDraw32BitDataServicePleaseRestartService"), , msgCaption)
                   Else
                       MsgBox(oResManager.GetString("Error") & ex.Message)
                   End If

               End Try
           Else
               oPortData = New HyDrawDataManagerForApp.ExternalPortData(oUtility.DataPath.ToString, oUtility)
           End If

           oUtility = Nothing
       End Sub
       ''' <summary>
       ''' Returns a usable client, creating and connecting a new one when the current one is
       ''' missing or unusable. On failure, the user sees a message and an unopened client is
       ''' returned.
       ''' </summary>
       Public Function returnClientHyDraw32BitDataService() As HyDraw32BitDataService.HyDrawCAD80032BitDataServiceClient
           Try
               If Not Me.clientHyDraw32BitDataService Is Nothing Then
                   ' The client is reused only while Opened. A Created client is opened and
                   ' connected to the library here.
                   If Me.clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Opened Then
                       Return clientHyDraw32BitDataService
                   ElseIf Me.clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Created Then
                       Me.clientHyDraw32BitDataService.Open()
                       Dim util As New HyDrawCAD2021_Utility.CUtility
                       Me.clientHyDraw32BitDataService.OpenConnection_ExternalPortData(util.DataPath.ToString)
                       util = Nothing
                       Return clientHyDraw32BitDataService
                   ElseIf Me.clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Faulted Then
                       Me.clientHyDraw32BitDataService.Abort()
                   ElseIf Me.clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Closed Then
                       Me.clientHyDraw32BitDataService = Nothing
                   End If
               End If

           Catch ex As Exception
               MsgBox(oResManager.GetString("Error") & ex.Message)
           End Try
           ' Control reaches here for Faulted, Closed, any other state, a Nothing client, or an
           ' exception above. The old client is always aborted and replaced, never repaired.
           If Not Me.clientHyDraw32BitDataService Is Nothing Then Me.clientHyDraw32BitDataService.Abort()
           Me.clientHyDraw32BitDataService = Nothing
           Me.clientHyDraw32BitDataService = HyDrawDataServiceClientConfigurator.GetConfiguredClient32BitService()
           ' If opening fails, the message is shown and the new, unopened client is still
           ' returned. The caller's next service call then throws inside the caller's own Try,
           ' which reports it.
           Try
               Me.clientHyDraw32BitDataService.Open()
               Dim util1 As New HyDrawCAD2021_Utility.CUtility
               Me.clientHyDraw32BitDataService.OpenConnection_ExternalPortData(util1.DataPath.ToString)
               util1 = Nothing
           Catch ex As Exception
               If ex.GetType.Name = "ProtocolException" Or ex.GetType.Name = "EndpointNotFoundException" Then
                   MsgBox(oResManager.GetString("ErrorInConnectingToWindowsServiceHyDraw32BitDataServicePleaseRestartService"), , msgCaption)
               Else
                   MsgBox(oResManager.GetString("Error") & ex.Message)
               End If

           End Try
           Return Me.clientHyDraw32BitDataService
       End Function
       Public Function GetProperties() As DataTable
           If UseWCFService() Then
               Try
                   ' Each service call goes through returnClientHyDraw32BitDataService, which
                   ' reconnects if the channel is not open. Any failure is shown to the user and
                   ' turned into Nothing.
                   Return returnClientHyDraw32BitDataService.GetProperties_ExternalPort()
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   Return Nothing
               End Try
           Else
               Return oPortData.GetProperties()
           End If
       End Function
       ''' <summary>
       ''' Get Port Types from Library
       ''' </summary>
       ''' <returns> DataTable contains 2 columns ID , Description</returns>
       ''' <remarks></remarks>
       Public Function GetPortType() As DataTable
           If UseWCFService() Then
               Try
                   Return returnClientHyDraw32BitDataService.GetPortType()
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   Return Nothing
               End Try
           Else
               Return oPortData.GetPortType()
           End If
       End Function
       ''' <summary>
       ''' Get Port  Detail for Port size and its Details from Library
       ''' </summary>
       ''' <returns> DataTable contains   Description</returns>
       ''' <remarks></remarks>
       Public Function GetPortSizeData(ByVal pressureLine As Boolean, ByVal PortType As String, ByVal maxPressure As String, ByVal maxFlow As String, ByVal unitType As Utilities.EnumUnitType) As DataTable
           Dim portdt As New DataTable
           If UseWCFService() Then
               Try
                   ' portdt is replaced by the fetched table. An exception returns Nothing before
                   ' any conversion is attempted.
                   portdt = returnClientHyDraw32BitDataService.GetPortSizeData(pressureLine, PortType, maxPressure, maxFlow, unitType)
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   Return Nothing
               End Try
           Else
               portdt = oPortData.GetPortSizeData(pressureLine, PortType, maxPressure, maxFlow, unitType)
           End If
           If Not portdt Is Nothing Then
               ' Values are converted from library units to the requested unit type for both
               ' sources. A Nothing table is returned unchanged, without conversion.
               ChangeTableValuesToCurrentUnitForPort(portdt, unitType)
           End If
           Return portdt
       End Function

       ''' <summary>
       ''' Get Port  tail for Port size and its Details from Library
       ''' </summary>
       ''' <returns> DataTable contains   Description</returns>
       ''' <remarks></remarks>
       Public Function GetPortSizeData(ByVal PortType As String, ByVal PortSize As String, ByVal unitType As Utilities.EnumUnitType) As DataTable
           Dim portdt As New DataTable
           If UseWCFService() Then
               Try
                   ' The service overload takes no unit type. unitType is used here only for the
                   ' conversion after the fetch.
                   portdt = returnClientHyDraw32BitDataService.GetPortSizeDataByPortType(PortType, PortSize)
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   Return Nothing
               End Try
           Else
               portdt = oPortData.GetPortSizeData(PortType, PortSize)
           End If
           If Not portdt Is Nothing Then
               ChangeTableValuesToCurrentUnitForPort(portdt, unitType)
           End If
           Return portdt
       End Function

       ''' <summary>
       ''' get Property ID from Property Internal name
       ''' </summary>
       ''' <param name="displayName">Property Internal name</param>
       ''' <returns>Integer:- ID</returns>
       ''' <remarks></remarks>
       Public Function GetPropertyID(ByVal displayName As String) As Integer
           If UseWCFService() Then
               Try
                   ' The function returns Integer, so Return Nothing in the Catch gives 0. A
                   ' caller cannot tell a failed call apart from an ID of 0.
                   Return returnClientHyDraw32BitDataService.GetPropertyID_ExternalPort_ByDisplayName(displayName)
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   Return Nothing
               End Try
           Else
               Return oPortData.GetPropertyID(displayName)
           End If
       End Function

       ''' <summary>
       ''' retrun port property display name from port property internal name
       ''' </summary>
       ''' <param name="internalName"></param>
       ''' <returns>string</returns>
       ''' <remarks></remarks>
       Public Function GetPortPropertyDisplayName(ByVal internalName As String) As String
           If UseWCFService() Then
               Try
                   Return returnClientHyDraw32BitDataService.GetPortPropertyDisplayName(internalName)
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   ' On failure this returns String.Empty, while most String lookups in this
                   ' class return Nothing. Callers must handle both.
                   Return String.Empty
               End Try
           Else
               Return oPortData.GetPortPropertyDisplayName(internalName)
           End If
       End Function
       ''' <summary>
       ''' Save Port Data to Library
       ''' </summary>
       ''' <param name="portData"> Port Data to Save</param>
       ''' <returns>True if Saving successfull else False</returns>
       ''' <remarks></remarks>
       Public Function SavePortDataToLibrary(ByVal portData As ModelData, unitType As Utilities.EnumUnitType) As Boolean
           ' Conversion to database units happens before either path, so the service and the
           ' local library both receive database-unit values. The portData passed in is left
           ' unchanged, because the conversion works on copies.
           Dim changedPortData As ModelData = ChangePropValueToDataBaseUnit(portData, unitType)
           ' The size key is read from the unconverted data. Only real-typed values with a unit
           ' category are converted, so a "PortSize" entry of another type is the same in both.
           Dim portSize As String = portData.Item("PortSize").Value
           If UseWCFService() Then
               Try
                   Dim ipropCount As Integer = changedPortData.PropertyCount
                   ' An empty property set returns False without asking about overwriting. The
                   ' local branch below has no such check.
                   If ipropCount > 0 Then
                       Dim propArray(ipropCount - 1) As HyDrawSystem.PropertySpec
                       ' The index is Int16, so more than 32768 properties would overflow the
                       ' index before the array is filled.
                       For ipropIndex As Int16 = 0 To ipropCount - 1
                           propArray(ipropIndex) = changedPortData.Item(ipropIndex)
                       Next

                       ' This goes through returnClientHyDraw32BitDataService, which
                       ' reconnects if the channel is not open.
                       If returnClientHyDraw32BitDataService.IsPortExists(portSize) Then
                           ' When the user answers No, control leaves the If without a Return.
                           ' The function then ends and returns the Boolean default, False.
                           If MsgBox(oResManager.GetString("PortSizeAlreadyExistsWantToOverwrite"), MsgBoxStyle.YesNo, msgCaption) = MsgBoxResult.Yes Then
                               Return returnClientHyDraw32BitDataService.UpdatePortData(propArray, unitType)
                           End If
                       Else
                           Return returnClientHyDraw32BitDataService.SavePortDataToLibrary(propArray, unitType)
                       End If
                   Else
                       Return False
                   End If
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   Return False
               End Try
           Else
               If oPortData.isPortExists(portSize) Then
                   If MsgBox(oResManager.GetString("PortSizeAlreadyExistsWantToOverwrite"), MsgBoxStyle.YesNo, msgCaption) = MsgBoxResult.Yes Then
                       Return oPortData.UpdatePortData(changedPortData, unitType)
                   Else
                       ' Nothing converted to Boolean is False, so declining the overwrite gives
                       ' False in both branches.
                       Return Nothing
                   End If
               Else
                   Return oPortData.SavePortDataToLibrary(changedPortData, unitType)
               End If
           End If

       End Function
       ''' <summary>
       ''' Returns a new ModelData with copied PropertySpecs, and only the copies are converted.
       ''' Fields not listed in the copy are not carried over. Unit settings come from the active
       ''' AutoCAD document, so a drawing must be open.
       ''' </summary>
       Private Function ChangePropValueToDataBaseUnit(ByVal oProp As ModelData, ByVal UnitType As Utilities.EnumUnitType) As ModelData
           Dim oDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
           Dim oHyDrawUnit As New HyDrawCAD2021_Utility.HyDrawUnits(oDoc, False)
           Dim oUnits As HyDrawCAD2021_Utility.HyDrawUnits.Units = oHyDrawUnit.Categories
           Dim ProSpec As HyDrawSystem.PropertySpec
           Dim oPropCollection As ModelData

           Dim oHyDrawGenData As New HyDrawGenData
           oPropCollection = New ModelData
           ' Each spec is copied field by field so that changing Value below cannot alter the
           ' caller's objects.
           For Each oPSpec As HyDrawSystem.PropertySpec In oProp
               ProSpec = New HyDrawSystem.PropertySpec
               ProSpec.InternalName = oPSpec.InternalName
               ProSpec.Name = oPSpec.Name
               ProSpec.SortKey = oPSpec.SortKey
               ProSpec.Value = oPSpec.Value
               ProSpec.Visible = oPSpec.Visible
               ProSpec.Datatype = oPSpec.Datatype
               ProSpec.Displayable = oPSpec.Displayable
               ProSpec.DesignProperty = oPSpec.DesignProperty
               ProSpec.UnitCategory = oPSpec.UnitCategory
               oPropCollection.AddProperty(ProSpec)
           Next
           Dim UnitCategoryID As Integer
           Dim UnitName As String
           Try
           For Each oPSpec As HyDrawSystem.PropertySpec In oPropCollection

               ' A value is converted only when all three hold: it is a real, its UnitCategory is
               ' above zero, and that category exists. Every other value is stored exactly as
               ' entered.
               If oPSpec.Datatype = HyDrawSystem.PropertySpec.EnumDataType.Numerical Then
                   If oPSpec.UnitCategory > 0 Then
                       If oHyDrawGenData.IsUnitCategoryExist(oPSpec.UnitCategory) Then

                           ' Any unit type other than Imperial is treated as metric. The value is
                           ' taken to be in the drawing's primary unit for its category and
                           ' converted from that unit to the database unit.
                           If UnitType = Utilities.EnumUnitType.Imperial Then
                               UnitName = oUnits.UnitCategory(oPSpec.UnitCategory).PrimaryUnitImperial
                           Else
                               UnitName = oUnits.UnitCategory(oPSpec.UnitCategory).PrimaryUnitMetric
                           End If
                           UnitCategoryID = oUnits.UnitCategory(oPSpec.UnitCategory).ID
                           oPSpec.Value = oHyDrawGenData.GetConvertedValueToDBUnit(oPSpec.Value, UnitName, UnitCategoryID)
                       Else
                           oPSpec.Value = oPSpec.Value
                       End If
                   Else
                       oPSpec.Value = oPSpec.Value
                   End If
               Else
                   oPSpec.Value = oPSpec.Value
               End If

           Next
           ' The converter is disposed after every property has been handled, or when a
           ' conversion throws.
           Finally
           oHyDrawGenData.Dispose()
           oHyDrawGenData = Nothing
           End Try
           Return oPropCollection
       End Function
       ''' <summary>
       ''' Get Port Design property  From Library this should be used for Getting Properties for Port Data Entry
       ''' </summary>
       ''' <returns>HyDrawSystem.Properties</returns> 
       ''' <remarks></remarks>
       Public Function GetPortDesignProperties(ByVal UnitType As Utilities.EnumUnitType) As HyDrawSystem.Properties
           '	 Get Port Design Properties 
           If UseWCFService() Then
               Dim oTemp() As HyDrawSystem.PropertySpec

               Try
                   ' The property specs are returned as the library stores them. Unlike
                   ' GetPortDesignPropertiesInsertSymbol, they are not converted to the current
                   ' unit.
                   oTemp = returnClientHyDraw32BitDataService.GetPortDesignProperties(UnitType)
                   Dim oHProp As New HyDrawSystem.Properties
                   If Not oTemp Is Nothing Then
                       If oTemp.Length > 0 Then
                           ' The Int16 index limits this to 32767 entries. A Nothing or empty
                           ' array gives an empty Properties, not Nothing.
                           For ipindex As Int16 = 0 To oTemp.Length - 1
                               oHProp.AddProperty(oTemp(ipindex))
                           Next
                       End If
                   End If
                   Return oHProp
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   Return Nothing
               End Try
           Else
               Return oPortData.GetPortDesignProperties(UnitType)
           End If
       End Function
       ''' <summary>
       ''' Get Port Design property in current Unit From Library this should be used for Getting Properties for Port Data Entry
       ''' </summary>
       ''' <returns>HyDrawSystem.Properties</returns> 
       ''' <remarks></remarks>
       Public Function GetPortDesignPropertiesInsertSymbol(ByVal UnitType As Utilities.EnumUnitType) As HyDrawSystem.Properties
           '	 Get Port Design Properties 
           If UseWCFService() Then
               Dim oTemp() As HyDrawSystem.PropertySpec

               Try
                   oTemp = returnClientHyDraw32BitDataService.GetPortDesignProperties(UnitType)
                   Dim oHProp As New HyDrawSystem.Properties
                   If Not oTemp Is Nothing Then
                       If oTemp.Length > 0 Then
                           For ipindex As Int16 = 0 To oTemp.Length - 1
                               oHProp.AddProperty(oTemp(ipindex))
                           Next
                       End If
                   End If
                   ' This differs from GetPortDesignProperties only in this conversion to the
                   ' current unit, applied on both paths.
                   Return ChangePropValueToCurrentUnit(oHProp, UnitType)
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   Return Nothing
               End Try
           Else
               Dim oProp As HyDrawSystem.Properties = oPortData.GetPortDesignPropertiesInsertSymbol(UnitType)
               Return ChangePropValueToCurrentUnit(oProp, UnitType)
           End If
       End Function
       ''' <summary>
       ''' Get Port Detail Properties and Discipline Applicable  From Library this should be used for Getting Properties for Port Detail Properties used for Mapping
       ''' </summary>
       ''' <returns>HyDrawSystem.Properties</returns> 
       ''' <remarks></remarks>
       Public Function GetPortProperties(ByVal UnitType As Utilities.EnumUnitType) As HyDrawSystem.Properties
           '	Get Port Properties based on Discipline Applicable and Equipment Detail Properties
           If UseWCFService() Then
               Dim oTemp() As HyDrawSystem.PropertySpec

               Try
                   oTemp = returnClientHyDraw32BitDataService.GetPortProperties(UnitType)
                   Dim oHProp As New HyDrawSystem.Properties
                   If Not oTemp Is Nothing Then
                       If oTemp.Length > 0 Then
                           For ipindex As Int16 = 0 To oTemp.Length - 1
                               oHProp.AddProperty(oTemp(ipindex))
                           Next
                       End If
                   End If
                   Return oHProp
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   Return Nothing
               End Try
           Else
               Return oPortData.GetPortProperties(UnitType)
           End If
       End Function

       ''' <summary>
       ''' Get Port Detail Properties and Discipline Applicable  From Library this should be used for Getting Properties for Port Detail Properties used for Mapping
       ''' </summary>
       ''' <returns>HyDrawSystem.Properties</returns> 
       ''' <remarks></remarks>
       Public Function GetPortPropertiesInsertSymbol(ByVal UnitType As Utilities.EnumUnitType) As HyDrawSystem.Properties
           '	Get Port Properties based on Discipline Applicable and Equipment Detail Properties
           Dim oHProp As New HyDrawSystem.Properties
           ' oHProp starts empty. An empty or Nothing service result is still passed to the
           ' conversion and returned as an empty collection, while an exception returns Nothing.
           Dim oTemp() As HyDrawSystem.PropertySpec
           If UseWCFService() Then
               Try
                   oTemp = returnClientHyDraw32BitDataService.GetPortPropertiesInsertSymbol(UnitType)
                   If Not oTemp Is Nothing Then
                       If oTemp.Length > 0 Then
                           For ipindex As Int16 = 0 To oTemp.Length - 1
                               oHProp.AddProperty(oTemp(ipindex))
                           Next
                       End If
                   End If
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   Return Nothing
               End Try
           Else
               oHProp = oPortData.GetPortPropertiesInsertSymbol(UnitType)
           End If
           ' Both sources go through the same conversion, so the caller always receives values in
           ' the current unit.
           Return ChangePropValueToCurrentUnit(oHProp, UnitType)
       End Function
       ''' <summary>
       ''' GetProperties used for Display Properties with PropertyType as grid  This is used for Porperty Query Manager
       ''' </summary>
       ''' <returns></returns>
       ''' <remarks></remarks>
       Public Function GetDisplayProperties() As DataTable
           If UseWCFService() Then
               Try
                   Return returnClientHyDraw32BitDataService.GetDisplayProperties_ExternalPort()
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   Return Nothing
               End Try
           Else
               Return oPortData.GetDisplayProperties()
           End If
       End Function
       ''' <summary>
       ''' Get Property Internal Name For  Given Display Name
       ''' </summary>
       ''' <param name="DisplayName">Display Name </param> 
       ''' <returns>String</returns>
       ''' <remarks></remarks>
       Public Function GetPropertyInternalName(ByVal DisplayName As String) As String
           If UseWCFService() Then
               Try
                   Return returnClientHyDraw32BitDataService.GetPropertyInternalName_ExternalPort_DisplayName(DisplayName)
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   ' Return Nothing from a String function gives Nothing, not an empty string.
                   Return Nothing
               End Try
           Else
               Return oPortData.GetPropertyInternalName(DisplayName)
           End If
       End Function
       ''' <summary>
       ''' Get Property Internal Name For  Given Display ID
       ''' </summary>
       ''' <param name="DispID">Display ID </param> 
       ''' <returns>String</returns>
       ''' <remarks></remarks>
       Public Function GetPropertyInternalName(ByVal DispID As Integer) As String
           If UseWCFService() Then
               Try
                   Return returnClientHyDraw32BitDataService.GetPropertyInternalName_ExternalPort_DispID(DispID)
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   Return Nothing
               End Try
           Else
               Return oPortData.GetPropertyInternalName(DispID)
           End If
       End Function
       Public Function GetDisplayPropertyIDByInternalName(ByVal InternalName As String) As Integer
           If UseWCFService() Then
               Try
                   Return returnClientHyDraw32BitDataService.GetDisplayPropertyIDByInternalName(InternalName)
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   ' Integer result: a failure returns 0.
                   Return Nothing
               End Try
           Else
               Return oPortData.GetDisplayPropertyIDByInternalName(InternalName)
           End If
       End Function

       ''' <summary>
       ''' Get Display Property Info  for the Given Display Property ID.
       ''' </summary>
       ''' <param name="displayPropID">Display Property ID  </param> 
       ''' <returns>Table containt One Record For Given Display Property Info</returns>
       ''' <remarks></remarks>
       Public Function GetDisplayPropertyInfo(ByVal displayPropID As Integer) As DataTable
           If UseWCFService() Then
               Try
                   Return returnClientHyDraw32BitDataService.GetDisplayPropertyInfo_ExternalPort(displayPropID)
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   Return Nothing
               End Try
           Else
               Return oPortData.GetDisplayPropertyInfo(displayPropID)
           End If
       End Function
       ''' <summary>
       ''' Get Property Display Name For Given ID
       ''' </summary>
       ''' <param name="PropertyID">Property Id</param> 
       ''' <returns>string</returns>
       ''' <remarks></remarks>
       Public Function GetPropertyDisplayName(ByVal PropertyID As Integer) As String
           If UseWCFService() Then
               Try
                   Return returnClientHyDraw32BitDataService.GetPropertyDisplayName(PropertyID)
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   Return Nothing
               End Try
           Else
               Return oPortData.GetPropertyDisplayName(PropertyID)
           End If
       End Function
       Public Function GetPropertyDisplayName(ByVal internalName As String) As String
           If UseWCFService() Then
               Try
                   Return returnClientHyDraw32BitDataService.GetPropertyDisplayName_ExternalPort_ByInternalName(internalName)
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   Return String.Empty
               End Try
           Else
               Return oPortData.GetPropertyDisplayName(internalName)
           End If
       End Function

       ''' <summary>
       ''' Get Design Property Display Name For Given ID
       ''' </summary>
       ''' <param name="PropertyID">Property Id</param>  
       ''' <returns>string</returns>
       ''' <remarks></remarks>
       Public Function GetDesignPropertyDisplayName(ByVal PropertyID As Integer) As String
           If UseWCFService() Then
               Try
                   Return returnClientHyDraw32BitDataService.GetDesignPropertyDisplayName_ExternalPort(PropertyID)
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   Return Nothing
               End Try
           Else
               Return oPortData.GetDesignPropertyDisplayName(PropertyID)
           End If
       End Function
       ''' <summary>
       ''' Get Design Property Display Name For Internal Name Given 
       ''' </summary>
       ''' <param name="oInternalName">Internal Name</param> 
       ''' <returns>string</returns>
       ''' <remarks></remarks>
       Public Function GetDesignPropertyDisplayName(ByVal oInternalName As String) As String
           If UseWCFService() Then
               Try
                   Return returnClientHyDraw32BitDataService.GetDesignPropertyDisplayName_ExternalPort_ByInternalName(oInternalName)
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   Return Nothing
               End Try
           Else
               Return oPortData.GetDesignPropertyDisplayName(oInternalName)
           End If

       End Function
       ''' <summary>
       '''Get Design Property InternalName For  Given Display Name
       ''' </summary>
       ''' <param name="DisplayName">Display Name </param> 
       ''' <returns>String</returns>
       ''' <remarks></remarks>
       Public Function GetDesignPropertyInternalName(ByVal DisplayName As String) As String
           If UseWCFService() Then
               Try
                   Return returnClientHyDraw32BitDataService.GetDesignPropertyInternalName_displayName_ExternalPort(DisplayName)
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   Return Nothing
               End Try
           Else
               Return oPortData.GetDesignPropertyInternalName(DisplayName)
           End If
       End Function
       ''' <summary>
       '''Get Design Property InternalName For  Given Property ID
       ''' </summary>
       ''' <param name="PropID">Property ID </param> 
       ''' <returns>String</returns>
       ''' <remarks></remarks>
       Public Function GetDesignPropertyInternalName(ByVal PropID As Integer) As String
           If UseWCFService() Then
               Try
                   Return returnClientHyDraw32BitDataService.GetDesignPropertyInternalName_PropID_ExternalPort(PropID)
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   Return Nothing
               End Try
           Else
               Return oPortData.GetDesignPropertyInternalName(PropID)
           End If
       End Function
       ''' <summary>
       '''get Unit Category ID based on  Property Internal name
       ''' </summary>
       ''' <param name="InternalName">Property Internal Name </param> 
       ''' <returns>Integer</returns>
       ''' <remarks></remarks>
       Public Function GetPropertyUnitCategoryID(ByVal InternalName As String) As Integer
           If UseWCFService() Then
               Try
                   Return returnClientHyDraw32BitDataService.GetPropertyUnitCategoryID_ExternalPort_ByInternalName(InternalName)
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   ' Integer result: a failure returns 0 as the unit category ID.
                   Return Nothing
               End Try
           Else
               Return oPortData.GetPropertyUnitCategoryID(InternalName)
           End If
       End Function
       ''' <summary>
       '''get Property Units based on  Property Internal name
       ''' </summary>
       ''' <param name="InternalName">Property Internal Name </param> 
       ''' <returns>string</returns>
       ''' <remarks></remarks>
       Public Function GetPropertyUnits(ByVal InternalName As String, ByVal UnitType As Utilities.EnumUnitType) As String
           If UseWCFService() Then
               Try
                   Return returnClientHyDraw32BitDataService.GetPropertyUnits_ExternalPort(InternalName, UnitType)
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   Return Nothing
               End Try
           Else
               Return oPortData.GetPropertyUnits(InternalName, UnitType)
           End If

       End Function
       ''' <summary>
       '''get Port Design Property Units based on  Property Internal name
       ''' </summary>
       ''' <param name="InternalName">Property Internal Name </param> 
       ''' <returns>string</returns>
       ''' <remarks></remarks>
       Public Function GetDesignPropertyUnits(ByVal InternalName As String, ByVal UnitType As Utilities.EnumUnitType) As String
           If UseWCFService() Then
               Try
                   Return returnClientHyDraw32BitDataService.GetDesignPropertyUnits_ExternalPort(InternalName, UnitType)
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   Return Nothing
               End Try
           Else
               Return oPortData.GetDesignPropertyUnits(InternalName, UnitType)
           End If
       End Function

       ''' <summary>
       '''get Unit Category ID based on  Property Internal name
       ''' </summary>
       ''' <param name="InternalName">Property Internal Name </param> 
       ''' <returns>Integer</returns>
       ''' <remarks></remarks>
       Public Function GetDesignPropertyUnitCategoryID(ByVal InternalName As String) As Integer
           If UseWCFService() Then
               Try
                   Return returnClientHyDraw32BitDataService.GetDesignPropertyUnitCategoryID_ExternalPort_ByInternalName(InternalName)
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   ' Integer result: a failure returns 0 as the unit category ID.
                   Return Nothing
               End Try
           Else
               Return oPortData.GetDesignPropertyUnitCategoryID(InternalName)
           End If
       End Function

       ''' <summary>
       '''get Data Type ID based on  Property Internal name
       ''' </summary>
       ''' <param name="InternalName">Property Internal Name </param> 
       ''' <returns>Integer</returns>
       ''' <remarks></remarks>
       Public Function GetPropertyDataTypeID(ByVal InternalName As String) As Integer
           If UseWCFService() Then
               Try
                   Return returnClientHyDraw32BitDataService.GetPropertyDataTypeID_ExternalPort_ByInternalName(InternalName)
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   ' Integer result: a failure returns 0 as the data type ID.
                   Return Nothing
               End Try
           Else
               Return oPortData.GetPropertyDataTypeID(InternalName)
           End If

       End Function
       ''' <summary>
       '''Get Valid Port Sizes for the Given Port Type
       ''' </summary>
       ''' <param name="PortType">Port Internal Name </param> 
       ''' <returns>Returns DataTable contains Size </returns>
       ''' <remarks></remarks>
       Public Function GetPortSizeForPortType(ByVal PortType As String, unitType As Utilities.EnumUnitType) As DataTable
           Dim dt As New DataTable
           If UseWCFService() Then
               Try
                   ' The table is returned as the source gives it. No unit conversion is applied
                   ' here, unlike GetPortSizeData.
                   dt = returnClientHyDraw32BitDataService.GetPortSizeforPortType(PortType, unitType)
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   Return Nothing
               End Try
           Else
               dt = oPortData.GetPortSizeForPortType(PortType, unitType)
           End If
           Return dt
       End Function
       ''' <summary>
       '''Get Port Design Property 
       ''' </summary>
       ''' <returns>Returns Dataset contains Design Property Internalname , unit, datatype</returns>
       ''' <remarks></remarks>

       Public Function GetPortDesignProperties() As DataTable
           Dim dt As New DataTable
           If UseWCFService() Then
               Try
                   Return returnClientHyDraw32BitDataService.GetPortDesignProperties_InternalName()
               Catch ex As Exception
                   MsgBox(oResManager.GetString("Error") & ex.Message)
                   Return Nothing
               End Try
           Else
               Return oPortData.GetPortDesignProperties()
           End If
       End Function
       ''' <summary>
       ''' Get Display Property Info With Property Details Min And Max values
       ''' </summary>
       ''' <param name="displayPropID">DataTable With Display Property ID list
       ''' </param>
       ''' <returns>DataTable containing Result</returns>
       ''' <remarks></remarks>
       Public Function GetDisplayPropertyInfoWithPropDetails(ByVal displayPropID As DataTable) As DataTable
           ' Only the local library is used here, and oPortData exists only when UseWCFService()
           ' was False at construction.
           Return oPortData.GetDisplayPropertyInfoWithPropDetails(displayPropID)
       End Function

       Public Function GetPropertyUnitCategoryIDFromInternalName(ByVal InternalName() As String) As DataTable
           ' In service mode the unit category of each property is asked for by its name.
           If UseWCFService() Then
               Dim oTable As New DataTable
               oTable.Columns.Add("InternalName") : oTable.Columns.Add("UnitCategory")
               For Each Name As String In InternalName
                   oTable.Rows.Add(Name, GetPropertyUnitCategoryID(Name))
               Next
               Return oTable
           End If
           Return oPortData.GetPropertyUnitCategoryIDFromInternalName(InternalName)
       End Function
   End Class
