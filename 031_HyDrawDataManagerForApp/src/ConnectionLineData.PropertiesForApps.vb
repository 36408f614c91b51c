' Reads and writes per-line connection property data for the ConnectionLineData class.
' UpdatePipeOrTubeOtherProperties stores one property value per line, creating the property's
' table when needed and choosing between UPDATE and INSERT by counting existing rows for the line.
' Other methods read the catalogue of model, design and display properties. To do this they
' resolve line types from localized resource names with GetLineTypeID and join the property tables
' with their LinkedPhysical… link tables. The Pipe, Tube, Hose and DrillHole variants return
' DataTables of distinct display names, and the Wire variants do the same. The ForApps methods
' wrap each matching row in a PropertySpec and return a Properties collection.
Imports HyDrawSystem

Partial Public Class ConnectionLineData
    Implements IDisposable


#Region "Pipe and Tube Connection Properties"

#Region "Properties"

    ''' <summary>
    ''' Stores a property value for a line whether or not it already has one, unlike
    ''' AddPipeOrTubeOtherProperties, which always inserts. There are three paths: the table exists
    ''' and has a row, so UPDATE; the table exists but has no row, so INSERT; the table is missing,
    ''' so CREATE TABLE then INSERT.
    ''' </summary>
    Public Function UpdatePipeOrTubeOtherProperties(ByVal LineID As Integer, ByVal PropValue As String, ByVal PropInternalName As String)
        Dim sSql As String
        Dim TableExists As Boolean
        ' The table name is the fixed prefix "TableName" followed by the property's internal name,
        ' so each property has its own two-column table keyed by LineID.
        TableExists = CheckIfTableExists("TableName" + PropInternalName)
        If TableExists = True Then
            ' The row count for LineID is turned into a Boolean by
            ' GetBooleanValueUsingCommandExecuteScalar; True leads to an UPDATE and anything else
            ' to an INSERT.
            sSql = "Select count(LineID) from " + "TableName" + PropInternalName + " where LineID=" & LineID
            Dim Att As Boolean = GetBooleanValueUsingCommandExecuteScalar(sSql)
            If Att = True Then
                If IsNumericProperty(PropInternalName) = True Then
                    ' Comma culture with the SQL library: "3,5" becomes "3.5", and
                    ' NumericSqlLiteral writes it unquoted.
                    If System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," And UseSQLLibrary = True Then
                        PropValue = PropValue.Replace(",", ".")
                        sSql = "Update " + "TableName" + PropInternalName + " set " + PropInternalName + " = " + NumericSqlLiteral(PropValue) + " where LineID=" & LineID & ""
                    ElseIf System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," Then
                        ' Comma culture without the SQL library: "2.5" becomes "2,5", CDbl reads
                        ' it as 2.5, and & writes it back as '2,5' in the current culture. Empty
                        ' text gives Null.
                        PropValue = PropValue.Replace(".", ",")
                        If PropValue <> "" Then
                            sSql = "Update " + "TableName" + PropInternalName + " set " + PropInternalName + " = '" & CDbl(PropValue) & "' where LineID=" & LineID & ""
                        Else
                            sSql = "Update " + "TableName" + PropInternalName + " set " + PropInternalName + " = Null where LineID=" & LineID & ""
                        End If
                    ElseIf System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "." And PropValue.Contains(",") Then
                        ' Dot culture with a comma in the value: stored as quoted text with quotes
                        ' doubled, not as a number.
                        sSql = "Update " + "TableName" + PropInternalName + " set " + PropInternalName + " = '" & Replace(PropValue, "'", "''") & "' where LineID=" & LineID & ""
                    Else
                        sSql = "Update " + "TableName" + PropInternalName + " set " + PropInternalName + " = " & NumericSqlLiteral(PropValue) & " where LineID=" & LineID & ""
                    End If
                ElseIf IsYesNoProperty(PropInternalName) = True Then
                    ' The value is matched case-insensitively against the localized "Yes" resource
                    ' after trimming; anything else becomes No. The result goes into the SQL
                    ' unquoted.
                    If oResManager.GetString("Yes").ToUpperInvariant = PropValue.Trim.ToUpperInvariant Then
                        PropValue = "Yes"
                    Else
                        PropValue = "No"
                    End If
                    sSql = "Update " + "TableName" + PropInternalName + " set " + PropInternalName + " = " + PropValue + " where LineID=" & LineID & ""
                Else
                    sSql = "Update " + "TableName" + PropInternalName + " set " + PropInternalName + " = '" & Replace(PropValue, "'", "''") & "' where LineID=" & LineID & ""
                End If
                ' Only the UPDATE's result is returned on this path.
                Return TransactedCommandExicuteNonQuery(sSql)
            Else
                ' Same value rules as the UPDATE path, but the value goes into a new row with
                ' LineID.
                If IsNumericProperty(PropInternalName) = True Then
                    If System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," And UseSQLLibrary = True Then
                        PropValue = PropValue.Replace(",", ".")
                        sSql = "Insert into " + "TableName" + PropInternalName + "(LineID," + PropInternalName + ") values(" & LineID & "," & NumericSqlLiteral(PropValue) & ")"
                    ElseIf System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "," Then
                        PropValue = PropValue.Replace(".", ",")

                        If PropValue <> "" Then
                            sSql = "Insert into " + "TableName" + PropInternalName + "(LineID," + PropInternalName + ") values(" & LineID & ",'" & CDbl(PropValue) & "')"
                        Else
                            sSql = "Insert into " + "TableName" + PropInternalName + "(LineID," + PropInternalName + ") values(" & LineID & ",Null)"
                        End If

                    ElseIf System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "." And PropValue.Contains(",") Then
                        sSql = "Insert into " + "TableName" + PropInternalName + "(LineID," + PropInternalName + ") values(" & LineID & ",'" & Replace(PropValue, "'", "''") & "')"
                    Else
                        sSql = "Insert into " + "TableName" + PropInternalName + "(LineID," + PropInternalName + ") values(" & LineID & "," & NumericSqlLiteral(PropValue) & ")"
                    End If

                ElseIf IsYesNoProperty(PropInternalName) = True Then
                    If oResManager.GetString("Yes").ToUpperInvariant = PropValue.Trim.ToUpperInvariant Then
                        PropValue = "Yes"
                    Else
                        PropValue = "No"
                    End If
                    sSql = "Insert into " + "TableName" + PropInternalName + "(LineID," + PropInternalName + ") values(" & LineID & "," & PropValue & ")"
                Else
                    sSql = "Insert into " + "TableName" + PropInternalName + "(LineID," + PropInternalName + ") values(" & LineID & ",'" & Replace(PropValue, "'", "''") & "')"
                End If
                Return TransactedCommandExicuteNonQuery(sSql)
            End If
        Else
            ' On the create path a numeric value skips the culture branches and goes straight to
            ' NumericSqlLiteral. So in a comma culture "3,5" fails the invariant parse and is
            ' stored as the quoted '3,5'.
            If IsNumericProperty(PropInternalName) = True Then
                sSql = "CREATE TABLE " + "TableName" + PropInternalName + "(LineID " + GetDataType("Number") + "," + PropInternalName + " " + GetDataType("DOUBLE") + ")"
                TransactedCommandExicuteNonQuery(sSql)
                sSql = "Insert into " + "TableName" + PropInternalName + "(LineID," + PropInternalName + ") values(" & LineID & "," & NumericSqlLiteral(PropValue) & ")"
            ElseIf IsYesNoProperty(PropInternalName) = True Then
                If oResManager.GetString("Yes").ToUpperInvariant = PropValue.Trim.ToUpperInvariant Then
                    PropValue = "Yes"
                Else
                    PropValue = "No"
                End If
                sSql = "CREATE TABLE " + "TableName" + PropInternalName + "(LineID " + GetDataType("Number") + "," + PropInternalName + " " + GetDataType("LOGICAL") + ")"
                TransactedCommandExicuteNonQuery(sSql)
                sSql = "Insert into " + "TableName" + PropInternalName + "(LineID," + PropInternalName + ") values(" & LineID & "," & PropValue & ")"
            Else
                sSql = "CREATE TABLE " + "TableName" + PropInternalName + "(LineID " + GetDataType("Number") + "," + PropInternalName + " " + GetDataType("TEXT(50)") + ")"
                TransactedCommandExicuteNonQuery(sSql)
                sSql = "Insert into " + "TableName" + PropInternalName + "(LineID," + PropInternalName + ") values(" & LineID & ",'" & Replace(PropValue, "'", "''") & "')"
            End If
            Return TransactedCommandExicuteNonQuery(sSql)
        End If
    End Function

    ''' <summary>
    ''' Same contract as SqlNumberText in the other partial file, except that NaN and Infinity,
    ''' which the invariant parse accepts, are quoted here instead of passed through. Null or
    ''' whitespace gives Null, and text that parses as a finite invariant number is returned
    ''' unchanged.
    ''' </summary>
    Private Shared Function NumericSqlLiteral(ByVal value As String) As String
        If String.IsNullOrWhiteSpace(value) Then Return "Null"
        Dim d As Double
        If Double.TryParse(value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, d) AndAlso Not Double.IsNaN(d) AndAlso Not Double.IsInfinity(d) Then
            Return value
        End If
        Return "'" & Replace(value, "'", "''") & "'"
    End Function

