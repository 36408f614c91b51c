' Edits the hose-connector list's column settings. A private helper maps alignment names between
' their internal and display forms. Two button handlers reorder columns, and change handlers copy
' the header-unit, upper-case, text-size and sort options into the stored format. Each handler
' reads the grid's Tag as the index of the format being edited within
' ListSettings.Lists("HoseConnectorList"), so Tag must hold that index before any of them runs.
' Reordering swaps two entries of that format's Columns array, writes the array back, then calls
' the populate routine and reselects the moved row.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports HyDrawCAD2021_Utility.Settings
Imports HyDrawCAD2021_Utility
Imports HyDrawControls


Partial Public Class ListsCtl
    Inherits System.Windows.Forms.UserControl

#Region "New Settings Variables"
#End Region

#Region "Child Classes"
    ''' <summary>
    ''' Two-way map between the fixed internal alignment names and their display names. The display
    ''' names are fetched through resManager.GetString once, when an instance is built, so an
    ''' existing instance keeps the strings it got then.
    ''' </summary>
    Private Class ListAlignmnet
        Private Const LeftAlignmentIntName As String = "Left"
        Private mvrLeftAlignmentDispName As String = resManager.GetString(LeftAlignmentIntName)
        Private Const CenterAlignmentIntName As String = "Center"
        Private mvrCenterAlignmentDispName As String = resManager.GetString(CenterAlignmentIntName)
        Private Const RightAlignmentIntName As String = "Right"
        Private mvrRightAlignmentDispName As String = resManager.GetString(RightAlignmentIntName)

        ''' <summary>
        ''' This is the default property, so instance("Center") yields the display name. Any
        ''' internal name other than the three constants, including Nothing, gives Nothing. It is
        ''' declared without a type, so it returns Object.
        ''' </summary>
        Default Public ReadOnly Property GetAlignmentDisplayName(ByVal InternalName As String)
            Get
                If InternalName = LeftAlignmentIntName Then
                    Return mvrLeftAlignmentDispName
                ElseIf InternalName = CenterAlignmentIntName Then
                    Return mvrCenterAlignmentDispName
                ElseIf InternalName = RightAlignmentIntName Then
                    Return mvrRightAlignmentDispName
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' Reverse lookup from the text shown to the user. If two display strings were equal, the
        ''' earlier branch would win, so Left is checked before Center and Center before Right.
        ''' </summary>
        Public ReadOnly Property GetAlignmentInternalName(ByVal DisplayName As String)
            Get
                If DisplayName = mvrLeftAlignmentDispName Then
                    Return LeftAlignmentIntName
                ElseIf DisplayName = mvrCenterAlignmentDispName Then
                    Return CenterAlignmentIntName
                ElseIf DisplayName = mvrRightAlignmentDispName Then
                    Return RightAlignmentIntName
                Else
                    Return Nothing
                End If
            End Get
        End Property

    End Class
