' Handles the parts-list and ports-list pages of the list settings control. Grid edits, buttons
' and option controls write straight into the matching format of ListSettings, and the grids are
' then rebuilt from that model. The grid's Tag holds the index of the format being shown (the
' ports populate method sets it), and every handler reads it first. Each grid cell's Tag holds the
' last committed value, which is used both to spot real changes and to restore a rejected width.
' Adding, deleting and reordering columns build or rearrange the format's Columns array, assign it
' back, and repopulate the grid from it.
Imports System.Text
Imports System.Runtime.InteropServices
Imports HyDrawCAD2021_DataInterface.CommonFunc
Imports HyDrawCAD2021_Utility

Partial Public Class ListsCtl
    Inherits System.Windows.Forms.UserControl


#Region "Parts List"

    ''' <summary>
    ''' Writes an edited grid cell back into the shown parts-list format. Width is checked first,
    ''' and a change is applied only when the current cell's Value differs from its Tag. After a
    ''' successful write the Tag takes the new value, so later events with the same value do
    ''' nothing. Failures writing to the model are swallowed and leave the Tag unchanged.
    ''' </summary>
    Private Sub PartListDataGridColumnView_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles PartListDataGridColumnView.CellValueChanged
        Try
            If (PartListDataGridColumnView.CurrentCell Is Nothing) Then Exit Sub

            ' Format index stored on the grid; it selects which entry of the PartsList formats
            ' every write below goes to.
            Dim iFormatIndex As Integer = PartListDataGridColumnView.Tag

            If e.ColumnIndex = 3 Then
                ' The Tag holds the last accepted width, so restoring it undoes the bad entry.
                ' That assignment raises this event again; the restored value is numeric and
                ' equals its Tag, so nothing more is applied.
                If Not IsNumeric(PartListDataGridColumnView.Rows(e.RowIndex).Cells(3).Value) Then
                    MsgBox(resManager.GetString("WidthShouldBeNumeric"), MsgBoxStyle.OkOnly, msgCaption)
                    PartListDataGridColumnView.Rows(e.RowIndex).Cells(3).Value = PartListDataGridColumnView.Rows(e.RowIndex).Cells(3).Tag
                    PartListDataGridColumnView.ClearSelection()
                    PartListDataGridColumnView.BeginEdit(True)
                    Exit Sub
                End If
            End If

            If PartListDataGridColumnView.CurrentCell.Tag <> PartListDataGridColumnView.CurrentCell.Value Then

                ' Unit follows oMetric, so the width typed in the grid is read in the unit the
                ' page is showing.
                Dim UnitEnum As Settings.EnumUnitType
                If oMetric = False Then
                    UnitEnum = Settings.EnumUnitType.kImperial
                Else
                    UnitEnum = Settings.EnumUnitType.kMetric
                End If

                If e.ColumnIndex = 1 Then ' Display Name Changed

                    ' A blank or whitespace-only name is refused without reverting, and the cell
                    ' goes back into edit so a name must be typed.
                    If String.IsNullOrEmpty(Trim(PartListDataGridColumnView.Rows(e.RowIndex).Cells(1).Value)) Then
                        MsgBox(resManager.GetString("DisplayNameShouldNotBeBlank"), MsgBoxStyle.OkOnly, msgCaption)
                        PartListDataGridColumnView.ClearSelection()
                        PartListDataGridColumnView.BeginEdit(True)
                        Exit Sub
                    Else

                        Try
                            ' The row index is used directly as the index into the format's
                            ' Columns array.
                            ListSettings.Lists("PartsList").Format(iFormatIndex).Columns(e.RowIndex).Name = PartListDataGridColumnView.Rows(e.RowIndex).Cells(1).Value
                            ' Tag is updated only after the model write succeeds, so a failed
                            ' write keeps the old value as the baseline.
                            PartListDataGridColumnView.Rows(e.RowIndex).Cells(1).Tag = PartListDataGridColumnView.Rows(e.RowIndex).Cells(1).Value
                        Catch
                        End Try


                    End If

                ElseIf e.ColumnIndex = 2 Then   ' Alignment Changed

                    ' The grid shows a display string for alignment; ListAlignmnet maps it back to
                    ' the internal name that the model stores.
                    Dim sSelectedAlignment As String = PartListDataGridColumnView.Rows(e.RowIndex).Cells(2).Value
                    Dim oListAlignment As ListAlignmnet = New ListAlignmnet()
                    Dim sAlignmentInternalName As String = oListAlignment.GetAlignmentInternalName(sSelectedAlignment)
                    oListAlignment = Nothing

                    Try
                        ListSettings.Lists("PartsList").Format(iFormatIndex).Columns(e.RowIndex).ColAlignment = sAlignmentInternalName
                        PartListDataGridColumnView.Rows(e.RowIndex).Cells(2).Tag = PartListDataGridColumnView.Rows(e.RowIndex).Cells(2).Value
                    Catch
                    End Try

                ElseIf e.ColumnIndex = 3 Then ' Width Changed

                    Try
                        ' The unit is passed with the cell value, so the same number means inches
                        ' or millimetres depending on oMetric.
                        ListSettings.Lists("PartsList").Format(iFormatIndex).Columns(e.RowIndex).SetWidthInCurrentUnit(UnitEnum, PartListDataGridColumnView.Rows(e.RowIndex).Cells(3).Value)
                        PartListDataGridColumnView.Rows(e.RowIndex).Cells(3).Tag = PartListDataGridColumnView.Rows(e.RowIndex).Cells(3).Value
                    Catch
                    End Try

                End If
            End If

        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Enables the move and delete buttons for the first selected row. Move up needs an index above
    ''' 1, so rows 0 and 1 never move up. Move down needs a row below and a row not tagged ItemID,
    ''' and delete needs more than one row and a row not tagged ItemID. A Quantity row re-enables
    ''' delete. A row whose first cell shows ItemID turns all three off, and because that check
    ''' comes last it wins.
    ''' </summary>
    Private Sub PartListDataGridColumnView_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PartListDataGridColumnView.SelectionChanged
        If PartListDataGridColumnView.SelectedRows.Count = 0 Then Exit Sub

        If PartListDataGridColumnView.SelectedRows(0).Index > 1 Then
            PartListMoveUpBtn.Enabled = True
        Else
            PartListMoveUpBtn.Enabled = False
        End If

        If PartListDataGridColumnView.SelectedRows(0).Index < PartListDataGridColumnView.RowCount - 1 And PartListDataGridColumnView.SelectedRows(0).Cells(0).Tag <> "ItemID" Then
            PartListMoveDownBtn.Enabled = True
        Else
            PartListMoveDownBtn.Enabled = False
        End If

        If PartListDataGridColumnView.RowCount > 1 And PartListDataGridColumnView.SelectedRows(0).Cells(0).Tag <> "ItemID" Then
            PartListDeleteColumnBtn.Enabled = True
        Else
            PartListDeleteColumnBtn.Enabled = False
        End If

        If PartListDataGridColumnView.Rows(PartListDataGridColumnView.SelectedRows(0).Index).Cells(0).Tag = "Quantity" Then
            PartListDeleteColumnBtn.Enabled = True
        End If

        If PartListDataGridColumnView.Rows(PartListDataGridColumnView.SelectedRows(0).Index).Cells(0).Value = "ItemID" Then
            PartListMoveUpBtn.Enabled = False
            PartListMoveDownBtn.Enabled = False
            PartListDeleteColumnBtn.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Opens the column picker and rebuilds the format's column list from what is checked. The
    ''' order is ItemID, then Quantity if its box is checked, then the checked part properties, then
    ''' the checked design properties. Any old column not picked again is dropped. An existing
    ''' column keeps its name, alignment and width, and a new one gets an estimated width.
    ''' </summary>
    Private Sub PartListAddNewBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PartListAddNewBtn.Click

        ' Text size from the box, used as the width per character when estimating a new column's
        ' width.
        Dim dTextFactor As Double = PartListTextSize.Text.ToString().Trim()

        Dim UnitEnum As Settings.EnumUnitType
        Dim MaxPixSize As Double

        ' The width cap is 2.5 inches or 63.5 mm, which is the same length in either unit, so a
        ' long name never yields a wider column than that.
        If oMetric = False Then
            UnitEnum = Settings.EnumUnitType.kImperial
            MaxPixSize = 2.5 'inch
        Else
            UnitEnum = Settings.EnumUnitType.kMetric
            MaxPixSize = 63.5 'mm
        End If

        Dim FormIndex As Integer = 0
        FormIndex = PartListDataGridColumnView.Tag
        Dim partsList() As Columns
        partsList = ListSettings.Lists("PartsList").Format(FormIndex).Columns

        Dim m_ResManager As New RenneRo.ResManager

        ' The resource manager is handed to the dialog type before the dialog is constructed.
        DSelectPartColumns.SetResourceManager(m_ResManager)
        Dim dlg As DSelectPartColumns

        dlg = New DSelectPartColumns(partsList)
        dlg.Text = resManager.GetString("SelectPartsListColumns")
        ' The list grows one slot at a time with ReDim Preserve; slot 0 is meant for ItemID.
        Dim newList(0) As Columns
        If dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then

            Dim checkedCollection As Windows.Forms.CheckedListBox.CheckedItemCollection = dlg.CheckedListBox1.CheckedItems
            Dim newCol As Columns = Nothing

            Dim NewColCount As Integer = 0
            ' Carries the existing ItemID column over unchanged into slot 0.
            For iCount As Integer = 0 To partsList.Length - 1
                If partsList(iCount).InternalName = "ItemID" Then
                    newCol = New Columns
                    newCol = partsList(iCount)
                    newList(0) = newCol
                    NewColCount += 1
                    Exit For
                End If
            Next

            ' Quantity goes in slot 1, reusing the existing column if there is one so its settings
            ' stay.
            If dlg.ChkQuantity.Checked = True Then
                ReDim Preserve newList(1)

                Dim iQuantityExists As Boolean = False
                For iCount As Integer = 0 To partsList.Length - 1

                    If partsList(iCount).InternalName = "Quantity" Then
                        newCol = New Columns
                        newCol = partsList(iCount)
                        newList(1) = newCol
                        NewColCount += 1
                        iQuantityExists = True
                        Exit For
                    End If
                Next


                If iQuantityExists = False Then
                    newCol = New Columns
                    newCol.Name = resManager.GetString("Quantity")
                    newCol.InternalName = "Quantity"
                    newCol.ColAlignment = resManager.GetString("Left")

                    ' Same estimate as for the other new columns: name length times text size,
                    ' capped at MaxPixSize.
                    If newCol.Name.Length * dTextFactor > MaxPixSize Then
                        newCol.SetWidthInCurrentUnit(UnitEnum, MaxPixSize)
                    Else
                        newCol.SetWidthInCurrentUnit(UnitEnum, newCol.Name.Length * dTextFactor)
                    End If

                    newList(1) = newCol
                    NewColCount += 1
                End If

            End If

            ' Each checked entry is read late-bound: item(1) is taken as the internal name and
            ' item(2) as the display name.
            For Each columnObject In checkedCollection

                ReDim Preserve newList(NewColCount)
                newCol = New Columns
                newCol.Name = columnObject.item(2).ToString
                newCol.InternalName = columnObject.item(1).ToString
                newCol.ColAlignment = resManager.GetString("Left")

                ' Example: an 8-character name at text size 0.125 inch gives 1.0 inch, under the
                ' 2.5 cap. A 30-character name gives 3.75 and is cut to 2.5.
                If newCol.Name.Length * dTextFactor > MaxPixSize Then
                    newCol.SetWidthInCurrentUnit(UnitEnum, MaxPixSize)
                Else
                    newCol.SetWidthInCurrentUnit(UnitEnum, newCol.Name.Length * dTextFactor)
                End If

                ' If the property was already a column, its saved alignment, name and width
                ' replace the defaults just set, so reselecting a column loses nothing.
                For iCount As Integer = 0 To partsList.Length - 1
                    If newCol.InternalName = partsList(iCount).InternalName Then
                        newCol.ColAlignment = partsList(iCount).ColAlignment
                        newCol.Name = partsList(iCount).Name
                        newCol.SetWidthInCurrentUnit(UnitEnum, partsList(iCount).GetWidthinCurrentUnit(UnitEnum))
                    End If
                Next

                newList(NewColCount) = newCol
                NewColCount += 1
            Next


            ' Design-property columns start from the estimate, then copy from an old column. So an
            ' existing one keeps its name, alignment and width.
            checkedCollection = dlg.chkListDesignProps.CheckedItems
            For Each columnObject In checkedCollection
                ReDim Preserve newList(NewColCount)
                newCol = New Columns
                newCol.Name = columnObject.item(2).ToString
                newCol.InternalName = columnObject.item(1).ToString
                newCol.ColAlignment = resManager.GetString("Left")
                ' Flag that makes display names resolve among design properties instead of part
                ' properties, as the ports populate code does.
                newCol.IsDesignProperty = True
                If newCol.Name.Length * dTextFactor > MaxPixSize Then
                    newCol.SetWidthInCurrentUnit(UnitEnum, MaxPixSize)
                Else
                    newCol.SetWidthInCurrentUnit(UnitEnum, newCol.Name.Length * dTextFactor)
                End If

                For iCount As Integer = 0 To partsList.Length - 1
                    If newCol.InternalName = partsList(iCount).InternalName Then
                        newCol.ColAlignment = partsList(iCount).ColAlignment
                        newCol.Name = partsList(iCount).Name
                        newCol.SetWidthInCurrentUnit(UnitEnum, partsList(iCount).GetWidthinCurrentUnit(UnitEnum))
                    End If
                Next

                newList(NewColCount) = newCol
                NewColCount += 1
            Next

            ' The whole array is replaced, then the grid is rebuilt from it to show the new set
            ' and order.
            ListSettings.Lists("PartsList").Format(FormIndex).Columns = newList
            PopulatePartsListSettingsValues(FormIndex)

        End If

        ' The dialog is disposed whether or not it was confirmed.
        dlg.Dispose()
        m_ResManager = Nothing

    End Sub

    ''' <summary>
    ''' Removes the selected column from the format: elements after it shift down one place, then
    ''' the array is cut by one. Example: deleting index 1 from [A,B,C,D] gives [A,C,D,D], then
    ''' [A,C,D]. Deleting the last index skips the shift, and only the cut removes it.
    ''' </summary>
    Private Sub PartListDeleteColumnBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PartListDeleteColumnBtn.Click

        If PartListDataGridColumnView.RowCount = 0 Then Exit Sub
        ' Falls back to the current row when nothing is selected, so that SelectedRows(0) below
        ' exists.
        If PartListDataGridColumnView.SelectedRows.Count = 0 Then PartListDataGridColumnView.CurrentRow.Selected = True

        Dim iFormatIndex As Integer = PartListDataGridColumnView.Tag
        Dim SelectedRowIndex As Integer = PartListDataGridColumnView.SelectedRows(0).Index
        Dim partsList() As Columns = ListSettings.Lists("PartsList").Format(iFormatIndex).Columns

        If SelectedRowIndex < partsList.Length - 1 Then
            Dim columnToMoveDown As Columns = partsList(SelectedRowIndex)

            For iRowCount As Integer = SelectedRowIndex + 1 To partsList.Length - 1
                partsList(iRowCount - 1) = partsList(iRowCount)
            Next
        End If

        ReDim Preserve partsList(partsList.Length - 2)

        ListSettings.Lists("PartsList").Format(iFormatIndex).Columns = partsList

        PopulatePartsListSettingsValues(iFormatIndex)
        ' The same index now holds the column that followed the deleted one; row 0 is deselected
        ' first so only that row stays selected. After deleting the last row the index is past the
        ' end, and no row is reselected.
        If SelectedRowIndex < PartListDataGridColumnView.RowCount Then
            PartListDataGridColumnView.Rows(0).Selected = False
            PartListDataGridColumnView.Rows(SelectedRowIndex).Selected = True
        End If

        ' With one row left the grid is disabled, which blocks further selection and edits.
        If PartListDataGridColumnView.RowCount = 1 Then
            PartListDataGridColumnView.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Swaps the selected column with the one above it in the model array, rebuilds the grid, and
    ''' reselects the column at its new index. At index 0 it does nothing.
    ''' </summary>
    Private Sub PartListMoveUpBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PartListMoveUpBtn.Click

        If PartListDataGridColumnView.SelectedRows.Count = 0 Then PartListDataGridColumnView.CurrentRow.Selected = True

        Dim SelectedRowIndex As Integer = PartListDataGridColumnView.SelectedRows(0).Index

        If SelectedRowIndex <= 0 Then Exit Sub

        Dim iFormatIndex As Integer = PartListDataGridColumnView.Tag
        Dim PartsList() As Columns = ListSettings.Lists("PartsList").Format(iFormatIndex).Columns

        ' Only the model array is changed here; the grid shows the new order after the repopulate.
        Dim columnToMoveUp As Columns = PartsList(SelectedRowIndex - 1)
        PartsList(SelectedRowIndex - 1) = PartsList(SelectedRowIndex)
        PartsList(SelectedRowIndex) = columnToMoveUp

        ListSettings.Lists("PartsList").Format(iFormatIndex).Columns = PartsList
        PopulatePartsListSettingsValues(iFormatIndex)

        ' Row 0 is deselected before the moved row is selected, so a single row ends up selected.
        PartListDataGridColumnView.Rows(0).Selected = False
        PartListDataGridColumnView.Rows(SelectedRowIndex - 1).Selected = True
    End Sub

    ''' <summary>
    ''' Mirror of move up: swaps with the next column, and does nothing on the last row.
    ''' </summary>
    Private Sub PartListMoveDownBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PartListMoveDownBtn.Click

        If PartListDataGridColumnView.SelectedRows.Count = 0 Then PartListDataGridColumnView.CurrentRow.Selected = True

        Dim iFormatIndex As Integer = PartListDataGridColumnView.Tag
        Dim SelectedRowIndex As Integer = PartListDataGridColumnView.SelectedRows(0).Index

        If SelectedRowIndex >= PartListDataGridColumnView.Rows.Count - 1 Then Exit Sub

        Dim PartsList() As Columns = ListSettings.Lists("PartsList").Format(iFormatIndex).Columns

        Dim columnToMoveDown As Columns = PartsList(SelectedRowIndex + 1)
        PartsList(SelectedRowIndex + 1) = PartsList(SelectedRowIndex)
        PartsList(SelectedRowIndex) = columnToMoveDown

        ListSettings.Lists("PartsList").Format(iFormatIndex).Columns = PartsList
        PopulatePartsListSettingsValues(iFormatIndex)

        PartListDataGridColumnView.Rows(0).Selected = False
        ' Selections on rows 0 and 2 (when present) are cleared before the moved row is selected.
        If PartListDataGridColumnView.Rows.Count > 2 Then PartListDataGridColumnView.Rows(2).Selected = False
        PartListDataGridColumnView.Rows(SelectedRowIndex + 1).Selected = True

    End Sub

    ''' <summary>
    ''' Picks an Excel template. Putting the path in the text box fires its TextChanged handler,
    ''' which stores it as the format's TemplatePath.
    ''' </summary>
    Private Sub PartListBrowseBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PartListBrowseBtn.Click
        OpenFileDialog1.Title = resManager.GetString("SelectPartlistTemplate")
        OpenFileDialog1.FileName = resManager.GetString("HydrawPartslistTemplate")
        OpenFileDialog1.Filter = "Excel Template (*.xlt;*.xltx;*.xltm)|*.xlt;*.xltx;*.xltm"
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            PartListExcelPathTxt.Text = OpenFileDialog1.FileName
            BtnDeletePath.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The option handlers below each write one control state straight into the shown format, using
    ''' the grid Tag as the index; no validation happens here.
    ''' </summary>
    Private Sub rBtnPartListHeaderUnit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rBtnPartListHeaderUnit.CheckedChanged
        Dim FormatIndex As Integer = PartListDataGridColumnView.Tag
        If rBtnPartListHeaderUnit.Checked = True Then
            ListSettings.Lists("PartsList").Format(FormatIndex).HeaderUnit = True
        Else
            ListSettings.Lists("PartsList").Format(FormatIndex).HeaderUnit = False
        End If
    End Sub

    Private Sub PartListChkUpperCase_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PartListChkUpperCase.CheckedChanged
        Dim FormatIndex As Integer = PartListDataGridColumnView.Tag
        If PartListChkUpperCase.Checked = True Then
            ListSettings.Lists("PartsList").Format(FormatIndex).UpperCase = True
        Else
            ListSettings.Lists("PartsList").Format(FormatIndex).UpperCase = False
        End If
    End Sub

    ''' <summary>
    ''' Text size is stored in the inch or mm field according to oMetric, the same field the
    ''' populate code reads back. Skipped while ListSettings is not set.
    ''' </summary>
    Private Sub PartListTextSize_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PartListTextSize.ValueChanged
        Dim FormatIndex As Integer = PartListDataGridColumnView.Tag
        If ListSettings IsNot Nothing Then
            If oMetric = False Then
                ListSettings.Lists("PartsList").Format(FormatIndex).TextSizeInch = PartListTextSize.Value
            Else
                ListSettings.Lists("PartsList").Format(FormatIndex).TextSizeMM = PartListTextSize.Value
            End If
        End If
    End Sub

    Private Sub rBtnPartListAscending_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rBtnPartListAscending.CheckedChanged
        Dim FormatIndex As Integer = PartListDataGridColumnView.Tag
        If rBtnPartListAscending.Checked = True Then
            ListSettings.Lists("PartsList").Format(FormatIndex).Ascending = True
        Else
            ListSettings.Lists("PartsList").Format(FormatIndex).Ascending = False
        End If
    End Sub

    ''' <summary>
    ''' Runs on every keystroke, so the model always holds the box's current text.
    ''' </summary>
    Private Sub PartListExcelPathTxt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PartListExcelPathTxt.TextChanged
        Dim FormatIndex As Integer = PartListDataGridColumnView.Tag
        ListSettings.Lists("PartsList").Format(FormatIndex).TemplatePath = PartListExcelPathTxt.Text
    End Sub

    Private Sub PartListStartColTxt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PartListStartColTxt.TextChanged
        Dim FormatIndex As Integer = PartListDataGridColumnView.Tag
        ListSettings.Lists("PartsList").Format(FormatIndex).StartColumn = PartListStartColTxt.Text
    End Sub

    Private Sub PartListStartRowTxt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PartListStartRowTxt.TextChanged
        Dim FormatIndex As Integer = PartListDataGridColumnView.Tag
        ListSettings.Lists("PartsList").Format(FormatIndex).StartRow = PartListStartRowTxt.Text
    End Sub

#End Region

#Region "Ports List"

    ''' <summary>
    ''' Rebuilds the ports-list branch of the tree with one node per format, keyed by the name with
    ''' spaces removed, and checks the default format's node. Nodes are cleared first, so the node
    ''' index matches the format index when Checked is set.
    ''' </summary>
    Public Sub PopulatePortListTreeNodes()
        Dim sDefaultFormat As String
        TreeViewListsNode.Nodes("PortsList").Nodes.Clear()
        PortListDataGridView.Rows.Clear()
        PortListDataGridView.Enabled = True
        sDefaultFormat = ListSettings.Lists("PortsList").DefaultFormat
        Dim PortsListNodes() As Formats = ListSettings.Lists("PortsList").Format

        For iCount As Integer = 0 To PortsListNodes.Length - 1
            TreeViewListsNode.Nodes("PortsList").Nodes.Add(PortsListNodes(iCount).Name.Replace(" ", ""), PortsListNodes(iCount).Name)
            ' The default match ignores case, so a stored default that differs only in case still
            ' marks the right node.
            If sDefaultFormat.ToUpperInvariant = PortsListNodes(iCount).Name.ToUpperInvariant Then
                TreeViewListsNode.Nodes("PortsList").Nodes(iCount).Checked = True
            Else
                TreeViewListsNode.Nodes("PortsList").Nodes(iCount).Checked = False
            End If
        Next

    End Sub

    ''' <summary>
    ''' Fills the ports grid and option controls from the format at oNodeIndex. It stores that index
    ''' in the grid Tag, which is what the edit handlers later read. Rows are rebuilt from scratch,
    ''' skipping any column with an empty internal name. Does nothing when the format entry is
    ''' Nothing.
    ''' </summary>
    Private Sub PopulatePortsListSettingsValues(ByVal oNodeIndex As Integer)

        Dim oUnitSys As Settings.EnumUnitType
        If oMetric = False Then
            oUnitSys = Settings.EnumUnitType.kImperial
        Else
            oUnitSys = Settings.EnumUnitType.kMetric
        End If

        Dim oSetting As Formats = ListSettings.Lists("PortsList").Format(oNodeIndex)
        If oSetting IsNot Nothing Then

            PortListDataGridView.Tag = oNodeIndex

            PortListGroup.Text = resManager.GetString("PortsList") & " : " & oSetting.Name

            Dim oPortsListColoumns() As Columns = oSetting.Columns
            Dim strDisplayName As String
            PortListDataGridView.Rows.Clear()
            For iCount As Integer = 0 To oPortsListColoumns.Length - 1

                strDisplayName = String.Empty
                If oPortsListColoumns(iCount).InternalName <> String.Empty Then
                    ' A single grid column is added only when the grid has none, named after the
                    ' first usable column's internal name.
                    If PortListDataGridView.Columns.Count = 0 Then
                        PortListDataGridView.Columns.Add(oPortsListColoumns(iCount).InternalName.ToString, oPortsListColoumns(iCount).Name)
                    End If
                    Dim iRowIndex As Integer = PortListDataGridView.Rows.Add()
                    ' The display name comes from the part-property or design-property lookup
                    ' according to IsDesignProperty; an empty result falls back to the internal
                    ' name.
                    If oPortsListColoumns(iCount).IsDesignProperty = False Then
                        strDisplayName = GetComponentDataObject.GetPropertyDisplayname(oPortsListColoumns(iCount).InternalName)
                    Else
                        strDisplayName = GetComponentDataObject.GetDesignPropertyDisplayName(oPortsListColoumns(iCount).InternalName)
                    End If
                    If strDisplayName = String.Empty Then
                        ' Cell 0 Tag always holds the internal name, while its Value may be the
                        ' display name.
                        PortListDataGridView.Rows(iRowIndex).Cells(0).Tag = oPortsListColoumns(iCount).InternalName
                        PortListDataGridView.Rows(iRowIndex).Cells(0).Value = oPortsListColoumns(iCount).InternalName
                    Else
                        PortListDataGridView.Rows(iRowIndex).Cells(0).Tag = oPortsListColoumns(iCount).InternalName
                        PortListDataGridView.Rows(iRowIndex).Cells(0).Value = strDisplayName
                    End If

                    If strDisplayName = String.Empty Then
                        ' Both branches store the column name in cell 1 as Value and Tag; the Tag
                        ' is the baseline for change checks.
                        PortListDataGridView.Rows(iRowIndex).Cells(1).Tag = oPortsListColoumns(iCount).Name
                        PortListDataGridView.Rows(iRowIndex).Cells(1).Value = oPortsListColoumns(iCount).Name
                    Else
                        PortListDataGridView.Rows(iRowIndex).Cells(1).Tag = oPortsListColoumns(iCount).Name
                        PortListDataGridView.Rows(iRowIndex).Cells(1).Value = oPortsListColoumns(iCount).Name
                    End If

                    ' Alignment is shown as its resource string when one exists, otherwise as
                    ' stored.
                    If resManager.GetString(oPortsListColoumns(iCount).ColAlignment) <> String.Empty Then
                        PortListDataGridView.Rows(iRowIndex).Cells(2).Value = resManager.GetString(oPortsListColoumns(iCount).ColAlignment)
                    Else
                        PortListDataGridView.Rows(iRowIndex).Cells(2).Value = oPortsListColoumns(iCount).ColAlignment
                    End If


                    ' Width is shown in the current unit and copied to the Tag as the committed
                    ' value.
                    PortListDataGridView.Rows(iRowIndex).Cells(3).Value = oPortsListColoumns(iCount).GetWidthinCurrentUnit(oUnitSys)
                    PortListDataGridView.Rows(iRowIndex).Cells(3).Tag = PortListDataGridView.Rows(iRowIndex).Cells(3).Value
                End If
            Next

            PortListAddNewBtn.Enabled = True
            ' Called directly with Nothing arguments to refresh the button state after the
            ' rebuild.
            PortListDataGridView_SelectionChanged(Nothing, Nothing)

            If oSetting.HeaderUnit = True Then
                rBtnPortListHeaderUnit.Checked = True
            Else
                rBtnPortListPropertyUnit.Checked = True
            End If

            If oSetting.UpperCase = True Then
                PortListChkUpperCase.Checked = True
            Else
                PortListChkUpperCase.Checked = False
            End If

            If oUnitSys = Settings.EnumUnitType.kImperial Then
                PortListTextSize.Value = oSetting.TextSizeInch
            Else
                PortListTextSize.Value = oSetting.TextSizeMM
            End If

            ' The heading text maps to a Tag and an image on the heading button; any value other
            ' than Above or Below is treated as no header.
            If oSetting.Heading = "Above" Then
                HeadingCtlPort.BtnHeading.Tag = "Above"
                HeadingCtlPort.BtnHeading.Image = My.Resources.HeaderUp
            ElseIf oSetting.Heading = "Below" Then
                HeadingCtlPort.BtnHeading.Tag = "Below"
                HeadingCtlPort.BtnHeading.Image = My.Resources.HeaderDown
            Else
                HeadingCtlPort.BtnHeading.Tag = "NoHeader"
                HeadingCtlPort.BtnHeading.Image = My.Resources.NoHeader
            End If

            If oSetting.Ascending = True Then
                rBtnPortListAscending.Checked = True
            Else
                rBtnPortListDescending.Checked = True
            End If


        End If
    End Sub

    ''' <summary>
    ''' A click on a data cell starts editing at once with the content selected; header clicks,
    ''' which have row index -1, are ignored.
    ''' </summary>
    Private Sub PortListDataGridView_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles PortListDataGridView.CellMouseClick
        If e.RowIndex < 0 Then Exit Sub

        PortListDataGridView.BeginEdit(True)
    End Sub

#End Region

End Class
