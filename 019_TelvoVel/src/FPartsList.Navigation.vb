' Builds the second page of a parts-list dialog and styles the AutoCAD table drawn from it.
' ButtNext_Click copies the option checkboxes into class-level Include flags and calls
' CreatePartsList, which fills partsListTable. It then copies that table into DataGridPartsList,
' taking unit suffixes, alignment and letter case from CurrentFormat, and swaps PanelTop for
' PanelBottom; ButtBack_Click swaps them back. ButtInsert_Click calls DrawPartsList repeatedly,
' while the table-style helpers set one text height and a unit-dependent cell margin, and
' SetAllignmentForCell sets row styles and per-column alignment on the drawn table. When the form
' is disposed, each entity in ChildEntites gets an empty XData buffer inside one transaction,
' which is aborted on an AutoCAD error.
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Internal
Imports System.Text
Imports Autodesk.AutoCAD.Colors
Imports System.Linq
Imports OfficeOpenXml
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_DataInterface
Imports System.Security.Cryptography
Imports Autodesk.AutoCAD.Runtime
Imports FensaZo.Hy
Imports System.Data
Imports OfficeOpenXml.Style
Imports OfficeOpenXml.Drawing
Imports OfficeOpenXml.Drawing.Vml
Imports OfficeOpenXml.Drawing.Chart

