' Edits the in-memory list formats stored under the "PortsList" and "HoseAssemblyList" keys of
' ListSettings through DataGridViews, buttons and option controls. Each grid's Tag holds the index
' of the Formats entry it shows, and every handler reads that Tag to find the Columns array it
' changes, addressing entries by grid row index. Each editable cell's Tag keeps the last accepted
' value, so an edit can be compared against it or rolled back to it. Add, delete and move handlers
' build a new Columns array, assign it back to the format, and then repopulate the grid from
' settings, so both stay in the same order.
Imports HyDrawCAD2021_Utility
Imports System.Windows.Forms
Imports RenneRo
Imports System.Text.RegularExpressions
Imports HyDrawCAD2021_Utility.Settings


Partial Public Class ListsCtl
    Inherits System.Windows.Forms.UserControl

#Region "Port List"
    'Event Handler for Cell Value Changed Port List
    Private Sub PortListDataGridView_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles PortListDataGridView.CellValueChanged
        'Raised when Value of the cell is changed.

        Try
            ' With no current cell, the Tag and Value comparison further down has nothing to read.
            If PortListDataGridView.CurrentCell Is Nothing Then Exit Sub

            ' The grid's Tag carries the index of the PortsList format being edited; every write
            ' below goes to Format(FormatIndex).
            Dim FormatIndex As Integer = Me.PortListDataGridView.Tag
            Dim alignment As String

            ' Width is checked before the change test so non-numeric text never reaches
            ' SetWidthInCurrentUnit. The cell is restored from its Tag, the last accepted width,
            ' and editing is reopened.
            If e.ColumnIndex = 3 Then
                If Not IsNumeric(PortListDataGridView.Rows(e.RowIndex).Cells(3).Value) Then
                    MsgBox(resManager.GetString("WidthShouldBeNumeric"), , msgCaption)
                    PortListDataGridView.Rows(e.RowIndex).Cells(3).Value = PortListDataGridView.Rows(e.RowIndex).Cells(3).Tag
                    PortListDataGridView.ClearSelection()
                    PortListDataGridView.BeginEdit(True)
                    Exit Sub
                End If
            End If

            ' Settings are written only when the value differs from the stored Tag. When the
            ' revert above sets Value back to Tag, this event is raised again, but the values then
            ' match, so nothing is written.
            If PortListDataGridView.CurrentCell.Tag <> PortListDataGridView.CurrentCell.Value Then
                Dim enUnit As HyDrawCAD2021_Utility.Settings.EnumUnitType
                ' Widths are stored per unit system, so the unit follows oMetric at the moment of
                ' the edit.
                If Not oMetric Then
                    enUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kImperial
                Else
                    enUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric
                End If

                ' A blank or whitespace-only display name is rejected. Unlike the width case, the
                ' cell is not reverted, and editing is reopened so the user must type a name.
                If e.ColumnIndex = 1 Then
                    If String.IsNullOrEmpty(Trim(PortListDataGridView.Rows(e.RowIndex).Cells(1).Value)) Then
                        MsgBox(resManager.GetString("DisplayNameShouldNotBeBlank"), , msgCaption)
                        PortListDataGridView.ClearSelection()
                        PortListDataGridView.BeginEdit(True)
                        Exit Sub
                    Else
                        ' Grid row index is used directly as the position in the format's Columns
                        ' array, which relies on the rows being in array order.
                        ListSettings.Lists("PortsList").Format(FormatIndex).Columns(e.RowIndex).Name = PortListDataGridView.Rows(e.RowIndex).Cells(1).Value
                        PortListDataGridView.Rows(e.RowIndex).Cells(1).Tag = PortListDataGridView.Rows(e.RowIndex).Cells(1).Value
                    End If
                ElseIf e.ColumnIndex = 2 Then
                    ' The grid shows localized alignment text, and ListAlignmnet maps it back to
                    ' the internal name kept in settings. The populate routine does the reverse
                    ' through resManager.
                    Dim strAlignment As String = PortListDataGridView.Rows(e.RowIndex).Cells(2).Value
                    Dim listAlignment As New ListAlignmnet
                    alignment = listAlignment.GetAlignmentInternalName(strAlignment)
                    listAlignment = Nothing
                    ListSettings.Lists("PortsList").Format(FormatIndex).Columns(e.RowIndex).ColAlignment = alignment
                    PortListDataGridView.Rows(e.RowIndex).Cells(2).Tag = PortListDataGridView.Rows(e.RowIndex).Cells(2).Value
                ElseIf e.ColumnIndex = 3 Then
                    ' Width is stored in the active unit. Updating the Tag afterwards makes the
                    ' new value the baseline for the next change test and for any later revert.
                    ListSettings.Lists("PortsList").Format(FormatIndex).Columns(e.RowIndex).SetWidthInCurrentUnit(enUnit, PortListDataGridView.Rows(e.RowIndex).Cells(3).Value)
                    PortListDataGridView.Rows(e.RowIndex).Cells(3).Tag = PortListDataGridView.Rows(e.RowIndex).Cells(3).Value
                End If
            End If

        Catch
        End Try


    End Sub

    ''Event Handler for Selection change for Port List
    Private Sub PortListDataGridView_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PortListDataGridView.SelectionChanged
        'Raised when cells are selected programatically.
        If PortListDataGridView.SelectedRows.Count = 0 Then Exit Sub

        ' Move Up is enabled only from the third row down. For index 0 or 1 it stays off.
        If PortListDataGridView.SelectedRows(0).Index > 1 Then
            PortListMoveUpBtn.Enabled = True
        Else
            PortListMoveUpBtn.Enabled = False
        End If

        ' Move Down needs a row below the selected one and a cell 0 Tag other than "ItemID".
        ' Because And does not short-circuit, both tests are always evaluated.
        If (PortListDataGridView.SelectedRows(0).Index < PortListDataGridView.RowCount - 1 And PortListDataGridView.SelectedRows(0).Cells(0).Tag <> "ItemID") Then
            PortListMoveDownBtn.Enabled = True
        Else
            PortListMoveDownBtn.Enabled = False
        End If

        ' Delete needs at least two rows and a row that is not the ItemID row.
        If PortListDataGridView.RowCount > 1 And PortListDataGridView.SelectedRows(0).Cells(0).Tag <> "ItemID" Then
            PortListDeleteColumnBtn.Enabled = True
        Else
            PortListDeleteColumnBtn.Enabled = False
        End If

        ' A row tagged Quantity gets Delete turned back on, even when the row-count check above
        ' turned it off.
        If PortListDataGridView.Rows(PortListDataGridView.SelectedRows(0).Index).Cells(0).Tag = "Quantity" Then
            'Handle the visibility of Move Up and move down button when group is selected 
            PortListDeleteColumnBtn.Enabled = True
        End If

        ' This test reads the displayed Value of cell 0 rather than its Tag, and it turns all
        ' three buttons off for a row showing "ItemID".
        If PortListDataGridView.Rows(PortListDataGridView.SelectedRows(0).Index).Cells(0).Value = "ItemID" Then
            PortListMoveUpBtn.Enabled = False
            PortListMoveDownBtn.Enabled = False
            PortListDeleteColumnBtn.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Opens DSelectPortColumns with the current columns and rebuilds the array from the result.
    ''' Existing ItemID and Quantity columns come first, then the checked port properties, then the
    ''' checked design properties. Existing columns left unchecked are dropped. Cancelling the
    ''' dialog changes nothing.
    ''' </summary>
    Private Sub PortListAddNewBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PortListAddNewBtn.Click
        'Raised when pressed.
        Dim descTextSize As Double = PortListTextSize.Text.ToString().Trim()
        ' The array starts with one slot and grows with ReDim Preserve as columns are appended.
        Dim availableportColumns(0) As Columns

        Dim enUnit As HyDrawCAD2021_Utility.Settings.EnumUnitType
        Dim unitsSubset As Double
        If Not oMetric Then
            enUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kImperial
            ' The same cap is held as 2.5 in the imperial unit system and 63.5 in the metric one.
            unitsSubset = 2.5
        Else
            enUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric
            unitsSubset = 63.5
        End If

        Dim Index As Integer = PortListDataGridView.Tag
        ' ActualFormat is the format's current array. It is read for matching entries and is
        ' replaced in a single assignment at the end.
        Dim ActualFormat() As Columns = ListSettings.Lists("PortsList").Format(Index).Columns


        'SelectPortColumn window is shown here and the same is passed to create the new format for Port list.
        Dim selectportcolWin As New DSelectPortColumns(ActualFormat, "PortList")
        If selectportcolWin.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            Dim SeletedCheckedItems As CheckedListBox.CheckedItemCollection = selectportcolWin.CheckedListBox1.CheckedItems
            Dim tempCol As Columns = Nothing
            Dim selectedportColumnscount As Integer = 0
            ' Two slots are reserved for the ItemID and Quantity columns copied in the loop below.
            ReDim Preserve availableportColumns(1)

            ' ItemID and Quantity are kept from the existing format, in their existing relative
            ' order, ahead of all selected columns.
            For Count As Integer = 0 To ActualFormat.Length - 1
                If ActualFormat(Count).InternalName = "ItemID" Then
                    tempCol = New Columns
                    tempCol = ActualFormat(Count)
                    availableportColumns(selectedportColumnscount) = tempCol
                    selectedportColumnscount = selectedportColumnscount + 1
                End If

                If ActualFormat(Count).InternalName = "Quantity" Then
                    tempCol = New Columns
                    tempCol = ActualFormat(Count)
                    availableportColumns(selectedportColumnscount) = tempCol
                    selectedportColumnscount = selectedportColumnscount + 1
                End If

            Next

            Dim colItem As Object
            ' Each checked item is read late-bound: Item(1) supplies the internal name and Item(2)
            ' the display name.
            For Each colItem In SeletedCheckedItems
                ' The upper bound is set to the current count, so each pass adds exactly one slot
                ' for the new column.
                ReDim Preserve availableportColumns(selectedportColumnscount)

                tempCol = New Columns()
                tempCol.Name = colItem.Item(2).ToString()
                tempCol.InternalName = colItem.Item(1).ToString()

                tempCol.ColAlignment = "Left" 'New Port Added in the last should be left alignment.

                ' Example: a 10-character name at text size 0.125 gives 1.25, under the imperial
                ' cap of 2.5, so width is 1.25. A 30-character name gives 3.75, so width is capped
                ' at 2.5.
                If tempCol.Name.Length * descTextSize > unitsSubset Then
                    tempCol.SetWidthInCurrentUnit(enUnit, unitsSubset)
                Else
                    tempCol.SetWidthInCurrentUnit(enUnit, tempCol.Name.Length * descTextSize)
                End If

                ' If the selected property already exists in the format, its saved name, alignment
                ' and width replace the defaults, so re-selecting a column keeps the user's
                ' earlier edits.
                For Count As Integer = 0 To ActualFormat.Length - 1
                    If tempCol.InternalName = ActualFormat(Count).InternalName Then
                        tempCol.ColAlignment = ActualFormat(Count).ColAlignment
                        tempCol.Name = ActualFormat(Count).Name
                        tempCol.SetWidthInCurrentUnit(enUnit, ActualFormat(Count).GetWidthinCurrentUnit(enUnit))
                    End If
                Next
                availableportColumns(selectedportColumnscount) = tempCol
                selectedportColumnscount = selectedportColumnscount + 1
            Next

            'Second listbox with Design Properties name and internalname is Populated.
            SeletedCheckedItems = selectportcolWin.chkListDesignProps.CheckedItems

            Dim designcolItem As Object
            For Each designcolItem In SeletedCheckedItems
                ReDim Preserve availableportColumns(selectedportColumnscount)

                tempCol = New Columns()
                tempCol.Name = designcolItem.Item(2).ToString()
                tempCol.InternalName = designcolItem.Item(1).ToString()

                tempCol.ColAlignment = "Left" 'New Port Added in the last should be left alignment.
                ' The flag makes the populate routine look up the header through
                ' GetDesignPropertyDisplayName instead of GetPropertyDisplayname.
                tempCol.IsDesignProperty = True


                If tempCol.Name.Length * descTextSize > unitsSubset Then
                    tempCol.SetWidthInCurrentUnit(enUnit, unitsSubset)
                Else
                    tempCol.SetWidthInCurrentUnit(enUnit, tempCol.Name.Length * descTextSize)
                End If

                ' As above, a design-property column already in the format keeps its name,
                ' alignment and width.
                For Count As Integer = 0 To ActualFormat.Length - 1
                    If tempCol.InternalName = ActualFormat(Count).InternalName Then
                        tempCol.ColAlignment = ActualFormat(Count).ColAlignment
                        tempCol.Name = ActualFormat(Count).Name
                        tempCol.SetWidthInCurrentUnit(enUnit, ActualFormat(Count).GetWidthinCurrentUnit(enUnit))
                    End If
                Next

                availableportColumns(selectedportColumnscount) = tempCol
                selectedportColumnscount = selectedportColumnscount + 1
            Next

            ' The whole array is replaced at once, and the grid is rebuilt from the new settings
            ' so its rows match the array order.
            ListSettings.Lists("PortsList").Format(Index).Columns = availableportColumns
            PopulatePortsListSettingsValues(Index)
        End If

    End Sub

    ''' <summary>
    ''' Removes the selected row's column by shifting later entries one place left and then
    ''' shrinking the array by one.
    ''' </summary>
    Private Sub PortListDeleteColumnBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PortListDeleteColumnBtn.Click
        'Raised when pressed.

        If PortListDataGridView.RowCount = 0 Then Exit Sub
        ' If nothing is selected, the current row becomes the selection, so SelectedRows(0) below
        ' has a row to read.
        If PortListDataGridView.SelectedRows.Count = 0 Then PortListDataGridView.CurrentRow.Selected = True

        Dim FormatIndex As Integer = PortListDataGridView.Tag
        Dim Index As Integer = PortListDataGridView.SelectedRows(0).Index
        ' Columns refers to the format's array. The shift below works on it in place before the
        ' resized array is assigned back.
        Dim Columns() As Columns = ListSettings.Lists("PortsList").Format(FormatIndex).Columns

        ' Example: with 4 columns and index 1, entries 2 and 3 move to 1 and 2, and the ReDim
        ' below drops the now-duplicated last slot. When the last entry is selected, no shift is
        ' needed.
        If Index < Columns.Length() - 1 Then
            Dim tempCol As Columns

            tempCol = Columns(Index)
            For Counter As Integer = Index + 1 To Columns.Length() - 1
                Columns(Counter - 1) = Columns(Counter)
            Next Counter
        End If

        ' An upper bound of Length minus 2 leaves exactly one fewer element, and Preserve keeps
        ' the remaining entries.
        ReDim Preserve Columns(Columns.Length() - 2)

        ListSettings.Lists("PortsList").Format(FormatIndex).Columns = Columns
        PopulatePortsListSettingsValues(FormatIndex)

        ' After repopulating, the same position is selected, which now holds the row that moved up
        ' into it. Row 0 is deselected first.
        If Index < PortListDataGridView.RowCount Then
            PortListDataGridView.Rows(0).Selected = False
            PortListDataGridView.Rows(Index).Selected = True
        End If

        ' With a single row left there is nothing else to reorder or delete, so the grid is
        ' disabled.
        If PortListDataGridView.RowCount = 1 Then
            PortListDataGridView.Enabled = False
        End If

    End Sub

    ' Event Handler for Move Port Up Button
    Private Sub PortListMoveUpBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PortListMoveUpBtn.Click
        'Raised when pressed.

        If PortListDataGridView.SelectedRows.Count = 0 Then PortListDataGridView.CurrentRow.Selected = True
        ' Row index equals array position, so the swap below moves the column one place earlier in
        ' the format.
        Dim Index As Integer = PortListDataGridView.SelectedRows(0).Index

        If Index > 0 Then
            Dim FormatIndex As Integer = PortListDataGridView.Tag
            Dim Columns() As Columns = ListSettings.Lists("PortsList").Format(FormatIndex).Columns

            ' Swaps the selected column with the one above it, writes the array back, repopulates,
            ' and reselects the column at its new position.
            Dim tempCol As Columns = Columns(Index - 1)
            Columns(Index - 1) = Columns(Index)
            Columns(Index) = tempCol

            ListSettings.Lists("PortsList").Format(FormatIndex).Columns = Columns
            PopulatePortsListSettingsValues(FormatIndex)

            PortListDataGridView.Rows(0).Selected = False
            PortListDataGridView.Rows(Index - 1).Selected = True
        End If
    End Sub

    ' Event Handler for Move Port Down Button
    Private Sub PortListMoveDownBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PortListMoveDownBtn.Click
        'Raised when pressed.
        If PortListDataGridView.SelectedRows.Count = 0 Then PortListDataGridView.CurrentRow.Selected = True

        Dim formatIndex As Integer = PortListDataGridView.Tag
        Dim index As Integer = PortListDataGridView.SelectedRows(0).Index
        ' The bottom row cannot move down, so the swap needs a following entry.
        If index < PortListDataGridView.Rows.Count - 1 Then
            Dim formatColumns() As Columns = ListSettings.Lists("PortsList").Format(formatIndex).Columns

            ' Example: with 3 rows and index 0, entries 0 and 1 swap and row 1 is selected
            ' afterwards.
            Dim tempCol As Columns = formatColumns(index + 1)
            formatColumns(index + 1) = formatColumns(index)
            formatColumns(index) = tempCol

            ListSettings.Lists("PortsList").Format(formatIndex).Columns = formatColumns
            PopulatePortsListSettingsValues(formatIndex)

            PortListDataGridView.Rows(0).Selected = False
            ' Rows 0 and 2 are deselected before the moved row is selected, so only one row stays
            ' selected.
            If PortListDataGridView.Rows.Count > 2 Then PortListDataGridView.Rows(2).Selected = False
            PortListDataGridView.Rows(index + 1).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' The header-unit radio maps directly to the format's HeaderUnit flag. Unchecked means the
    ''' property-unit option is in effect.
    ''' </summary>
    Private Sub rBtnPortListHeaderUnit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rBtnPortListHeaderUnit.CheckedChanged
        'Raised when Checked value changes.
        Dim Index As Integer = PortListDataGridView.Tag

        If rBtnPortListHeaderUnit.Checked Then
            ListSettings.Lists("PortsList").Format(Index).HeaderUnit = True
        Else
            ListSettings.Lists("PortsList").Format(Index).HeaderUnit = False
        End If
    End Sub

    ''' <summary>
    ''' The checkbox state is copied straight into the format's UpperCase flag.
    ''' </summary>
    Private Sub PortListChkUpperCase_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PortListChkUpperCase.CheckedChanged
        'Raised when Checked value changes.
        Dim Index As Integer = PortListDataGridView.Tag

        If PortListChkUpperCase.Checked Then
            ListSettings.Lists("PortsList").Format(Index).UpperCase = True
        Else
            ListSettings.Lists("PortsList").Format(Index).UpperCase = False
        End If
    End Sub

    ''' <summary>
    ''' Text size is kept in separate inch and millimetre fields, and only the field for the active
    ''' unit system is updated.
    ''' </summary>
    Private Sub PortListTextSize_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PortListTextSize.ValueChanged
        'Raised when Value changes.
        Dim Index As Integer = PortListDataGridView.Tag

        ' The guard makes a value change before ListSettings is assigned do nothing, instead of
        ' failing on the lookup.
        If Not ListSettings Is Nothing Then
            If Not oMetric Then
                ListSettings.Lists("PortsList").Format(Index).TextSizeInch = Convert.ToDouble(PortListTextSize.Value)
            Else
                ListSettings.Lists("PortsList").Format(Index).TextSizeMM = Convert.ToDouble(PortListTextSize.Value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The checked state of the ascending radio becomes the format's Ascending flag. Unchecked
    ''' means descending.
    ''' </summary>
    Private Sub rBtnPortListAscending_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rBtnPortListAscending.CheckedChanged
        'Raised when Checked value changes.
        Dim Index As Integer = PortListDataGridView.Tag

        If rBtnPortListAscending.Checked Then
            ListSettings.Lists("PortsList").Format(Index).Ascending = True
        Else
            ListSettings.Lists("PortsList").Format(Index).Ascending = False
        End If
    End Sub

#End Region

#Region "HoseAssembly List"

#Region "PopulateHoseAssemblyListSettingsValues"
    ''' <summary>
    ''' Fills the hose assembly grid and option controls from the format at oNodeIndex, and records
    ''' that index in the grid's Tag for the edit handlers. A missing format leaves everything
    ''' unchanged.
    ''' </summary>
    Private Sub PopulateHoseAssemblyListSettingsValues(ByVal oNodeIndex As Integer)
        Dim enUnit As HyDrawCAD2021_Utility.Settings.EnumUnitType

        If Not oMetric Then
            enUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kImperial
        Else
            enUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric
        End If

        Dim Format As Formats = ListSettings.Lists("HoseAssemblyList").Format(oNodeIndex)
        If Not Format Is Nothing Then
            ' The Tag is set before any rows exist, so handlers raised while the grid fills
            ' already see the right format index.
            HoseAssemblyListDataGridView.Tag = oNodeIndex
            HoseAssemblyListGroup.Text = resManager.GetString("HoseAssemblyList") & " : " & Format.Name

            Dim Columns() As Columns = Format.Columns
            HoseAssemblyListDataGridView.Rows.Clear()

            Dim newRowIndex As Integer
            Dim propertyDisplayName As String
            For columnCount As Integer = 0 To Columns.Length - 1
                propertyDisplayName = String.Empty
                ' Columns with an empty internal name get no row.
                If Not Columns(columnCount).InternalName = String.Empty Then
                    ' A grid column, keyed by the internal name of the first column reached, is
                    ' added only when the grid has no columns.
                    If HoseAssemblyListDataGridView.Columns.Count = 0 Then
                        HoseAssemblyListDataGridView.Columns.Add(Columns(columnCount).InternalName.ToString(), Columns(columnCount).Name)
                    End If
                    newRowIndex = HoseAssemblyListDataGridView.Rows.Add()
                    If Not Columns(columnCount).IsDesignProperty Then
                        ' Display names come from the component data object, using a separate
                        ' lookup for design properties. Cell 0's Tag always keeps the internal
                        ' name.
                        propertyDisplayName = CommonFunc.GetComponentDataObject.GetPropertyDisplayname(Columns(columnCount).InternalName)
                    Else
                        propertyDisplayName = CommonFunc.GetComponentDataObject.GetDesignPropertyDisplayName(Columns(columnCount).InternalName)
                    End If
                    ' When no display name is found, the internal name itself is shown in cell 0.
                    If propertyDisplayName = String.Empty Then
                        HoseAssemblyListDataGridView.Rows(newRowIndex).Cells(0).Tag = Columns(columnCount).InternalName
                        HoseAssemblyListDataGridView.Rows(newRowIndex).Cells(0).Value = Columns(columnCount).InternalName
                    Else
                        HoseAssemblyListDataGridView.Rows(newRowIndex).Cells(0).Tag = Columns(columnCount).InternalName
                        HoseAssemblyListDataGridView.Rows(newRowIndex).Cells(0).Value = propertyDisplayName
                    End If

                    ' Both branches set cell 1 to the column's Name and copy it into the Tag as
                    ' the baseline for rename checks.
                    If propertyDisplayName = String.Empty Then
                        HoseAssemblyListDataGridView.Rows(newRowIndex).Cells(1).Tag = Columns(columnCount).Name
                        HoseAssemblyListDataGridView.Rows(newRowIndex).Cells(1).Value = Columns(columnCount).Name
                    Else
                        HoseAssemblyListDataGridView.Rows(newRowIndex).Cells(1).Tag = Columns(columnCount).Name
                        HoseAssemblyListDataGridView.Rows(newRowIndex).Cells(1).Value = Columns(columnCount).Name
                    End If
                    ' Alignment is shown as localized text when resManager has an entry for it,
                    ' otherwise as the raw stored value. The edit handler maps it back through
                    ' ListAlignmnet.
                    If resManager.GetString(Columns(columnCount).ColAlignment) <> String.Empty Then
                        HoseAssemblyListDataGridView.Rows(newRowIndex).Cells(2).Value = resManager.GetString(Columns(columnCount).ColAlignment)
                    Else
                        HoseAssemblyListDataGridView.Rows(newRowIndex).Cells(2).Value = Columns(columnCount).ColAlignment
                    End If


                    ' Width is shown in the active unit, and the Tag copy is what a non-numeric
                    ' edit reverts to.
                    HoseAssemblyListDataGridView.Rows(newRowIndex).Cells(3).Value = Columns(columnCount).GetWidthinCurrentUnit(enUnit)
                    HoseAssemblyListDataGridView.Rows(newRowIndex).Cells(3).Tag = HoseAssemblyListDataGridView.Rows(newRowIndex).Cells(3).Value
                End If
            Next columnCount

            HoseAssemblyListAddNewBtn.Enabled = True
            ' The selection handler is called directly, with no sender or arguments, to set the
            ' button states for the freshly filled grid.
            HoseAssemblyListDataGridView_SelectionChanged(Nothing, Nothing)

            ' The HeaderUnit flag decides which of the two radio buttons is checked.
            If Format.HeaderUnit Then
                rBtnHoseAssemblyListHeaderUnit.Checked = True
            Else
                rBtnHoseAssemblyListPropertyUnit.Checked = True
            End If

            If Format.UpperCase Then
                HoseAssemblyListChkUpperCase.Checked = True
            Else
                HoseAssemblyListChkUpperCase.Checked = False
            End If

            ' The text size control shows whichever stored size matches the active unit system.
            If enUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kImperial Then
                HoseAssemblyListTextSize.Value = CDec(Format.TextSizeInch)
            Else
                HoseAssemblyListTextSize.Value = CDec(Format.TextSizeMM)
            End If

            ' Heading is stored as text. "Above" and "Below" get their own image and tag, and any
            ' other value is shown as NoHeader.
            If Format.Heading = "Above" Then
                HeadingCtlHose.BtnHeading.Tag = "Above"
                HeadingCtlHose.BtnHeading.Image = My.Resources.Resources.HeaderUp
            ElseIf Format.Heading = "Below" Then
                HeadingCtlHose.BtnHeading.Tag = "Below"
                HeadingCtlHose.BtnHeading.Image = My.Resources.Resources.HeaderDown
            Else
                HeadingCtlHose.BtnHeading.Tag = "NoHeader"
                HeadingCtlHose.BtnHeading.Image = My.Resources.Resources.NoHeader
            End If

            ' The Ascending flag decides which of the two sort-order radio buttons is checked.
            If Format.Ascending Then
                rBtnHoseAssemblyListAscending.Checked = True
            Else
                rBtnHoseAssemblyListDescending.Checked = True
            End If
        End If

    End Sub

