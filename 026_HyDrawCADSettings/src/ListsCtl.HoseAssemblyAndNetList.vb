' Event handlers and fill routines that let the user edit the column layout and display options of
' the hose assembly list and net list formats held in ListSettings. Each grid row stands for one
' entry of a format's Columns array, and the grid's Tag holds the index of that format, which
' every handler reads to find what to change. Add, delete and move buttons rebuild or reorder the
' Columns array, store it back and refill the grid, then select the affected row again. Checkbox,
' radio button and text size handlers write their value straight into the same format. The key
' rows, HoseID and NetName, are kept from moving, and the HoseID row is also kept from deletion.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports RenneRo.CsDotNetLocalization
Imports VestUtility
Imports HyDrawControls
Imports System.Text
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports HyDrawCAD2021_Utility.Settings
Imports VestUtility.TypeExtensions
Imports HyDrawCAD.Interface
Imports HyDrawCAD2021_Utility.My.Resources
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Linq
Imports System.IO.File

Partial Public Class ListsCtl
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Works out which of the move up, move down and delete buttons apply to the selected row. The
    ''' HoseID row has the last say and turns all three off.
    ''' </summary>
    Private Sub HoseAssemblyListDataGridView_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
         HoseAssemblyListDataGridView.SelectionChanged

        If Me.HoseAssemblyListDataGridView.SelectedRows.Count = 0 Then Return
        ' Rows 0 and 1 cannot move up, because moving row 1 up would swap it with the key row at
        ' index 0.
        If Me.HoseAssemblyListDataGridView.SelectedRows(0).Index > 1 Then
            Me.HoseAssemblyListMoveUpBtn.Enabled = True
        Else
            Me.HoseAssemblyListMoveUpBtn.Enabled = False
        End If

        ' The last row cannot move down, and neither can a row whose internal name Tag is HoseID.
        If Me.HoseAssemblyListDataGridView.SelectedRows(0).Index < Me.HoseAssemblyListDataGridView.RowCount - 1 _
            And Me.HoseAssemblyListDataGridView.SelectedRows(0).Cells(0).Tag <> "HoseID" Then
            Me.HoseAssemblyListMoveDownBtn.Enabled = True
        Else
            Me.HoseAssemblyListMoveDownBtn.Enabled = False
        End If

        ' A column can be deleted only while the grid holds more than one row and the row is not
        ' the key column.
        If Me.HoseAssemblyListDataGridView.RowCount > 1 _
            And Me.HoseAssemblyListDataGridView.SelectedRows(0).Cells(0).Tag <> "HoseID" Then
            Me.HoseAssemblyListDeleteColumnBtn.Enabled = True
        Else
            Me.HoseAssemblyListDeleteColumnBtn.Enabled = False
        End If

        'If the Quantity Colums is overwriten , now ensure it is deletable 
        If Me.HoseAssemblyListDataGridView.Rows(Me.HoseAssemblyListDataGridView.SelectedRows(0).Index).Cells(0).Tag = _
            "Quantity" Then
            Me.HoseAssemblyListDeleteColumnBtn.Enabled = True
        End If
        'Handlepartno
        If Me.HoseAssemblyListDataGridView.Rows(Me.HoseAssemblyListDataGridView.SelectedRows(0).Index).Cells(0).Value = _
            "HoseID" Then
            Me.HoseAssemblyListMoveUpBtn.Enabled = False
            Me.HoseAssemblyListMoveDownBtn.Enabled = False
            Me.HoseAssemblyListDeleteColumnBtn.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Shows the column picker and rebuilds the format's Columns array from the user's choices,
    ''' keeping HoseID first and Quantity second when chosen. If the dialog is cancelled, nothing
    ''' changes.
    ''' </summary>
    Private Sub HoseAssemblyListAddNewBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HoseAssemblyListAddNewBtn.Click

        ' Reads the text size control as the width per character, so a new column's default width
        ' grows with the length of its name.
        Dim dTextFactor As Double = CType(Me.HoseAssemblyListTextSize.Text.ToString.Trim(), Double)

        Dim eUnit As EnumUnitType
        Dim dWidth As Double
        ' The default width cap is 2.5 inches, or the same length in millimetres (2.5 × 25.4 =
        ' 63.5).
        If oMetric = False Then
            eUnit = EnumUnitType.kImperial
            dWidth = 2.5
        Else
            eUnit = EnumUnitType.kMetric
            dWidth = 63.5
        End If

        Dim lSelecPartColumns As DSelectPartColumns
        Dim oColsArray As Columns()
        Dim oResManager As RenneRo.ResManager
        Dim iListIndex As Integer = CType(HoseAssemblyListDataGridView.Tag, Integer)
        Dim oCols As Columns() = Me.ListSettings.Lists("HoseAssemblyList").Format(iListIndex).Columns

        ' Gives the dialog class its own resource manager through a shared setter before the
        ' dialog is built.
        oResManager = New RenneRo.ResManager
        DSelectPartColumns.SetResourceManager(oResManager)
        lSelecPartColumns = New DSelectPartColumns(oCols)
        lSelecPartColumns.Text = resManager.GetString("SelectHoseAssemblyListColumns")

        ' Starts with one slot reserved for the key column, and ReDim Preserve grows the array as
        ' later columns are appended at iColIndex.
        ReDim oColsArray(0)

        If lSelecPartColumns.ShowDialog(Me) = DialogResult.OK Then
            Dim oCheckedList As CheckedListBox.CheckedItemCollection
            Dim oCol As Columns = Nothing
            Dim iColIndex As Integer = 0
            Dim i As Integer

            oCheckedList = lSelecPartColumns.CheckedListBox1.CheckedItems

            'code for partno column to be added.
            For i = 0 To oCols.Length - 1
                If oCols(i).InternalName = "HoseID" Then
                    oCol = New Columns
                    oCol = oCols(i)
                    oColsArray(0) = oCol
                    iColIndex = iColIndex + 1
                End If
            Next

            'Quantiy Field
            If lSelecPartColumns.ChkQuantity.Checked Then
                ReDim Preserve oColsArray(1)
                Dim blnIsQuantityExists As Boolean = False
                For i = 0 To oCols.Length - 1
                    If oCols(i).InternalName = "Quantity" Then
                        oCol = New Columns
                        oCol = oCols(i)
                        oColsArray(1) = oCol
                        iColIndex = iColIndex + 1
                        blnIsQuantityExists = True
                        Exit For
                    End If
                Next

                If blnIsQuantityExists = False Then
                    oCol = New Columns
                    oCol.Name = resManager.GetString("Quantity")
                    oCol.InternalName = "Quantity"
                    oCol.ColAlignment = resManager.GetString("Left")

                    ' Default width is name length times the text factor, capped at dWidth. For
                    ' example, "Quantity" (8 characters) at factor 0.25 gives 2.0 inches, but at
                    ' 0.4 it gives 3.2, which is capped to 2.5.
                    If oCol.Name.Length * dTextFactor > dWidth Then
                        oCol.SetWidthInCurrentUnit(eUnit, dWidth)
                    Else
                        oCol.SetWidthInCurrentUnit(eUnit, oCol.Name.Length * dTextFactor)
                    End If

                    oColsArray(1) = oCol
                    iColIndex = iColIndex + 1
                End If
            End If

            ' Each checked item is late-bound and indexed by position: item(1) gives the internal
            ' name and item(2) the display name.
            For Each oItem As Object In oCheckedList
                ReDim Preserve oColsArray(iColIndex)

                oCol = New Columns
                oCol.Name = oItem.item(2).ToString
                oCol.InternalName = oItem.item(1).ToString
                oCol.ColAlignment = resManager.GetString("Left")

                If oCol.Name.Length * dTextFactor > dWidth Then
                    oCol.SetWidthInCurrentUnit(eUnit, dWidth)
                Else
                    oCol.SetWidthInCurrentUnit(eUnit, oCol.Name.Length * dTextFactor)
                End If

                ' If the column already existed in the format, its saved alignment, name and width
                ' replace the defaults, so picking a column again keeps the user's earlier
                ' changes. The loop does not stop at a match, so the last match wins.
                Dim j As Integer = 0
                For j = 0 To oCols.Length - 1
                    If oCol.InternalName = oCols(j).InternalName Then
                        oCol.ColAlignment = oCols(j).ColAlignment
                        oCol.Name = oCols(j).Name
                        oCol.SetWidthInCurrentUnit(eUnit, oCols(j).GetWidthinCurrentUnit(eUnit))
                    End If
                Next

                oColsArray(iColIndex) = oCol
                iColIndex = iColIndex + 1
            Next

            ' The second checklist lists design properties. Their columns get the same treatment
            ' but are flagged IsDesignProperty, which the fill code uses to pick the display-name
            ' lookup.
            oCheckedList = lSelecPartColumns.chkListDesignProps.CheckedItems

            For Each oItem As Object In oCheckedList
                ReDim Preserve oColsArray(iColIndex)

                oCol = New Columns
                oCol.Name = oItem.item(2).ToString
                oCol.InternalName = oItem.item(1).ToString
                oCol.ColAlignment = resManager.GetString("Left")
                oCol.IsDesignProperty = True

                If oCol.Name.Length * dTextFactor > dWidth Then
                    oCol.SetWidthInCurrentUnit(eUnit, dWidth)
                Else
                    oCol.SetWidthInCurrentUnit(eUnit, oCol.Name.Length * dTextFactor)
                End If
                ' As above, a matched design property keeps its name, alignment and width.
                Dim j As Integer = 0
                For j = 0 To oCols.Length - 1
                    If oCol.InternalName = oCols(j).InternalName Then
                        oCol.ColAlignment = oCols(j).ColAlignment
                        oCol.Name = oCols(j).Name
                        oCol.SetWidthInCurrentUnit(eUnit, oCols(j).GetWidthinCurrentUnit(eUnit))
                    End If
                Next

                oColsArray(iColIndex) = oCol
                iColIndex = iColIndex + 1
            Next

            ' Replaces the whole array, so any earlier column that was not checked again in the
            ' dialog is dropped, apart from HoseID.
            Me.ListSettings.Lists("HoseAssemblyList").Format(iListIndex).Columns = oColsArray
            PopulateHoseAssemblyListSettingsValues(iListIndex)
        End If
    End Sub

    ''' <summary>
    ''' Removes the Columns entry at the selected row index, which relies on grid row i standing for
    ''' Columns(i). It then refills the grid and keeps the same row index selected.
    ''' </summary>
    Private Sub HoseAssemblyListDeleteColumnBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HoseAssemblyListDeleteColumnBtn.Click

        'If no row is available no column can be deleted.
        If Me.HoseAssemblyListDataGridView.RowCount = 0 Then Exit Sub

        ' With no selected row, the current row is selected so that SelectedRows(0) below has a
        ' row to read.
        If Me.HoseAssemblyListDataGridView.SelectedRows.Count = 0 Then
            Me.HoseAssemblyListDataGridView.CurrentRow.Selected = True
        End If

        Dim iListIndex As Integer = CType(HoseAssemblyListDataGridView.Tag, Integer)
        Dim iSelectedRow As Integer = Me.HoseAssemblyListDataGridView.SelectedRows(0).Index
        Dim oCols As Columns() = Me.ListSettings.Lists("HoseAssemblyList").Format(iListIndex).Columns
        ' Shifts later entries left over the deleted one, and the ReDim then trims the last slot.
        ' For example, [A,B,C] with row 1 deleted becomes [A,C,C] and then [A,C]. When the last
        ' row is selected, only the trim runs.
        If iSelectedRow < oCols.Length - 1 Then
            Dim oCol As Columns = oCols(iSelectedRow)
            For j As Integer = iSelectedRow + 1 To oCols.Length - 1
                oCols(j - 1) = oCols(j)
            Next
        End If
        ReDim Preserve oCols(oCols.Length - 2)

        Me.ListSettings.Lists("HoseAssemblyList").Format(iListIndex).Columns = oCols
        PopulateHoseAssemblyListSettingsValues(iListIndex)

        ' After the refill, the same index now holds the column that followed the deleted one. It
        ' is selected only if that index still exists, for example not after deleting the last
        ' row.
        If iSelectedRow < Me.HoseAssemblyListDataGridView.RowCount Then
            ' Row 0 is cleared so that only the target row stays selected after the refill.
            Me.HoseAssemblyListDataGridView.Rows(0).Selected = False
            Me.HoseAssemblyListDataGridView.Rows(iSelectedRow).Selected = True
        End If

        'If Headers Row is the only column available then it should be disabled.
        If Me.HoseAssemblyListDataGridView.RowCount = 1 Then
            Me.HoseAssemblyListDataGridView.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Swaps the selected column with the one above it in the Columns array, refills the grid and
    ''' selects the moved row at its new index. For example, [HoseID, Quantity, Length] with row 2
    ''' selected becomes [HoseID, Length, Quantity], and row 1 is selected.
    ''' </summary>
    Private Sub HoseAssemblyListMoveUpBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HoseAssemblyListMoveUpBtn.Click

        'Ensure the selected row can only be greater than 0

        If Me.HoseAssemblyListDataGridView.SelectedRows.Count = 0 Then
            Me.HoseAssemblyListDataGridView.CurrentRow.Selected = True
        End If

        Dim iSelectedRow As Integer = Me.HoseAssemblyListDataGridView.SelectedRows(0).Index

        'The move up operation can only be done if the seceted row is greater than 0.
        If iSelectedRow > 0 Then
            Dim iListIndex As Integer = CType(HoseAssemblyListDataGridView.Tag, Integer)
            Dim oCols As Columns() = Me.ListSettings.Lists("HoseAssemblyList").Format(iListIndex).Columns
            Dim oCol As Columns = oCols(iSelectedRow - 1)
            oCols(iSelectedRow - 1) = oCols(iSelectedRow)
            oCols(iSelectedRow) = oCol

            Me.ListSettings.Lists("HoseAssemblyList").Format(iListIndex).Columns = oCols
            PopulateHoseAssemblyListSettingsValues(iListIndex)

            Me.HoseAssemblyListDataGridView.Rows(0).Selected = False
            Me.HoseAssemblyListDataGridView.Rows(iSelectedRow - 1).Selected = True

        End If
    End Sub

    ''' <summary>
    ''' Swaps the selected column with the one below it, refills the grid and selects the moved row
    ''' one index lower.
    ''' </summary>
    Private Sub HoseAssemblyListMoveDownBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HoseAssemblyListMoveDownBtn.Click

        'Ensure the selected row can only be less than the number of rows.
        If Me.HoseAssemblyListDataGridView.SelectedRows.Count = 0 Then
            Me.HoseAssemblyListDataGridView.CurrentRow.Selected = True
        End If

        Dim iListIndex As Integer = CType(HoseAssemblyListDataGridView.Tag, Integer)
        Dim iSelectedRow As Integer = Me.HoseAssemblyListDataGridView.SelectedRows(0).Index

        'The moved down operation can only be carried out if the selected row is less than the no.of rows.
        If iSelectedRow < Me.HoseAssemblyListDataGridView.Rows.Count - 1 Then
            Dim oCols As Columns() = Me.ListSettings.Lists("HoseAssemblyList").Format(iListIndex).Columns
            Dim oCol As Columns = oCols(iSelectedRow + 1)
            oCols(iSelectedRow + 1) = oCols(iSelectedRow)
            oCols(iSelectedRow) = oCol

            Me.ListSettings.Lists("HoseAssemblyList").Format(iListIndex).Columns = oCols
            PopulateHoseAssemblyListSettingsValues(iListIndex)

            Me.HoseAssemblyListDataGridView.Rows(0).Selected = False
            ' Rows 0 and 2 are cleared so that the refilled grid ends with only the moved row
            ' selected.
            If Me.HoseAssemblyListDataGridView.Rows.Count > 2 Then Me.HoseAssemblyListDataGridView.Rows(2).Selected = False
            Me.HoseAssemblyListDataGridView.Rows(iSelectedRow + 1).Selected = True

        End If
    End Sub


    ''' <summary>
    ''' CheckedChanged fires on both checking and unchecking, so the format's HeaderUnit flag
    ''' follows the button whichever state it enters.
    ''' </summary>
    Private Sub rBtnHoseAssemblyListHeaderUnit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rBtnHoseAssemblyListHeaderUnit.CheckedChanged
        Dim iListIndex As Integer = CType(HoseAssemblyListDataGridView.Tag, Integer)

        If Me.rBtnHoseAssemblyListHeaderUnit.Checked Then
            Me.ListSettings.Lists("HoseAssemblyList").Format(iListIndex).HeaderUnit = True
        Else
            Me.ListSettings.Lists("HoseAssemblyList").Format(iListIndex).HeaderUnit = False
        End If
    End Sub

    Private Sub HoseAssemblyListChkUpperCase_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HoseAssemblyListChkUpperCase.CheckedChanged
        Dim iListIndex As Integer = CType(HoseAssemblyListDataGridView.Tag, Integer)

        If Me.HoseAssemblyListChkUpperCase.Checked Then
            Me.ListSettings.Lists("HoseAssemblyList").Format(iListIndex).UpperCase = True
        Else
            Me.ListSettings.Lists("HoseAssemblyList").Format(iListIndex).UpperCase = False
        End If
    End Sub

    ''' <summary>
    ''' Stores the size in the inch or millimetre field to match the current unit setting, so each
    ''' unit keeps its own text size.
    ''' </summary>
    Private Sub HoseAssemblyListTextSize_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HoseAssemblyListTextSize.ValueChanged
        Dim iListIndex As Integer = CType(HoseAssemblyListDataGridView.Tag, Integer)

        ' The value can change before ListSettings has been assigned. In that case the handler
        ' returns without storing anything.
        If Me.ListSettings Is Nothing Then Return
        If oMetric = False Then
            Me.ListSettings.Lists("HoseAssemblyList").Format(iListIndex).TextSizeInch = Convert.ToDouble(HoseAssemblyListTextSize.Value)
        Else
            Me.ListSettings.Lists("HoseAssemblyList").Format(iListIndex).TextSizeMM = Convert.ToDouble(HoseAssemblyListTextSize.Value)
        End If
    End Sub

    ''' <summary>
    ''' This fires when the button loses its check as well, which is how choosing Descending stores
    ''' Ascending = False.
    ''' </summary>
    Private Sub rBtnHoseAssemblyListAscending_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rBtnHoseAssemblyListAscending.CheckedChanged

        Dim iListIndex As Integer = CType(HoseAssemblyListDataGridView.Tag, Integer)

        If Me.rBtnHoseAssemblyListAscending.Checked Then
            Me.ListSettings.Lists("HoseAssemblyList").Format(iListIndex).Ascending = True
        Else
            Me.ListSettings.Lists("HoseAssemblyList").Format(iListIndex).Ascending = False
        End If
    End Sub


    ''' <summary>
    ''' Fills the net list grid and option controls from the format at oNodeIndex. Nothing happens
    ''' if that format is Nothing.
    ''' </summary>
    Private Sub PopulateNetsListSettingsValues(oNodeIndex As Integer)
        Dim eUnit As EnumUnitType

        If oMetric = False Then
            eUnit = EnumUnitType.kImperial
        Else
            eUnit = EnumUnitType.kMetric
        End If

        Dim oFormat As Formats = Me.ListSettings.Lists("NetsList").Format(oNodeIndex)

        If oFormat Is Nothing = False Then
            ' The Tag must be set before any control below is changed, because their change
            ' handlers read it to find the format to write to.
            Me.NetListDataGridView.Tag = oNodeIndex
            Me.NetListGroup.Text = Me.resManager.GetString("NetList") + " : " + oFormat.Name

            Dim oCols As Columns() = oFormat.Columns
            Me.NetListDataGridView.Rows.Clear()

            For i As Integer = 0 To oCols.Length - 1
                Dim displayName As String = String.Empty
                Dim rowIndex As Integer

                ' Columns with an empty InternalName get no row in the grid.
                If oCols(i).InternalName <> String.Empty Then
                    If Me.NetListDataGridView.Columns.Count = 0 Then
                        Me.NetListDataGridView.Columns.Add(oCols(i).InternalName.ToString, oCols(i).Name)
                    End If

                    rowIndex = Me.NetListDataGridView.Rows.Add()
                    ' Design properties and ordinary properties use separate display-name lookups.
                    ' When a lookup returns empty, the internal name is shown instead.
                    If Not oCols(i).IsDesignProperty Then
                        displayName = CommonFunc.GetComponentDataObject().GetPropertyDisplayname(oCols(i).InternalName)
                    Else
                        displayName = CommonFunc.GetComponentDataObject().GetDesignPropertyDisplayName(oCols(i).InternalName)
                    End If
                    If displayName = String.Empty Then
                        ' Cell 0's Tag always keeps the internal name, which the selection handler
                        ' tests for NetName whatever text is shown.
                        Me.NetListDataGridView.Rows(rowIndex).Cells(0).Tag = oCols(i).InternalName
                        Me.NetListDataGridView.Rows(rowIndex).Cells(0).Value = oCols(i).InternalName
                    Else
                        Me.NetListDataGridView.Rows(rowIndex).Cells(0).Tag = oCols(i).InternalName
                        Me.NetListDataGridView.Rows(rowIndex).Cells(0).Value = displayName
                    End If

                    If displayName = String.Empty Then
                        Me.NetListDataGridView.Rows(rowIndex).Cells(1).Tag = oCols(i).Name
                        Me.NetListDataGridView.Rows(rowIndex).Cells(1).Value = oCols(i).Name
                    Else
                        Me.NetListDataGridView.Rows(rowIndex).Cells(1).Tag = oCols(i).Name
                        Me.NetListDataGridView.Rows(rowIndex).Cells(1).Value = oCols(i).Name
                    End If


                    ' The stored alignment is shown as its localized resource text when one
                    ' exists, otherwise as the raw stored value.
                    If resManager.GetString(oCols(i).ColAlignment) <> String.Empty Then
                        Me.NetListDataGridView.Rows(rowIndex).Cells(2).Value = resManager.GetString(oCols(i).ColAlignment)
                    Else
                        Me.NetListDataGridView.Rows(rowIndex).Cells(2).Value = oCols(i).ColAlignment
                    End If

                    Me.NetListDataGridView.Rows(rowIndex).Cells(3).Value = oCols(i).GetWidthinCurrentUnit(eUnit)
                    ' The width's Tag keeps the last accepted value. CellValueChanged uses it to
                    ' detect real edits and to restore a rejected entry.
                    Me.NetListDataGridView.Rows(rowIndex).Cells(3).Tag = Me.NetListDataGridView.Rows(rowIndex).Cells(3).Value

                End If
            Next

            ' Called directly to set the move buttons for the freshly filled rows. It returns
            ' early if no row is selected.
            NetListDataGridView_SelectionChanged(Nothing, Nothing)
            ' Setting Checked fires NetListChkUpperCase_CheckedChanged, which writes the same
            ' value back into this format through the Tag set above.
            If oFormat.UpperCase Then
                Me.NetListChkUpperCase.Checked = True
            Else
                Me.NetListChkUpperCase.Checked = False
            End If

            If eUnit = EnumUnitType.kImperial Then
                Me.NetListTextSize.Value = System.Convert.ToDecimal(oFormat.TextSizeInch)
            Else
                Me.NetListTextSize.Value = System.Convert.ToDecimal(oFormat.TextSizeMM)
            End If

            ' Any Heading value other than Above or Below shows as NoHeader. The button's Tag
            ' records the state that goes with its image.
            If oFormat.Heading = "Above" Then
                Me.HeadingCtlNet.BtnHeading.Tag = "Above"
                Me.HeadingCtlNet.BtnHeading.Image = My.Resources.HeaderUp
            ElseIf oFormat.Heading = "Below" Then
                Me.HeadingCtlNet.BtnHeading.Tag = "Below"
                Me.HeadingCtlNet.BtnHeading.Image = My.Resources.HeaderDown
            Else
                Me.HeadingCtlNet.BtnHeading.Tag = "NoHeader"
                Me.HeadingCtlNet.BtnHeading.Image = My.Resources.NoHeader
            End If
            ' When Ascending is false, the Descending button is checked rather than Ascending
            ' being unchecked, so one of the two always ends up checked.
            If oFormat.Ascending = True Then
                Me.rBtnNetListAscending.Checked = True
            Else
                Me.rBtnNetListDescending.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the tree nodes under the NetsList node, one per format, and checks the node of the
    ''' default format.
    ''' </summary>
    Sub PopulateNetListTreeNodes()

        Me.TreeViewListsNode.Nodes("NetsList").Nodes.Clear()
        Me.NetListDataGridView.Rows.Clear()
        ' Re-enables the grid, which may have been disabled while it showed a single row.
        Me.NetListDataGridView.Enabled = True
        Dim dflt As String = Me.ListSettings.Lists("NetsList").DefaultFormat
        Dim Format As Formats() = Me.ListSettings.Lists("NetsList").Format
        For i As Integer = 0 To Format.Length - 1
            ' The node key is the format name with spaces removed, and the node text is the name
            ' as stored.
            Me.TreeViewListsNode.Nodes("NetsList").Nodes.Add(Format(i).Name.Replace(" ", ""), Format(i).Name)
            ' The default format is matched without regard to case. Nodes(i) is the node just
            ' added, because nodes are added in format order.
            If dflt.ToUpperInvariant = Format(i).Name.ToUpperInvariant Then
                Me.TreeViewListsNode.Nodes("NetsList").Nodes(i).Checked = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clicks on the header row (RowIndex -1) are ignored. Any other click starts editing at once,
    ''' with the cell text selected.
    ''' </summary>
    Private Sub NetListDataGridView_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles NetListDataGridView.CellMouseClick
        If e.RowIndex < 0 Then Exit Sub

        Me.NetListDataGridView.BeginEdit(True)
    End Sub

    ''' <summary>
    ''' Writes an edited name, alignment or width back into the net format's column at the edited
    ''' row's index.
    ''' </summary>
    Private Sub NetListDataGridView_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles NetListDataGridView.CellValueChanged
        Try
            Dim iNodeIndex As Integer
            ' Returns when the grid has no current cell, so there is no edit to compare.
            If Me.NetListDataGridView.CurrentCell Is Nothing Then Return
            iNodeIndex = CType(Me.NetListDataGridView.Tag, Integer)

            ' A non-numeric width is rejected: the Tag's last accepted value is put back, and
            ' editing restarts.
            If e.ColumnIndex = 3 Then
                If IsNumeric(Me.NetListDataGridView.Rows(e.RowIndex).Cells(3).Value) = False Then
                    MsgBox(resManager.GetString("WidthShouldBeNumeric"), MsgBoxStyle.OkOnly, msgCaption)
                    Me.NetListDataGridView.Rows(e.RowIndex).Cells(3).Value = Me.NetListDataGridView.Rows(e.RowIndex).Cells(3).Tag
                    Me.NetListDataGridView.ClearSelection()
                    Me.NetListDataGridView.BeginEdit(True)
                    Exit Sub

                End If
            End If

            Dim eUnit As EnumUnitType
            ' Each cell's Tag holds its last committed value, so the settings are written only
            ' when the value really differs.
            If Me.NetListDataGridView.CurrentCell.Tag <> Me.NetListDataGridView.CurrentCell.Value Then

                If oMetric = False Then
                    eUnit = EnumUnitType.kImperial
                Else
                    eUnit = EnumUnitType.kMetric
                End If

                If e.ColumnIndex = 1 Then   'user wants to change the Name and not the InternalName.

                    ' A name that is blank after trimming is rejected and editing restarts, and
                    ' the stored name stays as it was.
                    If String.IsNullOrEmpty(Trim(CType(Me.NetListDataGridView.Rows(e.RowIndex).Cells(1).Value, String))) Then
                        MsgBox(resManager.GetString("DisplayNameShouldNotBeBlank"), MsgBoxStyle.OkOnly, msgCaption)
                        Me.NetListDataGridView.ClearSelection()
                        Me.NetListDataGridView.BeginEdit(True)
                        Exit Sub
                    End If

                    Me.ListSettings.Lists("NetsList").Format(iNodeIndex).Columns(e.RowIndex).Name = CType(Me.NetListDataGridView.Rows(e.RowIndex).Cells(1).Value, String)
                    Me.NetListDataGridView.Rows(e.RowIndex).Cells(1).Tag = Me.NetListDataGridView.Rows(e.RowIndex).Cells(1).Value

                ElseIf e.ColumnIndex = 2 Then  'user wants to change the ColAlignment
                    ' The grid shows localized alignment text, which ListAlignmnet maps back to
                    ' the internal name stored in the format.
                    Dim sAlignment As String = CType(Me.NetListDataGridView.Rows(e.RowIndex).Cells(2).Value, String)
                    Dim itemAlign As New ListAlignmnet
                    Dim strAlignment As String = CType(itemAlign.GetAlignmentInternalName(sAlignment), String)

                    itemAlign = Nothing

                    Me.ListSettings.Lists("NetsList").Format(iNodeIndex).Columns(e.RowIndex).ColAlignment = strAlignment
                    Me.NetListDataGridView.Rows(e.RowIndex).Cells(2).Tag = Me.NetListDataGridView.Rows(e.RowIndex).Cells(2).Value

                ElseIf e.ColumnIndex = 3 Then   'width column
                    ' The width is stored in the unit currently in use, which matches the unit the
                    ' fill routine used to display it.
                    Me.ListSettings.Lists("NetsList").Format(iNodeIndex).Columns(e.RowIndex).SetWidthInCurrentUnit(eUnit, CType(Me.NetListDataGridView.Rows(e.RowIndex).Cells(3).Value, Double))
                    Me.NetListDataGridView.Rows(e.RowIndex).Cells(3).Tag = Me.NetListDataGridView.Rows(e.RowIndex).Cells(3).Value
                End If
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Sets the net list move buttons for the selected row. Unlike the hose list, there is no
    ''' delete button to manage.
    ''' </summary>
    Private Sub NetListDataGridView_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NetListDataGridView.SelectionChanged
        If Me.NetListDataGridView.SelectedRows.Count = 0 Then Return
        ' As in the hose list, the row at index 1 cannot move up, so the key row stays first.
        If Me.NetListDataGridView.SelectedRows(0).Index > 1 Then
            Me.NetListMoveUpBtn.Enabled = True
        Else
            Me.NetListMoveUpBtn.Enabled = False
        End If

        ' The last row and the row whose internal name Tag is NetName cannot move down.
        If Me.NetListDataGridView.SelectedRows(0).Index < Me.NetListDataGridView.RowCount - 1 _
            And Me.NetListDataGridView.SelectedRows(0).Cells(0).Tag <> "NetName" Then
            Me.NetListMoveDownBtn.Enabled = True
        Else
            Me.NetListMoveDownBtn.Enabled = False
        End If

        'Handlepartno
        If Me.NetListDataGridView.Rows(Me.NetListDataGridView.SelectedRows(0).Index).Cells(0).Value = _
            "NetName" Then
            Me.NetListMoveUpBtn.Enabled = False
            Me.NetListMoveDownBtn.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Swaps the selected net column with the one above it, refills the grid and selects the moved
    ''' row at its new index.
    ''' </summary>
    Private Sub NetListMoveUpBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NetListMoveUpBtn.Click
        'Ensure the selected row can only be greater than 0

        If Me.NetListDataGridView.SelectedRows.Count = 0 Then
            Me.NetListDataGridView.CurrentRow.Selected = True
        End If

        Dim iSelectedRow As Integer = Me.NetListDataGridView.SelectedRows(0).Index

        'The move up operation can only be done if the seceted row is greater than 0.
        If iSelectedRow > 0 Then
            Dim iListIndex As Integer = CType(NetListDataGridView.Tag, Integer)
            Dim oCols As Columns() = Me.ListSettings.Lists("NetsList").Format(iListIndex).Columns
            Dim oCol As Columns = oCols(iSelectedRow - 1)
            oCols(iSelectedRow - 1) = oCols(iSelectedRow)
            oCols(iSelectedRow) = oCol

            Me.ListSettings.Lists("NetsList").Format(iListIndex).Columns = oCols
            PopulateNetsListSettingsValues(iListIndex)

            Me.NetListDataGridView.Rows(0).Selected = False
            Me.NetListDataGridView.Rows(iSelectedRow - 1).Selected = True

        End If
    End Sub


    ''' <summary>
    ''' Swaps the selected net column with the one below it, refills the grid and selects the moved
    ''' row one index lower.
    ''' </summary>
    Private Sub NetListMoveDownBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NetListMoveDownBtn.Click
        'Ensure the selected row can only be less than the number of rows.
        If Me.NetListDataGridView.SelectedRows.Count = 0 Then
            Me.NetListDataGridView.CurrentRow.Selected = True
        End If

        Dim iListIndex As Integer = CType(NetListDataGridView.Tag, Integer)
        Dim iSelectedRow As Integer = Me.NetListDataGridView.SelectedRows(0).Index

        'The moved down operation can only be carried out if the selected row is less than the no.of rows.
        If iSelectedRow < Me.NetListDataGridView.Rows.Count - 1 Then
            Dim oCols As Columns() = Me.ListSettings.Lists("NetsList").Format(iListIndex).Columns
            Dim oCol As Columns = oCols(iSelectedRow + 1)
            oCols(iSelectedRow + 1) = oCols(iSelectedRow)
            oCols(iSelectedRow) = oCol

            Me.ListSettings.Lists("NetsList").Format(iListIndex).Columns = oCols
            PopulateNetsListSettingsValues(iListIndex)

            Me.NetListDataGridView.Rows(0).Selected = False
            ' Rows 0 and 2 are cleared so that only the moved row stays selected after the refill.
            If Me.NetListDataGridView.Rows.Count > 2 Then Me.NetListDataGridView.Rows(2).Selected = False
            Me.NetListDataGridView.Rows(iSelectedRow + 1).Selected = True

        End If
    End Sub

    ''' <summary>
    ''' This also runs when the fill routine sets the checkbox, writing the loaded value back into
    ''' the format at the grid's Tag index.
    ''' </summary>
    Private Sub NetListChkUpperCase_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NetListChkUpperCase.CheckedChanged
        Dim iListIndex As Integer = CType(NetListDataGridView.Tag, Integer)

        If Me.NetListChkUpperCase.Checked Then
            Me.ListSettings.Lists("NetsList").Format(iListIndex).UpperCase = True
        Else
            Me.ListSettings.Lists("NetsList").Format(iListIndex).UpperCase = False
        End If

    End Sub

End Class
