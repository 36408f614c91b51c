' These handlers edit per-format list settings held in Me.ListSettings: the net list's text size
' and sort order, plus the full column layout and options of the actuation list and the design
' note list. Each grid's Tag holds the index of the format it is showing, and every handler reads
' that Tag to find which Formats entry to change. The Populate...TreeNodes methods fill the tree
' with one node per format, and the Populate...SettingsValues methods load a single format into a
' grid and its option controls. Cell edits and move buttons then write straight back into that
' format's Columns array. Each editable cell's Tag keeps the last accepted value, which is used to
' skip unchanged edits and to roll back rejected ones.
Imports HyDrawCAD2021_Utility
Imports RenneRo
Imports System.Collections.Generic
Imports HyDrawCAD2021_Utility.Settings
Imports System.Linq

Partial Public Class ListsCtl
    Inherits System.Windows.Forms.UserControl


#Region "Net list settings"

    Private Sub NetListTextSize_ValueChanged(sender As Object, e As EventArgs) Handles NetListTextSize.ValueChanged
        ' The grid's Tag holds the index of the net list format currently shown; the Object is
        ' converted implicitly to Integer.
        Dim nIndex As Integer = NetListDataGridView.Tag
        ' Guard so that a ValueChanged raised before ListSettings is assigned does nothing instead
        ' of throwing.
        If Not Me.ListSettings Is Nothing Then
            ' Only the size for the active unit system is written; the stored size in the other
            ' unit is left as it was.
            If Not oMetric Then
                Me.ListSettings.Lists("NetsList").Format(nIndex).TextSizeInch = Convert.ToDouble(NetListTextSize.Value)
            Else
                Me.ListSettings.Lists("NetsList").Format(nIndex).TextSizeMM = Convert.ToDouble(NetListTextSize.Value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged fires on uncheck too, so choosing the Descending button reaches this handler
    ''' with Checked False and stores Ascending = False; one handler covers both sort directions.
    ''' </summary>
    Private Sub rBtnNetListAscending_CheckedChanged(sender As Object, e As EventArgs) Handles rBtnNetListAscending.CheckedChanged
        Dim nIndex As Integer = NetListDataGridView.Tag
        If rBtnNetListAscending.Checked = True Then
            Me.ListSettings.Lists("NetsList").Format(nIndex).Ascending = True
        Else
            Me.ListSettings.Lists("NetsList").Format(nIndex).Ascending = False
        End If
    End Sub
#End Region

#Region "Actuation List"

    ''' <summary>
    ''' Loads the format at oNodeIndex of the actuation list into ActuationDataGridView, one row per
    ''' column definition, and sets the format-level controls. Widths and text size are shown in
    ''' inches or millimetres according to oMetric.
    ''' </summary>
    Private Sub PopulateActuationListSettingsValues(oNodeIndex As Integer)
        'fill list data
        Dim oDispUnits As Settings.EnumUnitType
        If Me.oMetric = False Then
            oDispUnits = Settings.EnumUnitType.kImperial
        Else
            oDispUnits = Settings.EnumUnitType.kMetric
        End If
        ' Format is an array, so an index outside its bounds throws here; the Nothing check only
        ' covers an empty slot.
        Dim oListFormat As Formats = Me.ListSettings.Lists("ActuationList").Format(oNodeIndex)
        If Not oListFormat Is Nothing Then

            ' The Tag is set before any control value below is assigned, because those assignments
            ' raise the Changed handlers, which read this Tag to choose the format they write back
            ' to.
            ActuationDataGridView.Tag = oNodeIndex
            ActuationListGroup.Text = resManager.GetString("ActuationChart") & " : " & oListFormat.Name

            Dim oListcolumn() As Columns = oListFormat.Columns
            'Clear Cell
            ActuationDataGridView.Rows.Clear()
            Dim oDisplayName As String
            For nCtr As Integer = 0 To oListcolumn.Length - 1
                oDisplayName = String.Empty
                ' A column definition with an empty InternalName gets no row, and the grid rows
                ' then no longer line up one-to-one with the Columns array indices that the edit
                ' and move handlers use.
                If Not oListcolumn(nCtr).InternalName = String.Empty Then
                    If ActuationDataGridView.Columns.Count = 0 Then ActuationDataGridView.Columns.Add(oListcolumn(nCtr).InternalName.ToString, oListcolumn(nCtr).Name)

                    ' Rows.Add returns the index of the new row, and that index is used to address
                    ' its cells.
                    Dim nNoOfRows As Integer = ActuationDataGridView.Rows.Add()
                    ' The display name comes from the component data object's property names or
                    ' design-property names, chosen by IsDesignProperty; an empty result means no
                    ' display name was found.
                    If oListcolumn(nCtr).IsDesignProperty = False Then
                        oDisplayName = CommonFunc.GetComponentDataObject.GetPropertyDisplayname(oListcolumn(nCtr).InternalName)
                    Else
                        oDisplayName = CommonFunc.GetComponentDataObject.GetDesignPropertyDisplayName(oListcolumn(nCtr).InternalName)
                    End If
                    'Populate Column 0 
                    If oDisplayName = String.Empty Then
                        ActuationDataGridView.Rows(nNoOfRows).Cells(0).Tag = oListcolumn(nCtr).InternalName
                        ActuationDataGridView.Rows(nNoOfRows).Cells(0).Value = oListcolumn(nCtr).Name
                    Else
                        ActuationDataGridView.Rows(nNoOfRows).Cells(0).Tag = oListcolumn(nCtr).InternalName
                        ActuationDataGridView.Rows(nNoOfRows).Cells(0).Value = oDisplayName
                    End If

                    'Populate Column 1
                    If oDisplayName = String.Empty Then
                        ActuationDataGridView.Rows(nNoOfRows).Cells(1).Tag = oListcolumn(nCtr).Name
                        ActuationDataGridView.Rows(nNoOfRows).Cells(1).Value = oListcolumn(nCtr).Name
                    Else
                        ActuationDataGridView.Rows(nNoOfRows).Cells(1).Tag = oListcolumn(nCtr).Name
                        ActuationDataGridView.Rows(nNoOfRows).Cells(1).Value = oListcolumn(nCtr).Name
                    End If

                    'Populate Column 2 
                    If Not resManager.GetString(oListcolumn(nCtr).ColAlignment) = String.Empty Then ActuationDataGridView.Rows(nNoOfRows).Cells(2).Value = resManager.GetString(oListcolumn(nCtr).ColAlignment) Else ActuationDataGridView.Rows(nNoOfRows).Cells(2).Value = oListcolumn(nCtr).ColAlignment

                    'Populate Column 3 
                    ActuationDataGridView.Rows(nNoOfRows).Cells(3).Value = oListcolumn(nCtr).GetWidthinCurrentUnit(oDispUnits)
                    ' The width shown is copied into the Tag so that a later non-numeric edit can
                    ' be reverted to it.
                    ActuationDataGridView.Rows(nNoOfRows).Cells(3).Tag = ActuationDataGridView.Rows(nNoOfRows).Cells(3).Value
                End If
            Next

            ' Called directly with no sender to recompute the move-button states for the rebuilt
            ' rows; it exits if no row is selected.
            ActuationDataGridView_SelectionChanged(Nothing, Nothing)

            ' Setting Checked raises ActuationListChkUpperCase_CheckedChanged, which writes the
            ' same value back to the format chosen by the Tag set above.
            If oListFormat.UpperCase = True Then
                ActuationListChkUpperCase.Checked = True
            Else
                ActuationListChkUpperCase.Checked = False
            End If

            ' Assigning Value raises ActuationListTextSize_ValueChanged, which stores it again in
            ' the same unit; a stored size outside the control's Minimum..Maximum makes this
            ' assignment throw.
            If oDispUnits = Settings.EnumUnitType.kImperial Then
                ActuationListTextSize.Value = oListFormat.TextSizeInch
            Else
                ActuationListTextSize.Value = oListFormat.TextSizeMM
            End If

            ' Any Heading other than "Above" or "Below", including an empty one, is shown as
            ' "NoHeader".
            If oListFormat.Heading = "Above" Then
                HeadingCtlActuation.BtnHeading.Tag = "Above"
                HeadingCtlActuation.BtnHeading.Image = My.Resources.HeaderUp
            Else
                If oListFormat.Heading = "Below" Then
                    HeadingCtlActuation.BtnHeading.Tag = "Below"
                    HeadingCtlActuation.BtnHeading.Image = My.Resources.HeaderDown
                Else
                    HeadingCtlActuation.BtnHeading.Tag = "NoHeader"
                    HeadingCtlActuation.BtnHeading.Image = My.Resources.NoHeader
                End If
            End If

            ' Only the matching radio button is set; checking Descending raises the Ascending
            ' handler with Checked False, which stores Ascending = False.
            If oListFormat.Ascending = True Then
                rBtnActuationListAscending.Checked = True
            Else
                rBtnActuationListDescending.Checked = True
            End If

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the actuation list's child nodes, one per format, keyed by the name with spaces
    ''' removed (for example "Main Chart" gets key "MainChart"). It also empties the grid so no rows
    ''' from an earlier format remain.
    ''' </summary>
    Public Sub PopulateActuationListTreeNodes()
        TreeViewListsNode.Nodes("ActuationList").Nodes.Clear()
        ActuationDataGridView.Rows.Clear()
        ActuationDataGridView.Enabled = True
        ' A Nothing DefaultFormat would throw at the ToUpperInvariant comparison below.
        Dim oDefaultName As String = Me.ListSettings.Lists("ActuationList").DefaultFormat
        Dim oFormats() As Formats = Me.ListSettings.Lists("ActuationList").Format
        For nCtr As Integer = 0 To oFormats.Length - 1
            ' The nodes were cleared first and are added in format order, so node nCtr corresponds
            ' to format nCtr.
            TreeViewListsNode.Nodes("ActuationList").Nodes.Add(oFormats(nCtr).Name.Replace(" ", ""), oFormats(nCtr).Name)
            ' The default is matched case-insensitively, so "main chart" checks the node for "Main
            ' Chart"; if several formats match, each of them is checked.
            If oDefaultName.ToUpperInvariant = oFormats(nCtr).Name.ToUpperInvariant Then TreeViewListsNode.Nodes("ActuationList").Nodes(nCtr).Checked = True
        Next
    End Sub

    Private Sub ActuationDataGridView_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles ActuationDataGridView.CellMouseClick
        ' RowIndex is -1 for the column header, so only clicks on data rows start editing at once.
        If e.RowIndex >= 0 Then
            ActuationDataGridView.BeginEdit(True)
        End If
    End Sub

    ''' <summary>
    ''' Writes an edited name, alignment or width back to the column definition whose index equals
    ''' the row index. Any exception is swallowed by the empty Catch, and the model then keeps its
    ''' old value.
    ''' </summary>
    Private Sub ActuationDataGridView_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles ActuationDataGridView.CellValueChanged
        Try
            ' Without a current cell there is no user edit to process, and the Tag comparison
            ' below would fail.
            If ActuationDataGridView.CurrentCell Is Nothing Then Exit Sub

            Dim nIndex As Integer = ActuationDataGridView.Tag
            ' Example: typing "abc" into a width shown as 25 shows the message, puts 25 back from
            ' the Tag and reopens the editor. Setting the value raises this handler again, but
            ' that call passes the check.
            If e.ColumnIndex = 3 Then
                If Not IsNumeric(ActuationDataGridView.Rows(e.RowIndex).Cells(3).Value) Then
                    MsgBox(resManager.GetString("WidthShouldBeNumeric"), MsgBoxStyle.OkOnly, msgCaption)
                    ActuationDataGridView.Rows(e.RowIndex).Cells(3).Value = ActuationDataGridView.Rows(e.RowIndex).Cells(3).Tag
                    ActuationDataGridView.ClearSelection()
                    ActuationDataGridView.BeginEdit(True)
                    Exit Sub
                End If
            End If

            ' The comparison uses the current cell rather than e's cell, so a value that equals
            ' its last accepted Tag causes no write.
            If ActuationDataGridView.CurrentCell.Tag <> ActuationDataGridView.CurrentCell.Value Then
                Dim oDispUnits As Settings.EnumUnitType
                If Me.oMetric = False Then
                    oDispUnits = Settings.EnumUnitType.kImperial
                Else
                    oDispUnits = Settings.EnumUnitType.kMetric
                End If

                ' A blank or whitespace-only name is rejected: the model and the Tag keep the
                ' previous name, and the editor is reopened.
                If e.ColumnIndex = 1 Then
                    If String.IsNullOrEmpty(Trim(ActuationDataGridView.Rows(e.RowIndex).Cells(1).Value)) Then
                        MsgBox(resManager.GetString("DisplayNameShouldNotBeBlank"), MsgBoxStyle.OkOnly, msgCaption)
                        ActuationDataGridView.ClearSelection()
                        ActuationDataGridView.BeginEdit(True)
                    Else
                        Me.ListSettings.Lists("ActuationList").Format(nIndex).Columns(e.RowIndex).Name = ActuationDataGridView.Rows(e.RowIndex).Cells(1).Value
                        ActuationDataGridView.Rows(e.RowIndex).Cells(1).Tag = ActuationDataGridView.Rows(e.RowIndex).Cells(1).Value
                    End If
                ElseIf e.ColumnIndex = 2 Then
                    ' The grid shows the localized alignment text, so it is converted back to the
                    ' internal alignment name before storing; this reverses the resManager lookup
                    ' done when the grid is filled.
                    Dim oAlignment As String = ActuationDataGridView.Rows(e.RowIndex).Cells(2).Value
                    Dim oListAlign As New ListAlignmnet
                    Dim oListAlignName As String = oListAlign.GetAlignmentInternalName(oAlignment)
                    oListAlign = Nothing
                    Me.ListSettings.Lists("ActuationList").Format(nIndex).Columns(e.RowIndex).ColAlignment = oListAlignName
                    ActuationDataGridView.Rows(e.RowIndex).Cells(2).Tag = ActuationDataGridView.Rows(e.RowIndex).Cells(2).Value
                ElseIf e.ColumnIndex = 3 Then
                    ' The width is stored in the unit it was shown in, and the Tag is updated so
                    ' that the next rollback returns to this value.
                    Me.ListSettings.Lists("ActuationList").Format(nIndex).Columns(e.RowIndex).SetWidthInCurrentUnit(oDispUnits, ActuationDataGridView.Rows(e.RowIndex).Cells(3).Value)
                    ActuationDataGridView.Rows(e.RowIndex).Cells(3).Tag = ActuationDataGridView.Rows(e.RowIndex).Cells(3).Value
                End If
            End If

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Sets the move-button states for the selected row. Move up is enabled only from row index 2
    ''' on, so rows 0 and 1 never move up. Move down needs a row below and a cell 0 Tag other than
    ''' "SolenoidID". Example with 5 rows: row 1 can move down only, row 4 up only, and rows 2 and 3
    ''' both ways.
    ''' </summary>
    Private Sub ActuationDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles ActuationDataGridView.SelectionChanged

        If ActuationDataGridView.SelectedRows.Count = 0 Then
            Exit Sub
        End If

        If ActuationDataGridView.SelectedRows(0).Index > 1 Then
            ActuationListMoveUpBtn.Enabled = True
        Else
            ActuationListMoveUpBtn.Enabled = False
        End If
        ' And does not short-circuit, so both conditions are always evaluated.
        If ActuationDataGridView.SelectedRows(0).Index < ActuationDataGridView.RowCount - 1 And ActuationDataGridView.SelectedRows(0).Cells(0).Tag <> "SolenoidID" Then
            ActuationListMoveDownBtn.Enabled = True
        Else
            ActuationListMoveDownBtn.Enabled = False
        End If

        ' This checks the displayed text rather than the Tag; a row shown as "SolenoidID" cannot
        ' be moved either way.
        If ActuationDataGridView.Rows(ActuationDataGridView.SelectedRows(0).Index).Cells(0).Value = "SolenoidID" Then
            ActuationListMoveUpBtn.Enabled = False
            ActuationListMoveDownBtn.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Swaps the selected column definition with the one above it, rebuilds the grid from the
    ''' model, then reselects the moved row. Example: with row 3 selected, Columns(2) and Columns(3)
    ''' trade places and row 2 ends up selected.
    ''' </summary>
    Private Sub ActuationListMoveUpBtn_Click(sender As Object, e As EventArgs) Handles ActuationListMoveUpBtn.Click
        Dim nSnapRowIndex As Integer
        Dim nMoveRowIndex As Integer

        If ActuationDataGridView.SelectedRows.Count = 0 Then
            ' With nothing selected, the current row is selected so that SelectedRows(0) exists;
            ' this throws if there is no current row.
            ActuationDataGridView.CurrentRow.Selected = True
        End If
        nSnapRowIndex = ActuationDataGridView.SelectedRows(0).Index
        If nSnapRowIndex > 0 Then
            nMoveRowIndex = ActuationDataGridView.Tag

            Dim oColumntDef() As Columns = Me.ListSettings.Lists("ActuationList").Format(nMoveRowIndex).Columns
            Dim oColDef As Columns = oColumntDef(nSnapRowIndex - 1)
            oColumntDef(nSnapRowIndex - 1) = oColumntDef(nSnapRowIndex)
            oColumntDef(nSnapRowIndex) = oColDef
            ' The swapped array is assigned back through the Columns property so the format
            ' receives the new order.
            Me.ListSettings.Lists("ActuationList").Format(nMoveRowIndex).Columns = oColumntDef

            'methods to readjust width
            PopulateActuationListSettingsValues(nMoveRowIndex)


            ' Row 0 is deselected so that only the moved row stays selected after the rebuild.
            ActuationDataGridView.Rows(0).Selected = False
            ActuationDataGridView.Rows(nSnapRowIndex - 1).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Swaps the selected column definition with the one below it, rebuilds the grid, and selects
    ''' the row that now holds the moved definition. Example: with row 1 selected in a 4-row grid,
    ''' Columns(1) and Columns(2) swap and row 2 is selected.
    ''' </summary>
    Private Sub ActuationListMoveDownBtn_Click(sender As Object, e As EventArgs) Handles ActuationListMoveDownBtn.Click
        Dim nSnapRowIndex As Integer
        Dim nMoveRowIndex As Integer

        If ActuationDataGridView.SelectedRows.Count = 0 Then
            ActuationDataGridView.CurrentRow.Selected = True
        End If
        nMoveRowIndex = ActuationDataGridView.Tag
        nSnapRowIndex = ActuationDataGridView.SelectedRows(0).Index
        ' The last row has no row below it, so it is not moved.
        If nSnapRowIndex < ActuationDataGridView.Rows.Count - 1 Then

            Dim oColumntDef() As Columns = Me.ListSettings.Lists("ActuationList").Format(nMoveRowIndex).Columns
            Dim oColDef As Columns = oColumntDef(nSnapRowIndex + 1)
            oColumntDef(nSnapRowIndex + 1) = oColumntDef(nSnapRowIndex)
            oColumntDef(nSnapRowIndex) = oColDef
            Me.ListSettings.Lists("ActuationList").Format(nMoveRowIndex).Columns = oColumntDef

            'methods to readjust width
            PopulateActuationListSettingsValues(nMoveRowIndex)

            ActuationDataGridView.Rows(0).Selected = False
            ' Row 2 is deselected only when it exists; rows 0 and 2 are cleared before the target
            ' row is selected.
            If ActuationDataGridView.Rows.Count > 2 Then ActuationDataGridView.Rows(2).Selected = False
            ActuationDataGridView.Rows(nSnapRowIndex + 1).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Also runs when PopulateActuationListSettingsValues sets Checked, and then stores the value
    ''' it just loaded.
    ''' </summary>
    Private Sub ActuationListChkUpperCase_CheckedChanged(sender As Object, e As EventArgs) Handles ActuationListChkUpperCase.CheckedChanged
        Dim nIndex As Integer = ActuationDataGridView.Tag
        If ActuationListChkUpperCase.Checked = True Then
            Me.ListSettings.Lists("ActuationList").Format(nIndex).UpperCase = True
        Else
            Me.ListSettings.Lists("ActuationList").Format(nIndex).UpperCase = False
        End If
    End Sub
    ''' <summary>
    ''' As with the net list, the ListSettings guard and the unit choice decide which stored size
    ''' changes; the grid's Tag picks the actuation format.
    ''' </summary>
    Private Sub ActuationListTextSize_ValueChanged(sender As Object, e As EventArgs) Handles ActuationListTextSize.ValueChanged
        Dim nIndex As Integer = ActuationDataGridView.Tag
        If Not Me.ListSettings Is Nothing Then
            If Not oMetric Then
                Me.ListSettings.Lists("ActuationList").Format(nIndex).TextSizeInch = Convert.ToDouble(ActuationListTextSize.Value)
            Else
                Me.ListSettings.Lists("ActuationList").Format(nIndex).TextSizeMM = Convert.ToDouble(ActuationListTextSize.Value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Covers both directions, because choosing Descending unchecks this button and raises this
    ''' handler with Checked False.
    ''' </summary>
    Private Sub rBtnActuationListAscending_CheckedChanged(sender As Object, e As EventArgs) Handles rBtnActuationListAscending.CheckedChanged
        Dim nIndex As Integer = ActuationDataGridView.Tag
        If rBtnActuationListAscending.Checked = True Then
            Me.ListSettings.Lists("ActuationList").Format(nIndex).Ascending = True
        Else
            Me.ListSettings.Lists("ActuationList").Format(nIndex).Ascending = False
        End If
    End Sub

#End Region

#Region "Design List"

    ''' <summary>
    ''' Loads the format at oNodeIndex of the "DesignNote" list into DesignListDataGridView and the
    ''' design note controls, following the same row layout and Tag rules as the actuation list.
    ''' </summary>
    Private Sub PopulateDesignsListSettingsValues(oNodeIndex As Integer)
        'fill list data
        Dim oDispUnits As Settings.EnumUnitType
        If Me.oMetric = False Then
            oDispUnits = Settings.EnumUnitType.kImperial
        Else
            oDispUnits = Settings.EnumUnitType.kMetric
        End If
        ' An index outside the Format array throws here, while an empty slot skips the whole load.
        Dim oListFormat As Formats = Me.ListSettings.Lists("DesignNote").Format(oNodeIndex)
        If Not oListFormat Is Nothing Then

            ' The Tag must be set before the controls below are changed, because their Changed
            ' handlers use it to find the format.
            DesignListDataGridView.Tag = oNodeIndex
            DesignListGroup.Text = resManager.GetString("DesignNote") & " : " & oListFormat.Name

            Dim oListcolumn() As Columns = oListFormat.Columns

            DesignListDataGridView.Rows.Clear()
            Dim oDisplayName As String
            For nCtr As Integer = 0 To oListcolumn.Length - 1
                oDisplayName = String.Empty
                ' Definitions with an empty InternalName get no row, which shifts row indices
                ' relative to Columns indices.
                If Not oListcolumn(nCtr).InternalName = String.Empty Then
                    If DesignListDataGridView.Columns.Count = 0 Then DesignListDataGridView.Columns.Add(oListcolumn(nCtr).InternalName.ToString, oListcolumn(nCtr).Name)
                    Dim nNoOfRows As Integer = DesignListDataGridView.Rows.Add()

                    If oListcolumn(nCtr).IsDesignProperty = False Then
                        oDisplayName = CommonFunc.GetComponentDataObject.GetPropertyDisplayname(oListcolumn(nCtr).InternalName)
                    Else
                        oDisplayName = CommonFunc.GetComponentDataObject.GetDesignPropertyDisplayName(oListcolumn(nCtr).InternalName)
                    End If

                    'Populate Column 0 
                    If oDisplayName = String.Empty Then
                        DesignListDataGridView.Rows(nNoOfRows).Cells(0).Tag = oListcolumn(nCtr).InternalName
                        DesignListDataGridView.Rows(nNoOfRows).Cells(0).Value = oListcolumn(nCtr).Name
                    Else
                        DesignListDataGridView.Rows(nNoOfRows).Cells(0).Tag = oListcolumn(nCtr).InternalName
                        DesignListDataGridView.Rows(nNoOfRows).Cells(0).Value = oDisplayName
                    End If

                    'Populate Column 1
                    If oDisplayName = String.Empty Then
                        DesignListDataGridView.Rows(nNoOfRows).Cells(1).Tag = oListcolumn(nCtr).Name
                        DesignListDataGridView.Rows(nNoOfRows).Cells(1).Value = oListcolumn(nCtr).Name
                    Else
                        DesignListDataGridView.Rows(nNoOfRows).Cells(1).Tag = oListcolumn(nCtr).Name
                        DesignListDataGridView.Rows(nNoOfRows).Cells(1).Value = oListcolumn(nCtr).Name
                    End If

                    'Populate Column 2 
                    If Not resManager.GetString(oListcolumn(nCtr).ColAlignment) = String.Empty Then DesignListDataGridView.Rows(nNoOfRows).Cells(2).Value = resManager.GetString(oListcolumn(nCtr).ColAlignment) Else DesignListDataGridView.Rows(nNoOfRows).Cells(2).Value = oListcolumn(nCtr).ColAlignment

                    'Populate Column 3 
                    DesignListDataGridView.Rows(nNoOfRows).Cells(3).Value = oListcolumn(nCtr).GetWidthinCurrentUnit(oDispUnits)
                    DesignListDataGridView.Rows(nNoOfRows).Cells(3).Tag = DesignListDataGridView.Rows(nNoOfRows).Cells(3).Value
                End If
            Next

            ' Refreshes the design note move-button states for the new rows.
            DesignListDataGridView_SelectionChanged(Nothing, Nothing)

            If oListFormat.UpperCase = True Then
                DesignNoteChkUpperCase.Checked = True
            Else
                DesignNoteChkUpperCase.Checked = False
            End If

            ' Assigning Value throws if the stored size is outside the control's range.
            If oDispUnits = Settings.EnumUnitType.kImperial Then
                DesignNoteTextSize.Value = oListFormat.TextSizeInch
            Else
                DesignNoteTextSize.Value = oListFormat.TextSizeMM
            End If

            ' Every Heading other than "Above" or "Below" falls back to "NoHeader".
            If oListFormat.Heading = "Above" Then
                HeadingCtlDesign.BtnHeading.Tag = "Above"
                HeadingCtlDesign.BtnHeading.Image = My.Resources.HeaderUp
            Else
                If oListFormat.Heading = "Below" Then
                    HeadingCtlDesign.BtnHeading.Tag = "Below"
                    HeadingCtlDesign.BtnHeading.Image = My.Resources.HeaderDown
                Else
                    HeadingCtlDesign.BtnHeading.Tag = "NoHeader"
                    HeadingCtlDesign.BtnHeading.Image = My.Resources.NoHeader
                End If
            End If

            If oListFormat.Ascending = True Then
                rBtnDesignNoteAscending.Checked = True
            Else
                rBtnDesignNoteDescending.Checked = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the design note child nodes in format order and checks the one whose name matches
    ''' DefaultFormat, ignoring case.
    ''' </summary>
    Public Sub PopulateDesignNoteTreeNodes()
        TreeViewListsNode.Nodes("DesignNote").Nodes.Clear()
        DesignListDataGridView.Rows.Clear()
        DesignListDataGridView.Enabled = True
        Dim oDefaultName As String = Me.ListSettings.Lists("DesignNote").DefaultFormat
        Dim oFormats() As Formats = Me.ListSettings.Lists("DesignNote").Format
        For nCtr As Integer = 0 To oFormats.Length - 1
            ' Node keys drop spaces, so two names that differ only in spaces share a key.
            TreeViewListsNode.Nodes("DesignNote").Nodes.Add(oFormats(nCtr).Name.Replace(" ", ""), oFormats(nCtr).Name)
            If oDefaultName.ToUpperInvariant = oFormats(nCtr).Name.ToUpperInvariant Then TreeViewListsNode.Nodes("DesignNote").Nodes(nCtr).Checked = True
        Next

    End Sub

    Private Sub DesignListDataGridView_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DesignListDataGridView.CellMouseClick

        ' Header clicks (RowIndex -1) do not start editing.
        If e.RowIndex >= 0 Then
            DesignListDataGridView.BeginEdit(True)
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the actuation grid, but changes are written to the "DesignNote" format chosen
    ''' by this grid's Tag. Errors are swallowed by the empty Catch.
    ''' </summary>
    Private Sub DesignListDataGridView_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DesignListDataGridView.CellValueChanged
        Try
            If DesignListDataGridView.CurrentCell Is Nothing Then Exit Sub

            Dim nIndex As Integer = DesignListDataGridView.Tag
            If e.ColumnIndex = 3 Then
                ' A non-numeric width is replaced with the last accepted value from the Tag, and
                ' editing restarts.
                If Not IsNumeric(DesignListDataGridView.Rows(e.RowIndex).Cells(3).Value) Then
                    MsgBox(resManager.GetString("WidthShouldBeNumeric"), MsgBoxStyle.OkOnly, msgCaption)
                    DesignListDataGridView.Rows(e.RowIndex).Cells(3).Value = DesignListDataGridView.Rows(e.RowIndex).Cells(3).Tag
                    DesignListDataGridView.ClearSelection()
                    DesignListDataGridView.BeginEdit(True)
                    Exit Sub
                End If
            End If

            ' Skips the write when the current cell still holds its last accepted value.
            If DesignListDataGridView.CurrentCell.Tag <> DesignListDataGridView.CurrentCell.Value Then
                Dim oDispUnits As Settings.EnumUnitType
                If Me.oMetric = False Then
                    oDispUnits = Settings.EnumUnitType.kImperial
                Else
                    oDispUnits = Settings.EnumUnitType.kMetric
                End If

                If e.ColumnIndex = 1 Then
                    ' A blank name leaves the stored Name and the Tag unchanged.
                    If String.IsNullOrEmpty(Trim(DesignListDataGridView.Rows(e.RowIndex).Cells(1).Value)) Then
                        MsgBox(resManager.GetString("DisplayNameShouldNotBeBlank"), MsgBoxStyle.OkOnly, msgCaption)
                        DesignListDataGridView.ClearSelection()
                        DesignListDataGridView.BeginEdit(True)
                    Else
                        Me.ListSettings.Lists("DesignNote").Format(nIndex).Columns(e.RowIndex).Name = DesignListDataGridView.Rows(e.RowIndex).Cells(1).Value
                        DesignListDataGridView.Rows(e.RowIndex).Cells(1).Tag = DesignListDataGridView.Rows(e.RowIndex).Cells(1).Value
                    End If
                ElseIf e.ColumnIndex = 2 Then
                    ' The localized alignment text is mapped back to its internal name before it
                    ' is stored.
                    Dim oAlignment As String = DesignListDataGridView.Rows(e.RowIndex).Cells(2).Value
                    Dim oListAlign As New ListAlignmnet
                    Dim oListAlignName As String = oListAlign.GetAlignmentInternalName(oAlignment)
                    oListAlign = Nothing
                    Me.ListSettings.Lists("DesignNote").Format(nIndex).Columns(e.RowIndex).ColAlignment = oListAlignName
                    DesignListDataGridView.Rows(e.RowIndex).Cells(2).Tag = DesignListDataGridView.Rows(e.RowIndex).Cells(2).Value
                ElseIf e.ColumnIndex = 3 Then
                    ' The width is stored in the displayed unit, inches or millimetres according
                    ' to oMetric.
                    Me.ListSettings.Lists("DesignNote").Format(nIndex).Columns(e.RowIndex).SetWidthInCurrentUnit(oDispUnits, DesignListDataGridView.Rows(e.RowIndex).Cells(3).Value)
                    DesignListDataGridView.Rows(e.RowIndex).Cells(3).Tag = DesignListDataGridView.Rows(e.RowIndex).Cells(3).Value
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same rules as the actuation grid, except that the pinned row is identified by "ItemID": rows
    ''' 0 and 1 cannot move up, and an "ItemID" row cannot move at all.
    ''' </summary>
    Private Sub DesignListDataGridView_SelectionChanged(sender As Object, e As EventArgs) Handles DesignListDataGridView.SelectionChanged

        If DesignListDataGridView.SelectedRows.Count = 0 Then
            Exit Sub
        End If

        If DesignListDataGridView.SelectedRows(0).Index > 1 Then
            DesignNoteMoveUpBtn.Enabled = True
        Else
            DesignNoteMoveUpBtn.Enabled = False
        End If
        ' The Tag check stops the row whose InternalName is "ItemID" from moving down.
        If DesignListDataGridView.SelectedRows(0).Index < DesignListDataGridView.RowCount - 1 And DesignListDataGridView.SelectedRows(0).Cells(0).Tag <> "ItemID" Then
            DesignNoteMoveDownBtn.Enabled = True
        Else
            DesignNoteMoveDownBtn.Enabled = False
        End If

        ' Matching the display text as well disables both buttons for a row shown as "ItemID".
        If DesignListDataGridView.Rows(DesignListDataGridView.SelectedRows(0).Index).Cells(0).Value = "ItemID" Then
            DesignNoteMoveUpBtn.Enabled = False
            DesignNoteMoveDownBtn.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Swaps the selected design note column definition with the one above it in the model, then
    ''' rebuilds the grid and selects index nSnapRowIndex - 1.
    ''' </summary>
    Private Sub DesignNoteMoveUpBtn_Click(sender As Object, e As EventArgs) Handles DesignNoteMoveUpBtn.Click
        Dim nSnapRowIndex As Integer
        Dim nMoveRowIndex As Integer

        If DesignListDataGridView.SelectedRows.Count = 0 Then
            DesignListDataGridView.CurrentRow.Selected = True
        End If
        nSnapRowIndex = DesignListDataGridView.SelectedRows(0).Index
        ' Row 0 has no row above it, so nothing is swapped for it.
        If nSnapRowIndex > 0 Then
            nMoveRowIndex = DesignListDataGridView.Tag

            Dim oColumntDef() As Columns = Me.ListSettings.Lists("DesignNote").Format(nMoveRowIndex).Columns
            Dim oColDef As Columns = oColumntDef(nSnapRowIndex - 1)
            oColumntDef(nSnapRowIndex - 1) = oColumntDef(nSnapRowIndex)
            oColumntDef(nSnapRowIndex) = oColDef
            ' Reassigns the reordered array to the format's Columns property.
            Me.ListSettings.Lists("DesignNote").Format(nMoveRowIndex).Columns = oColumntDef

            'methods to readjust width
            PopulateDesignsListSettingsValues(nMoveRowIndex)


            DesignListDataGridView.Rows(0).Selected = False
            DesignListDataGridView.Rows(nSnapRowIndex - 1).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Swaps the selected definition with the one below it and selects that lower row after the
    ''' rebuild; the last row is left in place.
    ''' </summary>
    Private Sub DesignNoteMoveDownBtn_Click(sender As Object, e As EventArgs) Handles DesignNoteMoveDownBtn.Click
        Dim nSnapRowIndex As Integer
        Dim nMoveRowIndex As Integer

        If DesignListDataGridView.SelectedRows.Count = 0 Then
            DesignListDataGridView.CurrentRow.Selected = True
        End If
        nMoveRowIndex = DesignListDataGridView.Tag
        nSnapRowIndex = DesignListDataGridView.SelectedRows(0).Index
        If nSnapRowIndex < DesignListDataGridView.Rows.Count - 1 Then

            Dim oColumntDef() As Columns = Me.ListSettings.Lists("DesignNote").Format(nMoveRowIndex).Columns
            Dim oColDef As Columns = oColumntDef(nSnapRowIndex + 1)
            oColumntDef(nSnapRowIndex + 1) = oColumntDef(nSnapRowIndex)
            oColumntDef(nSnapRowIndex) = oColDef
            Me.ListSettings.Lists("DesignNote").Format(nMoveRowIndex).Columns = oColumntDef

            'methods to readjust width
            PopulateDesignsListSettingsValues(nMoveRowIndex)

            ' Rows 0 and 2 are deselected so that the selection ends on the moved row alone.
            DesignListDataGridView.Rows(0).Selected = False
            If DesignListDataGridView.Rows.Count > 2 Then DesignListDataGridView.Rows(2).Selected = False
            DesignListDataGridView.Rows(nSnapRowIndex + 1).Selected = True
        End If
    End Sub

#End Region
End Class
