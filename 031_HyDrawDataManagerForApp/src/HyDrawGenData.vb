Imports System.Data.OleDb
Imports HyDrawSystem.Utilities

''' <summary>
''' The general data of the data library: applications, symbol libraries, property data types and
''' the units (categories, their default units in each system, conversion factors and precisions).
''' Tables: Application (ApplicationID, Application), SymbolLibraries (LibraryID, LibraryName,
''' DatabaseName, SymbolLibraryPath, IsSubSystem, ParentLibraryID, IsEvalLibrary), UnitCategory
''' (UnitCategoryID, UnitCategory, InternalName, CurrentUnitType, UnitIDImperial, UnitIDMetric),
''' Units (UnitID, InternalName, DisplayName, UnitCategoryID, UnitPrecision), UnitConversion
''' (FromUnitID, ToUnitID, MultiplicationFactor) and ConnectionTypeISO, the ISO defaults of the
''' connection types.
''' </summary>
Public Class HyDrawGenData
    Implements IDisposable

    Private oConn As OleDbConnection

    Public Sub New(ByVal DataPath As String, ByVal oUtility As HyDrawCAD2021_Utility.CUtility)
        oConn = OpenConnection(DataPath, oUtility)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If oConn IsNot Nothing Then
            oConn.Close()
            oConn = Nothing
        End If
    End Sub

#Region "Applications and libraries"

    Public Function GetApplications() As DataTable
        Return FillDataTable(oConn, "Select Application, ApplicationID From Application Order By ApplicationID", "Applications")
    End Function

    Public Function GetApplicationList() As String()
        Dim dtApplications As DataTable = GetApplications()
        Dim sApplications(dtApplications.Rows.Count - 1) As String
        For i As Integer = 0 To dtApplications.Rows.Count - 1
            sApplications(i) = CStr(dtApplications.Rows(i)("Application"))
        Next
        Return sApplications
    End Function

    Public Function GetApplicationID(ByVal Application As String) As Integer
        Return GetIntegerValue(oConn, "Select ApplicationID From Application Where Application = ?", Application)
    End Function

    Public Function GetApplicationName(ByVal ApplicationID As Integer) As String
        Return GetStringValue(oConn, "Select Application From Application Where ApplicationID = ?", ApplicationID)
    End Function

    Public Function GetLibraryDetailsList() As DataTable
        Return FillDataTable(oConn, "Select * From SymbolLibraries Order By LibraryID", "SymbolLibraries")
    End Function

    Public Function GetLibraryDetail(ByVal LibraryID As Integer) As DataTable
        Return FillDataTable(oConn, "Select * From SymbolLibraries Where LibraryID = ?", "SymbolLibraries", LibraryID)
    End Function

    Public Function GetLibraryDetails(ByVal LibraryName As String) As DataTable
        Return FillDataTable(oConn, "Select * From SymbolLibraries Where LibraryName = ?", "SymbolLibraries", LibraryName)
    End Function

    Public Function GetLibraryID(ByVal LibraryName As String) As Integer
        Return GetIntegerValue(oConn, "Select LibraryID From SymbolLibraries Where LibraryName = ?", LibraryName)
    End Function

    Public Function GetLibraryName(ByVal LibraryID As Integer) As String
        Return GetStringValue(oConn, "Select LibraryName From SymbolLibraries Where LibraryID = ?", LibraryID)
    End Function

    ''' <summary>
    ''' The library that the symbol links of this library are stored under: its parent library, or
    ''' the library itself when it has none. 0 when no library has the name.
    ''' </summary>
    Public Function GetParentLibraryID(ByVal LibraryName As String) As Integer
        Dim dtLibrary As DataTable = GetLibraryDetails(LibraryName)
        If dtLibrary.Rows.Count = 0 Then Return 0
        Dim oParentID As Object = dtLibrary.Rows(0)("ParentLibraryID")
        If Not IsDBNull(oParentID) AndAlso CInt(oParentID) > 0 Then Return CInt(oParentID)
        Return CInt(dtLibrary.Rows(0)("LibraryID"))
    End Function

    ''' <summary>
    ''' 1 for an evaluation library, 0 for any other or an unknown name.
    ''' </summary>
    Public Function IsEvalLibrary(ByVal LibraryName As String) As Integer
        Dim oValue As Object = ExecuteScalar(oConn, "Select IsEvalLibrary From SymbolLibraries Where LibraryName = ?", LibraryName)
        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return 0
        Return If(CBool(oValue), 1, 0)
    End Function

#End Region

#Region "Connection properties"

    Public Function GetConnectionModelProperties() As DataTable
        Return FillDataTable(oConn, "Select PropertyID, InternalName, DisplayName From ConnectionProperty Order By DisplayName", "ConnectionProperty")
    End Function

    Public Function GetConnectionDesignProperties() As DataTable
        Return FillDataTable(oConn, "Select PropertyID, InternalName, DisplayName From ConnectionDesignProperty Order By DisplayName", "ConnectionDesignProperty")
    End Function

    ''' <summary>
    ''' The model properties linked to the line types named, as the callers write them for an IN
    ''' list: "Pipe','Tube" names Pipe and Tube. Columns DisplayName and InternalName.
    ''' </summary>
    Public Function GetLinkedModelPropertiesToConnectionType(ByVal ConnectorType As String) As DataTable
        Return GetLinkedPropertiesToLineTypes("ConnectionProperty", "LinkedPhysicalConnectionModelProperties", ConnectorType)
    End Function

    Public Function GetLinkedDesignPropertiesToConnectionType(ByVal ConnectorType As String) As DataTable
        Return GetLinkedPropertiesToLineTypes("ConnectionDesignProperty", "LinkedPhysicalConnectionDesignProperties", ConnectorType)
    End Function

    Private Function GetLinkedPropertiesToLineTypes(ByVal PropertyTable As String, ByVal LinkTable As String, ByVal ConnectorType As String) As DataTable
        Dim sLineTypes() As String = Split(ConnectorType, "','")
        Dim sSql As String = "Select Distinct " & PropertyTable & ".DisplayName, " & PropertyTable & ".InternalName From " & PropertyTable & ", " & LinkTable & ", ConnectionLineType" &
            " Where " & PropertyTable & ".PropertyID = " & LinkTable & ".PropertyID and " & LinkTable & ".LineTypeID = ConnectionLineType.LineTypeID" &
            " and ConnectionLineType.LineTypeInternalName In (" & Placeholders(sLineTypes.Length) & ")"
        Return FillDataTable(oConn, sSql, PropertyTable, sLineTypes)
    End Function

    ''' <summary>
    ''' Sets the connection types back to their ISO layer, colour, line pattern and weight, as the
    ''' library keeps them in ConnectionTypeISO.
    ''' </summary>
    Public Sub UpdateConnectionLineAsperISO(ByVal DataPath As String)
        Dim dtISO As DataTable = FillDataTable(oConn, "Select InternalName, Layer, Color, LinePattern, LineWeight From ConnectionTypeISO", "ConnectionTypeISO")
        For Each oRow As DataRow In dtISO.Rows
            ExecuteNonQuery(oConn, "Update ConnectionType Set Layer = ?, Color = ?, LinePattern = ?, LineWeight = ? Where InternalName = ?",
                            oRow("Layer"), oRow("Color"), oRow("LinePattern"), oRow("LineWeight"), oRow("InternalName"))
        Next
    End Sub

#End Region

#Region "Units"

    ''' <summary>
    ''' The unit system that the library's values are kept in, as its unit categories record it;
    ''' Metric when none does.
    ''' </summary>
    Public Function GetCurrentDataUnitType() As EnumUnitType
        Dim oValue As Object = ExecuteScalar(oConn, "Select Top 1 CurrentUnitType From UnitCategory")
        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return EnumUnitType.Metric
        Return CType(CInt(oValue), EnumUnitType)
    End Function

    ''' <summary>
    ''' The name of a property data type, such as Number, Yes/No or Currency.
    ''' </summary>
    Public Function GetPropertyTypeByID(ByVal PropertyDataTypeID As Integer) As String
        Return GetStringValue(oConn, "Select PropertyType From PropertyDataType Where PropertyDataTypeID = ?", PropertyDataTypeID)
    End Function

    ''' <summary>
    ''' Columns UnitCategoryID, UnitCategory (the name shown) and InternalName.
    ''' </summary>
    Public Function GetUnitCategories() As DataTable
        Return FillDataTable(oConn, "Select UnitCategoryID, UnitCategory, InternalName From UnitCategory Order By UnitCategory", "UnitCategory")
    End Function

    ''' <summary>
    ''' The category's row with CurrentUnitType, UnitIDImperial and UnitIDMetric.
    ''' </summary>
    Public Function GetUnitCategoryWithDefaultUnit(ByVal CategoryID As Integer) As DataTable
        Return FillDataTable(oConn, "Select UnitCategoryID, InternalName, CurrentUnitType, UnitIDImperial, UnitIDMetric From UnitCategory Where UnitCategoryID = ?", "UnitCategory", CategoryID)
    End Function

    Public Function GetUnitDetails() As DataTable
        Return FillDataTable(oConn, "Select UnitCategoryID, InternalName, CurrentUnitType, UnitIDImperial, UnitIDMetric From UnitCategory", "UnitCategory")
    End Function

    ''' <summary>
    ''' The rows of GetUnitDetails for the unit categories named in the UnitCategory column of a
    ''' property table; categories 0 and below (no unit) are left out.
    ''' </summary>
    Public Function GetUnitDetailsForProperties(ByVal UnitCategory As DataTable) As DataTable
        Dim oCategoryIDs As New List(Of Object)
        If UnitCategory IsNot Nothing Then
            For Each oRow As DataRow In UnitCategory.Rows
                If Not IsDBNull(oRow("UnitCategory")) AndAlso CInt(oRow("UnitCategory")) > 0 AndAlso Not oCategoryIDs.Contains(CInt(oRow("UnitCategory"))) Then
                    oCategoryIDs.Add(CInt(oRow("UnitCategory")))
                End If
            Next
        End If
        If oCategoryIDs.Count = 0 Then Return New DataTable("UnitCategory")
        Return FillDataTable(oConn, "Select UnitCategoryID, InternalName, CurrentUnitType, UnitIDImperial, UnitIDMetric From UnitCategory Where UnitCategoryID In (" & Placeholders(oCategoryIDs.Count) & ")", "UnitCategory", oCategoryIDs.ToArray())
    End Function

    Public Function GetUnitCategoryIDByInterName(ByVal InternalName As String) As Integer
        Return GetIntegerValue(oConn, "Select UnitCategoryID From UnitCategory Where InternalName = ?", InternalName)
    End Function

    Public Function isUnitCategoryExists(ByVal CategoryName As String) As Boolean
        Return GetIntegerValue(oConn, "Select Count(*) From UnitCategory Where UnitCategory = ?", CategoryName) > 0
    End Function

    Public Function isUnitCategoryExists(ByVal CategoryID As Integer) As Boolean
        Return GetIntegerValue(oConn, "Select Count(*) From UnitCategory Where UnitCategoryID = ?", CategoryID) > 0
    End Function

    ''' <summary>
    ''' The ID, as text, of the category's default unit in the given system.
    ''' </summary>
    Public Function GetDefaultUnitID(ByVal UnitCategoryID As Integer, ByVal UnitType As EnumUnitType) As String
        Dim dtCategory As DataTable = GetUnitCategoryWithDefaultUnit(UnitCategoryID)
        If dtCategory.Rows.Count = 0 Then Return String.Empty
        Return CStr(dtCategory.Rows(0)(If(UnitType = EnumUnitType.Imperial, "UnitIDImperial", "UnitIDMetric")))
    End Function

    ''' <summary>
    ''' The display name of the category's default unit in the given system.
    ''' </summary>
    Public Function GetDefaultUnit(ByVal CategoryID As Integer, ByVal UnitType As EnumUnitType) As String
        Dim sUnitID As String = GetDefaultUnitID(CategoryID, UnitType)
        If sUnitID = String.Empty Then Return String.Empty
        Return GetUnitStr(CInt(sUnitID))
    End Function

    Public Function GetDefaultUnit(ByVal CategoryName As String, ByVal UnitType As EnumUnitType) As String
        Return GetDefaultUnit(GetIntegerValue(oConn, "Select UnitCategoryID From UnitCategory Where UnitCategory = ?", CategoryName), UnitType)
    End Function

    Public Function SetDefaultUnit(ByVal CategoryID As Integer, ByVal ImperialUnitID As Integer, ByVal MetricUnitID As Integer) As Boolean
        Return ExecuteNonQuery(oConn, "Update UnitCategory Set UnitIDImperial = ?, UnitIDMetric = ? Where UnitCategoryID = ?", ImperialUnitID, MetricUnitID, CategoryID)
    End Function

    Public Function Units() As DataTable
        Return FillDataTable(oConn, "Select UnitID, InternalName, DisplayName, UnitCategoryID, UnitPrecision From Units", "Units")
    End Function

    ''' <summary>
    ''' Every unit with its precision in column 2 and its internal name in column 3.
    ''' </summary>
    Public Function GetAllPreviousUnits() As DataTable
        Return FillDataTable(oConn, "Select UnitID, DisplayName, UnitPrecision, InternalName From Units", "Units")
    End Function

    ''' <summary>
    ''' The category's units, their display names in column 0.
    ''' </summary>
    Public Function GetUnitsByCategoryID(ByVal CategoryID As Integer) As DataTable
        Return FillDataTable(oConn, "Select DisplayName, UnitID, InternalName From Units Where UnitCategoryID = ?", "Units", CategoryID)
    End Function

    Public Function UnitConversion() As DataTable
        Return FillDataTable(oConn, "Select FromUnitID, ToUnitID, MultiplicationFactor From UnitConversion", "UnitConversion")
    End Function

    ''' <summary>
    ''' The factor that a value in the first unit is multiplied by to give it in the second; 1 when
    ''' the pair has no factor.
    ''' </summary>
    Public Function GetUnitConversionFactor(ByVal FromUnitID As Integer, ByVal ToUnitID As Integer) As Double
        Dim oValue As Object = ExecuteScalar(oConn, "Select MultiplicationFactor From UnitConversion Where FromUnitID = ? and ToUnitID = ?", FromUnitID, ToUnitID)
        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return 1
        Return CDbl(oValue)
    End Function

    ''' <summary>
    ''' The number of decimals that values in this unit are rounded to.
    ''' </summary>
    Public Function GetUnitPrecision(ByVal UnitID As Integer) As Integer
        Return GetIntegerValue(oConn, "Select UnitPrecision From Units Where UnitID = ?", UnitID)
    End Function

    Public Function GetUnitID(ByVal UnitStr As String) As Integer
        Return GetIntegerValue(oConn, "Select UnitID From Units Where DisplayName = ?", UnitStr)
    End Function

    Public Function GetUnitIDByInternalName(ByVal InternalName As String) As Integer
        Return GetIntegerValue(oConn, "Select UnitID From Units Where InternalName = ?", InternalName)
    End Function

    Public Function GetUnitStr(ByVal UnitID As Integer) As String
        Return GetStringValue(oConn, "Select DisplayName From Units Where UnitID = ?", UnitID)
    End Function

    Public Function GetUnitDisplayName(ByVal InternalName As String) As String
        Return GetStringValue(oConn, "Select DisplayName From Units Where InternalName = ?", InternalName)
    End Function

    Public Function GetUnitInternalName(ByVal UnitStr As String) As String
        Return GetStringValue(oConn, "Select InternalName From Units Where DisplayName = ?", UnitStr)
    End Function

    Public Function GetUnitInternalName(ByVal UnitID As Integer) As String
        Return GetStringValue(oConn, "Select InternalName From Units Where UnitID = ?", UnitID)
    End Function

    Public Function GetUnitCatIDByUnitID(ByVal UnitID As Integer) As Integer
        Return GetIntegerValue(oConn, "Select UnitCategoryID From Units Where UnitID = ?", UnitID)
    End Function

    Public Function GetUnitCatInternalNameByUnitID(ByVal UnitID As Integer) As String
        Return GetStringValue(oConn, "Select UnitCategory.InternalName From UnitCategory, Units Where UnitCategory.UnitCategoryID = Units.UnitCategoryID and Units.UnitID = ?", UnitID)
    End Function

#End Region

End Class