#End Region

#End Region

#Region "Model Properties"

#Region "Properties"

    ''' <summary>
    ''' Returns one column of distinct model property display names linked to any of the four line
    ''' types, so a name shared by Pipe and Hose appears once.
    ''' </summary>
    Public Function GetConnectionModelProperties() As DataTable

        Dim sSql As String
        ' Line types are looked up by their localized resource names, so the IDs depend on those
        ' resource strings matching the stored line type names.
        Dim PipeID As Integer = GetLineTypeID(oResManager.GetString("Pipe"))
        Dim TubeID As Integer = GetLineTypeID(oResManager.GetString("Tube"))
        Dim HoseID As Integer = GetLineTypeID(oResManager.GetString("Hose"))
        Dim DHoleID As Integer = GetLineTypeID(oResManager.GetString("DrillHole"))
        ' The join is written as a comma join with the match in the WHERE clause; the IN list
        ' holds the four IDs resolved above.
        sSql = "Select DISTINCT DisplayName from ConnectionProperty,LinkedPhysicalConnectionModelProperties where LinkedPhysicalConnectionModelProperties.PropertyID=ConnectionProperty.PropertyID and LinkedPhysicalConnectionModelProperties.LineTypeID in ( " & PipeID & "," & TubeID & "," & HoseID & "," & DHoleID & ")"
        Return FillUsingAdapterAndReturnDataTable(sSql, "ConnectionModelProperties")

    End Function

