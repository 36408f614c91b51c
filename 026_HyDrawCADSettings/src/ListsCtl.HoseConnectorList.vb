' Event handlers of ListsCtl that edit the column layout and display options of list formats held
' in ListSettings.Lists, for the "PipeAndTubeList" and "HoseConnectorList" entries. Each grid's
' Tag carries the index of the format currently shown, and the populate routine sets it, so that
' routine must run before the other handlers act on a format. Handlers read that index, change the
' Columns array or a format flag in the settings, and after structural edits rebuild the grid from
' the settings and reselect a row. For hose connectors, the tree routine lists the formats and
' checks the default one, the populate routine fills the grid and option controls, and
' SelectionChanged enables the buttons so LineID stays first and From/To stay last. The add
' routine rebuilds the column array in that same order.
Imports HyDrawCAD_Settings.Settings.Lists

Partial Public Class ListsCtl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Removes the selected column from the current pipe-and-tube format by shifting later entries
    ''' down one slot and then cutting one off the end. Example: columns A,B,C,D with row 1 selected
    ''' become A,C,D,D, then A,C,D after the ReDim, and row 1 (now C) is reselected.
    ''' </summary>
    Private Sub Pipe_TubeDeleteColumnBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pipe_TubeDeleteColumnBtn.Click
        'SelectedRows.Index <row> <col>
        If Pipe_TubeDataGridColumnView.RowCount = 0 Then Exit Sub
        ' Falls back to the current row when nothing is selected, so SelectedRows.Item(0) below
        ' has a row to return.
        If Pipe_TubeDataGridColumnView.SelectedRows.Count = 0 Then Pipe_TubeDataGridColumnView.CurrentRow.Selected = True
        ' The grid's Tag holds the index of the displayed format, converted implicitly from
        ' Object.
        Dim FormatIndex As Integer = Pipe_TubeDataGridColumnView.Tag
        Dim rowIndex As Integer = Pipe_TubeDataGridColumnView.SelectedRows.Item(0).Index
        Dim oColData() As HyDrawCAD2021_Utility.Columns = Me.ListSettings.Lists("PipeAndTubeList").Format(FormatIndex).Columns
        ' When the last row is selected no shift is needed, because the truncation alone drops it.
        If rowIndex < oColData.Length - 1 Then
            'move the Item to New position and Shift other item down
            Dim oCol As HyDrawCAD2021_Utility.Columns = oColData(rowIndex)
            For i As Integer = rowIndex + 1 To oColData.Length - 1
                oColData(i - 1) = oColData(i)
            Next
        End If
        ' ReDim Preserve keeps the first Length-1 entries, discarding the duplicate that the shift
        ' leaves in the last slot.
        ReDim Preserve oColData(0 To oColData.Length - 2)
        ' The shortened array is assigned back so the format holds the new column list.
        Me.ListSettings.Lists("PipeAndTubeList").Format(FormatIndex).Columns = oColData
        ' Rebuilding the grid from the settings makes row indices match array positions again.
        PopulatePipe_TubeListSettingsValues(FormatIndex)

        ' If the deleted row was the last one, rowIndex now equals RowCount and no row is
        ' reselected.
        If rowIndex < Pipe_TubeDataGridColumnView.RowCount Then
            ' Row 0 is cleared first, so only the target row ends up selected after the rebuild.
            Pipe_TubeDataGridColumnView.Rows(0).Selected = False
            Pipe_TubeDataGridColumnView.Rows(rowIndex).Selected = True
        End If
        ' With a single row left, the grid is disabled.
        If Pipe_TubeDataGridColumnView.RowCount = 1 Then
            Pipe_TubeDataGridColumnView.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Swaps the selected column with the one above it in the format's Columns array, then rebuilds
    ''' and reselects it. Row 0 has nothing above and is left alone. Example: selecting row 2 of
    ''' A,B,C gives A,C,B with row 1 selected.
    ''' </summary>
    Private Sub Pipe_TubeMoveUpBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pipe_TubeMoveUpBtn.Click
        'SelectedRows.Index <row> <col>
        If Pipe_TubeDataGridColumnView.SelectedRows.Count = 0 Then Pipe_TubeDataGridColumnView.CurrentRow.Selected = True
        Dim rowIndex As Integer = Pipe_TubeDataGridColumnView.SelectedRows.Item(0).Index
        If rowIndex > 0 Then
            Dim FormatIndex As Integer = Pipe_TubeDataGridColumnView.Tag
            Dim oColData() As HyDrawCAD2021_Utility.Columns = Me.ListSettings.Lists("PipeAndTubeList").Format(FormatIndex).Columns
            ' Holds the upper entry while the two slots are exchanged.
            Dim oCol As HyDrawCAD2021_Utility.Columns = oColData(rowIndex - 1)
            oColData(rowIndex - 1) = oColData(rowIndex)
            oColData(rowIndex) = oCol
            Me.ListSettings.Lists("PipeAndTubeList").Format(FormatIndex).Columns = oColData
            PopulatePipe_TubeListSettingsValues(FormatIndex)
            ' Row 0 is cleared before the moved row is selected.
            Pipe_TubeDataGridColumnView.Rows(0).Selected = False
            Pipe_TubeDataGridColumnView.Rows(rowIndex - 1).Selected = True
        End If
    End Sub
    ''' <summary>
    ''' Swaps the selected column with the one below it. The bound is checked against the grid's row
    ''' count, so the last row does nothing. Example: selecting row 0 of A,B,C gives B,A,C with row
    ''' 1 selected.
    ''' </summary>
    Private Sub Pipe_TubeMoveDownBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pipe_TubeMoveDownBtn.Click
        'SelectedRows.Index <row> <col>
        If Pipe_TubeDataGridColumnView.SelectedRows.Count = 0 Then Pipe_TubeDataGridColumnView.CurrentRow.Selected = True
        Dim FormatIndex As Integer = Pipe_TubeDataGridColumnView.Tag
        Dim rowIndex As Integer = Pipe_TubeDataGridColumnView.SelectedRows.Item(0).Index
        If rowIndex < (Pipe_TubeDataGridColumnView.Rows.Count - 1) Then
            Dim oColData() As HyDrawCAD2021_Utility.Columns = Me.ListSettings.Lists("PipeAndTubeList").Format(FormatIndex).Columns
            Dim oCol As HyDrawCAD2021_Utility.Columns = oColData(rowIndex + 1)
            oColData(rowIndex + 1) = oColData(rowIndex)
            oColData(rowIndex) = oCol
            Me.ListSettings.Lists("PipeAndTubeList").Format(FormatIndex).Columns = oColData
            PopulatePipe_TubeListSettingsValues(FormatIndex)
            Pipe_TubeDataGridColumnView.Rows(0).Selected = False
            ' Clears row 2 as well as row 0 when it exists, before the moved row is selected.
            If Pipe_TubeDataGridColumnView.Rows.Count > 2 Then Pipe_TubeDataGridColumnView.Rows(2).Selected = False
            Pipe_TubeDataGridColumnView.Rows(rowIndex + 1).Selected = True
        End If

    End Sub
    ''' <summary>
    ''' Mirrors the radio button into HeaderUnit of the format at the grid's Tag index. The event
    ''' fires on both check and uncheck, and the Else branch covers the uncheck.
    ''' </summary>
    Private Sub rBtnPipe_TubeHeaderUnit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rBtnPipe_TubeHeaderUnit.CheckedChanged
        Dim FormatIndex As Integer = Pipe_TubeDataGridColumnView.Tag
        If rBtnPipe_TubeHeaderUnit.Checked Then
            Me.ListSettings.Lists("PipeAndTubeList").Format(FormatIndex).HeaderUnit = True
        Else
            Me.ListSettings.Lists("PipeAndTubeList").Format(FormatIndex).HeaderUnit = False
        End If

    End Sub
    ''' <summary>
    ''' UpperCase follows the checkbox state directly.
    ''' </summary>
    Private Sub Pipe_TubeChkUpperCase_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pipe_TubeChkUpperCase.CheckedChanged
        Dim FormatIndex As Integer = Pipe_TubeDataGridColumnView.Tag
        If Pipe_TubeChkUpperCase.Checked Then
            Me.ListSettings.Lists("PipeAndTubeList").Format(FormatIndex).UpperCase = True
        Else
            Me.ListSettings.Lists("PipeAndTubeList").Format(FormatIndex).UpperCase = False
        End If


    End Sub

    ''' <summary>
    ''' Stores the text size only in the field for the active unit system, inches or millimetres,
    ''' and leaves the other field unchanged.
    ''' </summary>
    Private Sub Pipe_TubeTextSize_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pipe_TubeTextSize.ValueChanged
        Dim FormatIndex As Integer = Pipe_TubeDataGridColumnView.Tag
        ' Guards against value changes raised while ListSettings is not yet assigned; FormatIndex
        ' is read from the Tag before this check.
        If Me.ListSettings Is Nothing Then
            Exit Sub
        Else
            If Not oMetric Then
                Me.ListSettings.Lists("PipeAndTubeList").Format(FormatIndex).TextSizeInch = Convert.ToDouble(Pipe_TubeTextSize.Value)
            Else
                Me.ListSettings.Lists("PipeAndTubeList").Format(FormatIndex).TextSizeMM = Convert.ToDouble(Pipe_TubeTextSize.Value)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Ascending follows the radio button, and the Else branch handles the uncheck raised when the
    ''' other option is chosen.
    ''' </summary>
    Private Sub rBtnPipe_TubeAscending_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rBtnPipe_TubeAscending.CheckedChanged
        Dim FormatIndex As Integer = Pipe_TubeDataGridColumnView.Tag
        If rBtnPipe_TubeAscending.Checked Then
            Me.ListSettings.Lists("PipeAndTubeList").Format(FormatIndex).Ascending = True
        Else
            Me.ListSettings.Lists("PipeAndTubeList").Format(FormatIndex).Ascending = False
        End If
    End Sub
    ''' <summary>
    ''' Fills the hose-connector grid and option controls from format oNodeIndex and records that
    ''' index in the grid's Tag for the other handlers. A Nothing format leaves the controls
    ''' untouched. Entries with an empty InternalName get no row, so rows line up with array
    ''' positions only while every entry has one.
    ''' </summary>
    Private Sub PopulateHoseConnectorListSettingsValues(ByVal oNodeIndex As Integer)
        ' The unit type picks which stored width and text size are shown.
        Dim oUnitType As HyDrawCAD2021_Utility.Settings.EnumUnitType
        If Not oMetric Then
            oUnitType = HyDrawCAD2021_Utility.Settings.EnumUnitType.kImperial
        Else
            oUnitType = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric
        End If
        Dim oList As Formats = Me.ListSettings.Lists("HoseConnectorList").Format(oNodeIndex)
        If Not oList Is Nothing Then
            HoseConnectorDataGridColumnView.Tag = oNodeIndex
            ' The group caption joins the localized "Hose" text with the format name.
            HoseConnectorListGroup.Text = String.Concat(resManager.GetString("Hose"), " : ", oList.Name)

            Dim oColumns() As Columns = oList.Columns
            ' Existing rows are cleared before refilling, so repeated calls do not accumulate
            ' rows.
            HoseConnectorDataGridColumnView.Rows.Clear()
            Dim index, rowIndex As Integer
            For index = 0 To oColumns.Length - 1
                Dim strGetPropdisplayName As String = String.Empty
                If oColumns(index).InternalName <> String.Empty Then
                    ' A grid column is added only when the grid has none. Cells 1 to 3 are written
                    ' below, so the grid needs at least four columns by then.
                    If HoseConnectorDataGridColumnView.Columns.Count = 0 Then
                        HoseConnectorDataGridColumnView.Columns.Add(oColumns(index).InternalName.ToString, oColumns(index).Name)
                    End If
                    rowIndex = HoseConnectorDataGridColumnView.Rows.Add()
                    ' The display name comes from the component data object, using the
                    ' design-property lookup for design properties.
                    If oColumns(index).IsDesignProperty = False Then
                        strGetPropdisplayName = CommonFunc.GetComponentDataObject.GetPropertyDisplayname(oColumns(index).InternalName)
                    Else
                        strGetPropdisplayName = CommonFunc.GetComponentDataObject.GetDesignPropertyDisplayName(oColumns(index).InternalName)
                    End If
                    ' Cell 0's Tag always keeps the internal name, which SelectionChanged reads.
                    ' Its value shows the display name, or the internal name when no display name
                    ' is found.
                    If strGetPropdisplayName = String.Empty Then
                        HoseConnectorDataGridColumnView.Rows(rowIndex).Cells(0).Tag = oColumns(index).InternalName
                        HoseConnectorDataGridColumnView.Rows(rowIndex).Cells(0).Value = oColumns(index).InternalName
                    Else
                        HoseConnectorDataGridColumnView.Rows(rowIndex).Cells(0).Tag = oColumns(index).InternalName
                        HoseConnectorDataGridColumnView.Rows(rowIndex).Cells(0).Value = strGetPropdisplayName
                    End If
                    ' Both branches write the stored Name. The Tag keeps the last committed value
                    ' so CellValueChanged can tell when the cell has been edited.
                    If strGetPropdisplayName = String.Empty Then
                        HoseConnectorDataGridColumnView.Rows(rowIndex).Cells(1).Tag = oColumns(index).Name
                        HoseConnectorDataGridColumnView.Rows(rowIndex).Cells(1).Value = oColumns(index).Name
                    Else
                        HoseConnectorDataGridColumnView.Rows(rowIndex).Cells(1).Tag = oColumns(index).Name
                        HoseConnectorDataGridColumnView.Rows(rowIndex).Cells(1).Value = oColumns(index).Name
                    End If
                    ' Alignment is shown as the localized resource text when one exists, otherwise
                    ' as the raw stored value.
                    If resManager.GetString(oColumns(index).ColAlignment) <> String.Empty Then
                        HoseConnectorDataGridColumnView.Rows(rowIndex).Cells(2).Value = resManager.GetString(oColumns(index).ColAlignment)
                    Else
                        HoseConnectorDataGridColumnView.Rows(rowIndex).Cells(2).Value = oColumns(index).ColAlignment
                    End If
                    ' The width is shown in the active unit, and the Tag copy is used to restore
                    ' the cell after non-numeric input.
                    HoseConnectorDataGridColumnView.Rows(rowIndex).Cells(3).Value = oColumns(index).GetWidthinCurrentUnit(oUnitType)
                    HoseConnectorDataGridColumnView.Rows(rowIndex).Cells(3).Tag = HoseConnectorDataGridColumnView.Rows(rowIndex).Cells(3).Value
                End If
            Next
            HoseConnectorAddNewBtn.Enabled = True
            ' Called directly to set the move and delete button states for the current selection
            ' after the rebuild.
            HoseConnectorDataGridColumnView_SelectionChanged(Nothing, Nothing)
            ' Only one radio of each pair is set; grouping clears its partner.
            If oList.HeaderUnit = True Then
                rBtnHoseConnectorHeaderUnit.Checked = True
            Else
                rBtnHoseConnectorPropertyUnit.Checked = True
            End If
            If oList.UpperCase = True Then
                HoseConnectorChkUpperCase.Checked = True
            Else
                HoseConnectorChkUpperCase.Checked = False
            End If
            ' The text size is taken from the field matching the active unit.
            If oUnitType = HyDrawCAD2021_Utility.Settings.EnumUnitType.kImperial Then
                HoseConnectorTextSize.Value = oList.TextSizeInch
            Else
                HoseConnectorTextSize.Value = oList.TextSizeMM
            End If
            ' "Above" and "Below" select those images; any other value, including empty, is
            ' treated as NoHeader. The button's Tag records the state.
            If oList.Heading = "Above" Then
                HeadingCtlHoseConnector.BtnHeading.Tag = "Above"
                HeadingCtlHoseConnector.BtnHeading.Image = My.Resources.HeaderUp
            ElseIf oList.Heading = "Below" Then
                HeadingCtlHoseConnector.BtnHeading.Tag = "Below"
                HeadingCtlHoseConnector.BtnHeading.Image = My.Resources.HeaderDown
            Else
                HeadingCtlHoseConnector.BtnHeading.Tag = "NoHeader"
                HeadingCtlHoseConnector.BtnHeading.Image = My.Resources.NoHeader
            End If
            If oList.Ascending = True Then
                rBtnHoseConnectorAscending.Checked = True
            Else
                rbtnHoseConnectorDescending.Checked = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the tree nodes under ConnectorList &gt; HoseConnectorList, one per format in array
    ''' order, and checks the node whose name matches DefaultFormat. Because the nodes are cleared
    ''' and then added in order, Nodes(i) matches array index i. The node key drops spaces, so "Hose
    ''' List 1" gets the key "HoseList1". The grid is cleared and re-enabled here, since deleting
    ''' down to one row disables it.
    ''' </summary>
    Private Sub PopulateHoseConnectorListTreeNodes()
        Dim i As Integer
        TreeViewListsNode.Nodes("ConnectorList").Nodes("HoseConnectorList").Nodes.Clear()
        HoseConnectorDataGridColumnView.Rows.Clear()
        HoseConnectorDataGridColumnView.Enabled = True
        Dim sCheckedHoseConnectorList As String
        sCheckedHoseConnectorList = Me.ListSettings.Lists("HoseConnectorList").DefaultFormat
        Dim oMHoseConnectorList() As HyDrawCAD2021_Utility.Formats = Me.ListSettings.Lists("HoseConnectorList").Format
        For i = 0 To oMHoseConnectorList.Length - 1
            TreeViewListsNode.Nodes("ConnectorList").Nodes("HoseConnectorList").Nodes.Add(oMHoseConnectorList(i).Name.Replace(" ", ""), oMHoseConnectorList(i).Name)
            ' The match ignores case, so every format whose name differs from the default only in
            ' case also gets checked.
            If sCheckedHoseConnectorList.ToUpperInvariant = oMHoseConnectorList(i).Name.ToUpperInvariant Then
                TreeViewListsNode.Nodes("ConnectorList").Nodes("HoseConnectorList").Nodes(i).Checked = True
            End If
        Next
    End Sub
    ''' <summary>
    ''' Enters edit mode on a single click of a data cell; header clicks report RowIndex -1 and are
    ''' skipped.
    ''' </summary>
    Private Sub HoseConnectorDataGridColumnView_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles HoseConnectorDataGridColumnView.CellMouseClick
        If e.RowIndex >= 0 Then
            HoseConnectorDataGridColumnView.BeginEdit(True)
        End If
    End Sub
    ''' <summary>
    ''' Writes an edited cell back into the format column at the same row index: column 1 holds the
    ''' name, 2 the alignment and 3 the width. Nothing is stored unless the cell differs from the
    ''' value last committed to its Tag. Any exception is discarded by the surrounding Try blocks.
    ''' </summary>
    Private Sub HoseConnectorDataGridColumnView_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles HoseConnectorDataGridColumnView.CellValueChanged
        Try
            'SelectedRows.Index <row> <col>
            If HoseConnectorDataGridColumnView.CurrentCell Is Nothing Then Exit Sub
            Dim FormatIndex As Integer = HoseConnectorDataGridColumnView.Tag
            ' A non-numeric width brings up a message, is restored from the Tag and puts the cell
            ' back into edit mode. The restoring assignment raises this event again with a numeric
            ' value.
            If e.ColumnIndex = 3 Then
                If Not IsNumeric(HoseConnectorDataGridColumnView.Rows(e.RowIndex).Cells(3).Value) Then
                    MsgBox(resManager.GetString("WidthShouldBeNumeric"), MsgBoxStyle.OkOnly, msgCaption)
                    HoseConnectorDataGridColumnView.Rows(e.RowIndex).Cells(3).Value = HoseConnectorDataGridColumnView.Rows(e.RowIndex).Cells(3).Tag
                    HoseConnectorDataGridColumnView.ClearSelection()
                    HoseConnectorDataGridColumnView.BeginEdit(True)
                    Exit Sub
                End If
            End If
            ' Proceeds only when the current cell's value differs from its last committed Tag
            ' value.
            If HoseConnectorDataGridColumnView.CurrentCell.Tag <> HoseConnectorDataGridColumnView.CurrentCell.Value Then
                Dim oUnitType As HyDrawCAD2021_Utility.Settings.EnumUnitType
                If Not oMetric Then
                    oUnitType = HyDrawCAD2021_Utility.Settings.EnumUnitType.kImperial
                Else
                    oUnitType = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric
                End If

                If e.ColumnIndex = 1 Then
                    ' A blank or whitespace-only name is rejected with a message and not stored,
                    ' so the Tag keeps the previous name.
                    If String.IsNullOrEmpty(Trim(HoseConnectorDataGridColumnView.Rows(e.RowIndex).Cells(1).Value)) Then
                        MsgBox(resManager.GetString("DisplayNameShouldNotBeBlank"), MsgBoxStyle.OkOnly, msgCaption)
                        HoseConnectorDataGridColumnView.ClearSelection()
                        HoseConnectorDataGridColumnView.BeginEdit(True)
                    Else
                        Try
                            ' The Tag is updated only after the store succeeds, so a failed store
                            ' leaves the cell marked as different.
                            Me.ListSettings.Lists("HoseConnectorList").Format(FormatIndex).Columns(e.RowIndex).Name = HoseConnectorDataGridColumnView.Rows(e.RowIndex).Cells(1).Value
                            HoseConnectorDataGridColumnView.Rows(e.RowIndex).Cells(1).Tag = HoseConnectorDataGridColumnView.Rows(e.RowIndex).Cells(1).Value
                        Catch
                        End Try
                    End If
                ElseIf e.ColumnIndex = 2 Then
                    ' The grid shows localized alignment text; ListAlignmnet converts it back to
                    ' the internal name before storing, reversing the lookup done in the populate
                    ' routine.
                    Dim sAlignment As String = HoseConnectorDataGridColumnView.Rows(e.RowIndex).Cells(2).Value
                    Dim obj As New ListsCtl.ListAlignmnet()
                    Dim sInternalName As String = obj.GetAlignmentInternalName(sAlignment)
                    obj = Nothing
                    Try
                        Me.ListSettings.Lists("HoseConnectorList").Format(FormatIndex).Columns(e.RowIndex).ColAlignment = sInternalName
                        HoseConnectorDataGridColumnView.Rows(e.RowIndex).Cells(2).Tag = HoseConnectorDataGridColumnView.Rows(e.RowIndex).Cells(2).Value
                    Catch
                    End Try
                ElseIf e.ColumnIndex = 3 Then
                    Try
                        ' The width is stored in the active unit through SetWidthInCurrentUnit.
                        Me.ListSettings.Lists("HoseConnectorList").Format(FormatIndex).Columns(e.RowIndex).SetWidthInCurrentUnit(oUnitType, HoseConnectorDataGridColumnView.Rows(e.RowIndex).Cells(3).Value)
                        HoseConnectorDataGridColumnView.Rows(e.RowIndex).Cells(3).Tag = HoseConnectorDataGridColumnView.Rows(e.RowIndex).Cells(3).Value
                    Catch
                    End Try
                End If
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Enables the move and delete buttons so the fixed LineID, From and To rows keep their places.
    ''' Those rows cannot move or be deleted, the row below LineID cannot move up, and the row above
    ''' From or To cannot move down. Example: with LINEID, A, B, FROM, TO, selecting A disables Up,
    ''' and selecting B disables Down.
    ''' </summary>
    Private Sub HoseConnectorDataGridColumnView_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HoseConnectorDataGridColumnView.SelectionChanged
        Dim itemInternalName, nextItemInternal, preItemInternal As String
        ' The populate routine calls this with Nothing arguments, and an empty selection leaves
        ' the buttons as they are.
        If HoseConnectorDataGridColumnView.SelectedRows.Count = 0 Then Exit Sub
        Dim rowIndex As Integer = HoseConnectorDataGridColumnView.SelectedRows.Item(0).Index
        ' Only the selected row's Tag is checked here; the neighbours' Tags are read with
        ' ToString.
        If HoseConnectorDataGridColumnView.Rows(rowIndex).Cells(0).Tag Is Nothing Then Exit Sub
        itemInternalName = HoseConnectorDataGridColumnView.Rows(rowIndex).Cells(0).Tag.ToString.ToUpperInvariant
        preItemInternal = ""
        nextItemInternal = ""
        If rowIndex >= 1 Then
            preItemInternal = HoseConnectorDataGridColumnView.Rows(rowIndex - 1).Cells(0).Tag.ToString.ToUpperInvariant
        End If
        If rowIndex < HoseConnectorDataGridColumnView.Rows.Count - 1 Then
            nextItemInternal = HoseConnectorDataGridColumnView.Rows(rowIndex + 1).Cells(0).Tag.ToString.ToUpperInvariant
        End If

        If itemInternalName = "LINEID" Or itemInternalName = "TO" Or itemInternalName = "FROM" Then
            HoseConnectorMoveUpBtn.Enabled = False
            HoseConnectorMoveDownBtn.Enabled = False
            HoseConnectorDeleteColumnBtn.Enabled = False
        Else
            HoseConnectorDeleteColumnBtn.Enabled = True
            If preItemInternal = "LINEID" Then
                HoseConnectorMoveUpBtn.Enabled = False
            Else
                HoseConnectorMoveUpBtn.Enabled = True
            End If
            If nextItemInternal = "FROM" Or nextItemInternal = "TO" Then
                HoseConnectorMoveDownBtn.Enabled = False
            Else
                HoseConnectorMoveDownBtn.Enabled = True
            End If
        End If
        ' The first and last rows override the checks above, since there is nothing past them.
        If rowIndex = 0 Then
            HoseConnectorMoveUpBtn.Enabled = False
        End If
        If rowIndex = HoseConnectorDataGridColumnView.Rows.Count - 1 Then
            HoseConnectorMoveDownBtn.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Opens DSelectPortColumns on the current columns and rebuilds the array in a fixed order:
    ''' LineID, then the checked property columns, then the checked design-property columns, then
    ''' From and To. The grid is then repopulated.
    ''' </summary>
    Private Sub HoseConnectorAddNewBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HoseConnectorAddNewBtn.Click
        ' The part-list text size is converted implicitly to Double and used as an estimated width
        ' per character.
        Dim TextSize As Double = PartListTextSize.Text.ToString.Trim
        Dim cDefaultWidth As Double
        Dim oUnitType As HyDrawCAD2021_Utility.Settings.EnumUnitType
        If Not oMetric Then
            oUnitType = HyDrawCAD2021_Utility.Settings.EnumUnitType.kImperial
            ' The two defaults are equal in size, because 2.5 inches times 25.4 gives 63.5 mm.
            cDefaultWidth = 2.5
        Else
            oUnitType = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric
            cDefaultWidth = 63.5
        End If
        Dim oColumns() As HyDrawCAD2021_Utility.Columns
        Dim iFormatIndex As Integer = 0
        iFormatIndex = HoseConnectorDataGridColumnView.Tag
        oColumns = Me.ListSettings.Lists("HoseConnectorList").Format(iFormatIndex).Columns
        Dim SelectColumnsForm As DSelectPortColumns = New DSelectPortColumns(oColumns, "HoseConnectorList")
        SelectColumnsForm.Text = resManager.GetString("SelectHoseConnectorListColumns")
        ' Slot 0 is kept for LineID. If LineID is absent, newColsIndex stays 0 and the first
        ' checked column takes that slot.
        Dim newColumns(0) As HyDrawCAD2021_Utility.Columns
        If SelectColumnsForm.ShowDialog(Me) = DialogResult.OK Then
            Dim checkedItems As CheckedListBox.CheckedItemCollection = SelectColumnsForm.CheckedListBox1.CheckedItems
            ReDim Preserve newColumns(0 To 1)
            Dim newCol As HyDrawCAD2021_Utility.Columns = Nothing
            Dim newColsIndex As Integer = 0
            For index As Integer = 0 To oColumns.Length - 1
                newCol = New HyDrawCAD2021_Utility.Columns
                newCol = oColumns(index)
                ' The existing LineID entry is reused as it is, not copied field by field.
                If oColumns(index).InternalName = "LineID" Then
                    newColumns(0) = newCol
                    newColsIndex += 1
                End If
            Next
            ' Each checked item supplies its internal name at index 1 and its display name at
            ' index 2; the array grows by one slot per item.
            For Each item In checkedItems
                ReDim Preserve newColumns(0 To newColsIndex)
                newCol = New HyDrawCAD2021_Utility.Columns
                newCol.Name = item.item(2).ToString
                newCol.InternalName = item.item(1).ToString
                newCol.ColAlignment = resManager.GetString("Left")
                ' The width is the name length times the text size, capped at the default. Example
                ' in inches with a text size of 0.125: "Length" gives 6 × 0.125 = 0.75; a
                ' 25-character name gives 3.125, which is capped to 2.5.
                If ((newCol.Name.Length * TextSize) > cDefaultWidth) Then
                    newCol.SetWidthInCurrentUnit(oUnitType, cDefaultWidth)
                Else
                    newCol.SetWidthInCurrentUnit(oUnitType, newCol.Name.Length * TextSize)
                End If
                ' A column that was already in the format keeps its stored alignment, name and
                ' width in place of the defaults.
                For index As Integer = 0 To oColumns.Length - 1
                    If newCol.InternalName = oColumns(index).InternalName Then
                        newCol.ColAlignment = oColumns(index).ColAlignment
                        newCol.Name = oColumns(index).Name
                        newCol.SetWidthInCurrentUnit(oUnitType, oColumns(index).GetWidthinCurrentUnit(oUnitType))
                    End If
                Next
                newColumns(newColsIndex) = newCol
                newColsIndex += 1
            Next

            ' The design-property list is handled the same way, with each new column flagged as a
            ' design property.
            checkedItems = SelectColumnsForm.chkListDesignProps.CheckedItems
            For Each item In checkedItems
                ReDim Preserve newColumns(0 To newColsIndex)
                newCol = New HyDrawCAD2021_Utility.Columns
                newCol.Name = item.item(2).ToString
                newCol.InternalName = item.item(1).ToString
                newCol.ColAlignment = resManager.GetString("Left")
                newCol.IsDesignProperty = True
                ' Here the default width is applied before the stored values are copied, so an
                ' existing design column keeps its stored width.
                If (newCol.Name.Length * TextSize) > cDefaultWidth Then
                    newCol.SetWidthInCurrentUnit(oUnitType, cDefaultWidth)
                Else
                    newCol.SetWidthInCurrentUnit(oUnitType, newCol.Name.Length * TextSize)
                End If
                For index As Integer = 0 To oColumns.Length - 1
                    If newCol.InternalName = oColumns(index).InternalName Then
                        newCol.ColAlignment = oColumns(index).ColAlignment
                        newCol.Name = oColumns(index).Name
                        newCol.SetWidthInCurrentUnit(oUnitType, oColumns(index).GetWidthinCurrentUnit(oUnitType))
                    End If
                Next

                newColumns(newColsIndex) = newCol
                newColsIndex += 1
            Next
            ' From and To are copied from the old array and appended after all chosen columns, in
            ' the order they appear there.
            For index As Integer = 0 To oColumns.Length - 1
                ReDim Preserve newColumns(0 To newColsIndex)
                newCol = New HyDrawCAD2021_Utility.Columns
                newCol = oColumns(index)
                If oColumns(index).InternalName = "From" Then
                    newColumns(newColsIndex) = newCol
                    newColsIndex += 1
                ElseIf oColumns(index).InternalName = "To" Then
                    newColumns(newColsIndex) = newCol
                    newColsIndex += 1
                End If
            Next
            ' The rebuilt array replaces the old one, and repopulating refreshes the rows and
            ' button states.
            Me.ListSettings.Lists("HoseConnectorList").Format(iFormatIndex).Columns = newColumns
            PopulateHoseConnectorListSettingsValues(iFormatIndex)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same shift-and-truncate removal as the pipe-and-tube delete, applied to the
    ''' hose-connector format at the grid's Tag index.
    ''' </summary>
    Private Sub HoseConnectorDeleteColumnBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HoseConnectorDeleteColumnBtn.Click
        'SelectedRows.Index <row> <col>
        If HoseConnectorDataGridColumnView.RowCount = 0 Then Exit Sub
        If HoseConnectorDataGridColumnView.SelectedRows.Count = 0 Then HoseConnectorDataGridColumnView.CurrentRow.Selected = True
        Dim iFormatIndex As Integer = HoseConnectorDataGridColumnView.Tag
        Dim rowIndex As Integer = HoseConnectorDataGridColumnView.SelectedRows.Item(0).Index
        Dim oColData() As HyDrawCAD2021_Utility.Columns = Me.ListSettings.Lists("HoseConnectorList").Format(iFormatIndex).Columns
        ' The shift is skipped for the last row, because the ReDim drops it directly.
        If rowIndex < oColData.Length - 1 Then
            Dim oCol As HyDrawCAD2021_Utility.Columns = oColData(rowIndex)
            For i As Integer = rowIndex + 1 To oColData.Length - 1
                oColData(i - 1) = oColData(i)
            Next
        End If
        ReDim Preserve oColData(0 To oColData.Length - 2)
        Me.ListSettings.Lists("HoseConnectorList").Format(iFormatIndex).Columns = oColData
        PopulateHoseConnectorListSettingsValues(iFormatIndex)
        ' The row now at the deleted position is reselected; after deleting the last row rowIndex
        ' is out of range, so nothing is selected.
        If rowIndex < HoseConnectorDataGridColumnView.RowCount Then
            HoseConnectorDataGridColumnView.Rows(0).Selected = False
            HoseConnectorDataGridColumnView.Rows(rowIndex).Selected = True
        End If
        ' The grid is disabled once only one row remains, and the tree routine enables it again.
        If HoseConnectorDataGridColumnView.RowCount = 1 Then
            HoseConnectorDataGridColumnView.Enabled = False
        End If
    End Sub

End Class
