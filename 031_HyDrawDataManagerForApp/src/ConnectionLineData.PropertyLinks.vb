' Reads and maintains the links between connection properties and line types by building SQL text
' and handing it to the class's shared helpers: FillUsingAdapterAndReturnDataTable for tables, the
' ExecuteScalar readers for single values, and TransactedCommandExicuteNonQuery for changes. The
' lookups join a property table (model, design or display) to its link table and, in the
' connection-type variants, to LinkedConnectionLineWithLineType. Several lookups that take a line
' type name first match LineTypeInternalName. If that returns nothing, they rerun the same SQL
' against the LineType column. Model and design rows are turned into PropertySpec objects
' collected in a Properties instance, while the link, unlink, sort-key and existence-check methods
' each issue a single statement.
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb

Imports HyDrawSystem.Utilities

Partial Public Class ConnectionLineData
    Implements IDisposable

    ''' <summary>
    ''' Returns the display properties that belong to the given connection type through the Pipe
    ''' line type, as a table of PropertyID, InternalName and DisplayName.
    ''' </summary>
    Public Function GetConnectionLinkedDisplayPropertiesExternal(ByVal ConnID As Integer) As DataTable

        Dim LineTypeID As Integer
        ' The line type ID comes from the resource string stored under the key "Pipe", so the
        ' query only finds rows when that text resolves to a stored line type.
        LineTypeID = GetLineTypeID(oResManager.GetString("Pipe")) ' we neeed property only for pipe line subject to change
        ' The join chain is property to link row by PropertyID, then link row to
        ' LinkedConnectionLineWithLineType by LineTypeID, with both IDs fixed. If the connection
        ' type is not linked to that line type, the result is empty.
        Dim strSelString As String= "SELECT distinct ConnectionDisplayProperties.PropertyID,ConnectionDisplayProperties.InternalName,ConnectionDisplayProperties.DisplayName" _
                                  + " FROM ConnectionDisplayProperties,LinkedPhysicalConnectionDisplayProperties,LinkedConnectionLineWithLineType" _
                                  + " WHERE ConnectionDisplayProperties.PropertyId = LinkedPhysicalConnectionDisplayProperties.PropertyID" _
                                  + " and LinkedPhysicalConnectionDisplayProperties.LineTypeID=LinkedConnectionLineWithLineType.LineTypeID" _
                                  + " and LinkedConnectionLineWithLineType.ConnectionTypeID=" & ConnID & " and LinkedConnectionLineWithLineType.LineTypeID=" & LineTypeID & ""

        Return FillUsingAdapterAndReturnDataTable(strSelString, "ConnectionDisplayPropertiesExternal")
    End Function

    ''' <summary>
    ''' Builds the model property set for a connection type given by internal name, limited to the
    ''' line type resolved from the "Wire" resource string.
    ''' </summary>
    Public Function GetConnectionModelPropertiesForAppsElectrical(ByVal ConnectionTypeIntName As String, _
                                                                  ByVal unitType As EnumUnitType) As HyDrawSystem.Properties

        Dim LineTypeID As Integer
        LineTypeID = GetLineTypeID(oResManager.GetString("Wire")) ' we neeed property only for wire line subject to change
        Dim ConnectionTypeID As Integer
        ' The internal name is turned into the numeric ConnectionTypeID that the link table is
        ' filtered on.
        ConnectionTypeID = GetConnectionTypeID(ConnectionTypeIntName)
        Dim CmdString As String= "SELECT distinct InternalName,DisplayName,PropertyDataType,DisplayProperty,UnitCategory FROM ConnectionProperty,LinkedPhysicalConnectionModelProperties,LinkedConnectionLineWithLineType WHERE ConnectionProperty.PropertyId = LinkedPhysicalConnectionModelProperties.PropertyID" _
                                  + " and LinkedPhysicalConnectionModelProperties.LineTypeID=LinkedConnectionLineWithLineType.LineTypeID" _
                                  + " and LinkedConnectionLineWithLineType.ConnectionTypeID=" & ConnectionTypeID & " and LinkedConnectionLineWithLineType.LineTypeID=" & LineTypeID & ""
        Dim oDT As DataTable = FillUsingAdapterAndReturnDataTable(CmdString, "ConnectionModelPropertiesElectrical")

        Dim oProps As New HyDrawSystem.Properties

        ' Each result row becomes one PropertySpec, created hidden and with an empty value. Cell
        ' values are assigned from Object by implicit conversion. No rows gives an empty
        ' Properties collection.
        For i As Integer = 0 To oDT.Rows.Count - 1
            Dim oProp As New HyDrawSystem.PropertySpec
            oProp.InternalName = oDT.Rows(i).Item("InternalName")
            oProp.Name = oDT.Rows(i).Item("DisplayName")
            oProp.Displayable = oDT.Rows(i).Item("DisplayProperty")
            oProp.Datatype = oDT.Rows(i).Item("PropertyDataType")
            oProp.UnitCategory = oDT.Rows(i).Item("UnitCategory")
            oProp.Visible = False
            oProp.Value = String.Empty
            oProps.AddProperty(oProp)
            oProp = Nothing
        Next
        Return oProps
    End Function
    ''' <summary>
    ''' Same flow as the model variant above, but it reads ConnectionDesignProperty through
    ''' LinkedPhysicalConnectionDesignProperties, still limited to the Wire line type.
    ''' </summary>
    Public Function GetConnectionDesignPropertiesForAppsNewElectrical(ByVal ConnectionTypeIntName As String, _
                                                                  ByVal unitType As EnumUnitType) As HyDrawSystem.Properties

        Dim LineTypeID As Integer
        LineTypeID = GetLineTypeID(oResManager.GetString("Wire")) ' we neeed property only for wire line subject to change
        Dim ConnectionTypeID As Integer
        ConnectionTypeID = GetConnectionTypeID(ConnectionTypeIntName)
        Dim CmdString As String= "SELECT distinct InternalName,DisplayName,PropertyDataType,DisplayProperty,UnitCategory FROM ConnectionDesignProperty,LinkedPhysicalConnectionDesignProperties,LinkedConnectionLineWithLineType WHERE ConnectionDesignProperty.PropertyId = LinkedPhysicalConnectionDesignProperties.PropertyID" _
                                + " and LinkedPhysicalConnectionDesignProperties.LineTypeID=LinkedConnectionLineWithLineType.LineTypeID" _
                                + " and LinkedConnectionLineWithLineType.ConnectionTypeID=" & ConnectionTypeID & " and LinkedConnectionLineWithLineType.LineTypeID=" & LineTypeID & ""

        Dim oDT As DataTable = FillUsingAdapterAndReturnDataTable(CmdString, "ConnectionDesignPropertiesElectrical")

        Dim oProps As New HyDrawSystem.Properties

        For i As Integer = 0 To oDT.Rows.Count - 1
            Dim oProp As New HyDrawSystem.PropertySpec
            oProp.InternalName = oDT.Rows(i).Item("InternalName")
            oProp.Name = oDT.Rows(i).Item("DisplayName")
            oProp.Displayable = oDT.Rows(i).Item("DisplayProperty")
            oProp.Datatype = oDT.Rows(i).Item("PropertyDataType")
            oProp.UnitCategory = oDT.Rows(i).Item("UnitCategory")
            oProp.Visible = False
            oProp.Value = String.Empty
            oProps.AddProperty(oProp)
            oProp = Nothing
        Next
        Return oProps
    End Function

    ''' <summary>
    ''' Same query as the Pipe display lookup, but the line type ID comes from the "Wire" resource
    ''' string and the table is named for the electrical case.
    ''' </summary>
    Public Function GetConnectionLinkedDisplayPropertiesNewElectrical(ByVal ConnID As Integer) As DataTable

        Dim LineTypeID As Integer
        LineTypeID = GetLineTypeID(oResManager.GetString("Wire")) ' we neeed property only for wire line subject to change
        Dim strSelString As String= "SELECT distinct ConnectionDisplayProperties.PropertyID,ConnectionDisplayProperties.InternalName,ConnectionDisplayProperties.DisplayName" _
                             + " FROM ConnectionDisplayProperties,LinkedPhysicalConnectionDisplayProperties,LinkedConnectionLineWithLineType" _
                             + " WHERE ConnectionDisplayProperties.PropertyId = LinkedPhysicalConnectionDisplayProperties.PropertyID" _
                             + " and LinkedPhysicalConnectionDisplayProperties.LineTypeID=LinkedConnectionLineWithLineType.LineTypeID" _
                             + " and LinkedConnectionLineWithLineType.ConnectionTypeID=" & ConnID & " and LinkedConnectionLineWithLineType.LineTypeID=" & LineTypeID & ""
        Return FillUsingAdapterAndReturnDataTable(strSelString, "ConnectionDisplayPropertiesElectrical")
    End Function

    ''' <summary>
    ''' Returns the model properties linked to a line type given by name, ordered by the link row's
    ''' SortKey and independent of any connection type.
    ''' </summary>
    Public Function GetConnectionModelPropertiesForPhysicalConnectionChanged(ByVal unitType As EnumUnitType, ByVal LineType As String) As HyDrawSystem.Properties
        Dim oProps As HyDrawSystem.Properties
        Dim CmdString1 As String= "SELECT distinct InternalName,DisplayName,PropertyDataType,DisplayProperty,UnitCategory,LinkedPhysicalConnectionModelProperties.SortKey FROM ConnectionProperty,LinkedPhysicalConnectionModelProperties"

        CmdString1 += " WHERE ConnectionProperty.PropertyId = LinkedPhysicalConnectionModelProperties.PropertyID And LinkedPhysicalConnectionModelProperties.LineTypeID="
        ' The line type is resolved inside the SQL by a subquery. Apostrophes are doubled so a
        ' name such as O'Ring is embedded as 'O''Ring'.
        Dim SelString1 As String= "(Select LineTypeID From ConnectionLineType where LineTypeInternalName ='" & Replace(LineType, "'", "''") & "')"
        CmdString1 += SelString1

        CmdString1 += " order by LinkedPhysicalConnectionModelProperties.SortKey"

        Dim oDT As DataTable = FillUsingAdapterAndReturnDataTable(CmdString1, "ConnectionModelPropertiesPhysicalConnectionChanged")
        ' Fallback for callers passing the LineType text instead of the internal name. For
        ' example, if "Pipe" matches only the LineType column, the first query returns no rows,
        ' and the rewritten subquery then finds it.
        If oDT Is Nothing OrElse oDT.Rows.Count = 0 Then
            CmdString1 = CmdString1.Replace("LineTypeInternalName", "LineType")
            oDT = FillUsingAdapterAndReturnDataTable(CmdString1, "ConnectionModelPropertiesPhysicalConnectionChanged")
        End If

        oProps = New HyDrawSystem.Properties

        ' Properties are added in SortKey order, because the query sorts by that column.
        For i As Integer = 0 To oDT.Rows.Count - 1
            Dim oProp As New HyDrawSystem.PropertySpec
            oProp.InternalName = oDT.Rows(i).Item("InternalName")
            oProp.Name = oDT.Rows(i).Item("DisplayName")
            oProp.Displayable = oDT.Rows(i).Item("DisplayProperty")
            oProp.Datatype = oDT.Rows(i).Item("PropertyDataType")
            oProp.UnitCategory = oDT.Rows(i).Item("UnitCategory")
            oProp.Visible = False
            ' Every link row needs a numeric, non-null SortKey, since Integer.Parse runs on each
            ' value.
            oProp.SortKey = Integer.Parse(oDT.Rows(i).Item("SortKey"))
            oProp.Value = String.Empty
            oProps.AddProperty(oProp)
            oProp = Nothing
        Next
        Return oProps
    End Function

    ''' <summary>
    ''' Design-property counterpart of the model lookup above, with the same SortKey ordering and
    ''' the same LineType fallback.
    ''' </summary>
    Public Function GetConnectionDesignPropertiesForPhysicalConnectionChanged(ByVal unitType As EnumUnitType, ByVal LineType As String) As HyDrawSystem.Properties
        Dim oProps As HyDrawSystem.Properties
        Dim CmdString1 As String= "Select distinct InternalName, DisplayName, PropertyDataType, DisplayProperty," _
                                        & " UnitCategory, LinkedPhysicalConnectionDesignProperties.SortKey FROM" _
                                        & " ConnectionDesignProperty, LinkedPhysicalConnectionDesignProperties "
        CmdString1 += " WHERE ConnectionDesignProperty.PropertyId = LinkedPhysicalConnectionDesignProperties.PropertyID" _
                                         & " And LinkedPhysicalConnectionDesignProperties.LineTypeID="
        Dim SelString1 As String= "(Select LineTypeID From ConnectionLineType where LineTypeInternalName ='" & Replace(LineType, "'", "''") & "')"

        CmdString1 += SelString1

        CmdString1 += " order by LinkedPhysicalConnectionDesignProperties.SortKey"

        Dim oDT As DataTable = FillUsingAdapterAndReturnDataTable(CmdString1, "ConnectionDesignPropertiesPhysicalConnectionChanged")

        If oDT Is Nothing OrElse oDT.Rows.Count = 0 Then
            ' The rewrite replaces the column name inside the subquery, which is the only place
            ' that text appears in this statement.
            CmdString1 = CmdString1.Replace("LineTypeInternalName", "LineType")
            oDT = FillUsingAdapterAndReturnDataTable(CmdString1, "ConnectionDesignPropertiesPhysicalConnectionChanged")
        End If

        oProps = New HyDrawSystem.Properties

        For i As Integer = 0 To oDT.Rows.Count - 1
            Dim oProp As New HyDrawSystem.PropertySpec
            oProp.InternalName = oDT.Rows(i).Item("InternalName")
            oProp.Name = oDT.Rows(i).Item("DisplayName")
            oProp.Displayable = oDT.Rows(i).Item("DisplayProperty")
            oProp.Datatype = oDT.Rows(i).Item("PropertyDataType")
            oProp.UnitCategory = oDT.Rows(i).Item("UnitCategory")
            oProp.Visible = False
            oProp.SortKey = Integer.Parse(oDT.Rows(i).Item("SortKey"))
            oProp.Value = String.Empty
            oProps.AddProperty(oProp)
            oProp = Nothing
        Next
        Return oProps
    End Function

    ''' <summary>
    ''' Returns the display properties linked to a line type given by name. Unlike the model and
    ''' design lookups, the rows are not sorted.
    ''' </summary>
    Public Function GetConnectionDisplayPropertiesPhysicalConnectionChanged(ByVal LineType As String) As DataTable
        Dim oDT As New DataTable
        Dim SelString1 As String= "Select distinct ConnectionDisplayProperties.PropertyID, ConnectionDisplayProperties.InternalName," _
                            & " ConnectionDisplayProperties.DisplayName" _
                            & " FROM ConnectionDisplayProperties, LinkedPhysicalConnectionDisplayProperties WHERE" _
                            & " ConnectionDisplayProperties.PropertyId = LinkedPhysicalConnectionDisplayProperties.PropertyID" _
                            & " And LinkedPhysicalConnectionDisplayProperties.LineTypeID="

        Dim SelString2 As String= "(Select LineTypeID From ConnectionLineType where LineTypeInternalName ='" & Replace(LineType, "'", "''") & "')"

        SelString1 += SelString2

        oDT = FillUsingAdapterAndReturnDataTable(SelString1, "ConnectionDisplayPropertiesPhysicalConnectionChanged")
        ' Same two-step name match: internal name first, then the LineType column when nothing was
        ' found.
        If oDT Is Nothing OrElse oDT.Rows.Count = 0 Then
            SelString1 = SelString1.Replace("LineTypeInternalName", "LineType")
            oDT = FillUsingAdapterAndReturnDataTable(SelString1, "ConnectionDisplayPropertiesPhysicalConnectionChanged")
        End If
        Return oDT
    End Function
    ''' <summary>
    ''' Variant that takes the line type ID directly instead of resolving it from a resource string.
    ''' Both the connection type link and the display link must exist for a property to appear.
    ''' </summary>
    Public Function GetConnectionLinkedDisplayPropertiesPhysicalConnectionChanged(ByVal ConnID As Integer, ByVal LineTypeID As Integer) As DataTable

        Dim CmdString As String= "Select distinct ConnectionDisplayProperties.PropertyID, ConnectionDisplayProperties.InternalName," _
                            & " ConnectionDisplayProperties.DisplayName" _
                            & " FROM ConnectionDisplayProperties, LinkedPhysicalConnectionDisplayProperties, LinkedConnectionLineWithLineType" _
                            & " WHERE ConnectionDisplayProperties.PropertyId = LinkedPhysicalConnectionDisplayProperties.PropertyID" _
                            & " And LinkedPhysicalConnectionDisplayProperties.LineTypeID=LinkedConnectionLineWithLineType.LineTypeID" _
                            & " And LinkedConnectionLineWithLineType.ConnectionTypeID=" & ConnID & " And LinkedConnectionLineWithLineType.LineTypeID=" & LineTypeID & ""

        Return FillUsingAdapterAndReturnDataTable(CmdString, "ComponetDisplayProperties")

    End Function
    ''' <summary>
    ''' Returns every column of every stored line type.
    ''' </summary>
    Public Function GetLineTypes() As DataTable
        Dim strCmdstring As String= "Select * From ConnectionLineType"
        Return FillUsingAdapterAndReturnDataTable(strCmdstring, "ConnectionLineTypes")
    End Function
#Region "PropertiesLinkToLineType"

    ''' <summary>
    ''' Unlinks one model property from a line type. Links to Material, NominalSize and
    ''' RatedPressure are excluded by the subquery, so those rows stay and nothing is deleted for
    ''' them.
    ''' </summary>
    Public Function DeleteConnectionModelPropertylink(ByVal LineTypeID As Integer, ByVal propertyID As Integer) As Boolean

        Dim strCmdString As String= "DELETE FROM LinkedPhysicalConnectionModelProperties WHERE LineTypeID =" & LineTypeID & " And PropertyID =" & propertyID & " And PropertyID Not In (Select ConnectionProperty.PropertyID from ConnectionProperty where ConnectionProperty.InternalName In ('Material','NominalSize','RatedPressure'))"

        Return TransactedCommandExicuteNonQuery(strCmdString)
    End Function
    ''' <summary>
    ''' Hose variant of the unlink: only NominalSize and RatedPressure are protected, so a Material
    ''' link can be removed here.
    ''' </summary>
    Public Function DeleteConnectionModelPropertylinkHose(ByVal LineTypeID As Integer, ByVal propertyID As Integer) As Boolean

        Dim strCmdString As String= "DELETE FROM LinkedPhysicalConnectionModelProperties WHERE LineTypeID =" & LineTypeID & " And PropertyID =" & propertyID & " And PropertyID Not In (Select ConnectionProperty.PropertyID from ConnectionProperty where ConnectionProperty.InternalName In ('NominalSize','RatedPressure'))"

        Return TransactedCommandExicuteNonQuery(strCmdString)
    End Function
    ''' <summary>
    ''' Counts matching link rows. Any count above zero, including duplicate rows, gives True.
    ''' </summary>
    Public Function IsModelPropertyLinkedToLineType(ByVal LineTypeID As Integer, ByVal propertyID As Integer) As Boolean
        Dim rtnVal As Integer
        Dim oStr As String = "Select Count(*) From LinkedPhysicalConnectionModelProperties Where LineTypeID = " & LineTypeID & " and propertyID = " & propertyID
        rtnVal = GetIntegerValueUsingCommandExecuteScalar(oStr)
        If rtnVal = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Inserts a link row unconditionally. Callers that must avoid a second row for the same pair
    ''' can check IsModelPropertyLinkedToLineType first.
    ''' </summary>
    Public Function LinkModelPropertyToLineType(ByVal LineTypeID As Integer, ByVal propertyID As Integer, ByVal oSortKey As Integer) As Boolean
        Dim strCmdString As String= "Insert Into LinkedPhysicalConnectionModelProperties(LineTypeID,PropertyID,SortKey) Values(" & LineTypeID & "," & propertyID & "," & oSortKey & ")"
        Return TransactedCommandExicuteNonQuery(strCmdString)
    End Function

#End Region
#Region "ConnTypeDesignPropertiesLinkToConnectionType"

    ''' <summary>
    ''' Unlike the model-property unlink, this deletes the design link for any property, with no
    ''' names protected.
    ''' </summary>
    Public Function DeleteConnectionTypeDesignPropertylink(ByVal LineTypeID As Integer, ByVal propertyID As Integer) As Boolean
        Dim strCmdString As String= "Delete From LinkedPhysicalConnectionDesignProperties Where LineTypeID = " & LineTypeID & " and PropertyID = " & propertyID
        Return TransactedCommandExicuteNonQuery(strCmdString)
    End Function

    ''' <summary>
    ''' Same count-based test as the model version, applied to design links.
    ''' </summary>
    Public Function IsDesignPropertyLinkedToLineType(ByVal LineTypeID As Integer, ByVal propertyID As Integer) As Boolean
        Dim rtnVal As Integer
        Dim oStr As String = "Select Count(*) From LinkedPhysicalConnectionDesignProperties Where LineTypeID = " & LineTypeID & " and propertyID = " & propertyID
        rtnVal = GetIntegerValueUsingCommandExecuteScalar(oStr)
        If rtnVal = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Adds a design link with its SortKey. This is the value later used to order
    ''' GetConnectionDesignPropertiesForPhysicalConnectionChanged.
    ''' </summary>
    Public Function LinkDesignPropertyToLineType(ByVal LineTypeID As Integer, ByVal propertyID As Integer, ByVal oSortKey As Integer) As Boolean
        Dim strCmdString As String= "Insert Into LinkedPhysicalConnectionDesignProperties(LineTypeID,PropertyID,SortKey) Values(" & LineTypeID & "," & propertyID & "," & oSortKey & ")"
        Return TransactedCommandExicuteNonQuery(strCmdString)
    End Function