#End Region

#End Region

#Region "Design Properties"

#Region "Properties"

    ''' <summary>
    ''' Same as GetConnectionModelProperties, but it reads the design property table and its link
    ''' table.
    ''' </summary>
    Public Function GetConnectionDesignProperties() As DataTable
        Dim PipeID As Integer = GetLineTypeID(oResManager.GetString("Pipe"))
        Dim TubeID As Integer = GetLineTypeID(oResManager.GetString("Tube"))
        Dim HoseID As Integer = GetLineTypeID(oResManager.GetString("Hose"))
        Dim DHoleID As Integer = GetLineTypeID(oResManager.GetString("DrillHole"))
        Dim sSql As String = "Select DISTINCT DisplayName from ConnectionDesignProperty,LinkedPhysicalConnectionDesignProperties where LinkedPhysicalConnectionDesignProperties.PropertyID=ConnectionDesignProperty.PropertyID and LinkedPhysicalConnectionDesignProperties.LineTypeID in ( " & PipeID & "," & TubeID & "," & HoseID & "," & DHoleID & ")"
        Return FillUsingAdapterAndReturnDataTable(sSql, "ConnectionDesignProperties")

    End Function

#End Region

#End Region

#Region "Display Properties"

#Region "Properties"

    ''' <summary>
    ''' Same pattern again for display properties. The returned DataTable is named
    ''' "ConnectionDesignProperties".
    ''' </summary>
    Public Function GetConnectionDisplayProperties() As DataTable
        Dim PipeID As Integer = GetLineTypeID(oResManager.GetString("Pipe"))
        Dim TubeID As Integer = GetLineTypeID(oResManager.GetString("Tube"))
        Dim HoseID As Integer = GetLineTypeID(oResManager.GetString("Hose"))
        Dim DHoleID As Integer = GetLineTypeID(oResManager.GetString("DrillHole"))
        Dim sSql As String = "Select DISTINCT DisplayName from ConnectionDisplayProperties,LinkedPhysicalConnectionDisplayProperties where LinkedPhysicalConnectionDisplayProperties.PropertyID=ConnectionDisplayProperties.PropertyID and LinkedPhysicalConnectionDisplayProperties.LineTypeID in ( " & PipeID & "," & TubeID & "," & HoseID & "," & DHoleID & ")"
        Return FillUsingAdapterAndReturnDataTable(sSql, "ConnectionDesignProperties")

    End Function

