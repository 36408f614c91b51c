' Edits a list of search-criteria properties in a grid with three columns: property name, an
' operator combo box and a numeric range. Settings come from an XML settings file, or from an
' embedded default chosen by culture, into SearchCriteriaSettings. PopulateSearchCriteriaDGV turns
' those settings into rows, inserts the operator column and refreshes ModelProps. The add button
' offers ModelProps in a ShowAllProperties dialog and appends the chosen properties that are not
' yet listed; the delete button shifts the rows below a deleted row up by one. Grid events tie the
' range cell's read-only state to the operator and limit range typing to digits and dots.
Imports HyDrawCAD_Settings.CommonFunc
Imports System.IO
Imports System.Xml.Serialization

Public Class SearchCriteriaCtl
    ''' <summary>
    '''  211021 Adding delete column index, and add new item one by one button function to search criterian
    ''' </summary>
    ''' <remarks></remarks>
    Public ModelProps As DataTable
    ''' <summary>
    ''' Stays Nothing until a load deserializes successfully; while it is Nothing,
    ''' PopulateSearchCriteriaDGV adds no rows and the add dialog gets no pre-selection.
    ''' </summary>
    Dim SearchCriteriaSettings As SearchCriteria = Nothing
    ''' <summary>
    ''' PopulateSearchCriteriaDGV inserts this column at index 1, so the range column becomes index
    ''' 2, which every handler here addresses by number.
    ''' </summary>
    Public WithEvents OperatorType As New DataGridViewComboBoxColumn()
    ''' <summary>
    ''' When a row's operator changes to "=" and its property has PropertyDataType 2 in ModelProps,
    ''' the range is set to "10" and unlocked; DRows(0) requires ModelProps to contain a row whose
    ''' InternalName equals the name cell's Tag.
    ''' </summary>
    Private Sub SearchCriteriaDataGridColumnView_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles SearchCriteriaDataGridColumnView.CellValueChanged
        If SearchCriteriaDataGridColumnView.Rows.Count > 0 Then
            ' RowIndex -1 is the header row, so header changes are ignored.
            If e.ColumnIndex = 1 And e.RowIndex <> -1 Then
                If SearchCriteriaDataGridColumnView.Rows(e.RowIndex).Cells("oOpertor_Combobox").Value = "=" Then
                    Dim sInternalName As String = SearchCriteriaDataGridColumnView.Rows(e.RowIndex).Cells(0).Tag
                    Dim DRows As DataRow() = ModelProps.Select("InternalName ='" & sInternalName & "'")
                    Dim PropDataType As Integer = DRows(0)("PropertyDataType")
                    If PropDataType = 2 Then
                        SearchCriteriaDataGridColumnView.Rows(e.RowIndex).Cells(2).Value = "10"
                        SearchCriteriaDataGridColumnView.Rows(e.RowIndex).Cells(2).ReadOnly = False
                    End If
                End If
            ElseIf e.ColumnIndex = 2 And e.RowIndex <> -1 Then
                If IsNumeric(SearchCriteriaDataGridColumnView.Rows(e.RowIndex).Cells("ORange").Value) Then
                    SearchCriteriaDataGridColumnView.Rows(e.RowIndex).Cells("ORange").Value = SearchCriteriaDataGridColumnView.Rows(e.RowIndex).Cells("ORange").Value
                End If
            End If


        End If
    End Sub

    ''' <summary>
    ''' Shows the drop-down button only on the current row's operator cell, and re-applies the range
    ''' rule to every row on each selection change.
    ''' </summary>
    Private Sub SearchCriteriaDataGridColumnView_SelectionChanged(sender As System.Object, e As System.EventArgs) Handles SearchCriteriaDataGridColumnView.SelectionChanged
        If SearchCriteriaDataGridColumnView.RowCount > 0 Then
            For Each oRow In SearchCriteriaDataGridColumnView.Rows
                Dim DGV_lstOperator As DataGridViewComboBoxCell = oRow.Cells("oOpertor_Combobox")
                If oRow.Index = SearchCriteriaDataGridColumnView.CurrentRow.Index Then
                    DGV_lstOperator.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
                Else
                    DGV_lstOperator.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                End If
                ' Any row whose operator is not "=" has its range cleared and locked here,
                ' including rows set to ">=" by the add button, once the selection moves.
                If DGV_lstOperator.Value = "=" Then
                    SearchCriteriaDataGridColumnView.Rows(oRow.Index).Cells(2).ReadOnly = False
                Else
                    SearchCriteriaDataGridColumnView.Rows(oRow.Index).Cells(2).Value = ""
                    SearchCriteriaDataGridColumnView.Rows(oRow.Index).Cells(2).ReadOnly = True
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' The grid reuses one TextBox editing control across text cells, so the key filter is detached
    ''' first and re-attached only for the range column; otherwise it would stay on the name column
    ''' or be attached several times.
    ''' </summary>
    Private Sub SearchCriteriaDataGridColumnView_EditingControlShowing(sender As Object, e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) _
