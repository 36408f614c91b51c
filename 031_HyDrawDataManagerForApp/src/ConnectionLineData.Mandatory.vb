' Reads and writes connection-line metadata through OleDb, using the shared connection oConn and
' the class's fill and scalar helpers. The property queries join each line type's link tables to
' the model, design or display property tables, and return DataTables or single values. The
' mandatory-item lookups first match a line type by its internal name and, when that yields no
' rows, repeat the same query against the LineType column. The pipe, tube and hose methods check
' for, insert and look up PipesNTubes rows. Each picks one of four SQL forms from the current
' culture's decimal separator and MiscFunctions.UseSQLLibrary, so a pressure written by an Add
' method is compared the same way by the matching check and LineID lookup in that culture.
Imports System.Data.OleDb
Imports HyDrawSystem
Imports System.Windows.Forms

Partial Public Class ConnectionLineData
    Implements IDisposable


#Region " Connection Line Main Properties "

    ''' <summary>
    ''' Geting Line Type ID
    ''' </summary>
    Public Function ReturnLineTypeIDDesign(ByVal PropId As Integer) As DataTable
        ' PropId is an Integer, so the concatenation puts a plain numeric literal into the query.
        ' The result can hold zero, one or several LineTypeID rows for one property.
        Dim SelectString As String = "Select LineTypeID From LinkedPhysicalConnectionDesignProperties Where PropertyID = " & PropId & ""
        Dim DT As New DataTable
        ' The adapter runs on the shared oConn; a data adapter's Fill opens a closed connection
        ' itself and closes it again afterwards.
        Dim DtAdapt As New OleDb.OleDbDataAdapter(SelectString, oConn)
        Try
            DtAdapt.Fill(DT)
            Return DT
        Catch ex As Exception
            ' Any failure returns Nothing rather than an empty table, so callers must test for
            ' Nothing before touching Rows.
            Return Nothing
        Finally
            ' Runs after either Return and only clears the local reference; the table already
            ' handed back is unaffected.
            DtAdapt = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Geting Line Type ID
    ''' </summary>
    Public Function ReturnLineTypeIDDisplay(ByVal PropId As Integer) As DataTable
        ' Same contract as the design variant (Nothing on failure), but reads the display link
        ' table instead.
        Dim SelectString As String = "Select LineTypeID From LinkedPhysicalConnectionDisplayProperties Where PropertyID = " & PropId & ""
        Dim DT As New DataTable
        Dim DtAdapt As New OleDb.OleDbDataAdapter(SelectString, oConn)
        Try
            DtAdapt.Fill(DT)
            Return DT
        Catch ex As Exception
            Return Nothing
        Finally
            DtAdapt = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Geting Design Property Id
    ''' </summary>
    Public Function GetDesignPropertyIDInternalName(ByVal InternalName As String) As Integer
        ' Single quotes are doubled so that a name such as O'Ring becomes 'O''Ring' inside the SQL
        ' literal.
        Dim SelectString As String = "Select PropertyID From ConnectionDesignProperty Where InternalName = '" & Replace(InternalName, "'", "''") & "'"
        Return GetIntegerValueUsingCommandExecuteScalar(SelectString)
    End Function
#End Region

#Region " CONNECTION LINES "

#Region "GET PROPERTIES"
    ''' <summary>
    ''' Finding Model Properties for given Line Type
    ''' </summary>
    Public Function GetConnectionTypeModelPropertiesTable(ByVal LineTypeID As Integer) As DataTable
        Dim SelectString As String
        ' DISTINCT applies to the DisplayName and SortKey pair. A name linked twice with SortKeys
        ' 1 and 4 therefore appears twice, and rows come back in SortKey order.
        SelectString = "Select DISTINCT ConnectionProperty.DisplayName,LinkedPhysicalConnectionModelProperties.SortKey from ConnectionProperty,LinkedPhysicalConnectionModelProperties where ConnectionProperty.PropertyID=LinkedPhysicalConnectionModelProperties.PropertyID and LinkedPhysicalConnectionModelProperties.LineTypeID =" & LineTypeID & " order by LinkedPhysicalConnectionModelProperties.SortKey"
        ' The second argument only names the returned DataTable.
        Return FillUsingAdapterAndReturnDataTable(SelectString, "ConnectionTypeModelProperties")
    End Function

    Public Function GetConnectionTypeDesignPropertiesTable(ByVal LineTypeID As Integer) As DataTable
        ' Design counterpart of the model query, with the same join, DISTINCT pair and SortKey
        ' ordering.
        Dim SelectString As String = "Select DISTINCT ConnectionDesignProperty.DisplayName,LinkedPhysicalConnectionDesignProperties.SortKey from ConnectionDesignProperty,LinkedPhysicalConnectionDesignProperties where ConnectionDesignProperty.PropertyID=LinkedPhysicalConnectionDesignProperties.PropertyID and LinkedPhysicalConnectionDesignProperties.LineTypeID =" & LineTypeID & " order by LinkedPhysicalConnectionDesignProperties.SortKey"
        Return FillUsingAdapterAndReturnDataTable(SelectString, "ConnectionTypeDesignProperties")
    End Function

    ''' <summary>
    ''' Finding Display Properties for given Line Type
    ''' </summary>
    Public Function GetConnectionTypeDisplayPropertiesTable(ByVal LineTypeID As Integer) As DataTable
        ' Selects only DisplayName and has no ORDER BY, so duplicates collapse to one name and the
        ' row order is whatever the database returns.
        Dim SelectString As String = "Select DISTINCT ConnectionDisplayProperties.DisplayName from ConnectionDisplayProperties,LinkedPhysicalConnectionDisplayProperties where ConnectionDisplayProperties.PropertyID=LinkedPhysicalConnectionDisplayProperties.PropertyID and LinkedPhysicalConnectionDisplayProperties.LineTypeID =" & LineTypeID & ""
        Return FillUsingAdapterAndReturnDataTable(SelectString, "ConnectionDisplayProperty")
    End Function

    Public Function GetConnectionModelPropertiesTableElectrical(ByVal ConnectionTypeID As Integer) As DataTable
        ' The line type is fixed to the one whose name equals the "Wire" resource string, so this
        ' method never looks at another line type; ConnectionTypeID only narrows within it.
        Dim LineTypeID As Integer = Me.GetLineTypeID(oResManager.GetString("Wire"))
        ' The subquery keeps property IDs linked both to the wire line type and to the given
        ' connection type. The outer IN then maps them to display names, each name once per
        ' property.
        Dim SelectString As String = "Select DisplayName from ConnectionProperty where PropertyID in (Select DISTINCT LinkConnectionProperty.PropertyID from LinkedPhysicalConnectionModelProperties,LinkConnectionProperty where LinkedPhysicalConnectionModelProperties.PropertyID=LinkConnectionProperty.PropertyID and LinkedPhysicalConnectionModelProperties.LineTypeID= " & LineTypeID & " and LinkConnectionProperty.ConnectionTypeId=" & ConnectionTypeID & ")"
        Return FillUsingAdapterAndReturnDataTable(SelectString, "ConnectionModelProperties")
    End Function

    Public Function GetConnectionDesignPropertiesTableElectrical(ByVal ConnectionTypeID As Integer) As DataTable
        ' Same fixed "Wire" line type as the model variant.
        Dim LineTypeID As Integer = Me.GetLineTypeID(oResManager.GetString("Wire"))
        ' Same two-link filter, applied to the design property tables.
        Dim SelectString As String = "Select DisplayName from ConnectionDesignProperty where PropertyID in (Select DISTINCT LinkConnectionDesignProperty.PropertyID from LinkedPhysicalConnectionDesignProperties,LinkConnectionDesignProperty where LinkedPhysicalConnectionDesignProperties.PropertyID=LinkConnectionDesignProperty.PropertyID and LinkedPhysicalConnectionDesignProperties.LineTypeID= " & LineTypeID & " and LinkConnectionDesignProperty.ConnectionTypeId=" & ConnectionTypeID & ")"
        Return FillUsingAdapterAndReturnDataTable(SelectString, "ConnectionDesignProperties")
    End Function

    Public Function GetConnectionDisplayPropertiesTableElectrical(ByVal ConnectionTypeID As Integer) As DataTable
        Dim LineTypeID As Integer = Me.GetLineTypeID(oResManager.GetString("Wire"))
        ' Same two-link filter, applied to the display property tables.
        Dim SelectString As String = "Select DisplayName from ConnectionDisplayProperties where PropertyID in (Select DISTINCT LinkConnectionDisplayProperty.PropertyID from LinkedPhysicalConnectionDisplayProperties,LinkConnectionDisplayProperty where LinkedPhysicalConnectionDisplayProperties.PropertyID=LinkConnectionDisplayProperty.PropertyID and LinkedPhysicalConnectionDisplayProperties.LineTypeID= " & LineTypeID & " and LinkConnectionDisplayProperty.ConnectionTypeId=" & ConnectionTypeID & ")"
        Return FillUsingAdapterAndReturnDataTable(SelectString, "ConnectionDisplayProperty")
    End Function

    ''' <summary>
    ''' Finding all Line Types available
    ''' </summary>
    Public Function GetLineTypes1() As DataTable
        ' Excludes the two line types named by the "DrillHole" and "Wire" resource strings. The
        ' match is on the LineType text returned by oResManager, so those names must match the
        ' stored values.
        Dim SelectString As String = "Select LineType from ConnectionLineType where LineType not in('" & oResManager.GetString("DrillHole") & "','" & oResManager.GetString("Wire") & "')"
        Return FillUsingAdapterAndReturnDataTable(SelectString, "LineTypes")
    End Function
    ''' <summary>
    ''' Finding Model Properties for given Line Type
    ''' </summary>
    Public Function GetLinkedProperties(ByVal LineType As String)
        ' Declared without an As clause, so the result is typed Object; callers receive a
        ' DataTable or Nothing.
        Dim SelectString As String
        Dim LineTypeID, RecCount As Integer
        Dim mtable As New DataTable
        SelectString = "Select PropertyID FROM LinkedPhysicalConnectionModelProperties"
        LineTypeID = 1
        If (LineType <> String.Empty) Then
            LineTypeID = GetLineTypeID(LineType)
        End If
        SelectString = SelectString & " where LineTypeID = "
        ' The line type is first matched against LineTypeInternalName; AddQuotes supplies the
        ' quoted literal for the given text.
        SelectString = SelectString & "(Select LineTypeID From ConnectionLineType where LineTypeInternalName =" & MiscFunctions.AddQuotes(LineType) & ")"
        mtable = FillUsingAdapterAndReturnDataTable(SelectString, "LinkedProperties")
        ' The first attempt counts as a success only when it produced at least one row; Nothing or
        ' an empty table both mark a retry.
        If mtable IsNot Nothing AndAlso mtable.Rows.Count <> 0 Then
            RecCount = 0
        Else
            RecCount = 1
        End If
        ' RecCount is an Integer used as a condition, so 1 is True and 0 is False.
        If RecCount Then
            ' Swaps only the column name and keeps the same value. For example, "...where
            ' LineTypeInternalName ='Hose')" becomes "...where LineType ='Hose')", so a display
            ' name also finds the line type.
            SelectString = SelectString.Replace("LineTypeInternalName", "LineType")
            mtable = FillUsingAdapterAndReturnDataTable(SelectString, "LinkedProperties")
        End If
        ' Returns the second query's result even when it is also empty or Nothing.
        Return mtable
    End Function

    ''' <summary>
    ''' Finding which properties are mandatory
    ''' </summary>
    Public Function GetMandatoryProperties(ByVal PropertyID As Integer)
        ' Returns InternalName and the MandatoryItem flag for one property ID; like the methods
        ' above, it has no declared return type.
        Dim SelectString As String = "Select InternalName,MandatoryItem from ConnectionProperty where PropertyID=" & PropertyID & ""
        Return FillUsingAdapterAndReturnDataTable(SelectString, "MandatoryProperties")
    End Function

    ''' <summary>
    ''' Looking for mandatory items for a Line Type
    ''' </summary>
    Public Function CheckMandatoryItems(ByVal LineType As String)
        Dim SelectString As String
        Dim RecCount As Integer
        Dim mtable As New DataTable
        ' Joins the model link table to ConnectionProperty to get the name, the mandatory flag and
        ' the unit category for each property of the line type.
        SelectString = "Select InternalName,DisplayName,MandatoryItem,UnitCategory from LinkedPhysicalConnectionModelProperties,ConnectionProperty where LinkedPhysicalConnectionModelProperties.PropertyID=ConnectionProperty.PropertyID and LinkedPhysicalConnectionModelProperties.LineTypeID = "
        SelectString = SelectString & "(Select LineTypeID From ConnectionLineType where LineTypeInternalName =" & MiscFunctions.AddQuotes(LineType) & ")"
        ' ORDER BY is appended after the subquery, so the later Replace touches only the
        ' subquery's column and keeps the ordering.
        SelectString = SelectString & " order by LinkedPhysicalConnectionModelProperties.SortKey"
        ' Same two-step lookup as GetLinkedProperties: internal name first, then the LineType
        ' column.
        mtable = FillUsingAdapterAndReturnDataTable(SelectString, "MandatoryItems")
        If mtable IsNot Nothing AndAlso mtable.Rows.Count <> 0 Then
            RecCount = 0
        Else
            RecCount = 1
        End If
        ' A nonzero RecCount (no rows, or Nothing) triggers the retry.
        If RecCount Then
            ' The retry reuses the whole string, ordering included, with only the matched column
            ' changed.
            SelectString = SelectString.Replace("LineTypeInternalName", "LineType")
            mtable = FillUsingAdapterAndReturnDataTable(SelectString, "MandatoryItems")
        End If
        Return mtable
    End Function

    ''' <summary>
    ''' Getting the mandatory values of Other properties table
    ''' </summary>
    Public Function GetValueOfOtherProperties(ByVal InternalName As String, ByVal LineID As Integer)
        Dim retVal As Object
        ' The column name is InternalName, and the table name is "TableName" followed by
        ' InternalName. For example, "Length" reads [Length] from [TableNameLength] for that
        ' LineID, with both identifiers bracketed by BracketName.
        Dim SelectString As String = "Select " & BracketName(InternalName) & " from " & BracketName("TableName" & InternalName) & " where LineID=" & LineID & ""
        ' Whatever the scalar helper yields is returned as Object, without conversion.
        retVal = GetValueUsingCommandExecuteScalar(SelectString)
        Return retVal
    End Function

    Friend Shared Function BracketName(ByVal name As String) As String
        ' Wraps an identifier in square brackets and doubles any closing bracket, so a]b becomes
        ' [a]]b].
        Return "[" & Replace(name, "]", "]]") & "]"
    End Function

    Private Shared Function NumericLiteral(ByVal value As String) As String
        Dim number As Double
        ' Parses with the invariant culture, so only '.' acts as the decimal separator: "2.5"
        ' passes and "2,5" fails. NaN and Infinity parse successfully, so they are rejected
        ' separately.
        If value IsNot Nothing AndAlso Double.TryParse(value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, number) _
                AndAlso Not Double.IsNaN(number) AndAlso Not Double.IsInfinity(number) Then
            ' Returns the caller's own text, trimmed rather than reformatted, so " 2.5 " is
            ' emitted as 2.5.
            Return value.Trim()
        End If
        ' The SQL keyword Null. Callers compare against this exact string to switch their WHERE
        ' clause to "Is Null".
        Return "Null"
    End Function

    'PIPES AND TUBES
    ''' <summary>
    ''' Check if a Pipe or a Tube already exists
    ''' </summary>
    ''' <param name="LineType">string</param>
    ''' <param name="Material">string containing the Material Short Name</param>
    ''' <param name="RatedPressure">string containing the value 
    ''' </param>
    ''' <param name="NominalSize">string containing the NominalSize value</param>
    ''' <returns>Boolean</returns>
    Public Function isPipeOrTubeExistMandatory(ByVal LineType As String, ByVal Material As String _
                        , ByVal RatedPressure As String, ByVal NominalSize As String)
        ' MaterialID is a String but is concatenated unquoted, so the helper's value is placed
        ' into the SQL as a bare literal.
        Dim MaterialID As String = GetPTMaterialID(Material)
        Dim LineTypeID As Integer = GetLineTypeID(LineType)
        Dim sqlSpec As String = String.Empty
        ' First branch: a comma culture with the SQL library in use. Commas become dots so that
        ' NumericLiteral can parse the value, e.g. "2,5" -> "2.5" -> "RatedPressure =2.5".
        If (System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = ","c And MiscFunctions.UseSQLLibrary) Then
            RatedPressure = RatedPressure.Replace(",", ".")
            ' SQL equality with Null never matches, so an empty or unparseable pressure is tested
            ' with Is Null, mirroring the Null that AddPipeOrTubeMandatory writes in this branch.
            sqlSpec = "Select count (*) From PipesNTubes where LineTypeID =" & LineTypeID & " and MaterialID =" & MaterialID & " and " & If(NumericLiteral(RatedPressure) = "Null", "RatedPressure Is Null", "RatedPressure =" & NumericLiteral(RatedPressure)) & " and NominalSize =" & MiscFunctions.AddQuotes(NominalSize) & ""
        ElseIf (System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = ","c) Then
            ' A comma culture without the library: dots become commas, so "2.5" -> "2,5", and the
            ' stored value is compared as text through CStr.
            RatedPressure = RatedPressure.Replace(".", ",")
            sqlSpec = "Select count (*) From PipesNTubes where LineTypeID =" & LineTypeID & " and MaterialID =" & MaterialID & " and CStr(RatedPressure) ='" & Replace(RatedPressure, "'", "''") & "' and NominalSize =" & MiscFunctions.AddQuotes(NominalSize) & ""

        ElseIf (System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."c And RatedPressure.Contains(",")) Then
            ' A dot culture given a comma-holding pressure: the quoted text is compared directly
            ' with the column, matching the way the insert writes it.
            sqlSpec = "Select count (*) From PipesNTubes where LineTypeID =" & LineTypeID & " and MaterialID =" & MaterialID & " and RatedPressure ='" & Replace(RatedPressure, "'", "''") & "' and NominalSize =" & MiscFunctions.AddQuotes(NominalSize) & ""
        Else
            ' NumericLiteral sends a value such as "2.5" as it is, and an empty or non-numeric
            ' pressure becomes Null, which matches the rows stored with a Null pressure.
            sqlSpec = "Select count (*) From PipesNTubes where LineTypeID =" & LineTypeID & " and MaterialID =" & MaterialID & " and " & If(NumericLiteral(RatedPressure) = "Null", "RatedPressure Is Null", "RatedPressure =" & NumericLiteral(RatedPressure)) & " and NominalSize =" & MiscFunctions.AddQuotes(NominalSize) & ""
        End If
        ' Counts the matching rows and returns the Boolean helper's reading of that count.
        Return GetBooleanValueUsingCommandExecuteScalar(sqlSpec)
    End Function

    ''' <summary>
    ''' Check if a Hose already exists
    ''' </summary>
    ''' <param name="LineType">string</param>
    ''' <param name="RatedPressure">string containing the value 
    ''' </param>
    ''' <param name="NominalSize">string containing the NominalSize value</param>
    ''' <returns>Boolean</returns>
    Public Function isHoseExistMandatory(ByVal LineType As String _
                        , ByVal RatedPressure As String, ByVal NominalSize As String)
        ' Hoses carry no material, so the match is on line type, pressure and size only. Rows with
        ' any MaterialID and the same values also count.
        Dim LineTypeID As Integer = GetLineTypeID(LineType)
        Dim sqlSpec As String = String.Empty
        ' The four branches mirror isPipeOrTubeExistMandatory one for one, minus the MaterialID
        ' term.
        If (System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = ","c And MiscFunctions.UseSQLLibrary) Then
            RatedPressure = RatedPressure.Replace(",", ".")
            ' Empty or non-numeric pressure becomes an Is Null test here as well.
            sqlSpec = "Select count (*) From PipesNTubes where LineTypeID =" & LineTypeID & " and " & If(NumericLiteral(RatedPressure) = "Null", "RatedPressure Is Null", "RatedPressure =" & NumericLiteral(RatedPressure)) & " and NominalSize =" & MiscFunctions.AddQuotes(NominalSize) & ""
        ElseIf (System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = ","c) Then
            RatedPressure = RatedPressure.Replace(".", ",")
            ' Text comparison through CStr, with the pressure already converted to comma form.
            sqlSpec = "Select count (*) From PipesNTubes where LineTypeID =" & LineTypeID & " and CStr(RatedPressure) ='" & Replace(RatedPressure, "'", "''") & "' and NominalSize =" & MiscFunctions.AddQuotes(NominalSize) & ""
        ElseIf (System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."c And RatedPressure.Contains(",")) Then
            ' Comma-holding text in a dot culture is compared as a quoted string.
            sqlSpec = "Select count (*) From PipesNTubes where LineTypeID =" & LineTypeID & " and RatedPressure ='" & Replace(RatedPressure, "'", "''") & "' and NominalSize =" & MiscFunctions.AddQuotes(NominalSize) & ""
        Else
            ' Dot culture with a numeric or empty pressure: a bare number, or Is Null.
            sqlSpec = "Select count (*) From PipesNTubes where LineTypeID =" & LineTypeID & " and " & If(NumericLiteral(RatedPressure) = "Null", "RatedPressure Is Null", "RatedPressure =" & NumericLiteral(RatedPressure)) & " and NominalSize =" & MiscFunctions.AddQuotes(NominalSize) & ""
        End If
        ' Same count-to-Boolean step as the pipe check.
        Return GetBooleanValueUsingCommandExecuteScalar(sqlSpec)
    End Function

    ''' <summary>
    ''' Add a Pipe or Tube 
    ''' </summary>
    ''' <param name="Material">string containing the Material Short Name</param>
    ''' <param name="RatedPressure">string containing the RatedPressure value 
    ''' </param>
    ''' <param name="NominalSize">string containing the NominalSize value</param>
    Public Function AddPipeOrTubeMandatory(ByVal LineType As String, ByVal Material As String _
                        , ByVal RatedPressure As String, ByVal NominalSize As String)
        ' Material and line type are resolved to IDs before the INSERT is built.
        Dim MaterialID As String = GetPTMaterialID(Material)
        Dim LineTypeID As Integer = GetLineTypeID(LineType)
        Dim sqlSpec As String = String.Empty
        ' Same branch order as the existence check, so each inserted form is the one that check
        ' and the LineID lookup compare against.
        If (System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = ","c And MiscFunctions.UseSQLLibrary) Then
            RatedPressure = RatedPressure.Replace(",", ".")
            ' NumericLiteral writes Null for an empty or unparseable pressure, which the matching
            ' queries find with Is Null.
            sqlSpec = "Insert into PipesNTubes(LineTypeID,MaterialID,RatedPressure,NominalSize) values (" & LineTypeID & "," & MaterialID & "," & NumericLiteral(RatedPressure) & "," & MiscFunctions.AddQuotes(NominalSize) & ")"
        ElseIf System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = ","c Then
            RatedPressure = RatedPressure.Replace(".", ",")
            ' Only an exactly empty string is caught. CDbl uses the current culture, so "2,5"
            ' becomes 2.5 and is then written back as the quoted text '2,5'.
            If Not RatedPressure = "" Then
                sqlSpec = "Insert into PipesNTubes(LineTypeID,MaterialID,RatedPressure,NominalSize) values (" & LineTypeID & "," & MaterialID & ",'" & CDbl(RatedPressure) & "'," & MiscFunctions.AddQuotes(NominalSize) & ")"
            Else
                ' An empty pressure is stored as Null.
                sqlSpec = "Insert into PipesNTubes(LineTypeID,MaterialID,RatedPressure,NominalSize) values (" & LineTypeID & "," & MaterialID & ",Null," & MiscFunctions.AddQuotes(NominalSize) & ")"
            End If

        ElseIf System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."c And RatedPressure.Contains(",") Then
            ' A comma-holding pressure goes in as quoted text, as the existence check and the
            ' LineID lookup compare it, leaving the conversion to the database.
            sqlSpec = "Insert into PipesNTubes(LineTypeID,MaterialID,RatedPressure,NominalSize) values (" & LineTypeID & "," & MaterialID & ",'" & Replace(RatedPressure, "'", "''") & "'," & MiscFunctions.AddQuotes(NominalSize) & ")"
        Else
            ' CDbl throws here on an empty or non-numeric pressure.
            sqlSpec = "Insert into PipesNTubes(LineTypeID,MaterialID,RatedPressure,NominalSize) values (" & LineTypeID & "," & MaterialID & "," & CDbl(RatedPressure) & "," & MiscFunctions.AddQuotes(NominalSize) & ")"
        End If

        ' The INSERT runs through the transacted helper, whose result is returned unchanged.
        Return TransactedCommandExicuteNonQuery(sqlSpec)
    End Function

    ''' <summary>
    ''' Add a Hose  
    ''' </summary>
    ''' <param name="RatedPressure">string containing the RatedPressure value 
    ''' </param>
    ''' <param name="NominalSize">string containing the NominalSize value</param>
    Public Function AddHoseMandatory(ByVal LineType As String _
                        , ByVal RatedPressure As String, ByVal NominalSize As String)
        ' The hose insert writes no MaterialID column.
        Dim LineTypeID As Integer = GetLineTypeID(LineType)
        Dim sqlSpec As String = String.Empty
        ' Same branch selection as the pipe insert.
        If (System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = ","c And MiscFunctions.UseSQLLibrary) Then
            RatedPressure = RatedPressure.Replace(",", ".")
            ' Unparseable or empty text becomes Null through NumericLiteral.
            sqlSpec = "Insert into PipesNTubes(LineTypeID,RatedPressure,NominalSize) values (" & LineTypeID & "," & NumericLiteral(RatedPressure) & "," & MiscFunctions.AddQuotes(NominalSize) & ")"
        ElseIf System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = ","c Then
            RatedPressure = RatedPressure.Replace(".", ",")
            ' Same empty test and CDbl round trip as the pipe insert; non-numeric text makes CDbl
            ' throw.
            If Not RatedPressure = "" Then
                sqlSpec = "Insert into PipesNTubes(LineTypeID,RatedPressure,NominalSize) values (" & LineTypeID & ",'" & CDbl(RatedPressure) & "'," & MiscFunctions.AddQuotes(NominalSize) & ")"
            Else
                ' An empty pressure is stored as Null.
                sqlSpec = "Insert into PipesNTubes(LineTypeID,RatedPressure,NominalSize) values (" & LineTypeID & ",Null," & MiscFunctions.AddQuotes(NominalSize) & ")"
            End If
        ElseIf System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."c And RatedPressure.Contains(",") Then
            ' Comma-holding text in a dot culture is inserted as a quoted string.
            sqlSpec = "Insert into PipesNTubes(LineTypeID,RatedPressure,NominalSize) values (" & LineTypeID & ",'" & Replace(RatedPressure, "'", "''") & "'," & MiscFunctions.AddQuotes(NominalSize) & ")"
        Else
            ' Unlike the pipe insert's CDbl, NumericLiteral here turns an empty or non-numeric
            ' pressure into Null instead of throwing.
            sqlSpec = "Insert into PipesNTubes(LineTypeID,RatedPressure,NominalSize) values (" & LineTypeID & "," & NumericLiteral(RatedPressure) & "," & MiscFunctions.AddQuotes(NominalSize) & ")"
        End If
        ' Executed through the same transacted helper.
        Return TransactedCommandExicuteNonQuery(sqlSpec)
    End Function

    ''' <summary>
    ''' Get the LineID of a Pipe or a Tube
    ''' </summary>
    ''' <param name="Material">string containing the Material Short Name</param>
    ''' <param name="RatedPressure">string containing the RatedPressure value 
    ''' </param>
    ''' <param name="NominalSize">string containing the NominalSize value</param>
    Public Function GetPipeOrTubeLineIDMandatory(ByVal LineType As String, ByVal Material As String _
                        , ByVal NominalSize As String, ByVal RatedPressure As String)
        ' The parameters take NominalSize before RatedPressure, the reverse of the check and add
        ' methods, so positional callers must swap them.
        Dim MaterialID As String = GetPTMaterialID(Material)
        Dim LineTypeID As Integer = GetLineTypeID(LineType)
        Dim sqlSpec As String = String.Empty
        ' The branches mirror the existence check so that the row found is the one the insert
        ' wrote.
        If (System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = ","c And MiscFunctions.UseSQLLibrary) Then
            RatedPressure = RatedPressure.Replace(",", ".")
            ' Clause order differs from the check, but the conditions are the same.
            sqlSpec = "Select LineID From PipesNTubes where LineTypeID =" & LineTypeID & " and MaterialID =" & MaterialID & " and NominalSize =" & MiscFunctions.AddQuotes(NominalSize) & " and " & If(NumericLiteral(RatedPressure) = "Null", "RatedPressure Is Null", "RatedPressure =" & NumericLiteral(RatedPressure)) & ""
        ElseIf (System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = ","c) Then
            RatedPressure = RatedPressure.Replace(".", ",")
            ' The pressure is compared as text through CStr after dots become commas.
            sqlSpec = "Select LineID From PipesNTubes where LineTypeID =" & LineTypeID & " and MaterialID =" & MaterialID & " and NominalSize =" & MiscFunctions.AddQuotes(NominalSize) & " and CStr(RatedPressure) = '" & Replace(RatedPressure, "'", "''") & "' "
        ElseIf (System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."c And RatedPressure.Contains(",")) Then
            ' Comma-holding text is compared as a quoted string.
            sqlSpec = "Select LineID From PipesNTubes where LineTypeID =" & LineTypeID & " and MaterialID =" & MaterialID & " and NominalSize =" & MiscFunctions.AddQuotes(NominalSize) & " and RatedPressure ='" & Replace(RatedPressure, "'", "''") & "'"
        Else
            ' A numeric literal, or Is Null for an empty or unparseable pressure.
            sqlSpec = "Select LineID From PipesNTubes where LineTypeID =" & LineTypeID & " and MaterialID =" & MaterialID & " and NominalSize =" & MiscFunctions.AddQuotes(NominalSize) & " and " & If(NumericLiteral(RatedPressure) = "Null", "RatedPressure Is Null", "RatedPressure =" & NumericLiteral(RatedPressure)) & ""
        End If
        ' The ExecuteScalar-based helper reads a single value, so with several matching rows only
        ' one LineID comes back.
        Return GetIntegerValueUsingCommandExecuteScalar(sqlSpec)
    End Function

    ''' <summary>
    ''' Get the LineID of a Hose
    ''' </summary>
    ''' <param name="RatedPressure">string containing the RatedPressure value 
    ''' </param>
    ''' <param name="NominalSize">string containing the NominalSize value</param>
    Public Function GetHoseLineIDMandatory(ByVal LineType As String _
                        , ByVal NominalSize As String, ByVal RatedPressure As String)
        ' Hose lookup without material; the parameter order is again NominalSize, then
        ' RatedPressure.
        Dim LineTypeID As Integer = GetLineTypeID(LineType)
        Dim sqlSpec As String = String.Empty
        ' Same four-way culture selection as GetPipeOrTubeLineIDMandatory.
        If (System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = ","c And MiscFunctions.UseSQLLibrary) Then
            RatedPressure = RatedPressure.Replace(",", ".")
            ' Comma form converted to dot form for NumericLiteral.
            sqlSpec = "Select LineID From PipesNTubes where LineTypeID =" & LineTypeID & " and NominalSize =" & MiscFunctions.AddQuotes(NominalSize) & " and " & If(NumericLiteral(RatedPressure) = "Null", "RatedPressure Is Null", "RatedPressure =" & NumericLiteral(RatedPressure)) & ""
        ElseIf (System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = ","c) Then
            RatedPressure = RatedPressure.Replace(".", ",")
            ' Text comparison through CStr in comma form.
            sqlSpec = "Select LineID From PipesNTubes where LineTypeID =" & LineTypeID & " and NominalSize =" & MiscFunctions.AddQuotes(NominalSize) & " and CStr(RatedPressure) ='" & Replace(RatedPressure, "'", "''") & "'"
        ElseIf (System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = "."c And RatedPressure.Contains(",")) Then
            ' Quoted text comparison in a dot culture.
            sqlSpec = "Select LineID From PipesNTubes where LineTypeID =" & LineTypeID & " and NominalSize =" & MiscFunctions.AddQuotes(NominalSize) & " and RatedPressure ='" & Replace(RatedPressure, "'", "''") & "'"
        Else
            ' Numeric literal, or Is Null.
            sqlSpec = "Select LineID From PipesNTubes where LineTypeID =" & LineTypeID & " and NominalSize =" & MiscFunctions.AddQuotes(NominalSize) & " and " & If(NumericLiteral(RatedPressure) = "Null", "RatedPressure Is Null", "RatedPressure =" & NumericLiteral(RatedPressure)) & ""
        End If
        ' The single LineID value is read through the integer scalar helper.
        Return GetIntegerValueUsingCommandExecuteScalar(sqlSpec)
    End Function

#End Region

#End Region


End Class