#End Region
#Region "ConnTypeDisplayPropertiesLinkToConnectionType"

    ''' <summary>
    ''' Removes one display link, with no protected properties.
    ''' </summary>
    Public Function DeleteConnectionDisplayPropertylink(ByVal LineTypeID As Integer, ByVal propertyID As Integer) As Boolean
        Dim strCmdString As String= "Delete From LinkedPhysicalConnectionDisplayProperties Where LineTypeID = " & LineTypeID & " and PropertyID = " & propertyID
        Return TransactedCommandExicuteNonQuery(strCmdString)
    End Function
    ''' <summary>
    ''' Any matching display link row, whether one or several, gives True.
    ''' </summary>
    Public Function IsDisplayPropertyLinkedToLineType(ByVal LineTypeID As Integer, ByVal propertyID As Integer) As Boolean
        Dim rtnVal As Integer
        Dim oStr As String = "Select Count(*) From LinkedPhysicalConnectionDisplayProperties Where LineTypeID = " & LineTypeID & " and propertyID = " & propertyID
        rtnVal = GetIntegerValueUsingCommandExecuteScalar(oStr)
        If rtnVal = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' The visibility flag is converted through MiscFunctions.GetBooleanValue before being embedded
    ''' in the insert.
    ''' </summary>
    Public Function LinkDisplayPropertyToLineType(ByVal LineTypeID As Integer, ByVal propertyID As Integer, ByVal isVisible As Boolean) As Boolean
        Dim strCmdString As String= "Insert Into LinkedPhysicalConnectionDisplayProperties(LineTypeID,PropertyID,isVisible) Values(" & LineTypeID & "," & propertyID & "," &  MiscFunctions.GetBooleanValue(isVisible) & ")"
        Return TransactedCommandExicuteNonQuery(strCmdString)

    End Function
