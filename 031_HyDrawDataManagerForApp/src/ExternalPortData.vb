' Reads and writes the external port records of the data library over one OLE DB connection opened
' in New, plus a general-data manager that is used only to name default units. Every query goes
' through the DataAccess module, so a missing connection or a failed query gives an empty table, 0
' or "" instead of an exception, and a failed write gives False. The writers build their column
' list from the PortProperty rows whose InternalName is present in the given Properties, then bind
' the values in that same column order. Dispose closes both the connection and the general-data
' manager.
Imports System.Data.OleDb
Imports HyDrawSystem
Imports HyDrawSystem.Utilities

''' <summary>
''' The external ports of the data library: port types, the port sizes with their data, and the
''' model, design and display properties of ports. Tables: PortType (PortTypeID, PortType);
''' PortSize (PortSizeID, PortType, PortSize, Description, RatedPressure, PressureLineMaxFlow,
''' ReturnLineMaxFlow, CavityName, Mounting, NominalID, WithOring, WithThroughBoltHoles), a column
''' for each port property; PortProperty and PortDesignProperty (PropertyID, InternalName,
''' DisplayName, PropertyDataType, UnitCategory, DisplayProperty, SortKey); PortDisplayProperties
''' (PropertyID, InternalName, DisplayName) and PortDisplayPropertyInfo (DisplayPropID,
''' PropertyID, isDesignProperty, Prefix, Suffix, ShowUnit, PropIndex). Values are kept in the
''' library's units; the callers convert them.
''' </summary>
Public Class ExternalPortData
    Implements IDisposable

    ''' <summary>
    ''' Nothing when OpenConnection failed; every query here then returns an empty result and every
    ''' write returns False.
    ''' </summary>
    Private oConn As OleDbConnection
    ''' <summary>
    ''' Owned by this object and disposed with it; GetPropertyUnits and GetDesignPropertyUnits ask
    ''' it for the unit's display name.
    ''' </summary>
    Private mvarHyDrawGenData As HyDrawGenData

    ''' <summary>
    ''' PortProperty and PortDesignProperty are read with the same columns, so ToProperties can turn
    ''' rows from either table into specs.
    ''' </summary>
    Private Const PropertyColumns As String = "PropertyID, InternalName, DisplayName, PropertyDataType, UnitCategory, DisplayProperty, SortKey"

    Public Sub New(ByVal DataPath As String, ByVal oUtility As HyDrawCAD2021_Utility.CUtility)
        ' No LibraryName is passed, so the connection goes to the library that the utility names.
        oConn = OpenConnection(DataPath, oUtility)
        mvarHyDrawGenData = New HyDrawGenData(DataPath, oUtility)
    End Sub

    ''' <summary>
    ''' Each field is set to Nothing after it is closed, so a second call does nothing more.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If oConn IsNot Nothing Then
            oConn.Close()
            oConn = Nothing
        End If
        If mvarHyDrawGenData IsNot Nothing Then
            mvarHyDrawGenData.Dispose()
            mvarHyDrawGenData = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Text that is not a number, is empty or is Nothing gives 0, and GetPortSizeData skips any
    ''' limit that is not positive. The invariant culture reads "250.5" as 250.5, but "1,5" does not
    ''' parse (this style allows no separators), so it gives 0.
    ''' </summary>
    Private Shared Function ToNumber(ByVal Value As String) As Double
        Dim dValue As Double
        Double.TryParse(Value, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dValue)
        Return dValue
    End Function

#Region "Port types and sizes"

    Public Function GetPortType() As DataTable
        Return FillDataTable(oConn, "Select PortType, PortTypeID From PortType Order By PortType", "PortType")
    End Function

    ''' <summary>
    ''' The sizes of the port type rated for at least maxPressure whose largest flow (on a pressure
    ''' line or on a return line) is at least maxFlow, in order of that flow; a limit of 0 or
    ''' none is not applied.
    ''' </summary>
    Public Function GetPortSizeData(ByVal PressureLine As Boolean, ByVal PortType As String, ByVal MaxPressure As String, ByVal MaxFlow As String, ByVal UnitType As EnumUnitType) As DataTable
        ' The same column both filters and orders the result, so a pressure-line query lists sizes
        ' by PressureLineMaxFlow.
        Dim sFlowColumn As String = If(PressureLine, "PressureLineMaxFlow", "ReturnLineMaxFlow")
        Dim oFilter As New ModelFilter
        ' The type condition is always added and the two limits only when they are positive. For
        ' example, MaxPressure "250" with MaxFlow "" binds (PortType, 250.0) and leaves flow
        ' unfiltered.
        oFilter.Add("PortType = ?", PortType)
        If ToNumber(MaxPressure) > 0 Then oFilter.Add("RatedPressure >= ?", ToNumber(MaxPressure))
        If ToNumber(MaxFlow) > 0 Then oFilter.Add(sFlowColumn & " >= ?", ToNumber(MaxFlow))
        ' The values are passed in the order their conditions were added, which is the order of
        ' the ? placeholders in the clause.
        Return FillDataTable(oConn, "Select * From PortSize" & oFilter.WhereClause & " Order By " & sFlowColumn, "PortSize", oFilter.Values.ToArray())
    End Function

    Public Function GetPortSizeData(ByVal PortType As String, ByVal PortSize As String) As DataTable
        Return FillDataTable(oConn, "Select * From PortSize Where PortType = ? and PortSize = ?", "PortSize", PortType, PortSize)
    End Function

    Public Function GetPortSizeForPortType(ByVal PortType As String, ByVal UnitType As EnumUnitType) As DataTable
        ' The rows are ordered by PortSizeID, not by the size text.
        Return FillDataTable(oConn, "Select PortSize, Description, NominalID From PortSize Where PortType = ? Order By PortSizeID", "PortSize", PortType)
    End Function

    Public Function isPortExists(ByVal PortSize As String) As Boolean
        ' The count covers every port type, so a size of that name under any type gives True.
        Return GetIntegerValue(oConn, "Select Count(*) From PortSize Where PortSize = ?", PortSize) > 0
    End Function

    ''' <summary>
    ''' Adds a port size with the values of the port properties given.
    ''' </summary>
    Public Function SavePortDataToLibrary(ByVal PortData As Properties, ByVal UnitType As EnumUnitType) As Boolean
        ' Entries of PortData that are not PortProperty rows are dropped. With none left, the
        ' method returns False and no SQL runs.
        Dim oColumns As List(Of String) = PortColumns(PortData)
        If oColumns.Count = 0 Then Return False
        ' The column names go through ConnectionLineData.BracketName. There is one ? for each
        ' column.
        Dim sSql As String = "Insert Into PortSize (" & String.Join(", ", oColumns.Select(Function(sColumn) ConnectionLineData.BracketName(sColumn))) & ") Values (" & Placeholders(oColumns.Count) & ")"
        ' Each value is read from PortData in oColumns order, so each ? is bound to its own
        ' column's value.
        Return ExecuteNonQuery(oConn, sSql, oColumns.Select(Function(sColumn) CObj(PortData(sColumn).Value)).ToArray())
    End Function

    ''' <summary>
    ''' Writes the values of the port properties given over those of the port size of that
    ''' PortSize.
    ''' </summary>
    Public Function UpdatePortData(ByVal PortData As Properties, ByVal UnitType As EnumUnitType) As Boolean
        Dim oColumns As List(Of String) = PortColumns(PortData)
        ' PortSize is required because its value is the key of the Where clause. If PortSize is
        ' also one of the columns, it is set to the same value it is matched by.
        If oColumns.Count = 0 OrElse Not PortData.PropertyExists("PortSize") Then Return False
        Dim sSql As String = "Update PortSize Set " & String.Join(", ", oColumns.Select(Function(sColumn) ConnectionLineData.BracketName(sColumn) & " = ?")) & " Where PortSize = ?"
        Dim oValues As List(Of Object) = oColumns.Select(Function(sColumn) CObj(PortData(sColumn).Value)).ToList()
        ' The key is added last, so it binds to the final ?, the one in Where PortSize = ?.
        oValues.Add(PortData("PortSize").Value)
        ' Every row with this PortSize is updated, whatever its PortType.
        Return ExecuteNonQuery(oConn, sSql, oValues.ToArray())
    End Function

    ''' <summary>
    ''' The internal names of the port data that are port properties, and so columns of PortSize.
    ''' </summary>
    Private Function PortColumns(ByVal PortData As Properties) As List(Of String)
        Dim oColumns As New List(Of String)
        ' PortProperty is read again on each call. Without a connection the table is empty, so the
        ' list is empty and both writers return False.
        For Each oRow As DataRow In GetProperties().Rows
            If PortData.PropertyExists(CStr(oRow("InternalName"))) Then oColumns.Add(CStr(oRow("InternalName")))
        Next
        Return oColumns
    End Function

#End Region

#Region "Model properties"

    Public Function GetProperties() As DataTable
        Return FillDataTable(oConn, "Select " & PropertyColumns & " From PortProperty Order By SortKey", "PortProperty")
    End Function

    ''' <summary>
    ''' The port properties, without values, in SortKey order.
    ''' </summary>
    Public Function GetPortProperties(ByVal UnitType As EnumUnitType) As Properties
        ' False tells ComponentData.ToPropertySpec that these rows are model properties.
        Return ToProperties(GetProperties(), False)
    End Function

    Public Function GetPortPropertiesInsertSymbol(ByVal UnitType As EnumUnitType) As Properties
        Return GetPortProperties(UnitType)
    End Function

    ''' <summary>
    ''' One spec is added per row, in the table's order, so callers get properties in SortKey order.
    ''' </summary>
    Private Shared Function ToProperties(ByVal oTable As DataTable, ByVal IsDesignProperty As Boolean) As Properties
        Dim oProperties As New Properties
        For Each oRow As DataRow In oTable.Rows
            oProperties.AddProperty(ComponentData.ToPropertySpec(oRow, IsDesignProperty))
        Next
        Return oProperties
    End Function

    Public Function GetPropertyID(ByVal DisplayName As String) As Integer
        ' 0 when no property has that display name.
        Return GetIntegerValue(oConn, "Select PropertyID From PortProperty Where DisplayName = ?", DisplayName)
    End Function

    Public Function GetPortPropertyDisplayName(ByVal InternalName As String) As String
        ' Passes the name on to the InternalName overload of GetPropertyDisplayName.
        Return GetPropertyDisplayName(InternalName)
    End Function

    Public Function GetPropertyDisplayName(ByVal PropertyID As Integer) As String
        Return GetStringValue(oConn, "Select DisplayName From PortProperty Where PropertyID = ?", PropertyID)
    End Function

    Public Function GetPropertyDisplayName(ByVal InternalName As String) As String
        Return GetStringValue(oConn, "Select DisplayName From PortProperty Where InternalName = ?", InternalName)
    End Function

    Public Function GetPropertyInternalName(ByVal DisplayName As String) As String
        Return GetStringValue(oConn, "Select InternalName From PortProperty Where DisplayName = ?", DisplayName)
    End Function

    Public Function GetPropertyInternalName(ByVal DispID As Integer) As String
        Return GetStringValue(oConn, "Select InternalName From PortProperty Where PropertyID = ?", DispID)
    End Function

    Public Function GetPropertyDataTypeID(ByVal InternalName As String) As Integer
        ' 0 when the property is unknown or has no data type.
        Return GetIntegerValue(oConn, "Select PropertyDataType From PortProperty Where InternalName = ?", InternalName)
    End Function

    Public Function GetPropertyUnitCategoryID(ByVal InternalName As String) As Integer
        Return GetIntegerValue(oConn, "Select UnitCategory From PortProperty Where InternalName = ?", InternalName)
    End Function

    ''' <summary>
    ''' The display name of the library's default unit for the property in the system.
    ''' </summary>
    Public Function GetPropertyUnits(ByVal InternalName As String, ByVal UnitType As EnumUnitType) As String
        ' The category ID comes from PortProperty on this connection and the unit name from the
        ' general data. An unknown property gives category 0, which yields "" unless the library
        ' has a category with ID 0.
        Return mvarHyDrawGenData.GetDefaultUnit(GetPropertyUnitCategoryID(InternalName), UnitType)
    End Function

    ''' <summary>
    ''' InternalName, UnitCategory and DisplayName of the port properties named.
    ''' </summary>
    Public Function GetPropertyUnitCategoryIDFromInternalName(ByVal InternalName() As String) As DataTable
        Dim oFilter As New ModelFilter
        ' When AddIn adds no condition, the empty clause is caught next, so an empty table is
        ' returned instead of every property.
        oFilter.AddIn("InternalName", InternalName)
        If oFilter.WhereClause = String.Empty Then Return New DataTable("Unitcategory")
        Return FillDataTable(oConn, "Select InternalName, UnitCategory, DisplayName From PortProperty" & oFilter.WhereClause, "Unitcategory", oFilter.Values.ToArray())
    End Function

#End Region

#Region "Design properties"

    Public Function GetPortDesignProperties() As DataTable
        Return FillDataTable(oConn, "Select " & PropertyColumns & " From PortDesignProperty Order By SortKey", "PortDesignProperty")
    End Function

    Public Function GetPortDesignProperties(ByVal UnitType As EnumUnitType) As Properties
        ' True tells ComponentData.ToPropertySpec that these rows are design properties.
        Return ToProperties(GetPortDesignProperties(), True)
    End Function

    Public Function GetPortDesignPropertiesInsertSymbol(ByVal UnitType As EnumUnitType) As Properties
        ' Returns the same result as GetPortDesignProperties.
        Return GetPortDesignProperties(UnitType)
    End Function

    Public Function GetDesignPropertyDisplayName(ByVal PropertyID As Integer) As String
        Return GetStringValue(oConn, "Select DisplayName From PortDesignProperty Where PropertyID = ?", PropertyID)
    End Function

    Public Function GetDesignPropertyDisplayName(ByVal InternalName As String) As String
        Return GetStringValue(oConn, "Select DisplayName From PortDesignProperty Where InternalName = ?", InternalName)
    End Function

    Public Function GetDesignPropertyInternalName(ByVal DisplayName As String) As String
        Return GetStringValue(oConn, "Select InternalName From PortDesignProperty Where DisplayName = ?", DisplayName)
    End Function

    Public Function GetDesignPropertyInternalName(ByVal PropID As Integer) As String
        Return GetStringValue(oConn, "Select InternalName From PortDesignProperty Where PropertyID = ?", PropID)
    End Function

    Public Function GetDesignPropertyUnitCategoryID(ByVal InternalName As String) As Integer
        Return GetIntegerValue(oConn, "Select UnitCategory From PortDesignProperty Where InternalName = ?", InternalName)
    End Function

    Public Function GetDesignPropertyUnits(ByVal InternalName As String, ByVal UnitType As EnumUnitType) As String
        ' Works like GetPropertyUnits, but the category comes from PortDesignProperty.
        Return mvarHyDrawGenData.GetDefaultUnit(GetDesignPropertyUnitCategoryID(InternalName), UnitType)
    End Function

#End Region

#Region "Display properties"

    Public Function GetDisplayProperties() As DataTable
        Return FillDataTable(oConn, "Select PropertyID, InternalName, DisplayName From PortDisplayProperties Order By DisplayName", "PortDisplayProperties")
    End Function

    Public Function GetDisplayPropertyIDByInternalName(ByVal InternalName As String) As Integer
        Return GetIntegerValue(oConn, "Select PropertyID From PortDisplayProperties Where InternalName = ?", InternalName)
    End Function

    Public Function GetDisplayPropertyInfo(ByVal DisplayPropID As Integer) As DataTable
        ' Returns all info rows of one display property, ordered by PropIndex.
        Return FillDataTable(oConn, "Select * From PortDisplayPropertyInfo Where DisplayPropID = ? Order By PropIndex", "DisplayPropertyInfo", DisplayPropID)
    End Function

    Public Function GetDisplayPropertyInfoWithPropDetails(ByVal DisplayPropIDs As DataTable) As DataTable
        ' The shared join in DataAccess is given the "Port" prefix, so it reads
        ' PortDisplayPropertyInfo, PortProperty and PortDesignProperty. It takes the IDs from the
        ' first column of DisplayPropIDs.
        Return GetDisplayPropertyInfoWithDetails(oConn, "Port", DisplayPropIDs)
    End Function

#End Region

End Class