Partial Public Class FPartsList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets row styles and data-cell alignment on the drawn table; the partsListTable parameter is
    ''' an AutoCAD Table and hides the class field of the same name. "Above" treats row 0 as the
    ''' header and row 1 as the data row to align. "Below" treats the last row as the header. Any
    ''' other HeadingStyle value changes nothing.
    ''' </summary>
    Private Sub SetAllignmentForCell(ByRef partsListTable As Autodesk.AutoCAD.DatabaseServices.Table, ByVal HeadingStyle As String)
        Dim Type As Integer
        Try
            If (HeadingStyle = "Above") Then
                partsListTable.Rows.Item(0).Style = "_HEADER"
                partsListTable.Rows.Item(1).Style = "_DATA"
                ' Runs j from 0 to ColumnCount - 4, which skips the last three grid columns that
                ' ButtNext_Click hides. With 8 grid columns, j covers 0 to 4, so five columns are
                ' aligned.
                For j As Integer = 0 To DataGridPartsList.ColumnCount - 4
                    Type = 0
                    ' The lookup key is "Key" plus the upper-cased column name, so column "Qty"
                    ' becomes "KeyQTY". A missing key leaves Type at 0, which gives MiddleLeft,
                    ' the same result as any value outside 0 to 2.
                    If AlignmentHashTable.Contains("Key" + DataGridPartsList.Columns.Item(j).Name.ToUpper(resManager.GetEnCurrentCulture)) Then
                        Type = AlignmentHashTable("Key" + DataGridPartsList.Columns.Item(j).Name.ToUpper(resManager.GetEnCurrentCulture))
                    End If
                    Select Case Type
                        Case 0
                            partsListTable.Cells(1, j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleLeft
                        Case 1
                            partsListTable.Cells(1, j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleCenter
                        Case 2
                            partsListTable.Cells(1, j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleRight
                        Case Else
                            partsListTable.Cells(1, j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleLeft
                    End Select
                Next
            ElseIf (HeadingStyle = "Below") Then
                ' With 5 rows, row 4 becomes the header and rows 3 and 0 become data rows. With
                ' only 2 rows, Count - 2 is 0, so row 0 is styled and aligned twice with the same
                ' values.
                partsListTable.Rows.Item(partsListTable.Rows.Count - 1).Style = "_HEADER"
                partsListTable.Rows.Item(partsListTable.Rows.Count - 2).Style = "_DATA"
                partsListTable.Rows.Item(0).Style = "_DATA"

                For j As Integer = 0 To DataGridPartsList.ColumnCount - 4
                    Type = 0
                    If AlignmentHashTable.Contains("Key" + DataGridPartsList.Columns.Item(j).Name.ToUpper(resManager.GetEnCurrentCulture)) Then
                        Type = AlignmentHashTable("Key" + DataGridPartsList.Columns.Item(j).Name.ToUpper(resManager.GetEnCurrentCulture))
                    End If
                    Select Case Type
                        Case 0
                            partsListTable.Cells(0, j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleLeft
                            partsListTable.Cells(partsListTable.Rows.Count - 2, j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleLeft
                        Case 1
                            partsListTable.Cells(0, j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleCenter
                            partsListTable.Cells(partsListTable.Rows.Count - 2, j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleCenter
                        Case 2
                            partsListTable.Cells(0, j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleRight
                            partsListTable.Cells(partsListTable.Rows.Count - 2, j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleRight
                        Case Else
                            partsListTable.Cells(0, j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleLeft
                            partsListTable.Cells(partsListTable.Rows.Count - 2, j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleLeft
                    End Select
                Next
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime exceptions are caught and shown here; any other exception type
            ' propagates to the caller.
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Re-applies the text height and margins to an existing style, leaving its description and
    ''' title setting untouched. SetTableStyleProperties applies the same values when it first sets
    ''' up a style.
    ''' </summary>
    Private Sub UpdateTableStyleProperties(ByRef acTableStyle As TableStyle)
        acTableStyle.SetTextHeight(textHeight, RowType.DataRow)
        acTableStyle.SetTextHeight(textHeight, RowType.TitleRow)
        acTableStyle.SetTextHeight(textHeight, RowType.HeaderRow)
        ' The margin is 1 drawing unit (mm) for metric drawings and 0.04 (in) for inch drawings. The
        ' same gap goes on all sides of the data, title and header styles.
        Dim Gap As Double = 1
        If DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumDrawingLengthUnit.kInch Then
            Gap = 0.04
        End If
        acTableStyle.SetMargin(CellMargins.Top, Gap, "_DATA")
        acTableStyle.SetMargin(CellMargins.Bottom, Gap, "_DATA")
        acTableStyle.SetMargin(CellMargins.Left, Gap, "_DATA")
        acTableStyle.SetMargin(CellMargins.Right, Gap, "_DATA")
        acTableStyle.SetMargin(CellMargins.Top, Gap, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Bottom, Gap, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Left, Gap, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Right, Gap, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Top, Gap, "_HEADER")
        acTableStyle.SetMargin(CellMargins.Bottom, Gap, "_HEADER")
        acTableStyle.SetMargin(CellMargins.Left, Gap, "_HEADER")
        acTableStyle.SetMargin(CellMargins.Right, Gap, "_HEADER")

    End Sub


    ''' <summary>
    ''' Full setup of the parts-list table style: description, suppressed title, then the same
    ''' heights and margins as UpdateTableStyleProperties. Passing ByVal still changes the caller's
    ''' style because TableStyle is a reference type.
    ''' </summary>
    Private Sub SetTableStyleProperties(ByVal acTableStyle As TableStyle)

        'Set the default table style properties
        acTableStyle.Description = resManager.GetString("StyleForHydrawPartsList")
        ' With the title suppressed, the rows are styled only as _HEADER and _DATA, and that
        ' matches SetAllignmentForCell, which never uses _TITLE.
        acTableStyle.IsTitleSuppressed = True

        'Force update of text height. (It gets all fudged once a table gets created)
        acTableStyle.SetTextHeight(textHeight, RowType.DataRow)
        acTableStyle.SetTextHeight(textHeight, RowType.TitleRow)
        acTableStyle.SetTextHeight(textHeight, RowType.HeaderRow)

        Dim Gap As Double = 1
        If DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumDrawingLengthUnit.kInch Then
            Gap = 0.04
        End If

        acTableStyle.SetMargin(CellMargins.Top, Gap, "_DATA")
        acTableStyle.SetMargin(CellMargins.Bottom, Gap, "_DATA")
        acTableStyle.SetMargin(CellMargins.Left, Gap, "_DATA")
        acTableStyle.SetMargin(CellMargins.Right, Gap, "_DATA")

        acTableStyle.SetMargin(CellMargins.Top, Gap, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Bottom, Gap, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Left, Gap, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Right, Gap, "_TITLE")

        acTableStyle.SetMargin(CellMargins.Top, Gap, "_HEADER")
        acTableStyle.SetMargin(CellMargins.Bottom, Gap, "_HEADER")
        acTableStyle.SetMargin(CellMargins.Left, Gap, "_HEADER")
        acTableStyle.SetMargin(CellMargins.Right, Gap, "_HEADER")

    End Sub

    ''' <summary>
    ''' Moves the dialog from the options page to the preview grid. If parts-list generation is
    ''' cancelled or returns no rows, the options page is re-enabled and stays in place.
    ''' </summary>
    Private Sub ButtNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtNext.Click

        ' With no format chosen, only a message is shown and no state changes.
        If cmbFormats.Text = String.Empty Then
            MsgBox(resManager.GetString("SelectAPartsListFormat"), MsgBoxStyle.OkOnly, Me.Text)
        Else

            isQuantityIncluded = False
            PanelBottom.Enabled = False
            ButtNext.Enabled = False
            ButtTopCancel.Enabled = False
            My.Settings.HoseChecked = ChkHoses.CheckState
            ' Lets the disabled controls repaint before the parts-list generation below holds the
            ' UI thread.
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()
            System.Windows.Forms.Application.DoEvents()

            ' These four flags are class-level and are set here, just before CreatePartsList is
            ' called.
            If chkComponents.Checked = True Then
                IncludeComponents = True
            Else
                IncludeComponents = False
            End If

            If chkCompAccessories.Checked = True Then
                IncludeCompAccessories = True
            Else
                IncludeCompAccessories = False
            End If

            If chkSystemAccessories.Checked = True Then
                IncludeSystemAccessories = True
            Else
                IncludeSystemAccessories = False
            End If

            If ChkSubsystem.Checked = True Then
                IncludeChildComponents = True
            Else
                IncludeChildComponents = False
            End If

            Dim IsCancel As Boolean = False
            ' The outcome is read back from IsCancel and from the row count of the partsListTable
            ' field.
            CreatePartsList(Nothing, ChkGroupIdentical.Checked, IsCancel)
            If IsCancel Then
                ButtNext.Enabled = True
                ButtTopCancel.Enabled = True
                lblStatus.Visible = False
                PanelBottom.Enabled = True
            ElseIf partsListTable.Rows.Count = 0 Then
                ' An empty result restores the same controls as a cancel, with an explanation
                ' shown as well.
                MsgBox(resManager.GetString("NoComponentsOrAccessoriesInTheSpecifiedSelection") + Environment.NewLine + resManager.GetString("OrSelectedComponentsAreSetNotToIncludeInPartList"), MsgBoxStyle.OkOnly, Me.Text)
                ButtNext.Enabled = True
                ButtTopCancel.Enabled = True
                lblStatus.Visible = False
                PanelBottom.Enabled = True
            Else
                Dim oDataInterface As New ComponentData

                ' Because the columns were just cleared, each pass of the loop below adds exactly
                ' one column, so grid column k mirrors partsListTable column k.
                DataGridPartsList.Columns.Clear()

                Dim oSettings As Settings = New Settings
                ' The document settings' DrawingUnit (an EnumUnitType) picks imperial or metric
                ' primary units here. It is a different value from the DrawingUnit field that the
                ' table-style helpers compare with EnumDrawingLengthUnit.
                oSettings = HyDrawCAD2021_Utility.CUtility.ReadData(Application.DocumentManager.MdiActiveDocument)
                Dim objHyDrawCADUnits As New HyDrawCAD2021_Utility.HyDrawUnits(Application.DocumentManager.MdiActiveDocument, False)
                Dim objUnitCategories As HyDrawCAD2021_Utility.HyDrawUnits.Units = objHyDrawCADUnits.Categories
                For index = 0 To (partsListTable.Columns.Count - 1)
                    Dim strunitDisplayName As String = String.Empty
                    Dim strprimaryUnitForUnitcategory As String = String.Empty
                    Dim CategoryID As Integer
                    ' Design properties and ordinary properties have separate category lookups. An
                    ' ID of 0 or less, or a category that does not exist, leaves the unit name
                    ' empty, so that column gets no unit.
                    If Not oDataInterface.IsDesignProperty(partsListTable.Columns(index).ColumnName) Then
                        CategoryID = oDataInterface.GetPropertyUnitCategoryID(partsListTable.Columns(index).ColumnName)
                    Else
                        CategoryID = oDataInterface.GetDesignPropertyUnitCategoryID(partsListTable.Columns(index).ColumnName)
                    End If

                    If (CategoryID > 0) Then
                        If objHyDrawCADUnits.Categories.UnitCategoryExistByID(CategoryID) Then
                            If (oSettings.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kImperial) Then
                                strprimaryUnitForUnitcategory = objUnitCategories.UnitCategory(CategoryID).PrimaryUnitImperial
                            Else
                                strprimaryUnitForUnitcategory = objUnitCategories.UnitCategory(CategoryID).PrimaryUnitMetric
                            End If
                        End If

                    End If

                    If (strprimaryUnitForUnitcategory <> String.Empty) Then
                        ' Turns the primary unit's internal name into the text shown to the user.
                        strunitDisplayName = objUnitCategories.UnitCategory(CategoryID).UnitByInternalName(strprimaryUnitForUnitcategory).DisplayName
                    End If

                    If DataGridPartsList.Columns.Count < index + 1 Then
                        DataGridPartsList.Columns.Add(partsListTable.Columns(index).ColumnName, partsListTable.Columns(index).Caption)
                    Else
                        DataGridPartsList.Columns(index).HeaderText = partsListTable.Columns(index).Caption
                    End If

                    DataGridPartsList.Columns(index).MinimumWidth = 120


                    ' Takes alignment from the CurrentFormat column whose InternalName matches the
                    ' grid column name: 0 gives left, 1 gives center, any other value gives right.
                    ' A column with no match keeps the grid's default alignment.
                    For Each rowcolumns In CurrentFormat.Columns
                        If (rowcolumns.InternalName = DataGridPartsList.Columns(index).Name) Then
                            If (rowcolumns.IntColAlignment = 0) Then
                                DataGridPartsList.Columns(index).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                DataGridPartsList.Columns(index).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                            ElseIf (rowcolumns.IntColAlignment = 1) Then
                                DataGridPartsList.Columns(index).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                DataGridPartsList.Columns(index).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                            Else
                                DataGridPartsList.Columns(index).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                DataGridPartsList.Columns(index).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight

                            End If
                        End If
                    Next

                    ' Tag carries the unit decision to the row-filling loop. With HeaderUnit set,
                    ' header "Length" becomes "Length(mm)" and Tag is "1". Otherwise Tag is "mm"
                    ' and each value gets the suffix instead.
                    If strunitDisplayName <> String.Empty Then

                        If ((CurrentFormat.HeaderUnit = True) And (strunitDisplayName <> String.Empty)) Then
                            DataGridPartsList.Columns(index).HeaderText = DataGridPartsList.Columns(index).HeaderText + "(" + strunitDisplayName.Trim() + ")"
                            DataGridPartsList.Columns(index).Tag = "1"
                        Else
                            DataGridPartsList.Columns(index).Tag = strunitDisplayName.Trim()
                        End If

                    End If

                    ' Upper-casing comes after the unit is appended, so "Length(mm)" becomes
                    ' "LENGTH(MM)".
                    If CurrentFormat.UpperCase Then
                        DataGridPartsList.Columns(index).HeaderText = DataGridPartsList.Columns(index).HeaderText.ToUpperInvariant
                    End If

                    ' Clicking a header cannot reorder the rows; the order comes only from the
                    ' SortRowsItemID calls below.
                    DataGridPartsList.Columns(index).SortMode = DataGridViewColumnSortMode.NotSortable
                Next

                'dispose oDataInterface
                oDataInterface.Dispose()
                oDataInterface = Nothing
                objHyDrawCADUnits = Nothing
                objUnitCategories = Nothing
                DataGridPartsList.Rows.Clear()

                ' Copies only non-empty values. Value "25" with Tag "mm" and HeaderUnit False
                ' becomes "25 (mm)", or "25 (MM)" under UpperCase. Empty source values leave the
                ' cell Nothing, except in the AssemblyID column, where they become String.Empty;
                ' CheckReadOnlyProperty treats both as editable.
                For i As Integer = 0 To (partsListTable.Rows.Count - 1)
                    DataGridPartsList.Rows.Add()
                    For j As Integer = 0 To (partsListTable.Columns.Count - 1)
                        If partsListTable.Rows(i).Item(j).ToString() <> String.Empty Then

                            If CurrentFormat.UpperCase = True Then
                                If CurrentFormat.HeaderUnit = False And (DataGridPartsList.Columns(j).Tag <> Nothing Or DataGridPartsList.Columns(j).Tag <> String.Empty) Then
                                    DataGridPartsList.Rows(i).Cells(j).Value = partsListTable.Rows(i).Item(j).ToString.ToUpperInvariant + " (" + DataGridPartsList.Columns(j).Tag.ToString().ToUpperInvariant + ")"
                                Else
                                    DataGridPartsList.Rows(i).Cells(j).Value = partsListTable.Rows(i).Item(j).ToString.ToUpperInvariant
                                End If
                            Else
                                If CurrentFormat.HeaderUnit = False And (DataGridPartsList.Columns(j).Tag <> Nothing Or DataGridPartsList.Columns(j).Tag <> String.Empty) Then

                                    DataGridPartsList.Rows(i).Cells(j).Value = partsListTable.Rows(i).Item(j).ToString + " (" & DataGridPartsList.Columns(j).Tag & ")"
                                Else
                                    DataGridPartsList.Rows(i).Cells(j).Value = partsListTable.Rows(i).Item(j).ToString
                                End If
                            End If

                        ElseIf partsListTable.Columns(j).ColumnName.ToUpperInvariant = "AssemblyID".ToUpperInvariant Then
                            DataGridPartsList.Rows(i).Cells(j).Value = String.Empty
                        End If
                    Next
                Next
                ' Export and insert stay disabled unless the grid received rows.
                If DataGridPartsList.RowCount > 0 Then
                    ButtExporttoExcel.Enabled = True
                    ButtInsert.Enabled = True
                End If

                DataGridPartsList.AllowUserToResizeColumns = True
                ' Hides the same last three columns that SetAllignmentForCell skips, which assumes
                ' the table has at least three columns.
                DataGridPartsList.Columns(DataGridPartsList.Columns.Count - 1).Visible = False
                DataGridPartsList.Columns(DataGridPartsList.Columns.Count - 2).Visible = False
                DataGridPartsList.Columns(DataGridPartsList.Columns.Count - 3).Visible = False
                ' Row 0 exists here because this branch is reached only when partsListTable has
                ' rows, and one grid row was added per table row. The selection is cleared before
                ' sorting and set again on the new first row afterwards.
                DataGridPartsList.Rows(0).Selected = False
                If CurrentFormat.Ascending = True Then
                    SortRowsItemIDAscending()
                Else
                    SortRowsItemIDDescending()
                End If
                CheckReadOnlyProperty()
                DataGridPartsList.Rows(0).Selected = True
                PanelBottom.Visible = True
                PanelTop.Visible = False
                PanelTop.Dock = DockStyle.None
                PanelBottom.Enabled = True
                ' The preview page is resizable, with a DPI-scaled width of 580 and a height of
                ' the bottom panel plus 30. ButtBack_Click restores the fixed options size.
                Me.MinimumSize = New System.Drawing.Size(CUtility.ChangeDimValueAccordingToDPI(580, Me), PanelBottom.Height + CUtility.ChangeDimValueAccordingToDPI(30, Me))
                Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
                Me.Width = CUtility.ChangeDimValueAccordingToDPI(580, Me)
                Me.Height = PanelBottom.Height + CUtility.ChangeDimValueAccordingToDPI(30, Me)
                BtnUpdate.Enabled = False
                PanelBottom.Dock = System.Windows.Forms.DockStyle.Fill

                ' On this page Enter triggers Insert and Esc closes the form; ButtBack_Click sets
                ' both back to the options-page buttons.
                Me.AcceptButton = ButtInsert
                Me.CancelButton = butCancel
                DataGridPartsList.AllowUserToResizeColumns = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Filled cells become read-only. A cell that is Nothing or holds an empty string stays
    ''' editable and makes LblMsg visible; in this file only ButtBack_Click hides LblMsg again.
    ''' </summary>
    Private Sub CheckReadOnlyProperty()
        Dim rowCount As Integer = DataGridPartsList.Rows.Count() - 1
        Dim columnCount As Integer = DataGridPartsList.Columns.Count() - 1

        For rowIndex As Integer = 0 To rowCount
            For columnIndex As Integer = 0 To columnCount
                If DataGridPartsList.Rows(rowIndex).Cells(columnIndex).Value IsNot Nothing Then
                    If DataGridPartsList.Rows(rowIndex).Cells(columnIndex).Value.ToString <> String.Empty Then
                        DataGridPartsList.Rows(rowIndex).Cells(columnIndex).ReadOnly = True
                    Else
                        LblMsg.Visible = True
                        DataGridPartsList.Rows(rowIndex).Cells(columnIndex).ReadOnly = False
                    End If

                Else
                    LblMsg.Visible = True
                    DataGridPartsList.Rows(rowIndex).Cells(columnIndex).ReadOnly = False
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Hides the form while drawing, then closes it whatever the outcome.
    ''' </summary>
    Private Sub ButtInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtInsert.Click
        Me.Visible = False
        noOfRowsCreated = 0
        Dim bCancelPartsListCreation As Boolean = False
        ' The loop ends only when DrawPartsList raises noOfRowsCreated to the grid's row count or
        ' sets the cancel flag; otherwise it keeps calling.
        While (noOfRowsCreated < DataGridPartsList.RowCount And bCancelPartsListCreation = False)
            DrawPartsList(bCancelPartsListCreation)
        End While
        Me.Close()
    End Sub


    ''' <summary>
    ''' Undoes the page switch from ButtNext_Click: options panel shown and docked to the top, fixed
    ''' dialog border, options buttons re-enabled and set back as the accept and cancel buttons.
    ''' </summary>
    Private Sub ButtBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtBack.Click
        PanelBottom.Visible = False
        PanelBottom.Dock = DockStyle.None
        PanelTop.Visible = True
        LblMsg.Visible = False
        BtnUpdate.Enabled = False

        Me.MinimumSize = New System.Drawing.Size(PanelTop.Width + CUtility.ChangeDimValueAccordingToDPI(5, Me), PanelTop.Height + CUtility.ChangeDimValueAccordingToDPI(30, Me))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Width = PanelTop.Width + CUtility.ChangeDimValueAccordingToDPI(15, Me)
        Me.Height = PanelTop.Height + CUtility.ChangeDimValueAccordingToDPI(30, Me)
        PanelTop.Dock = System.Windows.Forms.DockStyle.Top
        ButtNext.Enabled = True
        ButtTopCancel.Enabled = True
        lblStatus.Visible = False
        Me.AcceptButton = ButtNext
        Me.CancelButton = ButtTopCancel
    End Sub

    Private Sub butCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs the XData cleanup first, while ChildEntites still holds the IDs, then clears the shared
    ''' references.
    ''' </summary>
    Private Sub FPartsList_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveXDataFromChildEntites()
        ' A fresh empty collection means a later cleanup pass has no entities to touch.
        ChildEntites = New ObjectIdCollection
        myInstance = Nothing
        GC.WaitForPendingFinalizers()
        GC.Collect()
        selectedColumns = Nothing
        oSymbolProperty = Nothing
    End Sub
    ''' <summary>
    ''' Each entity listed in ChildEntites gets an empty ResultBuffer as its XData, all in one
    ''' transaction.
    ''' </summary>
    Private Sub RemoveXDataFromChildEntites()
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Dim tr As Transaction = acCurDb.TransactionManager.StartTransaction()
        ' The document is locked after the transaction starts. The outer Finally releases both the
        ' transaction and the lock even when a non-AutoCAD exception escapes the inner Try.
        Dim acDocLp As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Try
                For Each ENtityID In ChildEntites
                    ' Opening for read and then upgrading to write follows the AutoCAD open-mode
                    ' rules; XData can be assigned only after UpgradeOpen.
                    Dim acEnt As Entity = CType(tr.GetObject(ENtityID, OpenMode.ForRead), Entity)
                    Dim acResBuf As ResultBuffer
                    acResBuf = New ResultBuffer
                    acEnt.UpgradeOpen()
                    acEnt.XData = acResBuf
                Next

                tr.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' Aborting rolls back every XData change made in this pass, so an AutoCAD error
                ' leaves all the listed entities unchanged.
                tr.Abort()

            End Try
        Finally
            tr.Dispose()
            acDocLp.Dispose()
        End Try
    End Sub
End Class
