' Builds and runs SQL queries that return connection-line catalogue rows (pipes, tubes, hoses) and
' display-property details as DataTables. GetPipesOrTubes hands hose requests to GetHoses. Both
' methods assemble a SELECT, a FROM clause and a WHERE clause as separate strings, concatenate
' them, fill a table, and retry once with LineType in place of LineTypeInternalName when the first
' attempt yields Nothing or no rows. All queries go through FillUsingAdapterAndReturnDataTable,
' and string literals are wrapped by AddQuotes, with an N prefix added when UseSQLLibrary is True.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Windows.Forms

Partial Public Class ConnectionLineData
    Implements IDisposable

    ''' <summary>
    ''' Returns one row per matching line, ordered by RatedPressure, with one extra column for each
    ''' requested property whose table passes CheckIfTableExists. oProperties must hold at least one
    ''' element, because oProperties(0) is read unconditionally.
    ''' </summary>
    Public Function GetPipesOrTubes(LineType As String, Material As String, oProperties() As String) As DataTable
        ' Hoses take a separate query with no material join, so Material is ignored on this path.
        If LineType = "Hose" Then
            Return GetHoses(LineType, oProperties)
        End If
        Dim Table As New DataTable
        Dim sSelect As String
        Dim sFrom As String
        Dim sWhere As String
        Dim sMaterial As String

        ' RatedPressure and NominalSize are already selected here, which is why the loop below
        ' skips those two names.
        sSelect = "Select PipesNTubes.LineID,PipeNTubeMaterial.Material as Material,RatedPressure,NominalSize "
        sFrom = " From "
        ' Every joined property table adds one "(" to sFrom and one ")" after its join, keeping
        ' the nested joins balanced. With properties A and B both present, the FROM clause becomes
        ' " From ((PipesNTubes inner join ...) left Join TableNameA On ...) left Join TableNameB
        ' On ...)".
        Dim sTableFrom = "(PipesNTubes inner join  PipeNTubeMaterial on PipesNTubes.MaterialID = PipeNTubeMaterial.MaterialID)"
        ' Only the first element is joined here without being compared against RatedPressure or
        ' NominalSize, and the else branch repeats the same step before its loop.
        If oProperties.Length = 1 Then
            Dim TableName As String = "TableName" + oProperties(0)
            If CheckIfTableExists(TableName) = True Then
                sSelect = sSelect + "," + TableName + "." + oProperties(0)
                sFrom = sFrom + "("
                sTableFrom = sTableFrom & " left Join " & TableName & " On PipesNTubes.LineID = " & TableName & ".LineID)"
            End If
        Else
            Dim iCount As Integer
            Dim TableName As String = "TableName" + oProperties(0)
            If CheckIfTableExists(TableName) = True Then
                sSelect = sSelect + "," + TableName + "." + oProperties(0)
                sFrom = sFrom + "("
                sTableFrom = sTableFrom & " left Join " & TableName & " On PipesNTubes.LineID = " & TableName & ".LineID)"
            End If
            ' check for Multiple values
            For iCount = 1 To oProperties.Length - 1
                ' Later elements that name base columns are skipped, so they add no join and no
                ' duplicate column.
                If oProperties(iCount) <> "RatedPressure" AndAlso oProperties(iCount) <> "NominalSize" Then
                    TableName = "TableName" + oProperties(iCount)
                    If CheckIfTableExists("TableName" + oProperties(iCount)) = True Then
                        sSelect = sSelect + "," + TableName + "." + oProperties(iCount)
                        sFrom = sFrom + "("
                        sTableFrom = sTableFrom & " left Join " & TableName & " On PipesNTubes.LineID = " & TableName & ".LineID)"
                    End If
                End If
            Next
        End If
        ' LineType is always quoted, and the N prefix below is applied only when UseSQLLibrary is
        ' True.
        Dim vLineType As String = AddQuotes(LineType)

        sMaterial = ""
        ' A blank or whitespace-only Material leaves sMaterial empty, which drops the material
        ' filter further down.
        If Material.Trim = "" Then
        Else
            sMaterial = AddQuotes(Material)
            If UseSQLLibrary = True Then
                sMaterial = "N" + sMaterial
            End If
        End If

        If UseSQLLibrary = True Then
            vLineType = "N" + vLineType
        End If

        ' The WHERE clause repeats the inner-join condition and then narrows the rows by line type
        ' through a subquery on ConnectionLineType.
        sWhere = " where  PipesNTubes.MaterialID = PipeNTubeMaterial.MaterialID"

        sWhere = sWhere + " And  PipesNTubes.LineTypeID =(Select LineTypeID From ConnectionLineType where LineTypeInternalName =" + vLineType + ")"
        If sMaterial.Trim = "" Then
        Else
            sWhere = sWhere + " And  PipesNTubes.MaterialID = (Select MaterialID From PipeNTubeMaterial where Material =" + sMaterial + ")"
        End If
        sWhere = sWhere + " order by RatedPressure"

        Dim sCmd As String = sSelect + sFrom + sTableFrom + sWhere
        Table = FillUsingAdapterAndReturnDataTable(sCmd, "PipesNTubes")

        ' On the retry, every occurrence of LineTypeInternalName in the command is replaced, so
        ' the subquery matches the value against the LineType column instead.
        If Table Is Nothing OrElse Table.Rows.Count = 0 Then
            sCmd = sCmd.Replace("LineTypeInternalName", "LineType")
            Table = FillUsingAdapterAndReturnDataTable(sCmd, "PipesNTubes")
        End If

        Return Table

    End Function

    ''' <summary>
    ''' Returns hose rows ordered by LineID, plus one column for each existing property table, using
    ''' the same join-building rules as GetPipesOrTubes.
    ''' </summary>
    Public Function GetHoses(LineType As String, oProperties() As String) As DataTable
        Dim Table As New DataTable
        Dim sSelect As String
        Dim sFrom As String
        Dim sWhere As String

        sSelect = "Select PipesNTubes.LineID,RatedPressure,NominalSize "
        sFrom = " From "
        ' The base is the bare table name rather than a parenthesised join, so one property yields
        ' " From (PipesNTubes left Join TableNameX On ...)".
        Dim sTableFrom = "PipesNTubes"

        If oProperties.Length = 1 Then
            Dim TableName As String = "TableName" + oProperties(0)
            If CheckIfTableExists(TableName) = True Then
                sSelect = sSelect + "," + TableName + "." + oProperties(0)
                sFrom = sFrom + "("
                sTableFrom = sTableFrom & " left Join " & TableName & " On PipesNTubes.LineID = " & TableName & ".LineID)"
            End If
        Else
            Dim iCount As Integer
            Dim TableName As String = "TableName" + oProperties(0)
            If CheckIfTableExists(TableName) = True Then
                sSelect = sSelect + "," + TableName + "." + oProperties(0)
                sFrom = sFrom + "("
                sTableFrom = sTableFrom & " left Join " & TableName & " On PipesNTubes.LineID = " & TableName & ".LineID)"
            End If
            ' check for Multiple values
            For iCount = 1 To oProperties.Length - 1
                If oProperties(iCount) <> "RatedPressure" AndAlso oProperties(iCount) <> "NominalSize" Then
                    TableName = "TableName" + oProperties(iCount)
                    If CheckIfTableExists("TableName" + oProperties(iCount)) = True Then
                        sSelect = sSelect + "," + TableName + "." + oProperties(iCount)
                        sFrom = sFrom + "("
                        sTableFrom = sTableFrom & " left Join " & TableName & " On PipesNTubes.LineID = " & TableName & ".LineID)"
                    End If
                End If
            Next
        End If

        Dim vLineType As String = AddQuotes(LineType)
        If UseSQLLibrary Then
            vLineType = "N" + vLineType
        End If
        ' Unlike pipes and tubes, no material filter applies here.
        sWhere = " where PipesNTubes.LineTypeID =(Select LineTypeID From ConnectionLineType where LineTypeInternalName =" + vLineType + ")"

        sWhere = sWhere + " order by PipesNTubes.LineID"
        Dim sCmd As String = sSelect + sFrom + sTableFrom + sWhere
        Table = FillUsingAdapterAndReturnDataTable(sCmd, "PipesNTubes")
        ' Uses the same fallback as GetPipesOrTubes: an empty or missing result reruns the query
        ' against the LineType column.
        If Table Is Nothing OrElse Table.Rows.Count = 0 Then
            sCmd = sCmd.Replace("LineTypeInternalName", "LineType")
            Table = FillUsingAdapterAndReturnDataTable(sCmd, "PipesNTubes")
        End If

        Return Table

    End Function

    ''' <summary>
    ''' Reads the IDs from column 0 of DisplayPropIDs and returns their display-property details
    ''' ordered by PropIndex. The ConnectionProperty join type depends on whether any of those IDs
    ''' is flagged as a design property.
    ''' </summary>
    Public Function GetDisplayPropertyInfoWithPropDetails(DisplayPropIDs As DataTable) As DataTable
        Dim sCommandText As String
        Dim oDataTable As DataTable
        Dim bIsDesignPropertytable As Boolean = False
        Dim isDesignProperty As DataTable
        Dim strIDs = String.Empty
        ' Builds a comma-separated ID list, so rows 3 and 7 give "3,7".
        If DisplayPropIDs.Rows.Count = 1 Then
            strIDs = strIDs + DisplayPropIDs.Rows(0)(0).ToString
        ElseIf DisplayPropIDs.Rows.Count > 1 Then
            strIDs = strIDs + DisplayPropIDs.Rows(0)(0).ToString
            For iCount = 1 To DisplayPropIDs.Rows.Count - 1
                strIDs = strIDs + "," & DisplayPropIDs.Rows(iCount)(0).ToString
            Next
        End If
        sCommandText = "Select * from ConnectionDisplayPropertyInfo where DisplayPropID In (" + strIDs + ") and isDesignProperty <> 0"
        ' This first query only decides the join type below; its rows are not returned.
        isDesignProperty = FillUsingAdapterAndReturnDataTable(sCommandText, "isDesignProperty")
        If isDesignProperty.Rows.Count > 0 Then
            bIsDesignPropertytable = True
        End If
        sCommandText = "Select  ConnectionDisplayPropertyInfo.DisplayPropID ,ConnectionDisplayPropertyInfo.isDesignProperty,ConnectionDisplayPropertyInfo.Prefix,"
        sCommandText = sCommandText & " ConnectionDisplayPropertyInfo.Suffix, ConnectionDisplayPropertyInfo.ShowUnit, ConnectionDisplayPropertyInfo.PropIndex, ConnectionProperty.InternalName,"
        sCommandText = sCommandText & " ConnectionProperty.DisplayName, ConnectionProperty.PropertyDataType, ConnectionProperty.UnitCategory, "
        sCommandText = sCommandText & " ConnectionDesignProperty.InternalName as DesignInternalName, ConnectionDesignProperty.DisplayName As DesignDispName,"
        sCommandText = sCommandText & " ConnectionDesignProperty.UnitCategory as DesignUnitCat FROM ConnectionDisplayProperties INNER JOIN "
        ' When design properties are present, a LEFT JOIN keeps info rows whose PropertyID has no
        ' ConnectionProperty match, so their names come from the Design* columns instead.
        ' Otherwise an INNER JOIN drops those rows.
        If bIsDesignPropertytable = True Then
            sCommandText = sCommandText & "((ConnectionDisplayPropertyInfo LEFT JOIN ConnectionProperty ON ConnectionDisplayPropertyInfo.PropertyID = ConnectionProperty.PropertyID) "
        Else
            sCommandText = sCommandText & "((ConnectionDisplayPropertyInfo INNER JOIN ConnectionProperty ON ConnectionDisplayPropertyInfo.PropertyID = ConnectionProperty.PropertyID) "
        End If
        ' Every row gets DesignInternalName, DesignDispName and DesignUnitCat, which are null
        ' where ConnectionDesignProperty has no matching PropertyID.
        sCommandText = sCommandText & "LEFT JOIN ConnectionDesignProperty ON ConnectionDisplayPropertyInfo.PropertyID = ConnectionDesignProperty.PropertyID) "
        sCommandText = sCommandText + "ON ConnectionDisplayProperties.PropertyID = ConnectionDisplayPropertyInfo.DisplayPropID WHERE DisplayPropID In (" + strIDs
        sCommandText = sCommandText & ") order by PropIndex"
        oDataTable = FillUsingAdapterAndReturnDataTable(sCommandText, "DisplayPropertyInfo")

        Return oDataTable
    End Function
    ''' <summary>
    ''' Counts ConnectionDesignProperty rows with this InternalName and converts that count to a
    ''' Boolean through GetBooleanValueUsingCommandExecuteScalar.
    ''' </summary>
    Public Function isDesignProperty(internalName As String) As Boolean
        Dim SQLText As String
        SQLText = "Select Count (*) From ConnectionDesignProperty Where InternalName = " + AddQuotes(internalName)

        Return GetBooleanValueUsingCommandExecuteScalar(SQLText)

    End Function

End Class