#End Region

#End Region

#Region "Model Properties"


#Region "Properties"
    ''' <summary>
    ''' Wire-only counterpart of GetConnectionModelProperties: it filters with an equality on the
    ''' single Wire line type instead of an IN list.
    ''' </summary>
    Public Function GetConnectionModelPropertiesElectrical() As DataTable

        Dim sSql As String
        Dim WireID As Integer = GetLineTypeID(oResManager.GetString("Wire"))
        sSql = "Select DISTINCT DisplayName from ConnectionProperty,LinkedPhysicalConnectionModelProperties where LinkedPhysicalConnectionModelProperties.PropertyID=ConnectionProperty.PropertyID and LinkedPhysicalConnectionModelProperties.LineTypeID=" & WireID & ""
        Return FillUsingAdapterAndReturnDataTable(sSql, "ConnectionModelPropertiesElectrical")
    End Function

#End Region

#End Region
#Region "Design Properties"
#Region "Properties"

    ''' <summary>
    ''' Design property display names for the Wire line type only.
    ''' </summary>
    Public Function GetConnectionDesignPropertiesElectrical() As DataTable
        Dim WireID As Integer = GetLineTypeID(oResManager.GetString("Wire"))
        Dim sSql = "Select DISTINCT DisplayName from ConnectionDesignProperty,LinkedPhysicalConnectionDesignProperties where LinkedPhysicalConnectionDesignProperties.PropertyID=ConnectionDesignProperty.PropertyID and LinkedPhysicalConnectionDesignProperties.LineTypeID=" & WireID & ""
        Return FillUsingAdapterAndReturnDataTable(sSql, "ConnectionDesignPropertiesElectrical")

    End Function

#End Region

#End Region

#Region "Display Properties"

#Region "Properties"

    ''' <summary>
    ''' Display property display names for the Wire line type only.
    ''' </summary>
    Public Function GetConnectionDisplayPropertiesElectrical() As DataTable

        Dim WireID As Integer = GetLineTypeID(oResManager.GetString("Wire"))
        Dim sSql = "Select DISTINCT DisplayName from ConnectionDisplayProperties,LinkedPhysicalConnectionDisplayProperties where LinkedPhysicalConnectionDisplayProperties.PropertyID=ConnectionDisplayProperties.PropertyID and LinkedPhysicalConnectionDisplayProperties.LineTypeID=" & WireID & ""
        Return FillUsingAdapterAndReturnDataTable(sSql, "ConnectionDisplayPropertiesElectrical")

    End Function

#End Region

#End Region