Handles SearchCriteriaDataGridColumnView.EditingControlShowing
        Dim tbPrev As TextBox = TryCast(e.Control, TextBox)
        If tbPrev IsNot Nothing Then RemoveHandler tbPrev.KeyPress, AddressOf TextBox_keyPress
        If SearchCriteriaDataGridColumnView.CurrentCell.ColumnIndex = 2 Then ' Index of oRange
            ' CType assumes the range column's editing control is a TextBox.
            Dim tb As TextBox = CType(e.Control, TextBox)
            AddHandler tb.KeyPress, AddressOf TextBox_keyPress
        End If
    End Sub

    ''' <summary>
    ''' Blocks every key except digits, ".", and control keys such as Backspace, by marking the
    ''' keystroke handled.
    ''' </summary>
    Private Sub TextBox_keyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        If Not (Char.IsDigit(CChar(CStr(e.KeyChar))) Or e.KeyChar = "." Or Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Pre-selection in the dialog comes from the loaded settings, not from the rows currently in
    ''' the grid; ModelProps is only set by PopulateSearchCriteriaDGV, so a load must run before
    ''' this.
    ''' </summary>
    Private Sub SearchCriteriaAddNewBtn_Click(sender As System.Object, e As System.EventArgs) Handles SearchCriteriaAddNewBtn.Click
        Dim aPre_Selected As oPropertyy() = Nothing
        If SearchCriteriaSettings IsNot Nothing Then
            aPre_Selected = SearchCriteriaSettings.DisplayProperty
        End If

        'Fill Properties Listview
        ShowAllProperties.SetResource(CommonFunc.resManager)
        Dim oForm As New ShowAllProperties(ModelProps, aPre_Selected)

        If oForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim chkItems As Windows.Forms.CheckedListBox.CheckedItemCollection = oForm.chkListProps.CheckedItems
            Dim iRow As Integer = 0
            Dim InternalName As String
            Dim sDisplay As String
            Dim iDataType As Integer
            For Each item In chkItems
                ' Each checked item is indexed by position: 1 is the internal name, 2 the display
                ' name, 3 the data type.
                If IsExistinDGV(item.item(1).ToString) = False Then
                    sDisplay = item.item(2).ToString
                    InternalName = item.item(1).ToString
                    ' The data type string is converted to Integer implicitly, so a non-numeric
                    ' value throws here.
                    iDataType = item.item(3).ToString

                    ' Rows.Add returns the index of the new row, which the following lines
                    ' address.
                    iRow = SearchCriteriaDataGridColumnView.Rows.Add
                    SearchCriteriaDataGridColumnView.Rows(iRow).Cells(0).Value = sDisplay
                    SearchCriteriaDataGridColumnView.Rows(iRow).Cells(0).Tag = InternalName
                    SearchCriteriaDataGridColumnView.Rows(iRow).Cells(2).ReadOnly = True
                    ' Types 2 and 3 start at ">=" with an editable range; types 1 and 4 are fixed
                    ' at "=" with both cells locked; any other type leaves the operator empty and
                    ' the range locked.
                    If iDataType = 2 Or iDataType = 3 Then
                        SearchCriteriaDataGridColumnView.Rows(iRow).Cells("oOpertor_Combobox").Value = ">="
                        SearchCriteriaDataGridColumnView.Rows(iRow).Cells(2).ReadOnly = False
                    ElseIf iDataType = 1 Then
                        SearchCriteriaDataGridColumnView.Rows(iRow).Cells("oOpertor_Combobox").Value = "="
                        SearchCriteriaDataGridColumnView.Rows(iRow).Cells("oOpertor_Combobox").ReadOnly = True
                        SearchCriteriaDataGridColumnView.Rows(iRow).Cells(2).ReadOnly = True
                    ElseIf iDataType = 4 Then
                        SearchCriteriaDataGridColumnView.Rows(iRow).Cells("oOpertor_Combobox").Value = "="
                        SearchCriteriaDataGridColumnView.Rows(iRow).Cells("oOpertor_Combobox").ReadOnly = True
                        SearchCriteriaDataGridColumnView.Rows(iRow).Cells(2).ReadOnly = True

                    End If
                End If
            Next
        End If
    End Sub

    Private Function IsExistinDGV(ByVal InternalName As String) As Boolean
        ' The four listed names count as existing and are never added.
        If Array.IndexOf("ModelCode,BaseFamily,Manufacturer,PartNumber".Split(","c), InternalName) < 0 Then
            ' Linear scan comparing each row's name-cell Tag with the internal name; with 5 rows,
            ' a name not present costs 5 comparisons before returning False.
            For iRow As Integer = 0 To SearchCriteriaDataGridColumnView.RowCount - 1
                If SearchCriteriaDataGridColumnView.Rows(iRow).Cells(0).Tag = InternalName Then
                    Return True
                End If
            Next
        Else
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Serializes only the object passed in, not the grid; the StreamWriter overwrites the settings
    ''' file, and errors reach the caller because nothing is caught.
    ''' </summary>
    Public Sub WriteSearchCriteriaSetttings(ByVal oSearchCriteriaProp As SearchCriteria)
        ' Construct an instance of the XmlSerializer with the type of object that is being serialized.
        Dim mySerializer As XmlSerializer = _
          New XmlSerializer(GetType(SearchCriteria))
        ' To write to a file, create a StreamWriter object.
        Using myWriter As New StreamWriter(oUtility.SearchCriteriaSettingsFile)
            mySerializer.Serialize(myWriter, oSearchCriteriaProp)
        End Using
    End Sub

    ''' <summary>
    ''' Deserialization errors are swallowed by the outer Catch, after which
    ''' PopulateSearchCriteriaDGV runs with whatever SearchCriteriaSettings already held.
    ''' </summary>
    Public Sub LoadSearchCriteriaSettings()

        Try

            ' Construct an instance of the XmlSerializer with the type of object that is being deserialized.
            Dim mySerializer As XmlSerializer = _
              New XmlSerializer(GetType(SearchCriteria))
            ' To read the file, create a FileStream.
            Dim sFileName As String = oUtility.SearchCriteriaSettingsFile
            ' Leaving here also skips PopulateSearchCriteriaDGV, so ModelProps and the grid stay
            ' as they were.
            If IO.File.Exists(sFileName) = False Then Exit Sub

            Dim myFileStream As StreamReader = Nothing
            myFileStream = New StreamReader(sFileName)

            Try
                ' Call the Deserialize method and cast to the object type.
                SearchCriteriaSettings = DirectCast(mySerializer.Deserialize(myFileStream), SearchCriteria)
            Finally
                ' The Finally closes the reader even when Deserialize throws, before the outer
                ' Catch discards the exception.
                myFileStream.Close()
            End Try
        Catch ex As Exception
        End Try
        PopulateSearchCriteriaDGV()
    End Sub

    ''' <summary>
    ''' Reads the default settings embedded in the assembly that holds CUtility instead of the
    ''' user's file; any failure is swallowed and the grid is populated anyway.
    ''' </summary>
    Public Sub LoadDefaultSearchCriteriaSettings()
        Try
            Dim mySerializer As XmlSerializer = _
           New XmlSerializer(GetType(SearchCriteria))
            Dim myFileStream As Stream
            ' Only the exact culture name "it-IT" selects the Italian resource; every other
            ' culture gets the default resource.
            If resManager.GetCurrentCulture().ToString = "it-IT" Then
                myFileStream = System.Reflection.Assembly.GetAssembly(GetType(HyDrawCAD2021_Utility.CUtility)).GetManifestResourceStream("HyDrawCAD2021_Utility.SearchCriteriaSettings_IT.xml")
            Else
                myFileStream = System.Reflection.Assembly.GetAssembly(GetType(HyDrawCAD2021_Utility.CUtility)).GetManifestResourceStream("HyDrawCAD2021_Utility.SearchCriteriaSettings.xml")
            End If
            ' Call the Deserialize method and cast to the object type.
            SearchCriteriaSettings = DirectCast(mySerializer.Deserialize(myFileStream), SearchCriteria)
            myFileStream.Close()
            mySerializer = Nothing
            myFileStream = Nothing
        Catch ex As Exception
        End Try
        PopulateSearchCriteriaDGV()
    End Sub

    ''' <summary>
    ''' Refreshes ModelProps from GetComponentDataObject on every call, even when there are no
    ''' settings to show.
    ''' </summary>
    Private Sub PopulateSearchCriteriaDGV()
        ModelProps = GetComponentDataObject.GetProperties
        If SearchCriteriaSettings IsNot Nothing Then
            ' Only the exact value "MODELCODE" selects the model-code option; any other value,
            ' including Nothing, selects part number.
            If SearchCriteriaSettings.SearchUsing = "MODELCODE" Then
                RadModelCode.Checked = True
            Else
                RadPartNo.Checked = True
            End If
            ' Rows are addressed through this counter starting at 0, so the grid is expected to be
            ' empty when rows are appended below.
            Dim i As Integer = 0
            ' The Contains check keeps a repeated load from inserting a second operator column.
            If SearchCriteriaDataGridColumnView.Columns.Contains("oOpertor_Combobox") = False Then


                OperatorType.Name = "oOpertor_Combobox"


                SearchCriteriaDataGridColumnView.Columns.Insert(1, OperatorType)
                SearchCriteriaDataGridColumnView.Columns("oOpertor_Combobox").HeaderText = "Operator"
                ' This resource text replaces the header text set on the previous line.
                SearchCriteriaDataGridColumnView.Columns("oOpertor_Combobox").HeaderText = resManager.GetString("kOperator")
                SearchCriteriaDataGridColumnView.Columns("oOpertor_Combobox").Selected = False
                SearchCriteriaDataGridColumnView.Columns("oOpertor_Combobox").MinimumWidth = 120
                SearchCriteriaDataGridColumnView.Columns("oOpertor_Combobox").Width = 120
                OperatorType.MinimumWidth = 120

                OperatorType.Width = 120
                OperatorType.FlatStyle = FlatStyle.Flat
                OperatorType.DropDownWidth = 130

                ' These three strings are the only values the combo cells accept; a saved
                ' Condition outside them triggers the grid's DataError when the cell is shown.
                OperatorType.Items.Add("=")
                OperatorType.Items.Add(">=")
                OperatorType.Items.Add("<=")

                ' Hides every drop-down arrow; SelectionChanged then shows one only on the current
                ' row.
                OperatorType.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing

            End If
            For Each oProp As oPropertyy In SearchCriteriaSettings.DisplayProperty
                SearchCriteriaDataGridColumnView.Rows.Add()
                SearchCriteriaDataGridColumnView.Rows(i).Cells(0).Value = oProp.DisplayName
                SearchCriteriaDataGridColumnView.Rows(i).Cells(0).Tag = oProp.InternalName
                SearchCriteriaDataGridColumnView.Rows(i).Cells("oOpertor_Combobox").Value = oProp.Condition
                SearchCriteriaDataGridColumnView.Rows(i).Cells(2).Value = oProp.Range

                ' Data types 1 and 4 lock both operator and range; all other types leave both
                ' editable whatever the saved condition.
                If oProp.DataType = 1 Or oProp.DataType = 4 Then
                    SearchCriteriaDataGridColumnView.Rows(i).Cells("oOpertor_Combobox").ReadOnly = True
                    SearchCriteriaDataGridColumnView.Rows(i).Cells(2).ReadOnly = True
                Else
                    SearchCriteriaDataGridColumnView.Rows(i).Cells("oOpertor_Combobox").ReadOnly = False
                    If oProp.Condition = "=" Then
                        SearchCriteriaDataGridColumnView.Rows(i).Cells(2).ReadOnly = False
                    Else
                        SearchCriteriaDataGridColumnView.Rows(i).Cells(2).ReadOnly = False
                    End If
                End If
                i += 1
            Next
            ' Clearing the selection raises SelectionChanged, which re-applies the operator and
            ' range rule to the freshly added rows.
            SearchCriteriaDataGridColumnView.ClearSelection()
        End If
    End Sub

    ''' <summary>
    ''' Deletes by copying each following row's name, tag, operator, range and read-only flags one
    ''' row up and then removing the last row. Example: rows A, B, C with A selected gives row 0 =
    ''' B, row 1 = C, and row 2 removed.
    ''' </summary>
    Private Sub SearchCriteriaDeleteColumnBtn_Click(sender As System.Object, e As System.EventArgs) Handles SearchCriteriaDeleteColumnBtn.Click
        Dim SelectedRow As DataGridViewRow
        '211021 add index number
        Dim iSelectedRowIndex As Integer
        Dim sName As String
        ' At least two rows are required, so the list is never emptied; nothing happens unless
        ' exactly one row is selected.
        If SearchCriteriaDataGridColumnView.RowCount > 1 Then
            Dim aRows As DataGridViewSelectedRowCollection = SearchCriteriaDataGridColumnView.SelectedRows
            If aRows.Count = 1 Then
                SelectedRow = aRows(0)
                sName = SelectedRow.Cells("Col_PropertyName").Value
                iSelectedRowIndex = SelectedRow.Index
                If SearchCriteriaDataGridColumnView.RowCount = 1 Then 'Fix 0256849 SearchCriteria Tuning Control
                    SearchCriteriaDataGridColumnView.Rows.Clear()
                End If
                ' When the selected row is the last one, the first pass finds iRow = RowCount - 1
                ' and removes it directly.
                For iRow As Integer = iSelectedRowIndex To SearchCriteriaDataGridColumnView.RowCount - 1
                    If SearchCriteriaDataGridColumnView.RowCount - 1 = iRow Then
                        SearchCriteriaDataGridColumnView.Rows.RemoveAt(iRow)
                        Exit For
                    End If
                    SearchCriteriaDataGridColumnView.Rows(iRow).Cells(0).Value = SearchCriteriaDataGridColumnView.Rows(iRow + 1).Cells(0).Value
                    SearchCriteriaDataGridColumnView.Rows(iRow).Cells(0).Tag = SearchCriteriaDataGridColumnView.Rows(iRow + 1).Cells(0).Tag
                    ' Cells(1) is the inserted operator column, read here by index rather than by
                    ' name.
                    SearchCriteriaDataGridColumnView.Rows(iRow).Cells("oOpertor_Combobox").Value = SearchCriteriaDataGridColumnView.Rows(iRow + 1).Cells(1).Value

                    SearchCriteriaDataGridColumnView.Rows(iRow).Cells(2).Value = SearchCriteriaDataGridColumnView.Rows(iRow + 1).Cells(2).Value
                    SearchCriteriaDataGridColumnView.Rows(iRow).Cells("oOpertor_Combobox").ReadOnly = SearchCriteriaDataGridColumnView.Rows(iRow + 1).Cells("oOpertor_Combobox").ReadOnly
                    SearchCriteriaDataGridColumnView.Rows(iRow).Cells(2).ReadOnly = SearchCriteriaDataGridColumnView.Rows(iRow + 1).Cells(2).ReadOnly


                Next
            End If
        Else 'Fix 0256849 SearchCriteria Tuning Control
            ' Reached when one row or fewer remains.
            MsgBox(resManager.GetString("YouCanNotDeleteTheLastProperty"), , msgCaption)
        End If
    End Sub

End Class
