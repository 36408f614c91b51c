' Gives the CAD side one class for reading and editing subsystem catalogue data. The data comes
' either from a local SubSystemsData object or from the 32-bit data service client, and
' UseWCFService decides which on every call. The constructor prepares the matching backend. Almost
' every public method has the same shape. In service mode it gets a usable client from
' returnClientHyDraw32BitDataService, calls the matching service operation, and turns any
' exception into a message box plus a neutral return value; otherwise it calls the same-named
' local method. Read paths for numeric properties also convert stored values into the active
' document's primary unit and tag names with that unit's display name, while AddSubSystem converts
' the other way before storing. Dispose closes the service-side connection and releases the local
' data object.
Imports HyDrawDataManagerForApp
Imports RenneRo
Public Class Subsystems
    Implements IDisposable
    ''' <summary>
    ''' Caption for the connection-error message boxes. It is read once from resources in the
    ''' constructor, before any connection attempt uses it.
    ''' </summary>
    Private msgCaption As String
    ''' <summary>
    ''' Local backend. It is only created when UseWCFService returned False during construction, so
    ''' it stays Nothing in service mode.
    ''' </summary>
    Private oSubsystemsData As SubSystemsData
    ''' <summary>
    ''' Service client shared by all calls. returnClientHyDraw32BitDataService replaces it in place
    ''' whenever it is not in a usable state, so other members must always read the field again
    ''' instead of caching it.
    ''' </summary>
    Private clientHyDraw32BitDataService As HyDraw32BitDataService.HyDrawCAD80032BitDataServiceClient
    ''' <summary>
    ''' Set by Dispose(True) so that the service-side teardown runs at most once.
    ''' </summary>
    Private disposed As Boolean = False
    ''' <summary>
    ''' Source of every user-facing text, including the "Error" prefix that every wrapper puts
    ''' before exception messages.
    ''' </summary>
    Private oResManager As New ResManager
    ''' <summary>
    ''' Prepares only one backend. Every method asks UseWCFService again, so its answer is expected
    ''' to stay the same for the object's lifetime; the backend not prepared here remains Nothing.
    ''' </summary>
    Sub New()
        msgCaption = oResManager.GetString("HyDrawSubSystems")
        Dim cUtility As New HyDrawCAD2021_Utility.CUtility

        If Not UseWCFService() Then
            ' SubSystemsData receives both data paths and the CUtility instance itself.
            oSubsystemsData = New SubSystemsData(cUtility.SubSystemDataPath, cUtility.DataPath.ToString, cUtility)
        Else
            clientHyDraw32BitDataService = HyDrawDataServiceClientConfigurator.GetConfiguredClient32BitService
            Try
                clientHyDraw32BitDataService.Open()
                ' After the channel opens, the service is told which data paths to open.
                ' returnClientHyDraw32BitDataService repeats this same pair of calls whenever it
                ' opens a client, so both places must stay in step.
                clientHyDraw32BitDataService.OpenConnection_SubSystemsData(cUtility.SubSystemDataPath, cUtility.DataPath.ToString)
            Catch ex As Exception
                ' Exceptions are matched by type name, not by type. ProtocolException and
                ' EndpointNotFoundException get the restart-service message and everything else
                ' gets the generic one. Nothing is rethrown, so the object is still created, and
                ' the first later call through returnClientHyDraw32BitDataService reopens or
                ' replaces a client that is not Opened.
                If ex.GetType().Name = "ProtocolException" Or ex.GetType().Name = "EndpointNotFoundException" Then
                    MsgBox(oResManager.GetString("ErrorInConnectingToWindowsServiceHyDraw32BitDataServicePleaseRestartService"), MsgBoxStyle.OkOnly, msgCaption)
                Else
                    MsgBox(oResManager.GetString("Error") & ex.Message)
                End If
            End Try
        End If
        cUtility = Nothing
    End Sub

    ''' <summary>
    ''' Tears down in two parts. The service part runs only when disposing is True and service mode
    ''' is active. It asks the service to close its subsystem connection, then closes or aborts the
    ''' channel, and it reports a failure with a fixed message without stopping. The local part runs
    ''' on any call while oSubsystemsData is still set, whatever disposing is, and then clears the
    ''' field so a repeated call does nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                If UseWCFService() Then
                    If Not clientHyDraw32BitDataService Is Nothing Then
                        Try
                            ' Sent before the channel is closed, because the close request itself
                            ' travels over this channel.
                            clientHyDraw32BitDataService.CloseConnection_SubSystemsData()
                        Catch ex As Exception
                            MsgBox("Error Dispose SubSystem")
                        Finally
                            ' Close is attempted only in the Created or Opened state, because WCF
                            ' throws when Close is called on a Faulted channel. A channel in any
                            ' other state is aborted and dropped below.
                            If clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Created Or clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Opened Then
                                clientHyDraw32BitDataService.Close()
                            Else
                                clientHyDraw32BitDataService.Abort()
                            End If
                        End Try
                    End If
                End If
                ' The field is cleared in local mode too. disposed is only set on the disposing
                ' path, so a call with disposing False leaves the service part still to run on a
                ' later Dispose(True).
                clientHyDraw32BitDataService = Nothing
                Me.disposed = True
            End If
        End If

        If Not oSubsystemsData Is Nothing Then
            oSubsystemsData.Dispose()
            oSubsystemsData = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Public entry point for callers and Using blocks. It routes to Dispose(True) and tells the
    ''' garbage collector that no finalization is needed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#Region "ClientTestFuntions"
    ''' <summary>
    ''' Returns a client that is ready for use, rebuilding it when needed. An Opened client is
    ''' returned as it is. A Created client is opened, given the subsystem connection and returned.
    ''' A Faulted client is aborted and a Closed one dropped. These cases, any other state such as
    ''' Opening or Closing, a Nothing field, and an exception in the Created branch all fall through
    ''' to building a new client below. Every wrapper calls this before each operation, so one
    ''' method may run these checks more than once.
    ''' </summary>
    Public Function returnClientHyDraw32BitDataService() As HyDraw32BitDataService.HyDrawCAD80032BitDataServiceClient
        Try
            If Not clientHyDraw32BitDataService Is Nothing Then
                If clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Opened Then
                    Return clientHyDraw32BitDataService
                ElseIf clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Created Then
                    clientHyDraw32BitDataService.Open()
                    Dim DrawCommand As New HyDrawCAD2021_Utility.CUtility
                    clientHyDraw32BitDataService.OpenConnection_SubSystemsData(DrawCommand.SubSystemDataPath, DrawCommand.DataPath.ToString)
                    DrawCommand = Nothing
                    Return clientHyDraw32BitDataService
                ElseIf clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Faulted Then
                    ' Aborting releases the faulted channel. No Return follows, so control reaches
                    ' the rebuild code below.
                    clientHyDraw32BitDataService.Abort()
                ElseIf clientHyDraw32BitDataService.State = ServiceModel.CommunicationState.Closed Then
                    ' A closed WCF client cannot be opened again, so the field is cleared and a
                    ' new client is built below.
                    clientHyDraw32BitDataService = Nothing
                End If
            End If
        Catch ex As Exception
            ' An error while opening a Created client is shown, and control continues to the
            ' rebuild below, so the caller still receives a client.
            MsgBox(oResManager.GetString("Error") & ex.Message)
        End Try
        ' From here on a new client from the configurator replaces the old one. If opening it
        ' fails, the user is told and the unopened or faulted client is still returned. The
        ' caller's own call then throws and ends up in the caller's Try. The old client is aborted.
        If Not clientHyDraw32BitDataService Is Nothing Then clientHyDraw32BitDataService.Abort()
        clientHyDraw32BitDataService = Nothing
        ' The configurator hands out a new client. The field points at it from here on, even if
        ' the Open below fails.
        clientHyDraw32BitDataService = HyDrawDataServiceClientConfigurator.GetConfiguredClient32BitService
        Try
            clientHyDraw32BitDataService.Open()
            Dim DrawCommand As New HyDrawCAD2021_Utility.CUtility
            clientHyDraw32BitDataService.OpenConnection_SubSystemsData(DrawCommand.SubSystemDataPath, DrawCommand.DataPath.ToString)
            DrawCommand = Nothing
        Catch ex As Exception
            If ex.GetType().Name = "ProtocolException" Or ex.GetType().Name = "EndpointNotFoundException" Then
                MsgBox(oResManager.GetString("ErrorInConnectingToWindowsServiceHyDraw32BitDataServicePleaseRestartService"), MsgBoxStyle.OkOnly, msgCaption)
            Else
                MsgBox(oResManager.GetString("Error") & ex.Message)
            End If
        End Try
        ' The field itself is returned, so the caller and all later calls share this one client.
        Return clientHyDraw32BitDataService

    End Function
#End Region

    ''' <summary>
    ''' Typical forwarding wrapper. In service mode, any exception from getting the client or from
    ''' the call is shown and mapped to 0, which looks the same to callers as a real 0. In local
    ''' mode, exceptions from SubSystemsData are not caught here and reach the caller.
    ''' </summary>
    Public Function GetCategoryID(ByVal CategoryName As String) As Integer
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.GetCategoryID(CategoryName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return 0
            End Try
        End If
        Return oSubsystemsData.GetCategoryID(CategoryName)
    End Function

    ''' <summary>
    ''' Resolves the model code to a subsystem ID, then asks for that ID's drawing name. In service
    ''' mode each step fetches the client again, and a failure in either step gives String.Empty.
    ''' </summary>
    Public Function GetDrawingName(ByVal ModelCode As String) As String
        If UseWCFService() Then
            Try
                Dim SubSystemID As Integer = returnClientHyDraw32BitDataService.GetSubsystemID(ModelCode)
                Return returnClientHyDraw32BitDataService.GetDrawingName_SubSystemID(SubSystemID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return String.Empty
            End Try
        Else
            Dim SubSystemID As Integer = oSubsystemsData.GetSubsystemID(ModelCode)
            Return oSubsystemsData.GetDrawingName(SubSystemID)
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing on a service failure, so callers that bind the table must check for it.
    ''' </summary>
    Public Function GetCategory() As DataTable
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.GetCategory()
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        End If
        Return oSubsystemsData.GetCategory()
    End Function

    ''' <summary>
    ''' Runs the search on the active backend, then rewrites every numeric column into the unit
    ''' system given by UnitType. A column qualifies when its name is a numeric property whose unit
    ''' category HyDrawGenData knows. The primary unit is Imperial when UnitType is Imperial and
    ''' Metric for any other value. The column is renamed "name {display}", and each non-empty cell
    ''' that parses as Double is replaced with the converted value. Returns Nothing when the search
    ''' fails or when anything in the conversion throws.
    ''' </summary>
    Public Function SearchSubSystems(ByVal CategoryName As String, ByVal manufacturer As String, ByVal modelCode As String, _
                                     ByVal ApplicationID As Integer, _
                                     ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, _
                                     ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, _
                                     ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, _
                                     ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String) As DataTable
        Dim tempTable As DataTable
        If UseWCFService() Then

            Try
                tempTable = returnClientHyDraw32BitDataService.SearchSubSystemsForCAD(CategoryName, manufacturer, modelCode, ApplicationID, UnitType, param1, param1value1, param1value2, param2, param2value1, param2value2, param3, param3value1, param3value2)

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            ' Both backends take the same fourteen arguments in the same order: category,
            ' manufacturer, model code, application, unit type, and three property filters, each
            ' given as a name plus two values.
            tempTable = oSubsystemsData.SearchSubSystemsForCAD(CategoryName, manufacturer, modelCode, ApplicationID, UnitType, param1, param1value1, param1value2, param2, param2value1, param2value2, param3, param3value1, param3value2)
        End If

        'time was limited, so had to write all code again instead of FUNCTION
        Dim oCADDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' Unit definitions are read through HyDrawUnits for whichever document is active when the
        ' call runs.
        Dim HyDrawUnit As New HyDrawCAD2021_Utility.HyDrawUnits(oCADDoc, False)
        Dim Categories As HyDrawCAD2021_Utility.HyDrawUnits.Units = HyDrawUnit.Categories
        Dim oData As New HyDrawGenData
        Dim categoryID As Integer
        Dim primaryUnit As String
        Dim displayUnit As String
        ' If the search returned Nothing, the first Columns access throws here and is caught
        ' below, so the method returns Nothing instead of throwing.
        Try
            Dim iCol As Integer
            For iCol = 0 To tempTable.Columns.Count - 1
                Dim PropInternalName As String
                PropInternalName = tempTable.Columns(iCol).ColumnName
                ' Each column costs two backend lookups, IsNumericProperty and
                ' GetPropertyUnitCategoryID. In service mode both go over the wire, and if either
                ' fails it returns False or 0, so the column passes through untouched.
                If IsNumericProperty(PropInternalName) Then
                    categoryID = GetPropertyUnitCategoryID(PropInternalName)

                    ' A category ID of 0 means the property has no unit, and that column is left
                    ' as it is.
                    If categoryID > 0 Then
                        If oData.IsUnitCategoryExist(categoryID) Then
                            If UnitType = HyDrawSystem.Utilities.EnumUnitType.Imperial Then
                                primaryUnit = Categories.UnitCategory(categoryID).PrimaryUnitImperial
                            Else
                                primaryUnit = Categories.UnitCategory(categoryID).PrimaryUnitMetric
                            End If
                            ' A missing unit or display name is swallowed here. The column keeps
                            ' its name, but the values below are still converted.
                            Try
                                displayUnit = Categories.UnitCategory(categoryID).UnitByInternalName(primaryUnit).DisplayName
                                If displayUnit.Trim <> String.Empty Then
                                    ' Example: a column "Pressure" whose primary unit has the
                                    ' display name "bar" becomes "Pressure {bar}". Only the name
                                    ' changes; the index iCol that the row loop uses stays valid.
                                    tempTable.Columns(iCol).ColumnName = PropInternalName & " {" & displayUnit & "}"
                                End If
                            Catch
                            End Try
                            Dim iRow As Integer
                            Dim nDoubleValue As Double
                            For iRow = 0 To tempTable.Rows.Count - 1
                                ' DBNull cells render as an empty string and are skipped. Text
                                ' that Double.TryParse rejects under the current culture is also
                                ' left as it is.
                                If tempTable.Rows(iRow).Item(iCol).ToString <> String.Empty Then
                                    If Double.TryParse(tempTable.Rows(iRow).Item(iCol).ToString, nDoubleValue) Then
                                        ' Stored values are in the database unit and are
                                        ' overwritten in place with the value in primaryUnit. The
                                        ' returned table therefore no longer holds raw database
                                        ' values, and passing it back for storage needs the
                                        ' reverse conversion.
                                        tempTable.Rows(iRow).Item(iCol) = oData.GetConvertedValueFromDBUnit(nDoubleValue, primaryUnit, categoryID)
                                    End If

                                End If
                            Next iRow
                        End If
                    End If
                End If
            Next iCol

        Catch ex As Exception
            ' Any failure during conversion throws away the partly converted table. The Finally
            ' below still disposes oData.
            Return Nothing
        Finally
            oData.Dispose()
            oData = Nothing
        End Try

        Return tempTable
    End Function

    Public Function GetInternalName(ByVal PropertyID As Integer) As String
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.GetInternalName_PropertyID(PropertyID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return String.Empty
            End Try
        End If
        Return oSubsystemsData.GetInternalName(PropertyID)
    End Function

    Public Function GetProperties(ByVal Apllication As String) As DataTable
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.GetProperties_SubSystemsData_Apllication(Apllication)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        End If
        Return oSubsystemsData.GetProperties(Apllication)
    End Function

    ''' <summary>
    ''' Applies the same conversion as SearchSubSystems to a single subsystem's property table. A
    ''' service failure returns Nothing before any unit work. The loop itself has no Try, so a
    ''' Nothing table from the local backend, or any error during conversion, reaches the caller,
    ''' and in that case the Dispose call at the end is not reached.
    ''' </summary>
    Public Function GetSubSystemPropertiesByID(ByVal subsystemId As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As DataTable
        Dim tempTable As DataTable
        If UseWCFService() Then
            Try
                tempTable = returnClientHyDraw32BitDataService.GetSubSystemsProperties(subsystemId)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            tempTable = oSubsystemsData.GetSubSystemProperties(subsystemId)
        End If

        'time was limited, so had to write all code again instead of FUNCTION
        Dim oCADDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim HyDrawUnit As New HyDrawCAD2021_Utility.HyDrawUnits(oCADDoc, False)
        Dim Categories As HyDrawCAD2021_Utility.HyDrawUnits.Units = HyDrawUnit.Categories
        Dim oData As New HyDrawGenData
        Dim categoryID As Integer
        Dim primaryUnit As String
        Dim displayUnit As String
        Dim iCol As Integer
        For iCol = 0 To tempTable.Columns.Count - 1
            Dim PropInternalName As String
            PropInternalName = tempTable.Columns(iCol).ColumnName
            If IsNumericProperty(PropInternalName) Then
                categoryID = GetPropertyUnitCategoryID(PropInternalName)

                ' AndAlso skips the IsUnitCategoryExist lookup for properties without a unit
                ' category.
                If categoryID > 0 AndAlso oData.IsUnitCategoryExist(categoryID) Then
                    If UnitType = HyDrawSystem.Utilities.EnumUnitType.Imperial Then
                        primaryUnit = Categories.UnitCategory(categoryID).PrimaryUnitImperial
                    Else
                        primaryUnit = Categories.UnitCategory(categoryID).PrimaryUnitMetric
                    End If
                    ' As in SearchSubSystems, a failed display-name lookup leaves the column name
                    ' alone but does not stop the value conversion below.
                    Try
                        displayUnit = Categories.UnitCategory(categoryID).UnitByInternalName(primaryUnit).DisplayName
                        If displayUnit.Trim <> String.Empty Then
                            tempTable.Columns(iCol).ColumnName = PropInternalName & " {" & displayUnit & "}"
                        End If
                    Catch
                    End Try
                    Dim iRow As Integer
                    Dim nDoubleValue As Double
                    For iRow = 0 To tempTable.Rows.Count - 1
                        If tempTable.Rows(iRow).Item(iCol).ToString <> String.Empty Then
                            If Double.TryParse(tempTable.Rows(iRow).Item(iCol).ToString, nDoubleValue) Then
                                tempTable.Rows(iRow).Item(iCol) = oData.GetConvertedValueFromDBUnit(nDoubleValue, primaryUnit, categoryID)
                            End If

                        End If
                    Next iRow

                End If
            End If
        Next iCol
        oData.Dispose()
        oData = Nothing
        Return tempTable
    End Function

    ''' <summary>
    ''' Gives Nothing on a service failure.
    ''' </summary>
    Public Function GetManufacturers() As DataTable
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.GetManufacturers_SubSystemsData()
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        End If
        Return oSubsystemsData.GetManufacturers
    End Function

    ''' <summary>
    ''' Display name for the given unit system. unitType reaches both backends, and a service
    ''' failure gives String.Empty.
    ''' </summary>
    Public Function GetPropertyDisplayName(ByVal InternalName As String, ByVal unitType As HyDrawSystem.Utilities.EnumUnitType) As String
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.GetPropertyDisplayName_SubSystemsData_InternalNameUnit(InternalName, unitType)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return String.Empty
            End Try
        End If
        Return oSubsystemsData.GetPropertyDisplayName(InternalName, unitType)
    End Function
    ''' <summary>
    ''' Builds "display{unit}" for a property ID. The ID is first turned into an internal name. The
    ''' service branch then uses the internal-name-only lookup, so there unitType affects only the
    ''' unit suffix. Properties with unit category 0 get no suffix. Example: display "Flow" with
    ''' unit display "l/min" gives "Flow{l/min}", with no space before the brace, unlike the column
    ''' renaming elsewhere. An unresolved unit gives the suffix "{}", because &amp; treats Nothing
    ''' as an empty string.
    ''' </summary>
    Public Function GetPropertyDisplayName(ByVal PropertyID As Integer, ByVal unitType As HyDrawSystem.Utilities.EnumUnitType) As String
        Dim InternalName As String = GetInternalName(PropertyID)
        Dim DisplayName As String
        If UseWCFService() Then
            Try
                DisplayName = returnClientHyDraw32BitDataService.GetPropertyDisplayName_SubSystemsData_InternalName(InternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return String.Empty
            End Try

        Else
            DisplayName = oSubsystemsData.GetPropertyDisplayName(InternalName, unitType)
        End If
        ' This lookup goes to the backend a second time for the same internal name.
        Dim unitCategory As Integer = GetPropertyUnitCategoryID(InternalName)
        If unitCategory = 0 Then
            Return DisplayName
        Else
            Dim strUnit As String = GetPropertyUnitsByCategoryID(unitCategory, unitType)
            Return DisplayName & "{" & strUnit & "}"
        End If
    End Function
    ''' <summary>
    ''' Returns the display name of the category's primary unit for the chosen system. It gives
    ''' String.Empty when that unit cannot be resolved and Nothing when HyDrawUnits yields no
    ''' category for the ID. Unlike the other unit code here, it does not consult
    ''' IsUnitCategoryExist. The HyDrawGenData instance is created and disposed, but the result does
    ''' not depend on it.
    ''' </summary>
    Public Function GetPropertyUnitsByCategoryID(ByVal CategoryID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String

        Dim oCADDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim HyDrawUnit As New HyDrawCAD2021_Utility.HyDrawUnits(oCADDoc, False)


        Dim Categories As HyDrawCAD2021_Utility.HyDrawUnits.Units = HyDrawUnit.Categories
        Dim uCategory As HyDrawCAD2021_Utility.HyDrawUnits.UnitCategory = Categories.UnitCategory(CategoryID)
        If Not uCategory Is Nothing Then

            Dim oData As HyDrawGenData
            Dim strUnit As String
            Dim defaultUnit As String
            Dim displayUnit As String
            ' Any UnitType other than Imperial selects the metric primary unit.
            If UnitType = HyDrawSystem.Utilities.EnumUnitType.Imperial Then
                defaultUnit = uCategory.PrimaryUnitImperial
            Else
                defaultUnit = uCategory.PrimaryUnitMetric
            End If
            oData = New HyDrawGenData
            displayUnit = String.Empty
            Try
                ' If the unit lookup throws, displayUnit keeps the String.Empty set just above.
                displayUnit = uCategory.UnitByInternalName(defaultUnit).DisplayName
            Catch
            End Try

            oData.Dispose()
            HyDrawUnit = Nothing
            Return displayUnit

        Else

            Return Nothing

        End If

    End Function

    ''' <summary>
    ''' Direct lookup by subsystem ID. It gives String.Empty on a service failure.
    ''' </summary>
    Public Function GetDrawingName(ByVal SubSystemID As Integer) As String
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.GetDrawingName_SubSystemID(SubSystemID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return String.Empty
            End Try
        End If
        Return oSubsystemsData.GetDrawingName(SubSystemID)
    End Function

    ''' <summary>
    ''' Write operations report success as a Boolean. In service mode an exception is shown and
    ''' reported as False, the same as a rejected write.
    ''' </summary>
    Public Function InsertMasterPropertyValue(ByVal internalName As String, ByVal PropertyValue As String) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.InsertMasterPropertyValue(internalName, PropertyValue)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.InsertMasterPropertyValue(internalName, PropertyValue)
    End Function

    ''' <summary>
    ''' Removes one value from the property's master list. A service error gives False.
    ''' </summary>
    Public Function DeletePropertyValueFromMaster(ByVal internalName As String, ByVal valueData As String) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.DeletePropertyValueFromMaster(internalName, valueData)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.DeletePropertyValueFromMaster(internalName, valueData)
    End Function

    ''' <summary>
    ''' Replaces oldPropertyValue with newPropertyValue in the master list. A service error gives
    ''' False.
    ''' </summary>
    Public Function UpdateMasterPropertyValue(ByVal internalName As String, ByVal oldPropertyValue As String, ByVal newPropertyValue As String) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.UpdateMasterPropertyValue(internalName, oldPropertyValue, newPropertyValue)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.UpdateMasterPropertyValue(internalName, oldPropertyValue, newPropertyValue)
    End Function

    ''' <summary>
    ''' A service error gives False, the same as a refused insert.
    ''' </summary>
    Public Function AddCategory(ByVal CategoryName As String) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.AddCategory(CategoryName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.AddCategory(CategoryName)
    End Function

    ''' <summary>
    ''' Renames by category ID. It shares its service operation name with the overload below, which
    ''' is keyed by the old name.
    ''' </summary>
    Public Function UpdateCategory(ByVal CategoryID As Integer, ByVal CategoryName As String) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.UpdateCategory(CategoryID, CategoryName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.UpdateCategory(CategoryID, CategoryName)
    End Function

    ''' <summary>
    ''' Overload keyed by the current name instead of the ID. Both overloads map a service error to
    ''' False.
    ''' </summary>
    Public Function UpdateCategory(ByVal OldName As String, ByVal NewName As String) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.UpdateCategory(OldName, NewName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.UpdateCategory(OldName, NewName)
    End Function

    ''' <summary>
    ''' The data type ID, the unit category ID and the three Boolean flags go unchanged to whichever
    ''' backend is active.
    ''' </summary>
    Public Function UpdateProperty(ByVal InternalName As String, ByVal DisplayName As String, ByVal dataType As Integer, ByVal UnitCategoryId As Integer, ByVal UsedWithHydraulic As Boolean, ByVal UsedWithPneumatic As Boolean, ByVal UsedWithElectrical As Boolean) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.UpdateProperty(InternalName, DisplayName, dataType, UnitCategoryId, UsedWithHydraulic, UsedWithPneumatic, UsedWithElectrical)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.UpdateProperty(InternalName, DisplayName, dataType, UnitCategoryId, UsedWithHydraulic, UsedWithPneumatic, UsedWithElectrical)
    End Function


    ''' <summary>
    ''' Stores the ordering key for the property. A service error gives False.
    ''' </summary>
    Public Function UpdateSortKey(ByVal InternalName As String, ByVal sortKey As Integer) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.UpdateSortKey(InternalName, sortKey)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.UpdateSortKey(InternalName, sortKey)
    End Function

    ''' <summary>
    ''' Deletes by ID. A service error gives False.
    ''' </summary>
    Public Function DeleteCategory(ByVal CategoryID As Integer) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.DeleteCategory(CategoryID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.DeleteCategory(CategoryID)
    End Function

    ''' <summary>
    ''' A service error gives False.
    ''' </summary>
    Public Function DeleteSubSystem(ByVal subsystemID As Integer) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.DeleteSubSystem(subsystemID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.DeleteSubSystem(subsystemID)
    End Function
    ''' <summary>
    ''' The SymbolLibrary argument is overwritten with "Subsystems" before use, so the caller's
    ''' value has no effect. The service branch calls the same DeleteSubSystem operation as the
    ''' method above and never sends the two folder arguments. Only the local branch passes the path
    ''' and library name on, to DeleteSubSystemFolder.
    ''' </summary>
    Public Function DeleteSubSystemNEW(ByVal subsystemID As Integer, ByVal SymbolLibraryPath As String, ByVal SymbolLibrary As String) As Boolean
        SymbolLibrary = "Subsystems"
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.DeleteSubSystem(subsystemID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.DeleteSubSystemFolder(subsystemID, SymbolLibraryPath, SymbolLibrary)
    End Function

    ''' <summary>
    ''' Registers a subsystem from plain text fields, without any unit handling. Compare the
    ''' Properties overload further down, which converts values to database units first.
    ''' </summary>
    Public Function AddSubSystem(ByVal DrawingName As String, ByVal Category As String, ByVal ModelCode As String, ByVal Description As String, ByVal Manufacturer As String, ByVal Application As String) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.AddSubSystem_DrawingName(DrawingName, Category, ModelCode, Description, Manufacturer, Application)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.AddSubSystem(DrawingName, Category, ModelCode, Description, Manufacturer, Application)
    End Function

    ''' <summary>
    ''' Looks up a master-table ID by table, column and value. It gives 0 on a service failure.
    ''' GetManufacturerID is its public caller.
    ''' </summary>
    Private Function GetMasterPropertyID(ByVal PropertyTableName As String, ByVal columnName As String, ByVal propertyData As String) As Integer
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.GetMasterPropertyID(PropertyTableName, columnName, propertyData)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return 0
            End Try
        End If
        Return oSubsystemsData.GetMasterPropertyID(PropertyTableName, columnName, propertyData)
    End Function

    ''' <summary>
    ''' In this group of property methods, the subsystem ID is passed as a String. A service error
    ''' gives False.
    ''' </summary>
    Public Function UpdateMandatoryProperty(ByVal PropertyInternalName As String, ByVal subsystemID As String, ByVal Value As String) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.UpdateMandatoryProperty(PropertyInternalName, subsystemID, Value)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.UpdateMandatoryProperty(PropertyInternalName, subsystemID, Value)
    End Function

    ''' <summary>
    ''' A service error gives False.
    ''' </summary>
    Public Function UpdateOptionalProperty(ByVal InternalName As String, ByVal SubSystemID As String, ByVal Value As String) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.UpdateOptionalProperty(InternalName, SubSystemID, Value)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.UpdateOptionalProperty(InternalName, SubSystemID, Value)
    End Function

    ''' <summary>
    ''' A service error gives False.
    ''' </summary>
    Public Function DeleteOptionalProperty(ByVal InternalName As String, ByVal SubSystemID As String) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.DeleteOptionalProperty(InternalName, SubSystemID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.DeleteOptionalProperty(InternalName, SubSystemID)
    End Function

    ''' <summary>
    ''' Checks by display name, whereas IsSubSysPropertyExist checks by internal name. For both, a
    ''' service error reads as False.
    ''' </summary>
    Public Function IsPropertyExist(ByVal DisplayName As String) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.IsPropertyExist(DisplayName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.IsPropertyExist(DisplayName)
    End Function

    ''' <summary>
    ''' A service error reads as False.
    ''' </summary>
    Public Function IsSubSysPropertyExist(ByVal InternalName As String) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.IsSubSysPropertyExist(InternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.IsSubSysPropertyExist(InternalName)
    End Function

    ''' <summary>
    ''' A service error reads as False.
    ''' </summary>
    Public Function IsCategoryExist(ByVal CategoryName As String) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.IsCategoryExist(CategoryName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.IsCategoryExist(CategoryName)
    End Function

    ''' <summary>
    ''' A service error reads as False.
    ''' </summary>
    Public Function IsModelCodeExist(ByVal modelcode As String) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.IsModelCodeExist(modelcode)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.IsModelCodeExist(modelcode)
    End Function

    ''' <summary>
    ''' Reports whether a master-list value is referenced. A service error reads as False.
    ''' </summary>
    Public Function IsMasterPropValueUsed(ByVal PropertyName As String, ByVal Value As String) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.IsMasterPropValueUsed(PropertyName, Value)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.IsMasterPropValueUsed(PropertyName, Value)
    End Function

    ''' <summary>
    ''' In service mode, usage is worked out here rather than by a dedicated operation.
    ''' GetSubSystems is queried with the category, empty manufacturer and model code, application
    ''' ID 0 and the metric unit type, and any returned row counts as used. If the table is Nothing,
    ''' Rows throws, and the Catch turns that into False.
    ''' </summary>
    Public Function IsCategoryUsed(ByVal CategoryName As String) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.GetSubSystems(CategoryName, "", "", 0, HyDrawSystem.Utilities.EnumUnitType.Metric).Rows.Count > 0
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.IsCategoryUsed(CategoryName)
    End Function

    ''' <summary>
    ''' 0 means no unit category. A service failure also gives 0, so the unit conversions then treat
    ''' the property as unitless.
    ''' </summary>
    Public Function GetPropertyUnitCategoryID(ByVal InternalName As String) As Integer
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.GetPropertyUnitCategoryID(InternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return 0
            End Try
        End If
        Return oSubsystemsData.GetPropertyUnitCategoryID(InternalName)
    End Function

    ''' <summary>
    ''' Gives 0 on a service failure. GetPropertySelectionList passes the result straight into
    ''' IsYesNoDataType.
    ''' </summary>
    Public Function GetPropertyDataTypeID(ByVal InternalName As String) As Integer
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.GetPropertyDataTypeID(InternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return 0
            End Try
        End If
        Return oSubsystemsData.GetPropertyDataTypeID(InternalName)
    End Function

    ''' <summary>
    ''' On a service failure, Return Nothing gives the enum's zero value, not a null.
    ''' </summary>
    Public Function GetCurrentDataUnitType() As HyDrawSystem.Utilities.EnumUnitType
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.GetCurrentDataUnitType()
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        End If
        Return oSubsystemsData.GetCurrentDataUnitType
    End Function

    ''' <summary>
    ''' Switches the stored unit system. A service error gives False.
    ''' </summary>
    Public Function SetCurrentUnit(ByVal unitType As HyDrawSystem.Utilities.EnumUnitType) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.SetCurrentUnit_SubSystem(unitType)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.SetCurrentUnit(unitType)
    End Function

    ''' <summary>
    ''' A service error gives False.
    ''' </summary>
    Public Function IsMasterPropertyValueExists(ByVal TableName As String, ByVal FiledName As String, ByVal Value As String) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.IsMasterPropertyValueExists(TableName, FiledName, Value)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.IsMasterPropertyValueExists(TableName, FiledName, Value)
    End Function


    ''' <summary>
    ''' Manufacturer IDs are master-table IDs whose table and column are both named Manufacturer.
    ''' Example: GetManufacturerID("X") calls GetMasterPropertyID("Manufacturer", "Manufacturer",
    ''' "X").
    ''' </summary>
    Public Function GetManufacturerID(ByVal Manufacturer As String) As Integer
        Return GetMasterPropertyID("Manufacturer", "Manufacturer", Manufacturer)
    End Function

    ''' <summary>
    ''' Overload by display name. It differs from the PropertyID overload only in taking a String,
    ''' so a numeric ID held in a String lands here.
    ''' </summary>
    Public Function GetInternalName(ByVal DisplayName As String) As String
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.GetInternalName_DisplayName(DisplayName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return String.Empty
            End Try
        End If
        Return oSubsystemsData.GetInternalName(DisplayName)
    End Function

    ''' <summary>
    ''' Unit-independent form. The PropertyID overload of GetPropertyDisplayName uses the same
    ''' service operation.
    ''' </summary>
    Public Function GetPropertyDisplayName(ByVal internalname As String) As String
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.GetPropertyDisplayName_SubSystemsData_InternalName(internalname)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return String.Empty
            End Try
        End If
        Return oSubsystemsData.GetPropertyDisplayName(internalname)
    End Function

    ''' <summary>
    ''' Returns the ID as a String, or String.Empty on a service failure. GetDrawingName(ModelCode)
    ''' calls the backends directly and stores the ID in an Integer instead.
    ''' </summary>
    Public Function GetSubsystemID(ByVal ModelCode As String) As String
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.GetSubsystemID(ModelCode)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return String.Empty
            End Try
        End If
        Return oSubsystemsData.GetSubsystemID(ModelCode)
    End Function
    ''' <summary>
    ''' Gives String.Empty on a service failure.
    ''' </summary>
    Public Function GetApplicationID(ByVal SubsystemID As Integer) As String
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.GetApplicationID_SubSystem(SubsystemID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return String.Empty
            End Try
        End If
        Return oSubsystemsData.GetApplicationID(SubsystemID)
    End Function

    ''' <summary>
    ''' Reads one custom property value of a subsystem. It gives String.Empty on a service failure.
    ''' </summary>
    Public Function GetCustPropDataBySubSystemID(ByVal subsystemID As String, ByVal PropName As String) As String
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.GetCustPropDataBySubSystemID(subsystemID, PropName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return String.Empty
            End Try
        End If
        Return oSubsystemsData.GetCustPropDataBySubSystemID(subsystemID, PropName)
    End Function

    ''' <summary>
    ''' GetPropertySelectionList reads only the first column of this table, in row order.
    ''' </summary>
    Public Function GetModelPropertyValues(ByVal PropInternalName As String) As DataTable
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.GetModelPropertyValues(PropInternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        End If
        Return oSubsystemsData.GetModelPropertyValues(PropInternalName)
    End Function


    ''' <summary>
    ''' Parameterless form covering all properties. The String overload above narrows the result by
    ''' application.
    ''' </summary>
    Public Function GetProperties() As DataTable
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.GetProperties()
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        End If
        Return oSubsystemsData.GetProperties()
    End Function

    ''' <summary>
    ''' A service error reads as False.
    ''' </summary>
    Public Function IsPropertyUsed(ByVal PropInternalName As String, ByVal AppID As Integer) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.IsPropertyUsed(PropInternalName, AppID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.IsPropertyUsed(PropInternalName, AppID)
    End Function

    ''' <summary>
    ''' A service error reads as False.
    ''' </summary>
    Public Function IsMandatoryProperty(ByVal PropInternalName As String) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.IsMandatoryProperty(PropInternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        End If
        Return oSubsystemsData.IsMandatoryProperty(PropInternalName)
    End Function

    ''' <summary>
    ''' UnitType here is the HyDrawCAD2021_Utility.Settings enum rather than the
    ''' HyDrawSystem.Utilities enum used elsewhere. Unlike SearchSubSystems, no unit conversion is
    ''' applied to the result.
    ''' </summary>
    Public Function GetSubSystems(ByVal Category As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawCAD2021_Utility.Settings.EnumUnitType) As DataTable

        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.GetSubSystems(Category, manufacturer, modelCode, ApplicationID, UnitType)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        End If
        Return oSubsystemsData.GetSubSystems(Category, manufacturer, modelCode, ApplicationID, UnitType)
    End Function

    ''' <summary>
    ''' Gives Nothing, not String.Empty, on a service failure.
    ''' </summary>
    Public Function GetApplicationName(ByVal ApplicationID As Integer) As String
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.GetApplicationName(ApplicationID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        End If
        Return oSubsystemsData.GetApplicationName(ApplicationID)
    End Function

    ''' <summary>
    ''' Hands the table to whichever backend is active. Exit Sub keeps the local call from running
    ''' after a service attempt, including a failed one.
    ''' </summary>
    Private Sub PopulateOptionalProperties(ByRef tempTable As DataTable)
        If UseWCFService() Then
            Try
                returnClientHyDraw32BitDataService.PopulateOptionalProperties(tempTable)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
            End Try
            Exit Sub
        End If
        oSubsystemsData.PopulateOptionalProperties(tempTable)
    End Sub
    ''' <summary>
    ''' Applies one property filter, given as a property name and two values, to DataToFilter. The
    ''' control flow is the same as in PopulateOptionalProperties.
    ''' </summary>
    Private Sub FilterDataByPropertyValue(ByRef DataToFilter As DataTable, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String)
        If UseWCFService() Then
            Try
                returnClientHyDraw32BitDataService.FilterDataByPropertyValue(DataToFilter, param1, param1value1, param1value2)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
            End Try
            Exit Sub
        End If
        oSubsystemsData.FilterDataByPropertyValue(DataToFilter, param1, param1value1, param1value2)

    End Sub
    ''' <summary>
    ''' Fetches a subsystem's properties by full model code, then applies unit post-processing. In
    ''' service mode the template properties go to the service as an array, and an empty template
    ''' returns Nothing without a call. In local mode the template goes to SubSystemsData as it is.
    ''' Numeric results are then renamed and converted exactly as in GetHyDrawSubSystemProperties.
    ''' </summary>
    Public Function GetSubSystemProperties(ByVal CompleteModelcode As String, ByVal unitType As HyDrawSystem.Utilities.EnumUnitType, Optional ByRef SubsystemTypeProp As HyDrawSystem.Properties = Nothing) As HyDrawSystem.Properties
        If UseWCFService() Then
            Try
                ' SubsystemTypeProp is optional but is read directly in service mode. With the
                ' default Nothing this throws, and the Catch shows the message and returns
                ' Nothing.
                Dim PropertyCount As Integer = (SubsystemTypeProp.PropertyCount)
                If PropertyCount > 0 Then
                    Dim CurrentTypeProp(PropertyCount - 1) As HyDrawSystem.PropertySpec

                    ' The service operation takes and returns PropertySpec arrays, so the
                    ' collection is copied out by index. The Int16 counter limits this to 32,767
                    ' entries.
                    For icount As Int16 = 0 To PropertyCount - 1
                        CurrentTypeProp(icount) = SubsystemTypeProp(icount)
                    Next
                    ' Assigning to the function name sets the return value, which the unit loop
                    ' below then reads and edits.
                    GetSubSystemProperties = New HyDrawSystem.Properties
                    Dim clientProp() As HyDrawSystem.PropertySpec = returnClientHyDraw32BitDataService.GetSubSystemProperties(CompleteModelcode, unitType, CurrentTypeProp)
                    For idx As Integer = 0 To clientProp.Length - 1
                        GetSubSystemProperties.AddProperty(clientProp(idx))
                    Next
                Else
                    Return Nothing
                End If

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            ' The empty Properties created here is replaced straight away by the local result.
            GetSubSystemProperties = New HyDrawSystem.Properties
            GetSubSystemProperties = oSubsystemsData.GetSubSystemProperties(CompleteModelcode, unitType, SubsystemTypeProp)
        End If

        Dim oCADDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim HyDrawUnit As New HyDrawCAD2021_Utility.HyDrawUnits(oCADDoc, False)
        Dim Categories As HyDrawCAD2021_Utility.HyDrawUnits.Units = HyDrawUnit.Categories
        Dim DisplaytUnit As String = String.Empty
        Dim dispUnit As String
        Dim defaultUnit As String
        Dim defaulrdUnit As String
        Dim categoryID As Integer
        Dim dispAlterUnit As String
        Dim altDisplayUnit As String = String.Empty
        Dim oData As New HyDrawGenData
        ' Post-processing for both backends. A Numerical property whose UnitCategory HyDrawGenData
        ' knows gets the display name of the requested system's primary unit appended to Name as "
        ' {unit}", and its Value converted from the database unit. Every other property keeps its
        ' Value.
        For Each prop As HyDrawSystem.PropertySpec In GetSubSystemProperties
            If prop.Datatype = HyDrawSystem.PropertySpec.EnumDataType.Numerical Then
                If prop.UnitCategory > 0 Then
                    If oData.IsUnitCategoryExist(prop.UnitCategory) Then
                        ' Any UnitType other than Imperial selects the metric primary and
                        ' alternate units.
                        If unitType = HyDrawSystem.Utilities.EnumUnitType.Imperial Then
                            defaultUnit = Categories.UnitCategory(prop.UnitCategory).PrimaryUnitImperial
                            dispAlterUnit = Categories.UnitCategory(prop.UnitCategory).AlternateUnitImperial

                        Else
                            defaultUnit = Categories.UnitCategory(prop.UnitCategory).PrimaryUnitMetric
                            dispAlterUnit = Categories.UnitCategory(prop.UnitCategory).AlternateUnitMetric
                        End If
                        DisplaytUnit = String.Empty
                        ' If the primary unit lookup throws, DisplaytUnit stays empty and Name is
                        ' left alone. A throw on the alternate lookup comes after DisplaytUnit is
                        ' set and does not undo it.
                        Try
                            DisplaytUnit = Categories.UnitCategory(prop.UnitCategory).UnitByInternalName(defaultUnit).DisplayName
                            altDisplayUnit = Categories.UnitCategory(prop.UnitCategory).UnitByInternalName(dispAlterUnit).DisplayName
                        Catch

                        End Try
                        If DisplaytUnit.Trim <> String.Empty Then prop.Name = prop.Name & " {" & DisplaytUnit & "}"
                        ' The ID passed to the converter is read from the HyDrawUnits category
                        ' object, not copied from prop.UnitCategory.
                        categoryID = Categories.UnitCategory(prop.UnitCategory).ID

                        ' Value is converted whether or not a display name was found for the unit.
                        prop.Value = oData.GetConvertedValueFromDBUnit(prop.Value, defaultUnit, categoryID)
                    Else
                        prop.Value = prop.Value
                    End If
                Else
                    prop.Value = prop.Value
                End If
            Else
                prop.Value = prop.Value
            End If
        Next
        oData.Dispose()
        oData = Nothing
    End Function

    ''' <summary>
    ''' Builds the two fixed template properties. Application is read-only and offers the values
    ''' from HyDrawGenData.GetApplicationList. Category takes its values from the master list. Each
    ''' starts with InitalValue equal to its Value.
    ''' </summary>
    Private Function PopulateTypeProps(ByVal Application As String, ByVal Category As String) As HyDrawSystem.Properties
        Dim tempTypeProp As New HyDrawSystem.Properties
        Dim tempProp As New HyDrawSystem.PropertySpec
        tempProp.InternalName = "Application"
        tempProp.Name = oResManager.GetString("Application")
        tempProp.Value = Application
        tempProp.InitalValue = tempProp.Value
        tempProp.IsReadonly = True
        Dim Data As New HyDrawGenData
        ' The HyDrawGenData instance is used only for this list and is disposed immediately after.
        tempProp.SelectionList = Data.GetApplicationList
        Data.Dispose()
        tempTypeProp.AddProperty(tempProp)
        tempProp = Nothing
        tempProp = New HyDrawSystem.PropertySpec()
        tempProp.InternalName = "Category"
        tempProp.Name = oResManager.GetString("Category")
        tempProp.Value = Category
        tempProp.InitalValue = tempProp.Value
        tempProp.ValueFromMasterList = True
        tempTypeProp.AddProperty(tempProp)
        tempProp = Nothing

        Return tempTypeProp
    End Function

    ''' <summary>
    ''' Fetches the property template for an application. In service mode, the caller's
    ''' SubsystemTypeProp is replaced through ByRef by PopulateTypeProps(Application, String.Empty).
    ''' It therefore always comes back with exactly two entries, and the zero-count branch does not
    ''' return there. In local mode the caller's object goes on to SubSystemsData as given. The same
    ''' unit post-processing as in GetSubSystemProperties follows.
    ''' </summary>
    Public Function GetHyDrawSubSystemProperties(ByVal Application As String, ByRef SubsystemTypeProp As HyDrawSystem.Properties, ByVal unitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.Properties
        If UseWCFService() Then
            Try
                '///////////////////////////PopulateTypeProps///////////
                SubsystemTypeProp = PopulateTypeProps(Application, String.Empty)
                '///////////////////////////PopulateTypeProps///////////

                Dim PropertyCount As Integer = (SubsystemTypeProp.PropertyCount)
                If PropertyCount > 0 Then
                    Dim CurrentTypeProp(PropertyCount - 1) As HyDrawSystem.PropertySpec

                    For icount As Int16 = 0 To PropertyCount - 1
                        CurrentTypeProp(icount) = SubsystemTypeProp(icount)
                    Next
                    GetHyDrawSubSystemProperties = New HyDrawSystem.Properties
                    ' The two template properties go to the service as an array, and the returned
                    ' array is wrapped back into a new Properties.
                    Dim clientProp() As HyDrawSystem.PropertySpec = returnClientHyDraw32BitDataService.GetHyDrawSubSystemProperties(Application, CurrentTypeProp, unitType)
                    For idx As Integer = 0 To clientProp.Length - 1
                        GetHyDrawSubSystemProperties.AddProperty(clientProp(idx))
                    Next
                Else
                    Return Nothing
                End If

            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            GetHyDrawSubSystemProperties = New HyDrawSystem.Properties
            GetHyDrawSubSystemProperties = oSubsystemsData.GetHyDrawSubSystemProperties(Application, SubsystemTypeProp, unitType)
        End If

        Dim oCADDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim HyDrawUnit As New HyDrawCAD2021_Utility.HyDrawUnits(oCADDoc, False)
        Dim Categories As HyDrawCAD2021_Utility.HyDrawUnits.Units = HyDrawUnit.Categories
        Dim DisplaytUnit As String = String.Empty
        Dim dispUnit As String
        Dim defaultUnit As String
        Dim defaulrdUnit As String
        Dim categoryID As Integer
        Dim dispAlterUnit As String
        Dim altDisplayUnit As String = String.Empty
        Dim oData As New HyDrawGenData
        ' Same unit handling as the loop in GetSubSystemProperties, kept as separate code, so a
        ' change to one usually needs the same change to the other.
        For Each prop As HyDrawSystem.PropertySpec In GetHyDrawSubSystemProperties
            If prop.Datatype = HyDrawSystem.PropertySpec.EnumDataType.Numerical Then
                If prop.UnitCategory > 0 Then
                    If oData.IsUnitCategoryExist(prop.UnitCategory) Then
                        If unitType = HyDrawSystem.Utilities.EnumUnitType.Imperial Then
                            defaultUnit = Categories.UnitCategory(prop.UnitCategory).PrimaryUnitImperial
                            dispAlterUnit = Categories.UnitCategory(prop.UnitCategory).AlternateUnitImperial

                        Else
                            defaultUnit = Categories.UnitCategory(prop.UnitCategory).PrimaryUnitMetric
                            dispAlterUnit = Categories.UnitCategory(prop.UnitCategory).AlternateUnitMetric
                        End If
                        DisplaytUnit = String.Empty
                        Try
                            DisplaytUnit = Categories.UnitCategory(prop.UnitCategory).UnitByInternalName(defaultUnit).DisplayName
                            altDisplayUnit = Categories.UnitCategory(prop.UnitCategory).UnitByInternalName(dispAlterUnit).DisplayName
                        Catch

                        End Try
                        If DisplaytUnit.Trim <> String.Empty Then prop.Name = prop.Name & " {" & DisplaytUnit & "}"
                        categoryID = Categories.UnitCategory(prop.UnitCategory).ID

                        prop.Value = oData.GetConvertedValueFromDBUnit(prop.Value, defaultUnit, categoryID)
                    Else
                        prop.Value = prop.Value
                    End If
                Else
                    prop.Value = prop.Value
                End If
            Else
                prop.Value = prop.Value
            End If
        Next
        oData.Dispose()
        oData = Nothing
    End Function

    ''' <summary>
    ''' In service mode a failure is shown and the function ends without a Return, so it yields
    ''' False, the Boolean default. Callers then treat the property as non-numeric and skip unit
    ''' conversion.
    ''' </summary>
    Public Function IsNumericProperty(ByVal InternalName As String) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.IsNumericProperty_SubSystem(InternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
            End Try
        Else
            Return oSubsystemsData.IsNumericProperty(InternalName)
        End If
    End Function

    ''' <summary>
    ''' Local mode calls SubSystemsData.IsNumericProperty with the data type ID, while service mode
    ''' calls IsNumericDataType_SubSystem. A service failure yields False, the Boolean default.
    ''' </summary>
    Public Function IsNumericDataType(ByVal PropertyDataTypeID As Integer) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.IsNumericDataType_SubSystem(PropertyDataTypeID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
            End Try
        Else
            Return oSubsystemsData.IsNumericProperty(PropertyDataTypeID)
        End If
    End Function

    ''' <summary>
    ''' Local mode calls IsYesNoProperty with the data type ID. A service failure yields False, so
    ''' GetPropertySelectionList falls back to the value list.
    ''' </summary>
    Public Function IsYesNoDataType(ByVal PropertyDataTypeID As Integer) As Boolean
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.IsYesNoDataType_SubSystem(PropertyDataTypeID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
            End Try
        Else
            Return oSubsystemsData.IsYesNoProperty(PropertyDataTypeID)
        End If
    End Function
    ''' <summary>
    ''' Saves edited property values for an existing subsystem. The properties are sent as given,
    ''' without the to-database unit conversion that AddSubSystem applies. In service mode an empty
    ''' collection returns False without a call, and a failure returns False through the Boolean
    ''' default after the message.
    ''' </summary>
    Public Function UpdatesubSystem(ByVal subsystemData As HyDrawSystem.Properties, ByVal IDModelCode As Integer, ByVal Category As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As Boolean
        If UseWCFService() Then
            Try
                Dim CurrentTypeProp() As HyDrawSystem.PropertySpec
                Dim PropertyCount As Integer = (subsystemData.PropertyCount)
                If PropertyCount > 0 Then
                    ReDim CurrentTypeProp(PropertyCount - 1)
                    For icount As Int16 = 0 To PropertyCount - 1
                        CurrentTypeProp(icount) = subsystemData(icount)
                    Next
                    Return (returnClientHyDraw32BitDataService.UpdatesubSystem(CurrentTypeProp, IDModelCode, Category, UnitType))
                Else
                    Return False
                End If
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
            End Try
        Else
            Return oSubsystemsData.UpdatesubSystem(subsystemData, IDModelCode, Category, UnitType)
        End If
    End Function
    ''' <summary>
    ''' Converts the entered values to database units first. It works on the copies from
    ''' ChangePropValueToDataBaseUnit, so subsystemData keeps its displayed values, and then stores
    ''' them through either backend. In service mode an empty collection returns False, and a
    ''' service failure also ends in False.
    ''' </summary>
    Public Function AddSubSystem(ByVal subsystemData As HyDrawSystem.Properties, ByVal DrawingName As String, ByVal Application As String, ByVal Category As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As Boolean
        Dim tempProp As HyDrawSystem.Properties = ChangePropValueToDataBaseUnit(subsystemData, UnitType)
        If UseWCFService() Then
            Try
                Dim CurrentTypeProp() As HyDrawSystem.PropertySpec

                Dim PropertyCount As Integer = (tempProp.PropertyCount)
                If PropertyCount > 0 Then
                    ReDim CurrentTypeProp(PropertyCount - 1)
                    For icount As Int16 = 0 To PropertyCount - 1
                        CurrentTypeProp(icount) = tempProp(icount)
                    Next
                    Return (returnClientHyDraw32BitDataService.AddSubSystem_subsystemData(CurrentTypeProp, DrawingName, Application, Category, UnitType))
                Else
                    Return False
                End If
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
            End Try
        Else
            Return oSubsystemsData.AddSubSystem(tempProp, DrawingName, Application, Category, UnitType)
        End If
    End Function

    ''' <summary>
    ''' Returns the values to offer for a property. Yes/No data types get the two localized words.
    ''' Otherwise the first column of GetModelPropertyValues is used, and when there are more than
    ''' five rows only the last five are kept, unless the property is Manufacturer or Category.
    ''' Example: eight rows for a plain property give startIndex 3, an upper bound of 8 - 4 = 4, and
    ''' rows 3 to 7; for Manufacturer all eight are returned. No table or no rows gives Nothing.
    ''' </summary>
    Public Function GetPropertySelectionList(ByVal PropInternalName As String) As String()

        ' Two backend lookups: the property's data type ID, then whether that ID is Yes/No. A
        ' failure gives 0 from the first and False from the second, so control falls to the value
        ' list.
        If IsYesNoDataType(GetPropertyDataTypeID(PropInternalName)) Then
            Dim listYesNo(0 To 1) As String
            listYesNo(0) = oResManager.GetString("Yes")
            listYesNo(1) = oResManager.GetString("No")
            Return listYesNo
        Else
            Dim dt As DataTable = GetModelPropertyValues(PropInternalName)
            If Not dt Is Nothing Then
                Dim selectionList() As String
                Dim startIndex As Integer = 0
                If dt.Rows.Count > 5 Then
                    If IsPRopertyHasMasterList(PropInternalName) = False Then
                        startIndex = dt.Rows.Count - 5
                    End If
                End If
                If dt.Rows.Count > 0 Then
                    ' The upper bound is count minus startIndex minus one, which gives exactly
                    ' count - startIndex slots for rows startIndex through the last.
                    ReDim selectionList(dt.Rows.Count - (startIndex + 1))
                    Dim ip As Integer = 0
                    For i As Integer = startIndex To dt.Rows.Count - 1
                        ' Only column 0 of each row is read.
                        selectionList(ip) = dt.Rows(i)(0)
                        ip = ip + 1
                    Next
                    Return selectionList
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End If

    End Function

    ''' <summary>
    ''' Declared without As, so it returns an Object holding a Boolean. It is True only for
    ''' Manufacturer and Category, whose full value lists GetPropertySelectionList keeps.
    ''' </summary>
    Private Function IsPRopertyHasMasterList(ByVal PropInternalName As String)
        If PropInternalName = "Manufacturer" Then
            Return True
        Else
            If PropInternalName = "Category" Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Checks that ModelCode, Description and Manufacturer all have values and returns True only
    ''' when none is empty. MissingDataNames receives the missing fields as lowercased resource
    ''' texts in sentence form: commas between them and the "And" text before the last. Example,
    ''' with texts m, d and f all missing: MissingDataNames grows to "m, d, f", while
    ''' MissingDataName1 ends as "m, d and f", which is what the caller gets. With only d and f
    ''' missing, the caller gets "d and f".
    ''' </summary>
    Public Function ValidateForRequiredData(ByVal oCompData As HyDrawSystem.Properties, ByRef MissingDataNames As String) As Boolean
        MissingDataNames = String.Empty
        Dim MissingDataName1 As String = String.Empty
        ' All three keys must exist in oCompData, since Item is read directly for each one.
        If oCompData.Item("ModelCode").Value = String.Empty Then
            MissingDataNames = oResManager.GetString("ModelCode").ToLowerInvariant
            MissingDataName1 = MissingDataNames
        End If
        If oCompData.Item("Description").Value = String.Empty Then
            If MissingDataNames = String.Empty Then
                MissingDataNames = oResManager.GetString("Description").ToLowerInvariant
                MissingDataName1 = MissingDataNames
            Else
                MissingDataName1 = MissingDataNames & " " & oResManager.GetString("And").ToLowerInvariant & " " & oResManager.GetString("Description").ToLowerInvariant
                MissingDataNames = MissingDataNames & ", " & oResManager.GetString("Description").ToLowerInvariant
            End If
        End If
        If oCompData.Item("Manufacturer").Value = String.Empty Then
            If MissingDataNames = String.Empty Then
                MissingDataNames = oResManager.GetString("Manufacturer").ToLowerInvariant
                MissingDataName1 = MissingDataNames
            Else
                MissingDataName1 = MissingDataNames & " " & oResManager.GetString("And").ToLowerInvariant & " " & oResManager.GetString("Manufacturer").ToLowerInvariant
                MissingDataNames = MissingDataNames & ", " & oResManager.GetString("Manufacturer").ToLowerInvariant
            End If
        End If
        ' The comma-only list only serves to build the next entry. The version with "and" replaces
        ' it here before returning.
        MissingDataNames = MissingDataName1

        If MissingDataNames = String.Empty Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Reverse of the read-side conversion. Each property is first copied into a new PropertySpec
    ''' holding InternalName, Name, SortKey, Value, Visible, Datatype, Displayable, DesignProperty
    ''' and UnitCategory, so the caller's collection is not edited. Fields outside that list, such
    ''' as SelectionList or IsReadonly, are not carried over. Every Numerical property with a known
    ''' unit category then has its Value converted from the UnitType primary unit to the database
    ''' unit.
    ''' </summary>
    Private Function ChangePropValueToDataBaseUnit(ByVal oProp As HyDrawSystem.Properties, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.Properties
        Dim oCADDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim HyDrawUnit As New HyDrawCAD2021_Utility.HyDrawUnits(oCADDoc, False)
        Dim Categories As HyDrawCAD2021_Utility.HyDrawUnits.Units = HyDrawUnit.Categories
        Dim oData As New HyDrawGenData
        Dim newProp As New HyDrawSystem.Properties
        For Each prop As HyDrawSystem.PropertySpec In oProp
            Dim TmpProp As New HyDrawSystem.PropertySpec
            TmpProp.InternalName = prop.InternalName
            TmpProp.Name = prop.Name
            TmpProp.SortKey = prop.SortKey
            TmpProp.Value = prop.Value
            TmpProp.Visible = prop.Visible
            TmpProp.Datatype = prop.Datatype
            TmpProp.Displayable = prop.Displayable
            TmpProp.DesignProperty = prop.DesignProperty
            TmpProp.UnitCategory = prop.UnitCategory
            newProp.AddProperty(TmpProp)
        Next

        ' Name keeps any " {unit}" suffix added on the read side; only Value changes here.
        For Each prop As HyDrawSystem.PropertySpec In newProp
            Dim dbUnit As String
            Dim categoryID As Integer
            If prop.Datatype = HyDrawSystem.PropertySpec.EnumDataType.Numerical Then
                If prop.UnitCategory > 0 Then
                    If oData.IsUnitCategoryExist(prop.UnitCategory) Then
                        If UnitType = HyDrawSystem.Utilities.EnumUnitType.Imperial Then
                            dbUnit = Categories.UnitCategory(prop.UnitCategory).PrimaryUnitImperial

                        Else
                            dbUnit = Categories.UnitCategory(prop.UnitCategory).PrimaryUnitMetric

                        End If
                        ' As on the read side, the category ID comes from the HyDrawUnits category
                        ' object.
                        categoryID = Categories.UnitCategory(prop.UnitCategory).ID
                        ' The value is converted from the primary unit of the chosen system to the
                        ' database unit, the opposite of GetConvertedValueFromDBUnit in the read
                        ' methods.
                        prop.Value = oData.GetConvertedValueToDBUnit(prop.Value, dbUnit, categoryID)
                    Else
                        prop.Value = prop.Value
                    End If
                Else
                    prop.Value = prop.Value
                End If
            Else
                prop.Value = prop.Value
            End If
        Next

        oData.Dispose()
        oData = Nothing

        Return newProp
    End Function

    ''' <summary>
    ''' Unit text for a property by internal name. The backend computes it, not HyDrawUnits as in
    ''' GetPropertyUnitsByCategoryID. A service failure gives String.Empty.
    ''' </summary>
    Public Function GetPropertyUnits(ByVal InternalName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String
        If UseWCFService() Then
            Try
                Return returnClientHyDraw32BitDataService.GetPropertyUnits_SubSystem(InternalName, UnitType)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return String.Empty
            End Try
        Else
            Return oSubsystemsData.GetPropertyUnits(InternalName, UnitType)
        End If
    End Function


End Class