#End Region

#Region "PopulateHoseAssemblyListTreeNodes"
    ''' <summary>
    ''' Rebuilds the HoseAssemblyList tree branch with one child node per format, keyed by the name
    ''' without spaces (for example "Standard Hose" gives "StandardHose") and labelled with the full
    ''' name.
    ''' </summary>
    Public Sub PopulateHoseAssemblyListTreeNodes()
        TreeViewListsNode.Nodes("HoseAssemblyList").Nodes.Clear()
        HoseAssemblyListDataGridView.Rows.Clear()
        ' The grid is cleared and re-enabled here, since a delete that leaves one row disables it.
        HoseAssemblyListDataGridView.Enabled = True

        Dim defaultFormat As String = ListSettings.Lists("HoseAssemblyList").DefaultFormat
        Dim systemDefinedFormats() As Formats = ListSettings.Lists("HoseAssemblyList").Format

        For formatIndex As Integer = 0 To systemDefinedFormats.Length - 1
            TreeViewListsNode.Nodes("HoseAssemblyList").Nodes.Add(systemDefinedFormats(formatIndex).Name.Replace(" ", ""), systemDefinedFormats(formatIndex).Name)
            ' The default format is matched case-insensitively and its node is checked.
            ' Nodes(formatIndex) lines up with the format because the branch was cleared and
            ' filled in array order.
            If defaultFormat.ToUpperInvariant = systemDefinedFormats(formatIndex).Name.ToUpperInvariant Then TreeViewListsNode.Nodes("HoseAssemblyList").Nodes(formatIndex).Checked = True
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Header clicks raise this event with a negative RowIndex, so only a click on a data row
    ''' starts editing at once.
    ''' </summary>
    Private Sub HoseAssemblyListDataGridView_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles HoseAssemblyListDataGridView.CellMouseClick
        'Raised when mouse clicked.

        If e.RowIndex >= 0 Then HoseAssemblyListDataGridView.BeginEdit(True)

    End Sub

    ''' <summary>
    ''' Follows the same rules as the port list handler, but writes to the HoseAssemblyList format
    ''' whose index is in this grid's Tag.
    ''' </summary>
    Private Sub HoseAssemblyListDataGridView_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles HoseAssemblyListDataGridView.CellValueChanged
        'Raised when Value is changed.
        Try
            If HoseAssemblyListDataGridView.CurrentCell Is Nothing Then Exit Sub

            Dim FormatIndex As Integer = HoseAssemblyListDataGridView.Tag
            Dim alignment As String

            ' As in the port list, a non-numeric width is restored from the cell Tag before any
            ' settings write, and editing is reopened.
            If e.ColumnIndex = 3 Then
                If Not IsNumeric(HoseAssemblyListDataGridView.Rows(e.RowIndex).Cells(3).Value) Then
                    MsgBox(resManager.GetString("WidthShouldBeNumeric"), , msgCaption)
                    HoseAssemblyListDataGridView.Rows(e.RowIndex).Cells(3).Value = HoseAssemblyListDataGridView.Rows(e.RowIndex).Cells(3).Tag
                    HoseAssemblyListDataGridView.ClearSelection()
                    HoseAssemblyListDataGridView.BeginEdit(True)
                    Exit Sub
                End If
            End If

            ' Only a value that differs from the stored Tag is written, so the revert above writes
            ' nothing when it raises this event again.
            If HoseAssemblyListDataGridView.CurrentCell.Tag <> HoseAssemblyListDataGridView.CurrentCell.Value Then
                Dim enUnit As HyDrawCAD2021_Utility.Settings.EnumUnitType
                If Not oMetric Then
                    enUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kImperial
                Else
                    enUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric
                End If

                If e.ColumnIndex = 1 Then
                    If String.IsNullOrEmpty(Trim(HoseAssemblyListDataGridView.Rows(e.RowIndex).Cells(1).Value)) Then
                        MsgBox(resManager.GetString("DisplayNameShouldNotBeBlank"), , msgCaption)
                        HoseAssemblyListDataGridView.ClearSelection()
                        HoseAssemblyListDataGridView.BeginEdit(True)
                        Exit Sub
                    Else
                        ' Row index is used as the position in the format's Columns array. For
                        ' that to hold, the populate routine must have added a row for every
                        ' column.
                        ListSettings.Lists("HoseAssemblyList").Format(FormatIndex).Columns(e.RowIndex).Name = HoseAssemblyListDataGridView.Rows(e.RowIndex).Cells(1).Value
                        HoseAssemblyListDataGridView.Rows(e.RowIndex).Cells(1).Tag = HoseAssemblyListDataGridView.Rows(e.RowIndex).Cells(1).Value
                    End If
                ElseIf e.ColumnIndex = 2 Then
                    Dim strAlignment As String = HoseAssemblyListDataGridView.Rows(e.RowIndex).Cells(2).Value
                    Dim listAlignment As New ListAlignmnet
                    alignment = listAlignment.GetAlignmentInternalName(strAlignment)
                    listAlignment = Nothing

                    ' The localized alignment text is converted to its internal name before it is
                    ' stored, keeping settings independent of the display language.
                    ListSettings.Lists("HoseAssemblyList").Format(FormatIndex).Columns(e.RowIndex).ColAlignment = alignment
                    HoseAssemblyListDataGridView.Rows(e.RowIndex).Cells(2).Tag = HoseAssemblyListDataGridView.Rows(e.RowIndex).Cells(2).Value
                ElseIf e.ColumnIndex = 3 Then
                    ' The width is written in the active unit, and the Tag is updated so the next
                    ' edit compares against it.
                    ListSettings.Lists("HoseAssemblyList").Format(FormatIndex).Columns(e.RowIndex).SetWidthInCurrentUnit(enUnit, HoseAssemblyListDataGridView.Rows(e.RowIndex).Cells(3).Value)
                    HoseAssemblyListDataGridView.Rows(e.RowIndex).Cells(3).Tag = HoseAssemblyListDataGridView.Rows(e.RowIndex).Cells(3).Value
                End If
            End If
        Catch
        End Try


    End Sub
#End Region

End Class ' End ListsCtl
