' Lets the user review, reorder and prune a parts list in a grid, then writes it to an Excel
' workbook through Office interop. On load the form sizes itself around the top panel and reads
' the active drawing's settings for list text height, length unit and numbering style. The delete,
' up and down buttons change the grid in place, and the selection handler enables or disables them
' to match the selected row's position. The export reads the start row, start column, heading
' placement and template path from CurrentFormat, fills the first worksheet, asks for a file name
' and always quits Excel at the end. Two helpers decide whether one item ID sorts after another:
' one uses CustomComparator, the other compares text and number parts.
Imports System.Math
Imports System.Text
Imports System.Xml.Serialization
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports ZalviNex_CommandResult
Imports ZalviNex_CommonDialog
Imports ZalviNex_CommonFunction
Imports ZalviNex_DataInterface
Imports ZalviNex_InsertSymbol
Imports ZalviNex_ObjectsManager
Imports ZalviNex2021_Utility.CUtility
Imports ZalviNex2021_Utility
Imports RenneRo
Imports ZalviNexATCMD = ZalviNex_CommandResult.ATCMD

Partial Public Class FPartsList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows only the top panel at first and fixes the border, so the dialog opens at a size that
    ''' fits that panel plus DPI-scaled margins.
    ''' </summary>
    Private Sub FPartsList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PanelTop.Visible = True
        PanelBottom.Visible = False
        PanelBottom.Dock = DockStyle.None
        ' Minimum size is the top panel plus 5 and 30 units, each scaled for the form's DPI, so
        ' the panel cannot be clipped by resizing.
        MinimumSize = New Size(PanelTop.Width + CUtility.ChangeDimValueAccordingToDPI(5, Me), PanelTop.Height + CUtility.ChangeDimValueAccordingToDPI(30, Me))
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Dim grp As System.Drawing.Graphics = Me.CreateGraphics()
        grp.Dispose()

        Me.Width = PanelTop.Width + CUtility.ChangeDimValueAccordingToDPI(15, Me)
        Me.Height = PanelTop.Height + CUtility.ChangeDimValueAccordingToDPI(30, Me)
        PanelTop.Dock = DockStyle.Top

        RadActivePage.Checked = True
        ' Restores the hose checkbox from the stored user setting so the choice carries over
        ' between sessions.
        If My.Settings.HoseChecked = True Then
            ChkHoses.Checked = True
        Else
            ChkHoses.Checked = False
        End If

        oSymbolProperty = New SymbolProperty(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
        Dim Readedsettings As Settings = New Settings()
        ' Settings come from the active document, so text height and unit follow whichever drawing
        ' is open when the form loads.
        Readedsettings = ReadData(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
        ' Imperial drawings take the inch text size and inch unit; any other unit type falls to
        ' the millimetre values.
        If Readedsettings.DrawingUnit = Settings.EnumUnitType.kImperial Then
            textHeight = Readedsettings.ListTextSizeIN
            DrawingUnit = Settings.EnumDrawingLengthUnit.kInch
        Else
            textHeight = Readedsettings.ListTextSizeMM
            DrawingUnit = Settings.EnumDrawingLengthUnit.kMm
        End If
        numberingOptions = Readedsettings.NamingStyle

        LoadPartslistFormats()
        ToolTip1.SetToolTip(ButtDelete, resManager.GetString("Delete"))
        ToolTip1.SetToolTip(ButtUp, resManager.GetString("MoveUp"))
        ToolTip1.SetToolTip(ButtDown, resManager.GetString("MoveDown"))
        ' Grouping identical items is unchecked and locked when numbering is sequential or the
        ' drawing settings turn grouping off.
        If Readedsettings.NamingStyle = Settings.EnumNamingStyle.kOptionSequential Or Readedsettings.CompGroupIdenticalItems = False Then
            ChkGroupIdentical.CheckState = CheckState.Unchecked
            ChkGroupIdentical.Enabled = False
        End If

    End Sub

    Private Sub ButtDelete_Click(sender As Object, e As EventArgs) Handles ButtDelete.Click
        If DataGridPartsList.SelectedRows.Count = 0 Then
            Return
        End If
        ' Only the first selected row is removed, and only after the user answers Yes.
        If MsgBox(resManager.GetString("AreYouSureYouWantToDeleteTheSelectedItem"), MsgBoxStyle.YesNo + MsgBoxStyle.Question, Text) = vbYes Then
            DataGridPartsList.Rows.RemoveAt(DataGridPartsList.SelectedRows(0).Index)
        End If
        ' Runs whatever the answer was; once the grid is empty there is nothing to delete, export
        ' or insert, so those buttons are disabled.
        If DataGridPartsList.RowCount = 0 Then
            ButtDelete.Enabled = False
            ButtExporttoExcel.Enabled = False
            ButtInsert.Enabled = False
        End If
    End Sub

    Private Sub ButtUp_Click(sender As Object, e As EventArgs) Handles ButtUp.Click
        If DataGridPartsList.SelectedRows.Count = 0 Then
            ' With no selected row the current row is selected, so the index read below has a row
            ' to refer to.
            DataGridPartsList.CurrentRow.Selected = True
        End If

        Dim RowIdx As Integer = DataGridPartsList.SelectedRows(0).Index
        Dim Str As String


        If (RowIdx > 0) Then
            ' Rows are not moved as objects; every cell value is swapped with the row above, so
            ' the row count and row objects stay as they are.
            For i As Integer = 0 To DataGridPartsList.Columns.Count - 1

                Str = DataGridPartsList.Rows(RowIdx).Cells(i).Value
                DataGridPartsList.Rows(RowIdx).Cells(i).Value = DataGridPartsList.Rows(RowIdx - 1).Cells(i).Value
                DataGridPartsList.Rows(RowIdx - 1).Cells(i).Value = Str

            Next
            ' Selection follows the moved data, so pressing the button again keeps moving the same
            ' item up.
            DataGridPartsList.Rows(RowIdx).Selected = False
            DataGridPartsList.Rows(RowIdx - 1).Selected = True
        End If
    End Sub

    Private Sub ButtDown_Click(sender As Object, e As EventArgs) Handles ButtDown.Click
        ' Unlike moving up, moving down does nothing when no row is selected.
        If DataGridPartsList.SelectedRows.Count = 0 Then
            Return
        End If

        Dim RowIdx As Integer = DataGridPartsList.SelectedRows(0).Index
        Dim Str As String

        ' The last row cannot move down; for any other row, cell values are swapped with the next
        ' row and the selection follows them.
        If (RowIdx < DataGridPartsList.Rows.Count - 1) Then
            For i As Integer = 0 To DataGridPartsList.Columns.Count - 1

                Str = DataGridPartsList.Rows(RowIdx).Cells(i).Value
                DataGridPartsList.Rows(RowIdx).Cells(i).Value = DataGridPartsList.Rows(RowIdx + 1).Cells(i).Value
                DataGridPartsList.Rows(RowIdx + 1).Cells(i).Value = Str

            Next
            DataGridPartsList.Rows(RowIdx).Selected = False
            DataGridPartsList.Rows(RowIdx + 1).Selected = True
        End If
    End Sub
    Public Sub ExporttoExcelFile(dgv As DataGridView)


        Dim Setting As Settings
        Dim ExternalSymProp As String

        Setting = ReadData(Nothing)
        ' An empty template path gives a blank workbook; otherwise the workbook is built on that
        ' template file.
        ExternalSymProp = CurrentFormat.TemplatePath
        Dim StartingRow As Integer = 1
        Dim StartingColumn As Integer = 1


        ' The start row must be a digit or it aborts before Excel is started; an empty value keeps
        ' row 1.
        If CurrentFormat.StartRow <> String.Empty Then
            If Not Char.IsDigit(CurrentFormat.StartRow) Then
                MsgBox(resManager.GetString("RowNumberCanOnlyBeNumeric"), MsgBoxStyle.OkOnly, Text)
                Return
            End If
            StartingRow = CurrentFormat.StartRow
        End If

        If CurrentFormat.StartColumn <> String.Empty Then
            If Char.IsDigit(CurrentFormat.StartColumn) Then
                StartingColumn = CurrentFormat.StartColumn
            Else
                ' A letter column maps to its position in the alphabet, for example "c" becomes
                ' "C", AscW gives 67, and 67 minus 64 is column 3.
                StartingColumn = AscW(CurrentFormat.StartColumn.ToUpper) - 64
            End If
        End If

        Setting = Nothing

        ' Declared as Object, so Visible, DisplayAlerts and Workbooks are bound late; a failure to
        ' start Excel shows its message and ends the export.
        Dim excel As Object
        Try
            ' create an instance of the Excel Application object
            excel = New Microsoft.Office.Interop.Excel.Application

        Catch ex As Exception
            MsgBox(ex.Message, , Text)

            Return
        End Try

        ' and then its workbooks collection
        excel.Visible = False
        Try
            ' Turning alerts off keeps Excel from showing prompts during SaveAs; if the property
            ' cannot be set, the export goes on anyway.
            excel.DisplayAlerts = False
        Catch ex As Exception

        End Try

        If ExternalSymProp Is String.Empty Then
            excel.Workbooks.Add()
        Else
            ' A template path that does not exist falls back to a blank workbook when Excel has no
            ' active workbook.
            If System.IO.File.Exists(ExternalSymProp) Then
                excel.Workbooks.Add(ExternalSymProp)
            ElseIf excel.ActiveWorkbook Is Nothing Then
                excel.Workbooks.Add()
            End If
        End If

        ' Guarantees a first sheet exists, because all output goes to Sheets(1).
        If excel.ActiveWorkbook.Sheets.Count = 0 Then
            excel.ActiveWorkbook.Sheets.Add()
        End If

        ' get a reference to the first worksheet
        Dim workbook As Microsoft.Office.Interop.Excel.Workbook
        Dim worksheet As Microsoft.Office.Interop.Excel.Worksheet
        worksheet = excel.ActiveWorkbook.Sheets(1)
        Dim wkRange As Microsoft.Office.Interop.Excel.Range
        wkRange = worksheet.Cells
        ' add table headers going cell by cell

        Dim ComponentData As ComponentData
        ComponentData = New ComponentData()

        Dim CurrentCultureDecimalSaperator As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

        Dim cellstartRowIndex As Integer = StartingRow
        Dim ItemStartingRows As Integer

        Dim IsHeader As Boolean = True

        ' "Above" puts the heading on the start row and the items below it; "Below" puts the items
        ' first. For example, with start row 2 and 5 rows, items fill rows 2 to 6 and the heading
        ' goes on row 7.
        If CurrentFormat.Heading = "Above" Then
            ItemStartingRows = StartingRow
            cellstartRowIndex = StartingRow + 1
        ElseIf CurrentFormat.Heading = "Below" Then
            ItemStartingRows = StartingRow + DataGridPartsList.Rows.Count
            cellstartRowIndex = StartingRow
        ElseIf CurrentFormat.Heading = "NoHeader" Then
            IsHeader = False
        End If
        Try
        ' The last three grid columns are never exported; both this loop and the value loop stop
        ' at Columns.Count minus 4.
        For i As Integer = 0 To DataGridPartsList.Columns.Count - 4
            If IsHeader Then
                worksheet.Cells(ItemStartingRows, StartingColumn + i) = DataGridPartsList.Columns(i).HeaderText
                worksheet.Cells(ItemStartingRows, StartingColumn + i).Font.FontStyle = "Bold"
                worksheet.Cells(ItemStartingRows, StartingColumn + i).Font.Size = 10
            End If
            Dim colIdx As String = ColumnNameFromIndex(StartingColumn + i)
            ' Each column gets a format over the start row plus one row per item, for example
            ' start column 3, start row 1 and 5 rows give "C1:C6".
            Dim RangeStr As String = colIdx & StartingRow & ":" & colIdx & StartingRow + DataGridPartsList.RowCount

            ' Formats are set before any value is written, so Excel reads each incoming text as a
            ' whole number, a two-decimal number, currency or plain text.
            If DataGridPartsList.Columns(i).Name.ToUpperInvariant = "QUANTITY" Then
                worksheet.Range(RangeStr).NumberFormat = "0"
            ElseIf ComponentData.IsNumericProperty(DataGridPartsList.Columns(i).Name) Then
                worksheet.Range(RangeStr).NumberFormat = "0.00"
            ElseIf ComponentData.IsPropertyCurencyType(DataGridPartsList.Columns(i).Name) Then
                ' Currency uses the local format with the current culture's decimal separator, so
                ' it matches how this machine writes decimals.
                worksheet.Range(RangeStr).NumberFormatLocal = "##0" & CurrentCultureDecimalSaperator & "00"
            Else
                ' The "@" text format stops Excel from turning IDs or descriptions into numbers or
                ' dates.
                worksheet.Range(RangeStr).NumberFormat = "@"
            End If

        Next i

        ComponentData.Dispose()
        ComponentData = Nothing

        For rCtr As Integer = 0 To DataGridPartsList.Rows.Count - 1
            For colCtr As Integer = 0 To DataGridPartsList.Columns.Count - 4
                ' add cell value
                If Not DataGridPartsList.Rows(rCtr).Cells(colCtr).Value Is Nothing Then
                    wkRange.Cells(cellstartRowIndex + rCtr, StartingColumn + colCtr) = DataGridPartsList.Rows(rCtr).Cells(colCtr).Value.ToString
                End If
                ' AutoFit runs after every cell, so each column ends fitted to the widest value
                ' written into it.
                wkRange.Columns(StartingColumn + colCtr).AutoFit()
            Next colCtr
        Next rCtr


        ' and... go

        SaveFileDialog1.DefaultExt = ".xls;.xlsx;.xlsm"
        SaveFileDialog1.FileName = resManager.GetString("PartsList")
        SaveFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        SaveFileDialog1.Title = resManager.GetString("SavePartsList")
        SaveFileDialog1.AddExtension = True
        ' The filter offers three formats; the extension of the chosen name, not the selected
        ' filter entry, picks the save format below.
        SaveFileDialog1.Filter = "Excel Workbook (.xlsx)|*.xlsx|Excel 97-2003 Workbook (.xls)|*.xls|Excel Macro Enabled Workbook (*.xlsm)|*.xlsm"
        Dim docType As Long
        Try
            If SaveFileDialog1.ShowDialog(Me) = DialogResult.OK Then
                Select Case IO.Path.GetExtension(SaveFileDialog1.FileName).ToLowerInvariant()
                    Case ".xls"
                        docType = Microsoft.Office.Interop.Excel.XlFileFormat.xlExcel8
                    Case ".xlsx"
                        docType = Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook
                    Case ".xlsm"
                        docType = Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbookMacroEnabled
                    ' Any other extension is saved in the Excel 97-2003 format.
                    Case Else
                        docType = Microsoft.Office.Interop.Excel.XlFileFormat.xlExcel8

                End Select

                worksheet.SaveAs(SaveFileDialog1.FileName, docType)
            End If
        Catch ex As Exception
            MsgBox(ex.Message & Environment.NewLine & resManager.GetString("ItMayBeOpenInAnotherApplication"), , Text)
        End Try

        Finally
            ' Quitting in Finally closes the hidden Excel process even when filling or saving
            ' throws.
            excel.Quit()
        End Try

        excel = Nothing
        workbook = Nothing
        worksheet = Nothing
        wkRange = Nothing
        ' References are cleared before the forced collection so the runtime can release the COM
        ' objects.
        System.GC.Collect()

    End Sub

    ''' <summary>
    ''' Turns a 1-based column number into letters; below 1 it gives an empty string, and only one
    ''' or two letters are produced, covering columns 1 to 702.
    ''' </summary>
    Public Function ColumnNameFromIndex(vNumber) As String
        If vNumber < 1 Then Return String.Empty

        ColumnNameFromIndex = String.Empty
        Dim intModulus As Integer
        ' DivRem splits the number by 26; a remainder of 0 means the last letter is Z and the
        ' first letter is one lower, for example 52 gives 2 and 0, so the result is "AZ".
        Dim intMultiples As Integer = DivRem(vNumber, 26, intModulus)

        If intMultiples > 0 Then
            If intModulus = 0 Then
                If intMultiples > 1 Then
                    ColumnNameFromIndex = Chr(64 + intMultiples - 1) & "Z"
                Else
                    ColumnNameFromIndex = "Z"
                End If
            Else
                ' For example 28 gives 1 and remainder 2, so the result is "A" followed by "B",
                ' which is "AB".
                ColumnNameFromIndex = Chr(64 + intMultiples) & Chr(64 + intModulus)
            End If
        Else
            ColumnNameFromIndex = Chr(64 + vNumber)
        End If
    End Function


    ''' <summary>
    ''' Any error the export does not handle is shown as one general message instead of escaping the
    ''' click handler.
    ''' </summary>
    Private Sub ButtExporttoExcel_Click(sender As Object, e As EventArgs) Handles ButtExporttoExcel.Click
        Try
            ExporttoExcelFile(Me.DataGridPartsList)
        Catch ex As Exception
            MsgBox(resManager.GetString("ErrorOccurredWhileExportingPartsListToExcel"), , Text)
        End Try

    End Sub


    Private Sub ButtTopCancel_Click(sender As Object, e As EventArgs) Handles ButtTopCancel.Click
        Me.Close()
    End Sub

    Private Sub DataGridPartsList_SelectionChanged(sender As Object, e As EventArgs) Handles DataGridPartsList.SelectionChanged
        If DataGridPartsList.SelectedRows.Count = 0 Then
            Return
        End If
        ' Up is enabled only when the selected row is not first, and Down only when it is not
        ' last.
        If DataGridPartsList.SelectedRows(0).Index > 0 Then
            ButtUp.Enabled = True
        Else
            ButtUp.Enabled = False
        End If
        If DataGridPartsList.SelectedRows(0).Index < DataGridPartsList.RowCount - 1 Then
            ButtDown.Enabled = True
        Else
            ButtDown.Enabled = False
        End If
        ButtDelete.Enabled = True
    End Sub

    ''' <summary>
    ''' Sorts the two strings with CustomComparator and returns True when the first argument does
    ''' not end up first. Equal strings return False, because the first element then still equals
    ''' the first argument.
    ''' </summary>
    Public Function IsItemIDGreaterInPosition(StringToComapre As String, ByVal StringComapreWith As String) As Boolean
        Dim _ret As Boolean = False
        ' String comparing using Array.Sort and IComparer Interface
        Dim items() As String = New String() {StringToComapre, StringComapreWith}
        Array.Sort(items, New CustomComparator())
        If (items(0) = StringToComapre) Then
            _ret = False
        Else
            _ret = True
        End If
        Return _ret
    End Function

    ''' <summary>
    ''' Returns True when the first ID sorts after the second. When no branch decides, the function
    ''' reaches End Function without a Return and gives False, the Boolean default.
    ''' </summary>
    Private Function IsGreaterInPosition(StringToComapre As String, ByVal StringComapreWith As String) As Boolean
        Dim ToComaprePrefix As String = String.Empty
        Dim ToComapreSufix As String = String.Empty
        Dim ComaprewithPrefix As String = String.Empty
        Dim ComapreWithSufix As String = String.Empty
        ' Each ID is split into a prefix and a suffix, and the ordering rules below work on these
        ' parts.
        SplitToTextAndNumberPart(StringToComapre, ToComaprePrefix, ToComapreSufix)
        SplitToTextAndNumberPart(StringComapreWith, ComaprewithPrefix, ComapreWithSufix)

        ' A suffix that starts with a dot loses that first character, so ".5" compares as "5".
        If ToComapreSufix <> "" Then
            If ToComapreSufix.Trim()(0) = "." Then ToComapreSufix = ToComapreSufix.Substring(1)
        End If
        If ComapreWithSufix <> "" Then
            If ComapreWithSufix.Trim()(0) = "." Then ComapreWithSufix = ComapreWithSufix.Substring(1)
        End If

        ' Numeric prefixes compare by value, so "10" comes after "9", which a plain string
        ' comparison would reverse.
        If IsNumeric(ToComaprePrefix, 0) And IsNumeric(ComaprewithPrefix, 0) Then
            If CDbl(ToComaprePrefix) > CDbl(ComaprewithPrefix) Then Return True
            If CDbl(ToComaprePrefix) < CDbl(ComaprewithPrefix) Then Return False
            If CDbl(ToComaprePrefix) = CDbl(ComaprewithPrefix) Then
                If IsNumeric(ToComapreSufix, 0) And IsNumeric(ComapreWithSufix, 0) Then
                    If Math.Abs(CDbl(ToComapreSufix)) > Math.Abs(CDbl(ComapreWithSufix)) Then Return True
                    If Math.Abs(CDbl(ToComapreSufix)) < Math.Abs(CDbl(ComapreWithSufix)) Then Return False
                Else
                    If UCase(ToComapreSufix) > UCase(ComapreWithSufix) Then Return True
                    If UCase(ToComapreSufix) < UCase(ComapreWithSufix) Then Return False
                End If
            End If
        ElseIf Not IsNumeric(ToComaprePrefix, 0) And Not IsNumeric(ComaprewithPrefix, 0) Then
            If UCase(ToComaprePrefix) > UCase(ComaprewithPrefix) Then Return True
            If UCase(ToComaprePrefix) < UCase(ComaprewithPrefix) Then Return False
            If UCase(ToComaprePrefix) = UCase(ComaprewithPrefix) Then
                ' With equal text prefixes, numeric suffixes decide by absolute value; for example
                ' prefixes "A" and "A" with suffixes "10" and "9" give True.
                If IsNumeric(ToComapreSufix, 0) And IsNumeric(ComapreWithSufix, 0) Then
                    If Math.Abs(CDbl(ToComapreSufix)) > Math.Abs(CDbl(ComapreWithSufix)) Then
                        Return True
                    ElseIf Math.Abs(CDbl(ToComapreSufix)) < Math.Abs(CDbl(ComapreWithSufix)) Then
                        Return False
                    Else
                        ' If prefixes and numeric suffixes tie, the third character of each
                        ' original string, or none when shorter, decides the order.
                        Dim ToComapreAlpha As Char = If(StringToComapre.Length > 2, (StringToComapre.ToCharArray())(2), ChrW(0))
                        Dim ComapreWithAlpha As Char = If(StringComapreWith.Length > 2, (StringComapreWith.ToCharArray())(2), ChrW(0))
                        ' Digits in the third position compare by digit value, and other
                        ' characters compare case-insensitively; ChrW(0) for a short ID sorts
                        ' before any printable character.
                        If IsNumeric(ToComapreAlpha, 0) And IsNumeric(ComapreWithAlpha, 0) Then
                            If Math.Abs(CDbl(ToComapreAlpha.ToString())) > Math.Abs(CDbl(ComapreWithAlpha.ToString())) Then Return True
                            If Math.Abs(CDbl(ToComapreAlpha.ToString())) < Math.Abs(CDbl(ComapreWithAlpha.ToString())) Then Return False
                        Else
                            If UCase(ToComapreAlpha) > UCase(ComapreWithAlpha) Then Return True
                            If UCase(ToComapreAlpha) < UCase(ComapreWithAlpha) Then Return False
                        End If
                    End If
                Else
                    If UCase(ToComapreSufix) > UCase(ComapreWithSufix) Then Return True
                    If UCase(ToComapreSufix) < UCase(ComapreWithSufix) Then Return False
                End If
            End If
        Else
            ' When one prefix is numeric and the other is not, the whole IDs compare as uppercase
            ' strings.
            If UCase(StringToComapre) > UCase(StringComapreWith) Then Return True
            If UCase(StringToComapre) < UCase(StringComapreWith) Then Return False
        End If
    End Function

End Class