#End Region

    Private Sub HoseConnectorMoveUpBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HoseConnectorMoveUpBtn.Click
        Dim RowIndex As Integer
        Dim ColIndex As Integer
        Dim Columns() As Columns
        Dim nRow As Columns

        ' With no selected row, the current row is selected so that SelectedRows.Item(0) below has
        ' a row to read.
        If HoseConnectorDataGridColumnView.SelectedRows.Count = 0 Then
            HoseConnectorDataGridColumnView.CurrentRow.Selected = True
        End If

        RowIndex = HoseConnectorDataGridColumnView.SelectedRows.Item(0).Index
        ' The top row has nothing above it, so index 0 leaves the order unchanged.
        If (RowIndex > 0) Then
            ' Tag holds the index of the format being edited within the list's Format array, not a
            ' grid column index.
            ColIndex = HoseConnectorDataGridColumnView.Tag
            Columns = ListSettings.Lists("HoseConnectorList").Format(ColIndex).Columns
            ' Swap through a temporary. For example, with RowIndex 2, entries 1 and 2 trade
            ' places.
            nRow = Columns(RowIndex - 1)
            Columns(RowIndex - 1) = Columns(RowIndex)
            Columns(RowIndex) = nRow
            ' Assigning the array back runs the Columns setter, which renumbers each entry's Index
            ' to its new position.
            ListSettings.Lists("HoseConnectorList").Format(ColIndex).Columns = Columns
            PopulateHoseConnectorListSettingsValues(ColIndex)
            ' Once the populate routine has run, row 0 is deselected and the moved row, now one
            ' position higher, is selected, so the next click acts on the same column.
            HoseConnectorDataGridColumnView.rows(0).Selected = False
            HoseConnectorDataGridColumnView.rows(RowIndex - 1).Selected = True
        End If
    End Sub

    Private Sub HoseConnectorMoveDownBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HoseConnectorMoveDownBtn.Click
        Dim RowIndex As Integer
        Dim ColIndex As Integer
        Dim Columns() As Columns
        Dim nRow As Columns

        If HoseConnectorDataGridColumnView.SelectedRows.Count = 0 Then
            HoseConnectorDataGridColumnView.CurrentRow.Selected = True
        End If

        ColIndex = HoseConnectorDataGridColumnView.Tag
        RowIndex = HoseConnectorDataGridColumnView.SelectedRows.Item(0).Index
        ' The last row cannot move down. With 4 rows, index 3 fails this test, while index 1 swaps
        ' with index 2.
        If (RowIndex < HoseConnectorDataGridColumnView.Rows.Count - 1) Then
            Columns = ListSettings.Lists("HoseConnectorList").Format(ColIndex).Columns
            nRow = Columns(RowIndex + 1)
            Columns(RowIndex + 1) = Columns(RowIndex)
            Columns(RowIndex) = nRow
            ListSettings.Lists("HoseConnectorList").Format(ColIndex).Columns = Columns
            PopulateHoseConnectorListSettingsValues(ColIndex)
            ' Row 0 is deselected, and row 2 too when the grid has more than two rows, before the
            ' row at its new index is selected.
            HoseConnectorDataGridColumnView.rows(0).Selected = False
            If HoseConnectorDataGridColumnView.Rows.Count > 2 Then HoseConnectorDataGridColumnView.rows(2).Selected = False
            HoseConnectorDataGridColumnView.rows(RowIndex + 1).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Each option handler writes straight into the stored format chosen by Tag, so Tag must
    ''' already point at the format whose options these controls show.
    ''' </summary>
    Private Sub rBtnHoseConnectorHeaderUnit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rBtnHoseConnectorHeaderUnit.CheckedChanged
        Dim Index As Integer = HoseConnectorDataGridColumnView.Tag

        If rBtnHoseConnectorHeaderUnit.Checked = True Then
            ListSettings.Lists("HoseConnectorList").Format(Index).HeaderUnit = True
        Else
            ListSettings.Lists("HoseConnectorList").Format(Index).HeaderUnit = False
        End If
    End Sub

    Private Sub HoseConnectorChkUpperCase_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HoseConnectorChkUpperCase.CheckedChanged
        Dim Index As Integer = HoseConnectorDataGridColumnView.Tag

        If HoseConnectorChkUpperCase.Checked = True Then
            ListSettings.Lists("HoseConnectorList").Format(Index).UpperCase = True
        Else
            ListSettings.Lists("HoseConnectorList").Format(Index).UpperCase = False
        End If
    End Sub

    Private Sub HoseConnectorTextSize_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HoseConnectorTextSize.ValueChanged
        Dim Index As Integer = HoseConnectorDataGridColumnView.Tag

        ' Skips the write while ListSettings is Nothing.
        If Not ListSettings Is Nothing Then
            ' Only the field for the active unit system is updated: inches when oMetric is False,
            ' millimetres otherwise. The other size keeps its previous value.
            If oMetric = False Then
                ListSettings.Lists("HoseConnectorList").Format(Index).TextSizeInch = Convert.ToDouble(HoseConnectorTextSize.Value)
            Else
                ListSettings.Lists("HoseConnectorList").Format(Index).TextSizeMM = Convert.ToDouble(HoseConnectorTextSize.Value)
            End If
        End If
    End Sub

    Private Sub rBtnHoseConnectorAscending_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rBtnHoseConnectorAscending.CheckedChanged
        Dim Index As Integer = HoseConnectorDataGridColumnView.Tag

        If rBtnHoseConnectorAscending.Checked = True Then
            ListSettings.Lists("HoseConnectorList").Format(Index).Ascending = True
        Else
            ListSettings.Lists("HoseConnectorList").Format(Index).Ascending = False
        End If
    End Sub

    Private Sub HoseConnectorDataGridColumnView_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HoseConnectorDataGridColumnView.SizeChanged

    End Sub

    ''' <summary>
    ''' Fields are marshalled in declaration order, so their order and types must match the native
    ''' tree-view item layout. lpszText is passed as a pointer to a string in the platform's default
    ''' character set.
    ''' </summary>
    Public Structure TVITEM
        Dim mask As Int32
        Dim hItem As IntPtr
        Dim state As Int32
        Dim stateMask As Int32
        <MarshalAs(UnmanagedType.LPTStr)> Dim lpszText As String
        Dim cchTextMax As Int32
        Dim iImage As Int32
        Dim iSelectedImage As Int32
        Dim cChildren As Int32
        Dim lParam As IntPtr
    End Structure

End Class