#End Region
    ''' <summary>
    ''' Removes every line type link of the connection type in one statement, not just a single
    ''' pair.
    ''' </summary>
    Public Function DeleteFromLinkedConnectionLineWithLineType(ByVal ConnectionTypeID As Integer)
        Dim strCmdString As String= "Delete from LinkedConnectionLineWithLineType where ConnectionTypeID=" & ConnectionTypeID & ""
        Return TransactedCommandExicuteNonQuery(strCmdString)
    End Function
    ''' <summary>
    ''' Adds one connection type to line type link. The connection-type-filtered lookups above only
    ''' return properties for line types linked here.
    ''' </summary>
    Public Function InsertIntoLinkedConnectionLineWithLineType(ByVal ConnectionTypeID As Integer, ByVal LineTypeID As Integer)
        Dim strCmdString As String= "Insert into LinkedConnectionLineWithLineType(ConnectionTypeID,LineTypeID) Values(" & ConnectionTypeID & "," & LineTypeID & ")"
        Return TransactedCommandExicuteNonQuery(strCmdString)
    End Function
    ''' <summary>
    ''' Returns one LineTypeId row per line type linked to the connection type.
    ''' </summary>
    Public Function GetLineTypesIDFromLinkedConnectionLineWithLineType(ByVal ConnectionTypeID As Integer) As DataTable
        Dim CmdString As String= "Select LineTypeId from LinkedConnectionLineWithLineType where ConnectionTypeID=" & ConnectionTypeID & ""
        Return FillUsingAdapterAndReturnDataTable(CmdString, "LineTypesID")
    End Function

    ''' <summary>
    ''' Reads the ConnectionType column, used here as the display name, for the row with the given
    ''' internal name. The name is passed through MiscFunctions.AddQuotes before being embedded.
    ''' </summary>
    Public Function GetConnectionDisplayName(ByVal InternalName As String) As String
        Dim CmdString As String= "Select ConnectionType From ConnectionType Where InternalName = " & _
                                  MiscFunctions.AddQuotes(InternalName)
        Return GetStringValueUsingCommandExecuteScalar(CmdString)
    End Function
    ''' <summary>
    ''' Counts the link rows for the pair and lets GetBooleanValueUsingCommandExecuteScalar turn
    ''' that count into the result. ConnTypeID is a String embedded as is.
    ''' </summary>
    Public Function IsConnTypeLinkedToPhysicalConnectionType(ByVal ConnTypeID As String, ByVal LineTypeID As Integer)

        Dim CmdString As String= "Select Count(*) from LinkedConnectionLineWithLineType where ConnectionTypeID=" & ConnTypeID & " and LineTypeID=" & LineTypeID & ""
        Return GetBooleanValueUsingCommandExecuteScalar(CmdString)

    End Function

    ''' <summary>
    ''' Returns the pipe or tube rows (LineID, Material, RatedPressure, NominalSize) for a line
    ''' type, optionally narrowed to one material name.
    ''' </summary>
    Public Function GetPipesOrTubes(ByVal LineType As String, _
                                        ByVal Material As String) As DataTable
        Dim oDT As New DataTable
        Dim CmdString1 As String= "Select LineID,Material,RatedPressure,NominalSize From PipesNTubes,PipeNTubeMaterial"
        CmdString1 += " where  PipesNTubes.MaterialID = PipeNTubeMaterial.MaterialID"
        CmdString1 += " And  PipesNTubes.LineTypeID =(Select LineTypeID From ConnectionLineType where LineTypeInternalName =" & _
            MiscFunctions.AddQuotes(LineType) & ")"

        ' A blank or whitespace-only Material adds no material filter, so every material of the
        ' line type is returned.
        If Material.Trim() <> ("") Then
            CmdString1 += " And  PipesNTubes.MaterialID = (Select MaterialID From PipeNTubeMaterial where Material =" & _
              MiscFunctions.AddQuotes(Material) & ")"
        End If

        ' Rows come back ordered by RatedPressure.
        CmdString1 += " order by RatedPressure"

        oDT = FillUsingAdapterAndReturnDataTable(CmdString1, "PipesNTubes")
        ' Same fallback as the property lookups: if the internal name matched nothing, the line
        ' type subquery is retried against the LineType column.
        If oDT Is Nothing OrElse oDT.Rows.Count = 0 Then
            CmdString1 = CmdString1.Replace("LineTypeInternalName", "LineType")
            oDT = FillUsingAdapterAndReturnDataTable(CmdString1, "PipesNTubes")
        End If
        Return oDT
    End Function
    ''' <summary>
    ''' Tells whether the connection's schema lists a table with the given name, using the OleDb
    ''' "Tables" schema collection.
    ''' </summary>
    Public Function CheckIfTableExists(ByVal TableName As String) As Boolean
        Dim dt As DataTable

        ' A bound of 3 gives four restriction slots. For the "Tables" collection these are
        ' catalog, schema, table name and table type, and slots left as Nothing do not restrict.
        Dim oRestrict(3) As String

        oRestrict(2) = TableName

        ' oConn has to be open at this point, because GetSchema reads from the live connection.
        dt = oConn.GetSchema("Tables", oRestrict)

        If ((dt.Rows.Count = 0)) Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Updates the ConnectionType row with the given internal name. ApplicationID defaults to 1
    ''' when omitted.
    ''' </summary>
    Public Function UpdateConnectionLine(ByVal internalName As String, ByVal ConnectionName As String, ByVal colorStr As String, ByVal lineType As String, ByVal LineWeight As Double, ByVal LineLayer As String, Optional ByVal ApplicationID As Integer = 1)
        ' Text values go through AddQuotes. LineWeight is placed between literal single quotes
        ' around its string form, so 0.5 becomes '0.5'. Every row with the internal name is
        ' updated.
        Dim strCmdString As String= "Update ConnectionType Set ConnectionType = " _
                                    & MiscFunctions.AddQuotes(ConnectionName) _
                                    & ", Color = " & MiscFunctions.AddQuotes(colorStr) _
                                    & " , LinePattern = " & MiscFunctions.AddQuotes(lineType) _
                                    & " , LineWeight = '" & LineWeight _
                                    & "' , Layer = " & MiscFunctions.AddQuotes(LineLayer) _
                                    & " , ApplicationID = " & ApplicationID _
                                    & " Where InternalName = " & MiscFunctions.AddQuotes(internalName)
        Return TransactedCommandExicuteNonQuery(strCmdString)
    End Function
    Public Function UpdateModelPropertySortKey(ByVal LineTypeID As Integer, ByVal PropertyID As Integer, ByVal sortKey As Integer) As Boolean

        Dim oTrans As OleDbTransaction = Nothing
        ' Changes the SortKey of one model link row. If no row matches the pair, nothing changes.
        Dim str As String= "Update LinkedPhysicalConnectionModelProperties Set SortKey=" & sortKey & " Where LineTypeID =" & LineTypeID & " and PropertyID = " & PropertyID
        Return TransactedCommandExicuteNonQuery(str)

    End Function
    Public Function UpdateDesignPropertySortKey(ByVal LineTypeID As Integer, ByVal PropertyID As Integer, ByVal sortKey As Integer) As Boolean

        Dim oTrans As OleDbTransaction = Nothing
        ' Design-link counterpart. The new SortKey changes the order of the design PropertyChanged
        ' lookup.
        Dim str As String= "Update LinkedPhysicalConnectionDesignProperties Set SortKey=" & sortKey & " Where LineTypeID =" & LineTypeID & " and PropertyID = " & PropertyID

        Return TransactedCommandExicuteNonQuery(str)

    End Function

    ''' <summary>
    ''' Maps a line type's LineType text to its LineTypeInternalName, the reverse of the fallback
    ''' used by the lookups above.
    ''' </summary>
    Public Function GetLineTypeInternalName(ByVal LineType As String) As String
        Dim CmdString As String= "Select LineTypeInternalName from ConnectionLineType where LineType='" & Replace(LineType, "'", "''") & "'"

        Return GetStringValueUsingCommandExecuteScalar(CmdString)
    End Function
    Public Function GetLineTypeIDByInternalName(ByVal LineTypeInternalName As String) As Integer
        Dim CmdString As String= "Select LineTypeID from ConnectionLineType where LineTypeInternalName='" & Replace(LineTypeInternalName, "'", "''") & "'"

        ' The scalar is read as a String and converted to Integer by the function's return type.
        Return GetStringValueUsingCommandExecuteScalar(CmdString)
    End Function
    ' Temporary solution for the SSMA zero-length constraints on Prefix/Suffix in table ConnectionDisplayPropertyInfo
    Public Sub RemoveZeroLengthConstraints()
        ' The T-SQL checks sys.objects for a check constraint (type C) with this name in the dbo
        ' schema and drops it only when present, so repeated runs do nothing further.
        Dim CmdString1 As String= "If EXISTS(SELECT * FROM sys.objects so JOIN sys.schemas sc ON so.schema_id = sc.schema_id WHERE "
        CmdString1 += "so.name = N'SSMA_CC$ConnectionDisplayPropertyInfo$Prefix$disallow_zero_length' AND sc.name = N'dbo' AND type in (N'C'))"
        CmdString1 += "ALTER TABLE ConnectionDisplayPropertyInfo DROP CONSTRAINT [SSMA_CC$ConnectionDisplayPropertyInfo$Prefix$disallow_zero_length]"
        ' The helper's result is not checked, so the Suffix statement runs whatever happened to
        ' the Prefix one.
        TransactedCommandExicuteNonQuery(CmdString1)
        ' Same conditional drop, for the constraint on the Suffix column.
        CmdString1 = "If EXISTS(SELECT * FROM sys.objects so JOIN sys.schemas sc ON so.schema_id = sc.schema_id WHERE "
        CmdString1 += "so.name = N'SSMA_CC$ConnectionDisplayPropertyInfo$Suffix$disallow_zero_length' AND sc.name = N'dbo' AND type in (N'C'))"
        CmdString1 += "ALTER TABLE ConnectionDisplayPropertyInfo DROP CONSTRAINT [SSMA_CC$ConnectionDisplayPropertyInfo$Suffix$disallow_zero_length]"
        TransactedCommandExicuteNonQuery(CmdString1)
    End Sub
    ''' <summary>
    ''' Returns InternalName, UnitCategory and DisplayName for the given property internal names by
    ''' appending a WHERE condition to the base query.
    ''' </summary>
    Public Function GetPropertyUnitCategoryIDFromInternalName(ByVal InternalName() As String) As DataTable
        Dim CmdString As String= "Select InternalName,UnitCategory,DisplayName From ConnectionProperty where"
        ' A single name gives an equality test, but only when it is not blank. A blank single name
        ' leaves the statement ending in " where".
        If InternalName.Length = 1 Then
            If (InternalName(0).Trim <> String.Empty) Then
                ' When MiscFunctions.UseSQLLibrary is True, literals get the N prefix, which marks
                ' them as Unicode strings in SQL Server.
                If MiscFunctions.UseSQLLibrary = True Then
                    CmdString = CmdString & " InternalName = N'" & Replace(InternalName(0), "'", "''") & "'"
                Else
                    CmdString = CmdString & " InternalName='" & Replace(InternalName(0), "'", "''") & "'"
                End If
            End If
        ElseIf InternalName.Length > 1 Then

            ' With two or more names, the first element always opens the IN list. Later elements
            ' are appended only when present and non-blank.
            If MiscFunctions.UseSQLLibrary = True Then
                CmdString = CmdString & " InternalName IN (N'" & Replace(InternalName(0), "'", "''") & "'"
            Else
                CmdString = CmdString & " InternalName IN ('" & Replace(InternalName(0), "'", "''") & "'"
            End If
            ' For example, {"Length", "", "Width"} yields InternalName IN ('Length','Width'): the
            ' blank entry is skipped.
            For j As Integer = 1 To InternalName.Length - 1
                If InternalName(j) Is Nothing = False Then
                    If (InternalName(j).Trim <> String.Empty) Then
                        If MiscFunctions.UseSQLLibrary = True Then
                            CmdString = CmdString & ",N'" & Replace(InternalName(j), "'", "''") & "'"
                        Else
                            CmdString = CmdString & ",'" & Replace(InternalName(j), "'", "''") & "'"
                        End If
                    End If
                End If
            Next
            CmdString = CmdString & ")"
        End If
        ' An empty array, or a single blank name, leaves no condition. Appending 1=0 keeps the SQL
        ' valid and returns an empty table with the three columns.
        If CmdString.EndsWith(" where") Then
            CmdString = CmdString & " 1=0"
        End If
        Return FillUsingAdapterAndReturnDataTable(CmdString, "Unitcategory")
    End Function
End Class
