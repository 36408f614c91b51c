Imports System.Globalization

''' <summary>
''' The WHERE clause of a query on the component models and the values bound to its placeholders,
''' in the order the conditions were added.
''' </summary>
Friend Class ModelFilter
    Friend ReadOnly Values As New List(Of Object)
    Private ReadOnly oConditions As New List(Of String)

    ''' <summary>
    ''' Adds a condition whose ? placeholders take the values given.
    ''' </summary>
    Friend Sub Add(ByVal Condition As String, ByVal ParamArray ConditionValues() As Object)
        oConditions.Add(Condition)
        Values.AddRange(ConditionValues)
    End Sub

    ''' <summary>
    ''' Adds "Column Like ?" for the text anywhere in the column; an empty text adds nothing.
    ''' </summary>
    Friend Sub AddContains(ByVal Column As String, ByVal Text As String)
        If Text Is Nothing OrElse Text.Trim() = String.Empty Then Exit Sub
        Add(Column & " Like ?", "%" & Text.Trim() & "%")
    End Sub

    ''' <summary>
    ''' Adds "Column = ?"; an empty or Nothing value adds nothing.
    ''' </summary>
    Friend Sub AddEqual(ByVal Column As String, ByVal Value As String)
        If Value Is Nothing OrElse Value.Trim() = String.Empty Then Exit Sub
        Add(Column & " = ?", Value.Trim())
    End Sub

    ''' <summary>
    ''' Adds "Column In (?, ?)" for the values given; none, or only empty ones and zeros, add
    ''' nothing.
    ''' </summary>
    Friend Sub AddIn(ByVal Column As String, ByVal InValues As IEnumerable)
        If InValues Is Nothing Then Exit Sub
        Dim oGiven As New List(Of Object)
        For Each oValue As Object In InValues
            If oValue IsNot Nothing AndAlso CStr(oValue).Trim() <> String.Empty AndAlso CStr(oValue).Trim() <> "0" Then oGiven.Add(oValue)
        Next
        If oGiven.Count = 0 Then Exit Sub
        Add(Column & " In (" & Placeholders(oGiven.Count) & ")", oGiven.ToArray())
    End Sub

    ''' <summary>
    ''' " Where a and b", or nothing when no condition was added.
    ''' </summary>
    Friend ReadOnly Property WhereClause As String
        Get
            If oConditions.Count = 0 Then Return String.Empty
            Return " Where " & String.Join(" and ", oConditions)
        End Get
    End Property
End Class

