' Edits the pipe-and-tube list formats kept in the shared ListSettings object, and answers
' text-size queries for every list type. PopulatePipe_TubeListTreeNodes fills the tree with one
' node per format. PopulatePipe_TubeListSettingsValues then loads one format into the grid and
' option controls, and stores that format's index in the grid's Tag. The cell, heading and
' add-column handlers read that Tag back to know which format to write into, so a format must be
' loaded before they act. Columns are kept with LineID first and From and To last, and the
' selection handler stops those three from being moved or deleted.
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_DataInterface.GlobalClass
Imports System.ComponentModel.Component
Imports HyDrawCAD2021_Utility.Settings
Imports System.IO
Imports System.Xml.Serialization
Imports System.Xml.XPath
Imports System.Linq

Partial Public Class ListsCtl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Runs when the heading control loses focus, not on load. The button's Tag holds "Above",
    ''' "Below" or "NoHeader", as set by PopulatePipe_TubeListSettingsValues, and is copied into the
    ''' format whose index the grid's Tag carries.
    ''' </summary>
    Private Sub HeadingCtlPipe_Tube_Load(sender As Object, e As EventArgs) Handles HeadingCtlPipe_Tube.Leave
        Dim iIndex As Integer = CInt(Pipe_TubeDataGridColumnView.Tag)
        ListSettings.Lists("PipeAndTubeList").Format(iIndex).Heading = CStr(HeadingCtlPipe_Tube.BtnHeading.Tag)
    End Sub

    ''' <summary>
    ''' Same pattern for the hose connector list: the format index comes from its grid's Tag, and
    ''' the heading button's Tag is stored as that format's Heading.
    ''' </summary>
    Private Sub HeadingCtlHoseConnector_Load(sender As Object, e As EventArgs) Handles HeadingCtlHoseConnector.Leave
        Dim iIndex As Integer = CInt(HoseConnectorDataGridColumnView.Tag)
        ListSettings.Lists("HoseConnectorList").Format(iIndex).Heading = CStr(HeadingCtlHoseConnector.BtnHeading.Tag)
    End Sub

    ''' <summary>
    ''' Returns the text size of the format currently selected for the named list. It gives inches
    ''' when unit is "INCH" in any case, and millimetres for any other unit string. An unrecognised
    ''' list name matches no branch and returns 0, the default of dtextsize.
    ''' </summary>
    Public Function GetTextSize(listname As String, unit As String) As Double

        ' Loads the settings lazily on first use. If the file cannot be opened or deserialized, a
        ' fresh ListSettings is created and CreateHyDrawDefaultListSettings is called. The reader
        ' is closed on both paths.
        If ListSettings Is Nothing Then
            Dim dSerializer As New XmlSerializer(GetType(ListSettings))
            Dim Path As String = CommonFunc.oUtility.ListsSettingsFile
            Dim SettingsReader As StreamReader = Nothing
            Try
                SettingsReader = New StreamReader(Path)
                ListSettings = DirectCast(dSerializer.Deserialize(SettingsReader), ListSettings)
                SettingsReader.Close()
            Catch ex As System.Exception
                ListSettings = New ListSettings
                CreateHyDrawDefaultListSettings()
                If SettingsReader IsNot Nothing Then
                    SettingsReader.Close()
                End If
            End Try
        End If
        Dim dtextsize As Double
        ' Each branch maps the caller's name to a settings key that may be spelled differently,
        ' such as PARTLIST to "PartsList" or DESIGNLIST to "DesignNote". It takes the format index
        ' from the Tag of that list's grid. For example GetTextSize("pipeandtubelist", "mm") reads
        ' TextSizeMM from Format(Tag) of "PipeAndTubeList".
        If listname.ToUpperInvariant = "PARTLIST" Then
            Dim Index As Integer = CInt(PartListDataGridColumnView.Tag)
            If unit.ToUpperInvariant = "INCH" Then
                dtextsize = ListSettings.Lists("PartsList").Format(Index).TextSizeInch
            Else
                dtextsize = ListSettings.Lists("PartsList").Format(Index).TextSizeMM
            End If
        ElseIf listname.ToUpperInvariant = "PORTLIST" Then
            Dim Index As Integer = CInt(PortListDataGridView.Tag)
            If unit.ToUpperInvariant = "INCH" Then
                dtextsize = ListSettings.Lists("PortsList").Format(Index).TextSizeInch
            Else
                dtextsize = ListSettings.Lists("PortsList").Format(Index).TextSizeMM
            End If
        ElseIf listname.ToUpperInvariant = "HOSEASSEMBLYLIST" Then
            Dim Index As Integer = CInt(HoseAssemblyListDataGridView.Tag)
            If unit.ToUpperInvariant = "INCH" Then
                dtextsize = ListSettings.Lists("HoseAssemblyList").Format(Index).TextSizeInch
            Else
                dtextsize = ListSettings.Lists("HoseAssemblyList").Format(Index).TextSizeMM
            End If
        ElseIf listname.ToUpperInvariant = "NETLIST" Then
            Dim Index As Integer = CInt(NetListDataGridView.Tag)
            If unit.ToUpperInvariant = "INCH" Then
                dtextsize = ListSettings.Lists("NetsList").Format(Index).TextSizeInch
            Else
                dtextsize = ListSettings.Lists("NetsList").Format(Index).TextSizeMM
            End If
        ElseIf listname.ToUpperInvariant = "ACTUATIONLIST" Then
            Dim Index As Integer = CInt(ActuationDataGridView.Tag)
            If unit.ToUpperInvariant = "INCH" Then
                dtextsize = ListSettings.Lists("ActuationList").Format(Index).TextSizeInch
            Else
                dtextsize = ListSettings.Lists("ActuationList").Format(Index).TextSizeMM
            End If
        ElseIf listname.ToUpperInvariant = "DESIGNLIST" Then
            Dim Index As Integer = CInt(DesignListDataGridView.Tag)
            If unit.ToUpperInvariant = "INCH" Then
                dtextsize = ListSettings.Lists("DesignNote").Format(Index).TextSizeInch
            Else
                dtextsize = ListSettings.Lists("DesignNote").Format(Index).TextSizeMM
            End If
        ElseIf listname.ToUpperInvariant = "PIPEANDTUBELIST" Then
            Dim Index As Integer = CInt(Pipe_TubeDataGridColumnView.Tag)
            If unit.ToUpperInvariant = "INCH" Then
                dtextsize = ListSettings.Lists("PipeAndTubeList").Format(Index).TextSizeInch
            Else
                dtextsize = ListSettings.Lists("PipeAndTubeList").Format(Index).TextSizeMM
            End If
        ElseIf listname.ToUpperInvariant = "HOSECONNECTORLIST" Then
            Dim Index As Integer = CInt(HoseConnectorDataGridColumnView.Tag)
            If unit.ToUpperInvariant = "INCH" Then
                dtextsize = ListSettings.Lists("HoseConnectorList").Format(Index).TextSizeInch
            Else
                dtextsize = ListSettings.Lists("HoseConnectorList").Format(Index).TextSizeMM
            End If
        End If
        Return dtextsize
    End Function

    ''' <summary>
    ''' Clearing the text always leaves it blank, so the delete button is disabled until something
    ''' else enables it again.
    ''' </summary>
    Private Sub BtnDeletePath_Click(sender As Object, e As EventArgs) Handles BtnDeletePath.Click
        PartListExcelPathTxt.Text = String.Empty
        If PartListExcelPathTxt.Text.Trim = "" Then
            BtnDeletePath.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Loads the format at oNodeIndex into the grid and option controls. Each column becomes a row:
    ''' cell 0 shows the display name with the internal name in its Tag, cell 1 the column heading,
    ''' cell 2 the alignment, and cell 3 the width in the active unit. The Tags keep the last
    ''' accepted value, so CellValueChanged can detect and undo edits. A Nothing format leaves the
    ''' controls unchanged.
    ''' </summary>
    Private Sub PopulatePipe_TubeListSettingsValues(oNodeIndex As Integer)
        Dim eType As EnumUnitType
        If oMetric = False Then
            eType = EnumUnitType.kImperial
        Else
            eType = EnumUnitType.kMetric
        End If

        Dim oCurrentFormat As Formats = ListSettings.Lists("PipeAndTubeList").Format(oNodeIndex)
        If Not oCurrentFormat Is Nothing Then
            ' The edit handlers, the heading handler and GetTextSize read this Tag to find the
            ' active format, so it must be set before any edit is accepted.
            Pipe_TubeDataGridColumnView.Tag = oNodeIndex
            Pipe_TubeListGroup.Text = resManager.GetString("PipeAndTube") & " : " & oCurrentFormat.Name
            Dim oColumns As Columns() = oCurrentFormat.Columns
            Pipe_TubeDataGridColumnView.Rows.Clear()
            Dim oRowIndex As Integer
            For Index = 0 To oColumns.Length - 1
                Dim DisplayName As String = (String.Empty)
                ' Columns with an empty internal name get no row.
                If oColumns(Index).InternalName <> String.Empty Then
                    ' A grid column is added only when the grid has none, so later loads only
                    ' replace rows.
                    If Pipe_TubeDataGridColumnView.Columns.Count = 0 Then
                        Pipe_TubeDataGridColumnView.Columns.Add(oColumns(Index).InternalName.ToString, oColumns(Index).name)
                    End If
                    oRowIndex = Pipe_TubeDataGridColumnView.Rows.Add()
                    If oColumns(Index).IsDesignProperty = False Then
                        ' Display names come from the component data object, with the
                        ' design-property lookup used for design columns. When no display name is
                        ' found, the internal name is shown instead.
                        DisplayName = CommonFunc.GetComponentDataObject.GetPropertyDisplayname(oColumns(Index).InternalName)
                    Else
                        DisplayName = CommonFunc.GetComponentDataObject.GetDesignPropertyDisplayName(oColumns(Index).InternalName)
                    End If
                    If DisplayName = String.Empty Then
                        Pipe_TubeDataGridColumnView.Rows(oRowIndex).Cells(0).Tag = oColumns(Index).InternalName
                        Pipe_TubeDataGridColumnView.Rows(oRowIndex).Cells(0).Value = oColumns(Index).InternalName
                    Else
                        Pipe_TubeDataGridColumnView.Rows(oRowIndex).Cells(0).Tag = oColumns(Index).InternalName
                        Pipe_TubeDataGridColumnView.Rows(oRowIndex).Cells(0).Value = DisplayName
                    End If
                    ' Both branches store the same value, so cell 1 shows the stored column name
                    ' whatever the display-name lookup returned.
                    If DisplayName = String.Empty Then
                        Pipe_TubeDataGridColumnView.Rows(oRowIndex).Cells(1).Tag = oColumns(Index).name
                        Pipe_TubeDataGridColumnView.Rows(oRowIndex).Cells(1).Value = oColumns(Index).name
                    Else
                        Pipe_TubeDataGridColumnView.Rows(oRowIndex).Cells(1).Tag = oColumns(Index).name
                        Pipe_TubeDataGridColumnView.Rows(oRowIndex).Cells(1).Value = oColumns(Index).name
                    End If
                    ' Alignment is shown localized when the resource file has a string for the
                    ' stored value, and raw otherwise. CellValueChanged maps it back through
                    ' ListAlignmnet.
                    If resManager.GetString(oColumns(Index).ColAlignment) <> String.Empty Then
                        Pipe_TubeDataGridColumnView.Rows(oRowIndex).Cells(2).Value = resManager.GetString(oColumns(Index).ColAlignment)
                    Else
                        Pipe_TubeDataGridColumnView.Rows(oRowIndex).Cells(2).Value = oColumns(Index).ColAlignment
                    End If
                    Pipe_TubeDataGridColumnView.Rows(oRowIndex).Cells(3).Value = oColumns(Index).GetWidthinCurrentUnit(eType)
                    ' The Tag keeps the loaded width so that a non-numeric entry can be reverted
                    ' to it.
                    Pipe_TubeDataGridColumnView.Rows(oRowIndex).Cells(3).Tag = Pipe_TubeDataGridColumnView.Rows(oRowIndex).Cells(3).Value
                End If
            Next
            Pipe_TubeAddNewBtn.Enabled = True
            ' Called directly to set the move and delete buttons for whichever row the refill
            ' leaves selected.
            Pipe_TubeDataGridColumnView_SelectionChanged(Nothing, Nothing)
            If oCurrentFormat.HeaderUnit = True Then
                rBtnPipe_TubeHeaderUnit.Checked = True
            Else
                rBtnPipe_TubePropertyUnit.Checked = True
            End If
            If oCurrentFormat.UpperCase = True Then
                Pipe_TubeChkUpperCase.Checked = True
            Else
                Pipe_TubeChkUpperCase.Checked = False
            End If
            ' The text-size box shows inches in imperial mode and millimetres in metric mode,
            ' matching the unit used for the column widths above.
            If eType = EnumUnitType.kImperial Then
                Pipe_TubeTextSize.Value = CType(oCurrentFormat.TextSizeInch, Decimal)
            Else
                Pipe_TubeTextSize.Value = CType(oCurrentFormat.TextSizeMM, Decimal)
            End If
            ' Any heading other than "Above" or "Below" is treated as no header.
            If oCurrentFormat.Heading = "Above" Then
                HeadingCtlPipe_Tube.BtnHeading.Tag = "Above"
                HeadingCtlPipe_Tube.BtnHeading.Image = My.Resources.HeaderUp
            ElseIf oCurrentFormat.Heading = "Below" Then
                HeadingCtlPipe_Tube.BtnHeading.Tag = "Below"
                HeadingCtlPipe_Tube.BtnHeading.Image = My.Resources.HeaderDown
            Else
                HeadingCtlPipe_Tube.BtnHeading.Tag = "NoHeader"
                HeadingCtlPipe_Tube.BtnHeading.Image = My.Resources.NoHeader
            End If
            If oCurrentFormat.Ascending = True Then
                rBtnPipe_TubeAscending.Checked = True
            Else
                rbtnPipe_TubeDescending.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the format nodes under ConnectorList &gt; PipeAndTubeList and empties the grid
    ''' until a format is picked. Node keys are the format names with spaces removed. The node whose
    ''' name equals DefaultFormat, ignoring case, is checked.
    ''' </summary>
    Private Sub PopulatePipe_TubeListTreeNodes()
        TreeViewListsNode.Nodes("ConnectorList").Nodes("PipeAndTubeList").Nodes.Clear()
        Pipe_TubeDataGridColumnView.Rows.Clear()
        Pipe_TubeDataGridColumnView.Enabled = True
        Dim oDefaultFormat As String = ListSettings.Lists("PipeAndTubeList").DefaultFormat
        Dim oPipeAndTubeList As Formats() = ListSettings.Lists("PipeAndTubeList").Format

        For Index = 0 To oPipeAndTubeList.Length - 1
            TreeViewListsNode.Nodes("ConnectorList").Nodes("PipeAndTubeList").Nodes.Add(oPipeAndTubeList(Index).Name.Replace(" ", ""), oPipeAndTubeList(Index).Name)
            If oDefaultFormat.ToUpperInvariant = oPipeAndTubeList(Index).Name.ToUpperInvariant Then
                ' Nodes(Index) is the node just added, because the collection was cleared first
                ' and nodes are appended in array order.
                TreeViewListsNode.Nodes("ConnectorList").Nodes("PipeAndTubeList").Nodes(Index).Checked = True
            End If

        Next
    End Sub

    Private Sub Pipe_TubeDataGridColumnView_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles Pipe_TubeDataGridColumnView.CellMouseClick
        ' Header clicks have row index -1 and are ignored. A click on any data cell enters edit
        ' mode at once, with its text selected.
        If (e.RowIndex >= 0) Then
            Pipe_TubeDataGridColumnView.BeginEdit(True)
        End If
    End Sub


    ''' <summary>
    ''' Validates an edited cell and writes it into the active format's column at the same index as
    ''' the row. A change counts only when the current cell's Value differs from its Tag, which
    ''' holds the last accepted value; after a successful write the Tag is updated. Errors from the
    ''' write are swallowed, so a failed write leaves the settings unchanged.
    ''' </summary>
    Private Sub Pipe_TubeDataGridColumnView_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles Pipe_TubeDataGridColumnView.CellValueChanged
        Try
            If Pipe_TubeDataGridColumnView.CurrentCell Is Nothing Then Return
            Dim iIndex As Integer = CInt(Pipe_TubeDataGridColumnView.Tag)
            Dim oType As EnumUnitType
            If e.ColumnIndex = 3 Then
                ' A non-numeric width is rejected before the change test. The Tag value is put
                ' back, which raises this handler again with the earlier value, and editing
                ' restarts on the cell.
                If IsNumeric(Pipe_TubeDataGridColumnView.Rows(e.RowIndex).Cells(3).Value) = False Then
                    MsgBox(resManager.GetString("WidthShouldBeNumeric"), MsgBoxStyle.OkOnly, msgCaption)
                    Pipe_TubeDataGridColumnView.Rows(e.RowIndex).Cells(3).Value = Pipe_TubeDataGridColumnView.Rows(e.RowIndex).Cells(3).Tag
                    Pipe_TubeDataGridColumnView.ClearSelection()
                    Pipe_TubeDataGridColumnView.BeginEdit(True)
                    Exit Sub
                End If
            End If
            If (Pipe_TubeDataGridColumnView.CurrentCell.Tag <> Pipe_TubeDataGridColumnView.CurrentCell.Value) Then
                If oMetric = False Then
                    oType = EnumUnitType.kImperial
                Else
                    oType = EnumUnitType.kMetric
                End If
                ' A blank heading is refused with a message and nothing is written, so the
                ' settings keep the old name.
                If e.ColumnIndex = 1 Then
                    If String.IsNullOrEmpty(Trim(CStr(Pipe_TubeDataGridColumnView.Rows(e.RowIndex).Cells(1).Value))) Then
                        MsgBox(resManager.GetString("DisplayNameShouldNotBeBlank"), MsgBoxStyle.OkOnly, msgCaption)
                        Pipe_TubeDataGridColumnView.ClearSelection()
                        Pipe_TubeDataGridColumnView.BeginEdit(True)
                    Else
                        Try
                            ListSettings.Lists("PipeAndTubeList").Format(iIndex).Columns(e.RowIndex).name = CStr(Pipe_TubeDataGridColumnView.Rows(e.RowIndex).Cells(1).Value)
                            Pipe_TubeDataGridColumnView.Rows(e.RowIndex).Cells(1).Tag = Pipe_TubeDataGridColumnView.Rows(e.RowIndex).Cells(1).Value
                        Catch
                        End Try
                    End If
                ElseIf e.ColumnIndex = 2 Then
                    ' The grid shows localized alignment text, and ListAlignmnet converts it back
                    ' to the internal value before it is stored.
                    Dim strAlignment As String = CType(Pipe_TubeDataGridColumnView.Rows(e.RowIndex).Cells(2).Value, String)
                    Dim oalignment As New ListAlignmnet
                    Dim InternalAligment As String = CType(oalignment.GetAlignmentInternalName(strAlignment), String)
                    oalignment = Nothing

                    Try
                        ListSettings.Lists("PipeAndTubeList").Format(iIndex).Columns(e.RowIndex).ColAlignment = InternalAligment
                        Pipe_TubeDataGridColumnView.Rows(e.RowIndex).Cells(2).Tag = Pipe_TubeDataGridColumnView.Rows(e.RowIndex).Cells(2).Value
                    Catch
                    End Try
                ElseIf e.ColumnIndex = 3 Then
                    Try
                        ' The width is saved as typed, together with the unit type that oMetric
                        ' selects, so the same number means inches in imperial mode and
                        ' millimetres in metric mode.
                        ListSettings.Lists("PipeAndTubeList").Format(iIndex).Columns(e.RowIndex).SetWidthInCurrentUnit(oType, CDbl(Pipe_TubeDataGridColumnView.Rows(e.RowIndex).Cells(3).Value))
                        Pipe_TubeDataGridColumnView.Rows(e.RowIndex).Cells(3).Tag = Pipe_TubeDataGridColumnView.Rows(e.RowIndex).Cells(3).Value
                    Catch
                    End Try
                End If
            End If
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Enables the move and delete buttons for the selected row so that the LineID, From and To
    ''' columns stay fixed. Those three can be neither moved nor deleted. Another column cannot move
    ''' up past LineID or down past From or To, row 0 cannot move up and the last row cannot move
    ''' down. For rows LineID, Size, From, To, selecting Size allows only delete.
    ''' </summary>
    Private Sub Pipe_TubeDataGridColumnView_SelectionChanged(sender As Object, e As EventArgs) Handles Pipe_TubeDataGridColumnView.SelectionChanged

        If Pipe_TubeDataGridColumnView.SelectedRows.Count = 0 Then
            Return
        Else
            Dim iIndex As Integer = Pipe_TubeDataGridColumnView.SelectedRows(0).Index
            ' Rows without an internal name in cell 0 leave the buttons as they were.
            If Pipe_TubeDataGridColumnView.Rows(iIndex).Cells(0).Tag Is Nothing Then
                Exit Sub
            End If
            Dim strInternalName As String = Pipe_TubeDataGridColumnView.Rows(iIndex).Cells(0).Tag.ToString.ToUpperInvariant
            Dim strPreviousName As String = ""
            Dim strNextName As String = ""
            If iIndex >= 1 Then
                strPreviousName = Pipe_TubeDataGridColumnView.Rows(iIndex - 1).Cells(0).Tag.ToString.ToUpperInvariant
            End If
            If iIndex < Pipe_TubeDataGridColumnView.Rows.Count - 1 Then
                strNextName = Pipe_TubeDataGridColumnView.Rows(iIndex + 1).Cells(0).Tag.ToString.ToUpperInvariant
            End If
            ' Names are compared in upper case, so the locks hold whatever casing the stored
            ' internal names use.
            If strInternalName = "LINEID" Or strInternalName = "TO" Or strInternalName = "FROM" Then
                Pipe_TubeMoveUpBtn.Enabled = False
                Pipe_TubeMoveDownBtn.Enabled = False
                Pipe_TubeDeleteColumnBtn.Enabled = False
            Else
                Pipe_TubeDeleteColumnBtn.Enabled = True
                If strPreviousName = "LINEID" Then
                    Pipe_TubeMoveUpBtn.Enabled = False
                Else
                    Pipe_TubeMoveUpBtn.Enabled = True
                End If
                If strNextName = "FROM" Or strNextName = "TO" Then
                    Pipe_TubeMoveDownBtn.Enabled = False
                Else
                    Pipe_TubeMoveDownBtn.Enabled = True
                End If
            End If
            If iIndex = 0 Then
                Pipe_TubeMoveUpBtn.Enabled = False
            End If
            If iIndex = Pipe_TubeDataGridColumnView.Rows.Count - 1 Then
                Pipe_TubeMoveDownBtn.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the column picker for the active format and rebuilds its column array in a fixed
    ''' order: LineID, checked properties, checked design properties, then From and To. This is the
    ''' order the selection handler protects. The new array then replaces the format's columns and
    ''' the grid is reloaded.
    ''' </summary>
    Private Sub Pipe_TubeAddNewBtn_Click(sender As Object, e As EventArgs) Handles Pipe_TubeAddNewBtn.Click
        ' The value in the PartListTextSize box serves as a per-character width when new columns
        ' are sized.
        Dim strTextSize As Double = CDbl(PartListTextSize.Text.ToString.Trim)
        Dim oType As EnumUnitType
        Dim oWidth As Double
        ' 2.5 inches and 63.5 mm are the same cap (2.5 × 25.4), used as the largest default width
        ' for a new column.
        If oMetric = False Then
            oType = EnumUnitType.kImperial
            oWidth = 2.5 'units are inches
        Else
            oType = EnumUnitType.kMetric
            oWidth = 63.5 'mm
        End If
        Dim ColIndex As Integer = 0
        ColIndex = CInt(Pipe_TubeDataGridColumnView.Tag)

        Dim oColumns As Columns() = ListSettings.Lists("PipeAndTubeList").Format(ColIndex).Columns
        Dim odesdlg As New DSelectPortColumns(oColumns, "PipeAndTubeList")
        odesdlg.Text = resManager.GetString("SelectPipeAndTubeListColumns")
        Dim oTargetCol(0) As Columns
        If odesdlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            Dim sMCol = odesdlg.CheckedListBox1.CheckedItems
            ' ReDim Preserve keeps the elements already assigned. Each later ReDim sets the upper
            ' bound to nIndex so the next column lands in the last slot.
            ReDim Preserve oTargetCol(2)
            Dim oTreeListColumns As Columns = Nothing
            Dim nIndex As Integer = 0
            ' LineID is carried over from the existing columns, matched with exact casing, so it
            ' leads when present.
            For ia As Integer = 0 To oColumns.Length - 1
                oTreeListColumns = New Columns
                oTreeListColumns = oColumns(ia)
                If oColumns(ia).InternalName = "LineID" Then
                    oTargetCol(0) = oTreeListColumns
                    nIndex = nIndex + 1
                End If
            Next
            For Each MRow As Object In sMCol
                ReDim Preserve oTargetCol(nIndex)
                oTreeListColumns = New Columns
                oTreeListColumns.Name = CStr(MRow.item(2).ToString)
                oTreeListColumns.InternalName = CStr(MRow.item(1).ToString)
                oTreeListColumns.ColAlignment = "Left"
                ' A new column is sized as heading length times text size, capped at oWidth.
                ' "Material" (8 characters) at 0.125 gives 1.0; at 0.5 it gives 4.0, which is cut
                ' to 2.5 in imperial mode.
                If (((oTreeListColumns.Name.Length * strTextSize) > oWidth)) Then
                    oTreeListColumns.SetWidthInCurrentUnit(oType, oWidth)
                Else
                    oTreeListColumns.SetWidthInCurrentUnit(oType, oTreeListColumns.Name.Length * strTextSize)
                End If
                ' A column that already existed keeps its stored alignment, heading and width, so
                ' reopening the picker does not reset earlier edits.
                For Index = 0 To oColumns.Length - 1
                    If oTreeListColumns.InternalName = oColumns(Index).InternalName Then
                        oTreeListColumns.ColAlignment = oColumns(Index).ColAlignment
                        oTreeListColumns.name = oColumns(Index).name
                        oTreeListColumns.SetWidthInCurrentUnit(oType, oColumns(Index).GetWidthinCurrentUnit(oType))
                    End If
                Next
                oTargetCol(nIndex) = oTreeListColumns
                nIndex = nIndex + 1
            Next

            sMCol = odesdlg.chkListDesignProps.CheckedItems
            For Each MRow As Object In sMCol
                ReDim Preserve oTargetCol(nIndex)
                oTreeListColumns = New Columns
                oTreeListColumns.Name = MRow.item(2).ToString
                oTreeListColumns.InternalName = MRow.item(1).ToString
                oTreeListColumns.ColAlignment = "Left"
                ' The flag makes PopulatePipe_TubeListSettingsValues look up the display name
                ' through the design-property lookup.
                oTreeListColumns.IsDesignProperty = True
                If (((oTreeListColumns.Name.Length * strTextSize) > oWidth)) Then
                    oTreeListColumns.SetWidthInCurrentUnit(oType, oWidth)
                Else
                    oTreeListColumns.SetWidthInCurrentUnit(oType, oTreeListColumns.Name.Length * strTextSize)
                End If
                ' As in the property loop, an existing design column keeps its stored name,
                ' alignment and width.
                For Index = 0 To oColumns.Length - 1
                    If oTreeListColumns.InternalName = oColumns(Index).InternalName Then
                        oTreeListColumns.ColAlignment = oColumns(Index).ColAlignment
                        oTreeListColumns.name = oColumns(Index).name
                        oTreeListColumns.SetWidthInCurrentUnit(oType, oColumns(Index).GetWidthinCurrentUnit(oType))
                    End If
                Next
                oTargetCol(nIndex) = oTreeListColumns
                nIndex = nIndex + 1
            Next
            ' From and To are appended last, in the order they occur in the existing columns.
            For ia As Integer = 0 To oColumns.Length - 1
                ReDim Preserve oTargetCol(nIndex)
                oTreeListColumns = New Columns
                oTreeListColumns = oColumns(ia)
                If oColumns(ia).InternalName = "From" Then
                    oTargetCol(nIndex) = oTreeListColumns
                    nIndex = nIndex + 1
                ElseIf oColumns(ia).InternalName = "To" Then
                    oTargetCol(nIndex) = oTreeListColumns
                    nIndex = nIndex + 1
                End If
            Next
            ' The whole column array is replaced, so any column left unchecked in the dialog is
            ' removed unless it is LineID, From or To.
            ListSettings.Lists("PipeAndTubeList").Format(ColIndex).Columns = oTargetCol
            ' Reloading refreshes the grid, the Tags and the button states from the new array.
            PopulatePipe_TubeListSettingsValues(ColIndex)
        End If
    End Sub


End Class