#Region "ForMExternalApp"

    ''' <summary>
    ''' Builds a Properties collection of model properties for the connection type named
    ''' ConnectionTypeIntName, limited to the Pipe line type. Each result row must be linked to both
    ''' that connection type and Pipe through LinkedConnectionLineWithLineType.
    ''' </summary>
    Public Function GetConnectionModelPropertiesForAppsExternal(ByVal ConnectionTypeIntName As String, ByVal unitType As Utilities.EnumUnitType) As Properties
        Dim PipeID As Integer = GetLineTypeID(oResManager.GetString("Pipe"))
        ' ConnectionTypeIntName is resolved to an ID once, and the ID is concatenated into the
        ' query as a number.
        Dim ConnectionTypeID As Integer = GetConnectionTypeID(ConnectionTypeIntName)
        Dim sSql As String
        sSql = "SELECT distinct InternalName,DisplayName,PropertyDataType,DisplayProperty,UnitCategory FROM ConnectionProperty,LinkedPhysicalConnectionModelProperties,LinkedConnectionLineWithLineType " _
               & "WHERE ConnectionProperty.PropertyId = LinkedPhysicalConnectionModelProperties.PropertyID and LinkedPhysicalConnectionModelProperties.LineTypeID=LinkedConnectionLineWithLineType.LineTypeID and LinkedConnectionLineWithLineType.ConnectionTypeID=" _
                & ConnectionTypeID & " and LinkedConnectionLineWithLineType.LineTypeID=" & PipeID & ""
        Dim dt As DataTable = FillUsingAdapterAndReturnDataTable(sSql, "ConnectionModelPropertiesExternal")
        Dim prop As Properties = New Properties
        Dim p As PropertySpec
        ' An empty result gives an empty Properties collection, not Nothing.
        For i As Integer = 0 To dt.Rows.Count - 1
            p = New PropertySpec
            p.InternalName = dt.Rows(i)("InternalName")
            p.Name = dt.Rows(i)("DisplayName")
            ' CBool and CInt throw on DBNull, so DisplayProperty and PropertyDataType must be
            ' filled for every matching row.
            p.Displayable = CBool(dt.Rows(i)("DisplayProperty"))
            p.Datatype = CInt(dt.Rows(i)("PropertyDataType"))
            p.UnitCategory = dt.Rows(i)("UnitCategory")
            ' Each spec starts hidden with an empty value; only the metadata comes from the
            ' database.
            p.Visible = False
            p.Value = String.Empty
            prop.AddProperty(p)
            p = Nothing
        Next
        Return prop
    End Function
    ''' <summary>
    ''' Same as the External version, but it is limited to the DrillHole line type and its DataTable
    ''' has a different name.
    ''' </summary>
    Public Function GetConnectionModelPropertiesForAppsInternal(ByVal ConnectionTypeIntName As String, ByVal unitType As Utilities.EnumUnitType) As Properties
        Dim DHoleID As Integer = GetLineTypeID(oResManager.GetString("DrillHole"))
        Dim ConnectionTypeID As Integer = GetConnectionTypeID(ConnectionTypeIntName)
        Dim sSql As String
        sSql = "SELECT distinct InternalName,DisplayName,PropertyDataType,DisplayProperty,UnitCategory FROM ConnectionProperty,LinkedPhysicalConnectionModelProperties,LinkedConnectionLineWithLineType " _
               & "WHERE ConnectionProperty.PropertyId = LinkedPhysicalConnectionModelProperties.PropertyID and LinkedPhysicalConnectionModelProperties.LineTypeID=LinkedConnectionLineWithLineType.LineTypeID and LinkedConnectionLineWithLineType.ConnectionTypeID=" _
                & ConnectionTypeID & " and LinkedConnectionLineWithLineType.LineTypeID=" & DHoleID & ""
        Dim dt As DataTable = FillUsingAdapterAndReturnDataTable(sSql, "ConnectionModelPropertiesInternal")
        Dim prop As Properties = New Properties
        Dim p As PropertySpec
        For i As Integer = 0 To dt.Rows.Count - 1
            p = New PropertySpec
            p.InternalName = dt.Rows(i)("InternalName")
            p.Name = dt.Rows(i)("DisplayName")
            p.Displayable = CBool(dt.Rows(i)("DisplayProperty"))
            p.Datatype = CInt(dt.Rows(i)("PropertyDataType"))
            p.UnitCategory = dt.Rows(i)("UnitCategory")
            p.Visible = False
            p.Value = String.Empty
            prop.AddProperty(p)
            p = Nothing
        Next
        Return prop
    End Function
    ''' <summary>
    ''' Design property counterpart of GetConnectionModelPropertiesForAppsInternal, limited to the
    ''' DrillHole line type.
    ''' </summary>
    Public Function GetConnectionDesignPropertiesForAppsInternal(ByVal ConnectionTypeIntName As String, ByVal unitType As Utilities.EnumUnitType) As Properties
        Dim DHoleID As Integer = GetLineTypeID(oResManager.GetString("DrillHole"))
        Dim ConnectionTypeID As Integer = GetConnectionTypeID(ConnectionTypeIntName)
        Dim sSql As String
        sSql = "SELECT distinct InternalName,DisplayName,PropertyDataType,DisplayProperty,UnitCategory FROM ConnectionDesignProperty,LinkedPhysicalConnectionDesignProperties,LinkedConnectionLineWithLineType " _
               & "WHERE ConnectionDesignProperty.PropertyId = LinkedPhysicalConnectionDesignProperties.PropertyID and LinkedPhysicalConnectionDesignProperties.LineTypeID=LinkedConnectionLineWithLineType.LineTypeID and LinkedConnectionLineWithLineType.ConnectionTypeID=" _
                & ConnectionTypeID & " and LinkedConnectionLineWithLineType.LineTypeID=" & DHoleID & ""
        Dim dt As DataTable = FillUsingAdapterAndReturnDataTable(sSql, "ConnectionDesignPropertiesInternal")
        Dim prop As Properties = New Properties
        Dim p As PropertySpec
        For i As Integer = 0 To dt.Rows.Count - 1
            p = New PropertySpec
            p.InternalName = dt.Rows(i)("InternalName")
            p.Name = dt.Rows(i)("DisplayName")
            p.Displayable = CBool(dt.Rows(i)("DisplayProperty"))
            p.Datatype = CInt(dt.Rows(i)("PropertyDataType"))
            p.UnitCategory = dt.Rows(i)("UnitCategory")
            p.Visible = False
            p.Value = String.Empty
            prop.AddProperty(p)
            p = Nothing
        Next
        Return prop
    End Function
    ''' <summary>
    ''' Design property counterpart of GetConnectionModelPropertiesForAppsExternal, limited to the
    ''' Pipe line type.
    ''' </summary>
    Public Function GetConnectionDesignPropertiesForAppsExternal(ByVal ConnectionTypeIntName As String, ByVal unitType As Utilities.EnumUnitType) As Properties
        Dim PipeID As Integer = GetLineTypeID(oResManager.GetString("Pipe"))
        Dim ConnectionTypeID As Integer = GetConnectionTypeID(ConnectionTypeIntName)
        Dim sSql As String
        sSql = "SELECT distinct InternalName,DisplayName,PropertyDataType,DisplayProperty,UnitCategory FROM ConnectionDesignProperty,LinkedPhysicalConnectionDesignProperties,LinkedConnectionLineWithLineType " _
               & "WHERE ConnectionDesignProperty.PropertyId = LinkedPhysicalConnectionDesignProperties.PropertyID and LinkedPhysicalConnectionDesignProperties.LineTypeID=LinkedConnectionLineWithLineType.LineTypeID and LinkedConnectionLineWithLineType.ConnectionTypeID=" _
                & ConnectionTypeID & " and LinkedConnectionLineWithLineType.LineTypeID=" & PipeID & ""
        Dim dt As DataTable = FillUsingAdapterAndReturnDataTable(sSql, "ConnectionDesignPropertiesExternal")
        Dim prop As Properties = New Properties
        Dim p As PropertySpec
        For i As Integer = 0 To dt.Rows.Count - 1
            p = New PropertySpec
            p.InternalName = dt.Rows(i)("InternalName")
            p.Name = dt.Rows(i)("DisplayName")
            p.Displayable = CBool(dt.Rows(i)("DisplayProperty"))
            p.Datatype = CInt(dt.Rows(i)("PropertyDataType"))
            p.UnitCategory = dt.Rows(i)("UnitCategory")
            p.Visible = False
            p.Value = String.Empty
            prop.AddProperty(p)
            p = Nothing
        Next
        Return prop
    End Function

    ''' <summary>
    ''' Returns the PropertyID, InternalName and DisplayName of the display properties linked to the
    ''' DrillHole line type for the connection type ID in ConnID. Unlike the ForApps methods, it
    ''' takes the ID directly instead of resolving a name.
    ''' </summary>
    Public Function GetConnectionLinkedDisplayPropertiesInternal(ByVal ConnID As Integer) As DataTable
        Dim DHoleID As Integer = GetLineTypeID(oResManager.GetString("DrillHole"))
        Dim sSql As String
        sSql = "SELECT distinct ConnectionDisplayProperties.PropertyID,ConnectionDisplayProperties.InternalName,ConnectionDisplayProperties.DisplayName FROM ConnectionDisplayProperties,LinkedPhysicalConnectionDisplayProperties,LinkedConnectionLineWithLineType " _
               & "WHERE ConnectionDisplayProperties.PropertyId = LinkedPhysicalConnectionDisplayProperties.PropertyID and LinkedPhysicalConnectionDisplayProperties.LineTypeID=LinkedConnectionLineWithLineType.LineTypeID and LinkedConnectionLineWithLineType.ConnectionTypeID=" _
                & ConnID & " and LinkedConnectionLineWithLineType.LineTypeID=" & DHoleID & ""
        Return FillUsingAdapterAndReturnDataTable(sSql, "ConnectionDisplayPropertiesInternal")
    End Function
#End Region
End Class