''' <summary>
''' How the rows of the model queries become the result tables of the searches, and the property
''' criteria that the searches apply to them.
''' </summary>
Friend Module ComponentModelSearch

    Friend ReadOnly ModelColumns() As String = {"ModelCode", "BaseModel", "PartNumber", "Manufacturer", "Description"}

    ''' <summary>
    ''' One row a model: ModelCodeID, the model columns, ComponentTypeID when asked for, a column
    ''' for each property that a model has a value for (in the order the values come), and
    ''' DataSheet, the path of the model's data sheet, when documents are given. dtModels holds
    ''' ModelCodeID, the model columns and ComponentTypeID; dtValues ModelCodeID, InternalName and
    ''' PropertyValue; dtDocuments ModelCodeID, FileName, Description, FolderName, FolderPath and
    ''' IsWebFolder.
    ''' </summary>
    Friend Function BuildModelTable(ByVal dtModels As DataTable, ByVal dtValues As DataTable, ByVal dtDocuments As DataTable, ByVal WithComponentTypeID As Boolean) As DataTable
        Dim oTable As New DataTable("ComponentModel")
        oTable.Columns.Add("ModelCodeID", GetType(Integer))
        For Each sColumn As String In ModelColumns
            oTable.Columns.Add(sColumn, GetType(String))
        Next
        If WithComponentTypeID Then oTable.Columns.Add("ComponentTypeID", GetType(Integer))
        For Each oValue As DataRow In dtValues.Rows
            If Not oTable.Columns.Contains(CStr(oValue("InternalName"))) Then oTable.Columns.Add(CStr(oValue("InternalName")), GetType(String))
        Next
        If dtDocuments IsNot Nothing Then oTable.Columns.Add("DataSheet", GetType(String))
        Dim oRows As New Dictionary(Of Integer, DataRow)
        For Each oModel As DataRow In dtModels.Rows
            Dim oRow As DataRow = oTable.NewRow()
            oRow("ModelCodeID") = oModel("ModelCodeID")
            For Each sColumn As String In ModelColumns
                oRow(sColumn) = If(IsDBNull(oModel(sColumn)), String.Empty, CStr(oModel(sColumn)))
            Next
            If WithComponentTypeID Then oRow("ComponentTypeID") = oModel("ComponentTypeID")
            oTable.Rows.Add(oRow)
            oRows(CInt(oModel("ModelCodeID"))) = oRow
        Next
        For Each oValue As DataRow In dtValues.Rows
            Dim oRow As DataRow = Nothing
            If oRows.TryGetValue(CInt(oValue("ModelCodeID")), oRow) AndAlso Not IsDBNull(oValue("PropertyValue")) Then
                oRow(CStr(oValue("InternalName"))) = CStr(oValue("PropertyValue"))
            End If
        Next
        If dtDocuments IsNot Nothing Then
            For Each oRow As DataRow In oTable.Rows
                oRow("DataSheet") = GetDataSheetPath(dtDocuments.Select("ModelCodeID = " & CInt(oRow("ModelCodeID"))))
            Next
        End If
        Return oTable
    End Function

    ''' <summary>
    ''' The full path of the document described as a data sheet, or of the first document when none
    ''' is; empty without documents. Parts are joined with "/" under a web folder and with "\"
    ''' otherwise, as "C:\Docs", "Pumps" and "p1.pdf" give "C:\Docs\Pumps\p1.pdf".
    ''' </summary>
    Friend Function GetDataSheetPath(ByVal oDocuments() As DataRow) As String
        If oDocuments.Length = 0 Then Return String.Empty
        Dim oDocument As DataRow = oDocuments(0)
        For Each oRow As DataRow In oDocuments
            If CStr(oRow("Description")).ToUpperInvariant() = "DATA SHEET" Then
                oDocument = oRow
                Exit For
            End If
        Next
        Dim sSeparator As String = If(CBool(oDocument("IsWebFolder")), "/", "\")
        Dim sPath As String = CStr(oDocument("FolderPath")).TrimEnd(sSeparator(0))
        Dim sFolder As String = CStr(oDocument("FolderName")).Trim(sSeparator(0))
        If sFolder <> String.Empty Then sPath = sPath & sSeparator & sFolder
        Return sPath & sSeparator & CStr(oDocument("FileName"))
    End Function

    ''' <summary>
    ''' Removes the models that fail a criterion. SearchCriteria holds one triple a criterion: the
    ''' property's internal name, a value and, for a range, its upper end; SearchCondition holds
    ''' the criterion's comparison (=, &gt;=, &lt;=, &gt; or &lt;). A criterion without name or
    ''' value is skipped; one on a property that no model has leaves no model.
    ''' </summary>
    Friend Function FilterModels(ByVal oTable As DataTable, ByVal SearchCriteria() As String, ByVal SearchCondition() As String) As DataTable
        If SearchCriteria Is Nothing Then Return oTable
        For i As Integer = 0 To SearchCriteria.Length - 2 Step 3
            Dim sName As String = SearchCriteria(i)
            Dim sValue As String = SearchCriteria(i + 1)
            If sName Is Nothing OrElse sName.Trim() = String.Empty OrElse sValue Is Nothing OrElse sValue.Trim() = String.Empty Then Continue For
            Dim sUpperValue As String = If(i + 2 < SearchCriteria.Length, SearchCriteria(i + 2), Nothing)
            Dim sCondition As String = "="
            If SearchCondition IsNot Nothing AndAlso i \ 3 < SearchCondition.Length AndAlso SearchCondition(i \ 3) IsNot Nothing Then sCondition = SearchCondition(i \ 3).Trim()
            For Each oRow As DataRow In oTable.Select()
                If Not oTable.Columns.Contains(sName.Trim()) OrElse Not MatchesCriterion(oRow(sName.Trim()).ToString(), sCondition, sValue, sUpperValue) Then oTable.Rows.Remove(oRow)
            Next
        Next
        Return oTable
    End Function

    ''' <summary>
    ''' Whether a model's value meets a criterion. With an upper end the value must lie between the
    ''' two; numbers are compared as numbers, other text is equal when it matches in any case.
    ''' </summary>
    Friend Function MatchesCriterion(ByVal ModelValue As String, ByVal Condition As String, ByVal Value As String, ByVal UpperValue As String) As Boolean
        Dim dModel, dValue, dUpper As Double
        If Not (ToNumber(ModelValue, dModel) AndAlso ToNumber(Value, dValue)) Then
            Return String.Equals(ModelValue.Trim(), Value.Trim(), StringComparison.OrdinalIgnoreCase)
        End If
        If UpperValue IsNot Nothing AndAlso ToNumber(UpperValue, dUpper) Then Return dModel >= dValue AndAlso dModel <= dUpper
        Select Case Condition
            Case ">="
                Return dModel >= dValue
            Case "<="
                Return dModel <= dValue
            Case ">"
                Return dModel > dValue
            Case "<"
                Return dModel < dValue
            Case Else
                Return dModel = dValue
        End Select
    End Function

    Private Function ToNumber(ByVal Text As String, ByRef Number As Double) As Boolean
        If Text Is Nothing Then Return False
        Return Double.TryParse(Text.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, Number)
    End Function

    ''' <summary>
    ''' The values of a column of the table, one a row.
    ''' </summary>
    Friend Function ColumnValues(ByVal oTable As DataTable, ByVal Column As String) As List(Of Object)
        Dim oValues As New List(Of Object)
        For Each oRow As DataRow In oTable.Rows
            oValues.Add(oRow(Column))
        Next
        Return oValues
    End Function

    ''' <summary>
    ''' True when the models belong to more than one model family (BaseModel).
    ''' </summary>
    Friend Function HasMultipleModelFamilies(ByVal oTable As DataTable) As Boolean
        Dim oFamilies As New HashSet(Of String)
        For Each oRow As DataRow In oTable.Rows
            oFamilies.Add(oRow("BaseModel").ToString())
        Next
        Return oFamilies.Count > 1
    End Function

End Module
