' Gives the CAD application one facade over its general data: applications, libraries, unit
' categories, units and conversion factors. The data comes either from a 32-bit data service
' reached through a WCF client or from an in-process data manager opened on the utility's data
' path. The constructor asks UseWCFService() once and creates only one of the two backends, and
' the data methods ask it again before forwarding, so its answer must stay the same for the
' object's lifetime. Service-side exceptions are shown in a message box and replaced by a fallback
' value, while local exceptions reach the caller. The conversion methods build on the lookups:
' precision, category, internal names and factors are fetched on each call, and the result is
' rounded twice.
Imports HyDrawDataManagerForApp
Imports HyDrawSystem.Utilities

''' <summary>
''' Holds at most one live backend, the service client in service mode or the local data manager
''' otherwise; the other field stays Nothing, so a member that reaches it throws
''' NullReferenceException.
''' </summary>
Public Class HyDrawGenData
    Implements IDisposable
    ''' <summary>
    ''' Local data manager; assigned only when the constructor takes the non-service branch, and
    ''' released in Dispose.
    ''' </summary>
    Private oHyDrawData As HyDrawDataManagerForApp.HyDrawGenData
    ''' <summary>
    ''' Service proxy; created in the constructor in service mode and left in whatever state opening
    ''' reached if opening failed.
    ''' </summary>
    Private clientHyDraw32BitDataService As HyDraw32BitDataService.HyDrawCAD80032BitDataServiceClient
    ''' <summary>
    ''' Guards the managed cleanup so the service connection is closed at most once; it is set only
    ''' when Dispose runs with disposing True.
    ''' </summary>
    Private disposed As Boolean = False
    ''' <summary>
    ''' Supplies the localized message texts, by key, for the message boxes shown on service errors.
    ''' </summary>
    Private oResManager As New RenneRo.ResManager

    ''' <summary>
    ''' Dispose pattern: with disposing True an opened channel first gets
    ''' CloseConnection_HyDrawGenData, which ends the session that OpenConnection_HyDrawGenData
    ''' began in the constructor, and then a graceful Close.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not disposed Then
            If disposing Then
                If UseWCFService() Then
                    ' The state is checked first because Close on a channel that is not Opened,
                    ' for example one Faulted after a failed call, throws instead of closing.
                    If Not clientHyDraw32BitDataService Is Nothing AndAlso clientHyDraw32BitDataService.State = System.ServiceModel.CommunicationState.Opened Then
                        clientHyDraw32BitDataService.CloseConnection_HyDrawGenData()
                        clientHyDraw32BitDataService.Close()
                    ElseIf Not clientHyDraw32BitDataService Is Nothing Then
                        ' A channel that is not open, such as a faulted one, is aborted.
                        clientHyDraw32BitDataService.Abort()
                    End If
                End If
                disposed = True
            End If
        End If
        ' The local manager is disposed outside the guard on each call; clearing the field to
        ' Nothing is what stops a repeated Dispose from disposing it twice.
        If Not oHyDrawData Is Nothing Then
            oHyDrawData.Dispose()
            oHyDrawData = Nothing
        End If
    End Sub 'Dispose

    Public Shared Sub Log(ByVal str As String)


    End Sub

    ''' <summary>
    ''' Builds exactly one backend from the utility's DataPath. In service mode a failure to open is
    ''' reported in a message box and swallowed, so construction still succeeds and later calls fail
    ''' and return their fallback values.
    ''' </summary>
    Public Sub New()


        ' CUtility is needed here only for DataPath and, in local mode, to hand to the data
        ' manager; the reference is dropped at the end.
        Dim oUT As New HyDrawCAD2021_Utility.CUtility
        If UseWCFService() Then
            clientHyDraw32BitDataService = HyDrawDataServiceClientConfigurator.GetConfiguredClient32BitService()
            Try
                ' Open must come before OpenConnection_HyDrawGenData, which passes this machine's
                ' data path to the service for the session.
                clientHyDraw32BitDataService.Open()
                clientHyDraw32BitDataService.OpenConnection_HyDrawGenData(oUT.DataPath)
            Catch ex As Exception
                ' Exceptions are matched by type name, so ProtocolException and
                ' EndpointNotFoundException get the restart-service text and any other type,
                ' including subclasses with other names, gets the generic error text.
                If ex.GetType().Name = "ProtocolException" Or ex.GetType().Name = "EndpointNotFoundException" Then
                    MsgBox(oResManager.GetString("ErrorInConnectingToWindowsServiceHyDraw32BitDataServicePleaseRestartService"), , "HyDraw GenData")
                Else
                    MsgBox(oResManager.GetString("Error") & ex.Message)
                End If
            End Try
        Else
            oHyDrawData = New HyDrawDataManagerForApp.HyDrawGenData(oUT.DataPath, oUT)
        End If
        oUT = Nothing
    End Sub

    ''' <summary>
    ''' Runs the managed cleanup and tells the garbage collector not to finalize this object.
    ''' </summary>
    Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub 'Dispose

    ''' <summary>
    ''' Pattern shared by the forwarding methods below: in service mode any exception from the proxy
    ''' is shown with the localized Error prefix and replaced by a fallback, Nothing here, so
    ''' callers must check for it; in local mode exceptions reach the caller unchanged.
    ''' </summary>
    Public Function GetApplications() As DataTable
        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetApplications()
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oHyDrawData.GetApplications
        End If
    End Function

    'To Get List of Libraries and Their Details
    Public Function GetLibraryDetailsList() As DataTable
        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetLibraryDetailsList()
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oHyDrawData.GetLibraryDetailsList
        End If
    End Function

    ''' <summary>
    ''' On a service error the result is Nothing, not an empty table.
    ''' </summary>
    Public Function GetLibraryDetail(ByVal LibraryID As Integer) As DataTable
        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetLibraryDetail(LibraryID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oHyDrawData.GetLibraryDetail(LibraryID)
        End If
    End Function


    ''' <summary>
    ''' A service error yields String.Empty, which the caller cannot tell apart from a library whose
    ''' name is empty.
    ''' </summary>
    Public Function GetLibraryName(ByVal libraryID As Integer) As String
        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetLibraryName(libraryID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return String.Empty
            End Try
        Else
            Return oHyDrawData.GetLibraryName(libraryID)
        End If
    End Function


    Public Function GetApplicationList() As String()
        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetApplicationList()
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oHyDrawData.GetApplicationList()
        End If
    End Function


    ''' <summary>
    ''' 0 is the service-error fallback, the same value a caller would get for a parent ID of 0.
    ''' </summary>
    Public Function GetParentLibraryID(ByVal libraryName As String) As Integer
        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetParentLibraryID(libraryName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return 0
            End Try
        Else
            Return oHyDrawData.GetParentLibraryID(libraryName)
        End If
    End Function

    Public Function GetLibraryID(ByVal libraryName As String) As Integer
        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetLibraryID(libraryName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return 0
            End Try
        Else
            Return oHyDrawData.GetLibraryID(libraryName)
        End If
    End Function

    ''' <summary>
    ''' Looks up an application's ID from its name; 0 is returned when the service call throws.
    ''' </summary>
    Public Function GetApplicationID(ByVal application As String) As Integer
        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetApplicationID(application)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return 0
            End Try
        Else
            Return oHyDrawData.GetApplicationID(application)
        End If
    End Function


    Public Function GetApplicationName(ByVal applicationID As Integer) As String
        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetApplicationName(applicationID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return String.Empty
            End Try
        Else
            Return oHyDrawData.GetApplicationName(applicationID)
        End If
    End Function


    ''' <summary>
    ''' The flag comes back as an Integer, not a Boolean; a service error gives 0.
    ''' </summary>
    Public Function IsEvalLibrary(ByVal libraryName As String) As Integer
        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.IsEvalLibrary(libraryName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return 0
            End Try
        Else
            Return oHyDrawData.IsEvalLibrary(libraryName)
        End If
    End Function

    ''' <summary>
    ''' The backends use different member names for this lookup: the service's
    ''' GetCategoryIDByInternalName_HydrawData and the manager's GetUnitCategoryIDByInterName.
    ''' </summary>
    Public Function GetCategoryIDByInternalName(ByVal Internalname As String) As Integer
        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetCategoryIDByInternalName_HydrawData(Internalname)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return 0
            End Try
        Else
            Return oHyDrawData.GetUnitCategoryIDByInterName(Internalname)
        End If
    End Function

    ''' <summary>
    ''' Converts between units given as display strings: each string is resolved to an ID with
    ''' GetUnitID and the integer overload does the work. An empty value returns String.Empty
    ''' without any lookup.
    ''' </summary>
    Public Function GetConvertedValue(ByVal oValue As String, ByVal FromProp As String, ByVal ToProp As String) As String
        If Not oValue = "" Then
            Dim FromUnitid As Integer = GetUnitID(FromProp)
            Dim ToUnitid As Integer = GetUnitID(ToProp)
            Return GetConvertedValue(oValue, FromUnitid, ToUnitid)
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Converts by unit IDs. Precision comes from the target unit and the category from the source
    ''' unit only. Temperature needs offsets and is handled by formula, every other category by one
    ''' factor. Any exception, such as an unparsable value, is swallowed and String.Empty returned.
    ''' </summary>
    Public Function GetConvertedValue(ByVal oValue As String, ByVal FromPropId As Integer, ByVal ToPropID As Integer) As String
        Try
            If Not oValue = "" Then
                Dim factor, result As Double
                Dim precision As Integer
                precision = GetUnitPrecision(ToPropID)
                Dim UnitCategory As String
                UnitCategory = GetUnitCatInternalName(FromPropId)
                'handles degree fahrenheit conversions
                If UnitCategory = "Temperature" Then
                    Dim UnitInternalName, UnitToInternalName As String
                    UnitInternalName = GetUnitInternalName(FromPropId)
                    UnitToInternalName = GetUnitInternalName(ToPropID)
                    ' A value whose unit none of the formulas below change keeps its value.
                    result = CDbl(oValue)
                    ' The temperature value is read with CDbl, which follows the current culture,
                    ' whereas the factor branch below swaps commas for dots and parses with the
                    ' invariant culture.
                    If UnitInternalName = "degreecelsius" Then
                        If UnitToInternalName = "degreefahrenheit" Then
                            ' Example: 100 degreecelsius to degreefahrenheit gives 100 * 1.8 + 32
                            ' = 212, which the band rounding below keeps at 0 decimals.
                            result = CDbl(oValue) * 1.8 + 32
                            result = Math.Round(result, precision)
                        ElseIf UnitToInternalName = "kelvin" Then
                            result = CDbl(oValue) + 273.15
                            result = Math.Round(result, precision)
                        End If
                    ElseIf UnitInternalName = "degreefahrenheit" Then
                        If UnitToInternalName = "degreecelsius" Then
                            ' Example: 212 degreefahrenheit to degreecelsius gives (212 - 32) /
                            ' 1.8 = 100.
                            result = (CDbl(oValue) - 32) / 1.8
                            result = Math.Round(result, precision)
                        ElseIf UnitToInternalName = "kelvin" Then
                            result = (CDbl(oValue) - 32) / 1.8 + 273.15
                            result = Math.Round(result, precision)
                        End If
                    ElseIf UnitInternalName = "kelvin" Then
                        If UnitToInternalName = "degreecelsius" Then
                            ' Example: 273.15 kelvin to degreecelsius gives 0, which falls into
                            ' the below-1 band and is rounded to 3 decimals.
                            result = (CDbl(oValue) - 273.15)
                            result = Math.Round(result, precision)
                        ElseIf UnitToInternalName = "degreefahrenheit" Then
                            result = (CDbl(oValue) - 273.15) * 1.8 + 32
                            result = Math.Round(result, precision)
                        End If
                    End If
                Else
                    ' A comma is turned into a dot before the string is parsed for the
                    ' multiplication, e.g. "1,5" with a factor of 25.4 gives 38.1.
                    oValue = oValue.Replace(",", ".")
                    ' Example: with a factor of 25.4 and a target precision of 1, the value 2
                    ' becomes 50.8, which the 10-to-100 band below keeps at one decimal.
                    factor = GetUnitConversionFactor(FromPropId, ToPropID)
                    result = Math.Round(Double.Parse(oValue, Globalization.CultureInfo.InvariantCulture) * factor, precision)
                End If
                ' Second rounding by magnitude: 100 and up to 0 decimals, 10 to under 100 to 1, 1
                ' to under 10 to 2, and below 1, every negative value included, to 3, so 1234.567
                ' becomes 1235. The result keeps at most the smaller of this count and the unit
                ' precision. The Double is turned into a String with the current culture. A NaN
                ' result matches no band and falls through to String.Empty.
                If result >= 100 Then
                    Return Math.Round(result, 0)
                ElseIf 10 <= result And result < 100 Then
                    Return Math.Round(result, 1)
                ElseIf 1 <= result And result < 10 Then
                    Return Math.Round(result, 2)
                ElseIf 1 > result Then
                    Return Math.Round(result, 3)
                End If
            End If
        Catch ex As Exception
        End Try
        Return String.Empty
    End Function


    ''' <summary>
    ''' Converts a value stored in the category's default unit into the unit named by
    ''' PropInternalName. When both IDs match, the input string is returned untouched and unrounded.
    ''' An empty value falls to the end and returns Nothing, not String.Empty.
    ''' </summary>
    Public Function GetConvertedValueFromDBUnit(ByVal oValue As String, ByVal PropInternalName As String, ByVal UnitCategoryID As Integer) As String
        If Not oValue = "" Then
            ' The one-argument GetDefaultUnitID picks the category's imperial or metric default
            ' according to the current unit type.
            Dim dbUnitid As Integer = GetDefaultUnitID(UnitCategoryID)
            Dim FromUnitid As Integer = GetUnitIDByInternalName(PropInternalName)
            If Not dbUnitid = FromUnitid Then
                Return GetConvertedValue(oValue, dbUnitid, FromUnitid)
            Else
                Return oValue
            End If
        Else
        End If
    End Function

    ''' <summary>
    ''' Reverse of GetConvertedValueFromDBUnit: converts from the property's unit into the
    ''' category's default unit and returns the input unchanged when both are the same unit.
    ''' </summary>
    Public Function GetConvertedValueToDBUnit(ByVal oValue As String, ByVal PropInternalName As String, ByVal UnitCategoryID As Integer) As String
        If Not oValue = "" Or Not oValue.ToString = "0" Then
            Dim dbUnitid As Integer = GetDefaultUnitID(UnitCategoryID)
            Dim FromUnitid As Integer = GetUnitIDByInternalName(PropInternalName)
            If Not FromUnitid = dbUnitid Then
                Return GetConvertedValue(oValue, FromUnitid, dbUnitid)
            Else
                Return oValue
            End If
        Else
        End If
    End Function

    ''' <summary>
    ''' Same factor conversion and magnitude rounding as the non-temperature branch of
    ''' GetConvertedValue, but the category is never looked up, so temperature units get only their
    ''' factor and no offset.
    ''' </summary>
    Public Function GetConvertedValueForPipeNTube(ByVal oValue As String, ByVal FromPropId As Integer, ByVal ToPropID As Integer) As String
        Try

            If Not oValue = "" Then
                Dim factor, result As Double
                Dim precision As Integer
                precision = GetUnitPrecision(ToPropID)
                oValue = oValue.Replace(",", ".")
                factor = GetUnitConversionFactor(FromPropId, ToPropID)
                result = Math.Round(Double.Parse(oValue, Globalization.CultureInfo.InvariantCulture) * factor, precision)
                If result >= 100 Then
                    Return Math.Round(result, 0)
                ElseIf 10 <= result And result < 100 Then
                    Return Math.Round(result, 1)
                ElseIf 1 <= result And result < 10 Then
                    Return Math.Round(result, 2)
                ElseIf 1 > result Then
                    Return Math.Round(result, 3)
                End If
            End If
        Catch ex As Exception
        End Try
        Return String.Empty
    End Function


    ''' <summary>
    ''' Returns the default unit ID of a category for the given unit type as a String; the
    ''' one-argument overload further down calls this in service mode and converts the result to
    ''' Integer.
    ''' </summary>
    Public Function GetDefaultUnitID(ByVal UnitCategoryID As Integer, ByVal UnitType As EnumUnitType) As String

        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetDefaultUnitID_ByCategoryID(UnitCategoryID, UnitType)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return String.Empty
            End Try
        Else
            Return oHyDrawData.GetDefaultUnitID(UnitCategoryID, UnitType)
        End If
    End Function

    Public Function GetDefaultUnit(ByVal categoryName As String, ByVal UnitType As EnumUnitType) As String
        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetDefaultUnit_categoryName(categoryName, UnitType)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return String.Empty
            End Try
        Else
            Return oHyDrawData.GetDefaultUnit(categoryName, UnitType)
        End If
    End Function

    ''' <summary>
    ''' Stores the imperial and the metric default of a category in one call; False is also what the
    ''' caller gets when the service call throws.
    ''' </summary>
    Public Function SetDefaultUnit(ByVal categoryID As Integer, ByVal ImperialUnitID As Integer, ByVal MetricUnitID As Integer) As Boolean
        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.SetDefaultUnit(categoryID, ImperialUnitID, MetricUnitID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        Else
            Return oHyDrawData.SetDefaultUnit(categoryID, ImperialUnitID, MetricUnitID)
        End If
    End Function
    ''' <summary>
    ''' The name and ID overloads map to two differently named service members but to one overloaded
    ''' local isUnitCategoryExists.
    ''' </summary>
    Public Function IsUnitCategoryExist(ByVal categoryName As String) As Boolean
        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.IsUnitCategoryExist_ByCatName(categoryName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        Else
            Return oHyDrawData.isUnitCategoryExists(categoryName)
        End If
    End Function

    Public Function IsUnitCategoryExist(ByVal CategoryID As Integer) As Boolean

        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.IsUnitCategoryExist_ByCatID(CategoryID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        Else
            Return oHyDrawData.isUnitCategoryExists(CategoryID)
        End If
    End Function
    Public Function GetUnitDisplayName(ByVal UnitID As Integer) As String

        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetUnitDisplayName_ByUnitID(UnitID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        Else
            Return oHyDrawData.GetUnitStr(UnitID)
        End If
    End Function

    Public Function GetUnitDisplayName(ByVal InternalName As String) As String
        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetUnitDisplayName_ByInternalName(InternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return False
            End Try
        Else
            Return oHyDrawData.GetUnitDisplayName(InternalName)
        End If
    End Function

    Public Function GetUnitsByCategoryID(ByVal CategoryID As Integer) As DataTable
        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetUnitsByCategoryID_HydrawData(CategoryID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oHyDrawData.GetUnitsByCategoryID(CategoryID)
        End If
    End Function
    ''' <summary>
    ''' On a service error Nothing is returned, which for an enum becomes its zero value, so the
    ''' caller receives that EnumUnitType value rather than an error.
    ''' </summary>
    Public Function GetCurrentDataUnitType() As EnumUnitType
        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetCurrentDataUnitType_HyDrawGen()
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oHyDrawData.GetCurrentDataUnitType
        End If
    End Function
    Public Function GetUnitsCategories() As DataTable

        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetUnitsCategories()
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oHyDrawData.GetUnitCategories
        End If
    End Function

    ''' <summary>
    ''' The factor is multiplied by a value in the from-unit to give the to-unit value; the fallback
    ''' 0.0 makes GetConvertedValue return "0" rather than fail.
    ''' </summary>
    Public Function GetUnitConversionFactor(ByVal FromUnitID As Integer, ByVal ToUnitID As Integer) As Double
        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetUnitConversionFactor_HydrawData(FromUnitID, ToUnitID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return 0.0
            End Try
        Else
            Return oHyDrawData.GetUnitConversionFactor(FromUnitID, ToUnitID)
        End If
    End Function


    ''' <summary>
    ''' Resolves a unit string, such as the ones passed to the string overload of GetConvertedValue,
    ''' to its ID; 0 is the service-error fallback.
    ''' </summary>
    Public Function GetUnitID(ByVal unitStr As String) As Integer
        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetUnitID_HydrawData(unitStr)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return 0
            End Try
        Else
            Return oHyDrawData.GetUnitID(unitStr)
        End If
    End Function

    Public Function GetUnitInternalName(ByVal unitStr As String) As String
        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetUnitInternalName_HydrawData(unitStr)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oHyDrawData.GetUnitInternalName(unitStr)
        End If
    End Function

    ''' <summary>
    ''' GetConvertedValue uses this overload to choose a temperature formula; Nothing on a service
    ''' error matches none of the names, so the value passes through unconverted.
    ''' </summary>
    Public Function GetUnitInternalName(ByVal unitid As Integer) As String
        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetUnitInternalName_HydrawDataByID(unitid)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oHyDrawData.GetUnitInternalName(unitid)
        End If
    End Function

    Public Function GetUnitIDByInternalName(ByVal InternalName As String) As Integer

        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetUnitIDByInternalName_HydrawDataByInternalName(InternalName)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return String.Empty
            End Try
        Else
            Return oHyDrawData.GetUnitIDByInternalName(InternalName)
        End If
    End Function

    Public Function GetUnitPrecision(ByVal UnitID As Integer) As Integer

        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetUnitPrecision_HydrawData(UnitID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return String.Empty
            End Try
        Else
            Return oHyDrawData.GetUnitPrecision(UnitID)
        End If
    End Function

    Public Function GetDefaultUnit(ByVal categoryID As Integer, ByVal UnitType As EnumUnitType) As String
        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetDefaultUnit_categoryID(categoryID, UnitType)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return String.Empty
            End Try
        Else
            Return oHyDrawData.GetDefaultUnit(categoryID, UnitType)
        End If
    End Function

    ''' <summary>
    ''' Two steps: GetUnitID resolves the display name, and in service mode it may already have
    ''' shown an error and returned 0. That ID is then mapped to its category, so one failure can
    ''' produce two message boxes.
    ''' </summary>
    Public Function GetUnitCatIDByUnitDisplayname(ByVal unitDisplayName As String) As Integer
        Dim UnitID, UnitGroupID As Integer
        UnitID = GetUnitID(unitDisplayName)
        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetUnitCatIDByUnitID(UnitID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return 0
            End Try
        Else
            UnitGroupID = oHyDrawData.GetUnitCatIDByUnitID(UnitID)
            Return UnitGroupID

        End If
    End Function
    ''' <summary>
    ''' In service mode an empty DataTable with no columns is returned without calling the service;
    ''' locally the manager's GetAllPreviousUnits table is returned.
    ''' </summary>
    Public Function GetAllUnits() As DataTable
        If UseWCFService() Then
            Try
                Dim dtTemp As New DataTable
                Return dtTemp
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oHyDrawData.GetAllPreviousUnits

        End If
    End Function
    ''' <summary>
    ''' Supplies the category name that GetConvertedValue compares with Temperature; Nothing on a
    ''' service error compares unequal and sends the value down the factor branch.
    ''' </summary>
    Public Function GetUnitCatInternalName(ByVal UnitID As Integer) As String
        If UseWCFService() Then
            Try
                Return clientHyDraw32BitDataService.GetUnitCatInternalNameByUnitID_HydrawData(UnitID)
            Catch ex As Exception
                MsgBox(oResManager.GetString("Error") & ex.Message)
                Return Nothing
            End Try
        Else
            Return oHyDrawData.GetUnitCatInternalNameByUnitID(UnitID)
        End If
    End Function
    ''' <summary>
    ''' The methods from here to the end of the class call the local data manager directly, which is
    ''' only assigned when the constructor took the local branch; the unit tables and the default
    ''' unit of a category answer from the service in service mode.
    ''' </summary>
    Public Sub UpdateConnectionLineAsperISO()
        ' Reads DataPath from a fresh CUtility, as the constructor does, and hands it to the local
        ' manager.
        Dim oUT As New HyDrawCAD2021_Utility.CUtility
        oHyDrawData.UpdateConnectionLineAsperISO(oUT.DataPath)
        oUT = Nothing

    End Sub

    Public Function GetUnitsDetails() As DataTable

        Return oHyDrawData.GetUnitDetails()

    End Function

    Public Function GetUnitDetailsForProperties(ByVal UnitCategory As DataTable) As DataTable
        ' The service's unit categories hold the same columns; the callers pick the ones they need.
        If UseWCFService() Then Return GetUnitsCategories()

        Return oHyDrawData.GetUnitDetailsForProperties(UnitCategory)

    End Function
    Public Function GetUnitsTable() As DataTable
        ' Unlike the forwarding methods above, this service call has no Try, so a service error
        ' reaches the caller instead of a message box.
        If UseWCFService() Then Return clientHyDraw32BitDataService.GetAllUnits_HydrawData()

        Return oHyDrawData.Units()

    End Function
    Public Function GetUnitConversiontable() As DataTable
        ' The service gives no table; its factors are asked for one pair at a time.
        If UseWCFService() Then Return New DataTable

        Return oHyDrawData.UnitConversion()

    End Function

    ''' <summary>
    ''' Resolves a category's default unit ID for its current unit type. In service mode the current
    ''' type from GetCurrentDataUnitType is used; locally the category row's own CurrentUnitType
    ''' column decides.
    ''' </summary>
    Public Function GetDefaultUnitID(ByVal categoryID As Integer) As Integer
        If UseWCFService() Then Return GetDefaultUnitID(categoryID, GetCurrentDataUnitType())
        Dim dtUnitDetails As DataTable = oHyDrawData.GetUnitCategoryWithDefaultUnit(categoryID)
        Dim unitType As EnumUnitType

        ' Exactly one category row is expected; with zero or several rows the function ends
        ' without a Return and gives 0, the Integer default.
        If dtUnitDetails.Rows.Count = 1 Then
            unitType = CInt(dtUnitDetails.Rows(0).Item("CurrentUnitType"))
            ' Imperial selects UnitIDImperial; every other unit type, Metric included, selects
            ' UnitIDMetric.
            If unitType = EnumUnitType.Imperial Then
                Return CInt(dtUnitDetails.Rows(0).Item("UnitIDImperial"))
            Else
                Return CInt(dtUnitDetails.Rows(0).Item("UnitIDMetric"))
            End If
        Else

        End If
    End Function

    Public Function GetLibraryDetails(libraryName As String) As DataTable
        Return oHyDrawData.GetLibraryDetails(libraryName)
    End Function
    ''' <summary>
    ''' This and the next three functions declare no return type, so they return Object and callers
    ''' must cast the result themselves.
    ''' </summary>
    Public Function GetConnectionModelproperties()
        Return oHyDrawData.GetConnectionModelProperties
    End Function
    Public Function GetConnectionDesignproperties()
        Return oHyDrawData.GetConnectionDesignProperties
    End Function
    Public Function GetLinkedModelPropertiesToConnectionType(ConnectorType As String)
        Return oHyDrawData.GetLinkedModelPropertiesToConnectionType(ConnectorType)
    End Function
    Public Function GetLinkedDesignPropertiesToConnectionType(ConnectorType As String)
        Return oHyDrawData.GetLinkedDesignPropertiesToConnectionType(ConnectorType)
    End Function
End Class
