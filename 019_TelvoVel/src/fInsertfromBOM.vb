' Lets the user load a parts list from an Excel workbook into a list view and insert the matching
' library symbols into the active AutoCAD drawing. Browsing reads the first sheet through Excel
' automation. The header row supplies the list columns and, by matching header text, the code
' column and the quantity column. The insert handlers then read those back through the column box
' and QTYColumnNo. Each insert resolves a row's model code or part number to a symbol drawing,
' places it once per quantity and colours the row green or red. Problems are appended to the
' shared log text, which the log window shows and closing the form clears.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' A single-instance form: GetInstance hands it out and the Disposed handler releases it, while
''' SetResourceManager has to run before construction because the constructor localizes controls
''' through the shared resource manager.
''' </summary>
Friend Class fInsertfromBOM

#Region "Declarations"
    ''' <summary>
    ''' Full path of the chosen workbook, set by the browse dialog and opened by ReadExcelFile.
    ''' </summary>
    Private selectedFileName As String
    ''' <summary>
    ''' Running column count that ConvertArraytoStringArray uses to size each row's string array.
    ''' ReadExcelFile resets it to zero before a read, each conversion adds to it, and it is capped
    ''' at the row array's length.
    ''' </summary>
    Private usedColumnNumber As Integer
    ''' <summary>
    ''' Localized caption for message boxes raised by the validation handlers and by a failed symbol
    ''' insertion.
    ''' </summary>
    Private DIALOGBOXCAPTION As String

    ''' <summary>
    ''' The current form, if any; GetInstance creates it and the Disposed handler sets it back to
    ''' Nothing.
    ''' </summary>
    Private Shared myInstance As fInsertfromBOM
    ''' <summary>
    ''' Shared by all instances, and must be set through SetResourceManager before the constructor
    ''' runs.
    ''' </summary>
    Private Shared resManager As RenneRo.ResManager
    ''' <summary>
    ''' Parts list formats read from the lists settings file at load; it stays Nothing when
    ''' deserializing fails.
    ''' </summary>
    Private oPartsList As ListSettings
    ''' <summary>
    ''' 1-based list column holding the quantity, found from the header row; 0 means there is no
    ''' quantity column, so every row inserts once.
    ''' </summary>
    Private QTYColumnNo As Integer = 0
    ''' <summary>
    ''' True searches the library by model code and false by part number. The search criteria file
    ''' can switch it at load, and it also chooses which header names and messages apply.
    ''' </summary>
    Private IsSearchByModelCode As Boolean = True
    ''' <summary>
    ''' Log window opened by the log button; the log text itself lives in Log.LogText, reached
    ''' through the type rather than this instance.
    ''' </summary>
    Private oLog As Log

#End Region

#Region "Constructor"
    Public Shared Sub SetResourceManager(ByVal oResourceManager As RenneRo.ResManager)
        resManager = oResourceManager
    End Sub
    ''' <summary>
    ''' Returns a new form only when none exists; while one is alive it returns Nothing, so callers
    ''' have to check the result.
    ''' </summary>
    Public Shared Function GetInstance() As fInsertfromBOM

        If (myInstance Is Nothing) Then
            myInstance = New fInsertfromBOM()
            Return myInstance
        End If
        Return Nothing

    End Function

    ''' <summary>
    ''' Localizes the controls through resManager, so SetResourceManager must already have been
    ''' called, or calling a method on a Nothing manager throws here.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        DIALOGBOXCAPTION = resManager.GetString("InsertFromPartsList")
        oLog = New Log
    End Sub
#End Region

#Region "Events"

    ''' <summary>
    ''' Closing raises FormClosed, which clears the shared log text and closes the log window.
    ''' </summary>
    Private Sub ButtCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' A read happens only when the dialog is confirmed with a non-empty file name. Insert All is
    ''' enabled whenever the list holds items afterwards, including items left from an earlier load
    ''' when the dialog is cancelled.
    ''' </summary>
    Private Sub ButtBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtBrowse.Click
        FileDialog.Filter = "Excel File (*.xls;*.xlsx;*.xlsm)|*.xls;*.xlsx;*.xlsm"
        FileDialog.Title = resManager.GetString("SelectPartsListExcelFile")
        FileDialog.FileName = String.Empty
        If FileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            If FileDialog.FileName <> String.Empty Then
                selectedFileName = FileDialog.FileName
                txtFileName.Text = selectedFileName
                ReadExcelFile()
            End If
        End If
        If LVBOM.Items.Count > 0 Then
            ButtInsertAll.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the list view from the first worksheet. The row at the start row number creates the
    ''' columns and locates the code and quantity columns. Later rows, or that row as well when
    ''' there is no header, become the items, and the columns are then sized. Any failure after
    ''' Excel starts shows one invalid-file message, and the Finally block closes the workbook and
    ''' quits Excel on every path.
    ''' </summary>
    Private Sub ReadExcelFile()
        Dim xlApp As Object = Nothing
        Dim xlWorkBook As Object = Nothing
        Dim xlWorkSheet As Object = Nothing
        Dim totalWidth As Integer
        LVBOM.View = System.Windows.Forms.View.Details
        LVBOM.Items.Clear()
        Dim codeColumnIndex As Integer = -1
        Dim rowIndex As Integer
        Dim colIndex As Integer
        Dim rowArray As System.Array
        Dim rowRange As Microsoft.Office.Interop.Excel.Range
        Dim startRow As Integer
        Dim rowValues() As String
        Dim usedRange As Microsoft.Office.Interop.Excel.Range
        Dim extraWidth As Integer

        Try
            Try
                ' CreateObject starts Excel through COM; if that fails the read stops here,
                ' leaving the item list already cleared above.
                xlApp = CreateObject("Excel.Application")
            Catch ex As System.Exception
                MsgBox(resManager.GetString("CouldNotOpenExcel") & Environment.NewLine & ex.Message, MsgBoxStyle.Critical, Me.Text)
                Exit Sub
            End Try

            xlWorkBook = xlApp.Workbooks.Open(selectedFileName.Trim())
            xlWorkSheet = xlWorkBook.Worksheets.Item(1)
            usedRange = xlWorkSheet.UsedRange

            LVBOM.Items.Clear()
            LVBOM.Columns.Clear()
            ' Both column trackers restart for this file; usedColumnNumber has to be zero before
            ' the header row is converted, because ConvertArraytoStringArray adds to it.
            usedColumnNumber = 0
            QTYColumnNo = 0

            ' An empty box means row 1.
            If TxtStartingRowNo.Text <> "" Then
                startRow = CInt(TxtStartingRowNo.Text)
            Else
                startRow = 1
            End If

            ' Row indexes go through the used range, so they count from its first row and equal
            ' sheet row numbers only when the used range starts at row 1. The value of a one-row
            ' range is a 1-based two-dimensional array with row index 1.
            rowRange = usedRange.EntireRow(startRow)
            rowArray = rowRange.Cells.Value
            ' Nothing comes back when the row holds no values, in which case no columns are
            ' created and the read ends with the could-not-retrieve message.
            rowValues = ConvertArraytoStringArray(rowArray, startRow)
            If rowValues IsNot Nothing Then
                For colIndex = 0 To rowValues.Length - 1
                    If rowValues(colIndex) IsNot Nothing Then
                        If rowValues(colIndex) <> String.Empty Then
                            ' Blank header cells add no column.
                            LVBOM.Columns.Add(rowValues(colIndex))
                            ' Header matching upper-cases the cell. The localized part number,
                            ' model code and quantity strings are upper-cased first.
                            If Not IsSearchByModelCode Then
                                If rowValues(colIndex).ToUpperInvariant() = "PART NUMBER" Or rowValues(colIndex).ToUpperInvariant() = "PARTNUMBER" Or rowValues(colIndex).ToUpperInvariant() = resManager.GetString("PartNumber").ToUpperInvariant() Then
                                    ' If several headers match, the last one wins.
                                    codeColumnIndex = colIndex
                                End If
                            Else
                                If rowValues(colIndex).ToUpperInvariant() = "MODEL CODE" Or rowValues(colIndex).ToUpperInvariant() = "MODELCODE" Or rowValues(colIndex).ToUpperInvariant() = resManager.GetString("ModelCode").ToUpperInvariant() Then
                                    codeColumnIndex = colIndex
                                End If
                            End If
                            If rowValues(colIndex).ToUpperInvariant() = "QTY" Or rowValues(colIndex).ToUpperInvariant() = resManager.GetString("Quantity").ToUpperInvariant() Or rowValues(colIndex).ToUpperInvariant() = "Quantity".ToUpperInvariant() Then
                                ' Stored 1-based to match the column numbers the user types; QTY
                                ' in the third header cell gives 3.
                                QTYColumnNo = colIndex + 1
                            End If
                        End If
                    End If
                Next
            End If

            ' The found column is written back in the form the box already uses: as a number when
            ' it starts with a digit, otherwise as a letter. Index 2 becomes "3" or Chr(67) = "C".
            ' The letter form only reaches Z, so later columns are written as numbers.
            If codeColumnIndex <> -1 Then
                If Char.IsDigit(CChar(TxtModelCode.Text)) Or codeColumnIndex >= 26 Then
                    TxtModelCode.Text = CStr(codeColumnIndex + 1)
                Else
                    TxtModelCode.Text = CStr(Chr(codeColumnIndex + 1 + 64))
                End If
            End If

            ' With a header, data starts on the row after it. Without one, the start row itself is
            ' data, and the columns built from it are hidden by HeaderStyle None.
            If ChkHeader.Checked Then
                LVBOM.HeaderStyle = ColumnHeaderStyle.Clickable
                ' Rows that convert to Nothing have no values and are skipped, so list positions
                ' can differ from sheet rows.
                For rowIndex = startRow + 1 To usedRange.Rows.Count
                    rowRange = usedRange.EntireRow(rowIndex)
                    rowArray = rowRange.Cells.Value
                    rowValues = ConvertArraytoStringArray(rowArray, rowIndex)
                    If rowValues IsNot Nothing Then
                        LVBOM.Items.Add(New ListViewItem(rowValues))
                    End If
                Next
            Else
                LVBOM.HeaderStyle = ColumnHeaderStyle.None
                For rowIndex = startRow To usedRange.Rows.Count
                    rowRange = usedRange.EntireRow(rowIndex)
                    rowArray = rowRange.Cells.Value
                    rowValues = ConvertArraytoStringArray(rowArray, rowIndex)
                    If rowValues IsNot Nothing Then
                        LVBOM.Items.Add(New ListViewItem(rowValues))
                    End If
                Next
            End If

            ' Each column is fitted to its content but kept at least 6 pixels per header
            ' character, so a 10-character header is at least 60 wide.
            If LVBOM.Columns.Count > 0 Then
                rowIndex = 0
                For rowIndex = 0 To LVBOM.Columns.Count - 1
                    LVBOM.Columns(rowIndex).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
                    If LVBOM.Columns(rowIndex).Width < LVBOM.Columns(rowIndex).Text.Length * 6 Then
                        LVBOM.Columns(rowIndex).Width = LVBOM.Columns(rowIndex).Text.Length * 6
                    End If
                    totalWidth = totalWidth + LVBOM.Columns(rowIndex).Width
                Next
                ' Leftover width, less 5, is shared equally: a 600-wide list with 420 used over 4
                ' columns gives CInt(175 / 4) = CInt(43.75) = 44 more per column.
                If totalWidth < LVBOM.Width Then
                    extraWidth = CInt((LVBOM.Width - totalWidth - 5) / LVBOM.Columns.Count)
                    rowIndex = 0
                    For rowIndex = 0 To LVBOM.Columns.Count - 1
                        LVBOM.Columns(rowIndex).Width = LVBOM.Columns(rowIndex).Width + extraWidth
                    Next
                End If
            Else
                ' No columns means the start row was empty or its values could not be read.
                MsgBox(resManager.GetString("InvalidPartListFileCouldNotRetriveData"), MsgBoxStyle.OkOnly, Me.Text)
            End If
        Catch ex As System.Exception
            ' Any Excel or conversion error lands here with a single generic message, and the list
            ' may already be partly filled.
            MsgBox(resManager.GetString("InvalidPartListFile"), MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' Cleanup runs whether the read succeeded or failed, closing the workbook and asking
            ' the Excel instance started above to quit.
            If xlWorkBook IsNot Nothing Then
                xlWorkBook.Close()
                xlWorkBook = Nothing
            End If
            If xlWorkSheet IsNot Nothing Then
                xlWorkSheet = Nothing
            End If
            If xlApp IsNot Nothing Then
                xlApp.Quit()
                xlApp = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Turns a one-row value array into strings for a list item, or returns Nothing when the row
    ''' holds no values. The count of leading non-empty cells is added to usedColumnNumber, which is
    ''' then capped at oArr.Length. A header with 4 filled cells, starting from 0, gives 4, and the
    ''' result then has usedColumnNumber + 1 slots because ReDim takes the upper bound. Cells that
    ''' are Nothing stay Nothing and cells with empty text become empty strings. Any exception, such
    ''' as a Nothing array, returns Nothing.
    ''' </summary>
    Private Function ConvertArraytoStringArray(ByRef oArr As System.Array, ByVal rowNo As Integer) As String()
        Dim colIndex As Integer
        Dim hasData As Boolean
        Dim values() As String
        Try
            ' Counting stops at the first cell that is Nothing.
            For colIndex = 1 To oArr.Length
                If oArr(1, colIndex) Is Nothing Then
                    Exit For
                End If
                usedColumnNumber = usedColumnNumber + 1
            Next
            If usedColumnNumber > oArr.Length Then
                usedColumnNumber = oArr.Length
            End If
            ReDim values(usedColumnNumber)
            hasData = False
            For colIndex = 1 To usedColumnNumber
                If oArr(1, colIndex) IsNot Nothing Then
                    If Convert.ToString(oArr(1, colIndex)) <> String.Empty Then
                        values(colIndex - 1) = oArr(1, colIndex).ToString()
                    Else
                        values(colIndex - 1) = String.Empty
                    End If
                    ' Any cell that is not Nothing marks the row as having data, even when its
                    ' text is empty.
                    hasData = True
                End If
            Next
            If hasData Then
                Return values
            End If
            Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Converts a 1-based column number to its letter name, up to two letters. Math.DivRem splits
    ''' the number by 26, so 5 gives "E" and 28 gives quotient 1, remainder 2, which is "AB". An
    ''' exact multiple borrows one from the quotient, so 26 gives "Z" and 52 gives "AZ". The
    ''' two-letter form reaches 702, which is "ZZ", and numbers below 1 give an empty string.
    ''' </summary>
    Public Function ColumnNameFromIndex(ByVal vNumber As Object) As String
        Dim columnName As String
        Dim quotient As Integer
        Dim remainder As Integer
        If vNumber < 1 Then
            Return String.Empty
        Else
            columnName = String.Empty
            quotient = Math.DivRem(CInt(vNumber), 26, remainder)
            If quotient > 0 Then
                If remainder = 0 Then
                    If quotient > 1 Then
                        columnName = Chr(64 + quotient - 1) & "Z"
                    Else
                        columnName = "Z"
                    End If
                Else
                    columnName = Chr(64 + quotient) & Chr(64 + remainder)
                End If
            Else
                columnName = Chr(64 + vNumber)
            End If
            Return columnName
        End If
    End Function

    ''' <summary>
    ''' Inserts the selected row's symbol once per its quantity. The code column comes from the
    ''' column box, as a number or a letter, and is checked against the list's column count. Each
    ''' successful insert turns the row pale green and refreshes the symbol's displayed properties.
    ''' The first failure turns the row red and stops the remaining copies. The form is hidden
    ''' during insertion so the user can work in the drawing.
    ''' </summary>
    Private Sub ButtInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtInsert.Click
        Dim symbolId As ObjectId
        Dim insertX As Double
        Dim insertY As Double
        Dim columnNo As Integer
        Dim modelCode As String
        Dim secondValue As String
        Dim thirdValue As String
        Dim fourthValue As String
        Dim doc As Document
        Dim quantity As Integer
        Dim count As Integer
        Dim symbolProp As HyDrawCAD_InsertSymbol.SymbolProperty

        If LVBOM.Items.Count = 0 Then
            MsgBox(resManager.GetString("NoItemToInsert"), MsgBoxStyle.OkOnly, Me.Text)
        Else
            columnNo = 0
            If TxtModelCode.Text <> String.Empty Then
                ' A leading digit means a column number. Otherwise the upper-cased first
                ' character's code minus 64 gives the letter's position, so "c" becomes "C", and
                ' 67 - 64 = 3; only the first letter counts.
                If Char.IsDigit(CChar(TxtModelCode.Text)) Then
                    columnNo = CInt(TxtModelCode.Text)
                Else
                    columnNo = AscW(TxtModelCode.Text.ToUpper()) - 64
                End If
            End If

            ' Only the first selected item is used.
            If LVBOM.SelectedItems.Count = 0 Then
                MsgBox(resManager.GetString("SelectItemToInsert"), MsgBoxStyle.OkOnly, Me.Text)
            Else
                If TxtModelCode.Text = String.Empty Then
                    If IsSearchByModelCode Then
                        MsgBox(resManager.GetString("EnterModelCodeColumnNumber"), MsgBoxStyle.OkOnly, Me.Text)
                    Else
                        MsgBox(resManager.GetString("EnterPartNumberColumnNumber"), MsgBoxStyle.OkOnly, Me.Text)
                    End If
                Else
                    If columnNo <= 0 Or columnNo > LVBOM.Columns.Count Then
                        If IsSearchByModelCode Then
                            MsgBox(resManager.GetString("EnterValidModelCodeColumnNumber"), MsgBoxStyle.OkOnly, Me.Text)
                        Else
                            MsgBox(resManager.GetString("EnterValidPartNumberColumnNumber"), MsgBoxStyle.OkOnly, Me.Text)
                        End If
                    Else
                        modelCode = String.Empty
                        secondValue = String.Empty
                        fourthValue = String.Empty
                        thirdValue = String.Empty
                        ' Column 1 is the item's own text, and later columns are subitems at
                        ' columnNo - 1, which lines up because subitem 0 is the item text.
                        If columnNo = 1 Then
                            If LVBOM.SelectedItems(0).Text = String.Empty Then
                                Exit Sub
                            End If
                            modelCode = LVBOM.SelectedItems(0).Text.Trim()
                        Else
                            If TxtModelCode.Text <> String.Empty And columnNo <= LVBOM.Columns.Count Then
                                modelCode = LVBOM.SelectedItems(0).SubItems(columnNo - 1).Text.Trim()
                            Else
                                If IsSearchByModelCode Then
                                    MsgBox(resManager.GetString("EnterModelCodeColumnNumber"), MsgBoxStyle.OkOnly, Me.Text)
                                Else
                                    MsgBox(resManager.GetString("EnterPartNumberColumnNumber"), MsgBoxStyle.OkOnly, Me.Text)
                                End If
                                Exit Sub
                            End If
                        End If

                        If modelCode = String.Empty Then
                            If IsSearchByModelCode Then
                                MsgBox(resManager.GetString("ModelCodeIsEmpty"), MsgBoxStyle.OkOnly, Me.Text)
                            Else
                                MsgBox(resManager.GetString("PartNumberIsEmpty"), MsgBoxStyle.OkOnly, Me.Text)
                            End If
                        Else
                            If modelCode <> String.Empty Then
                                Try
                                    Me.Visible = False
                                    doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                                    quantity = 1
                                    ' Without a quantity column the row inserts once. A quantity
                                    ' that CInt cannot convert throws into the empty Catch, which
                                    ' ends the insert, and Finally shows the form again.
                                    If QTYColumnNo = 1 Then
                                        quantity = CInt(LVBOM.SelectedItems(0).Text.Trim())
                                    ElseIf QTYColumnNo > 1 Then
                                        quantity = CInt(LVBOM.SelectedItems(0).SubItems(QTYColumnNo - 1).Text.Trim())
                                    End If
                                    For count = 1 To quantity
                                        ' True asks the inserter to prompt for each copy's
                                        ' insertion point, and the row's list index is passed for
                                        ' log messages.
                                        If InsertSymbol(modelCode, insertX, insertY, symbolId, True, LVBOM.SelectedItems(0).Index) Then
                                            LVBOM.SelectedItems(0).BackColor = System.Drawing.Color.PaleGreen
                                            symbolProp = New HyDrawCAD_InsertSymbol.SymbolProperty(doc)
                                            symbolProp.UpdateAllDisplayPropertyValue(symbolId)
                                            symbolProp = Nothing
                                        Else
                                            LVBOM.SelectedItems(0).BackColor = System.Drawing.Color.Red
                                            Exit For
                                        End If
                                    Next
                                    ' Called after the copy loop whether or not the inserts
                                    ' succeeded, before Finally shows the form again.
                                    HyDrawCAD_CommonFunction.MiscMethods.acedPostCommandPrompt()
                                Catch ex As System.Exception
                                Finally
                                    Me.Visible = True
                                End Try
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Inserts every list row, each as many times as its quantity, and lays the symbols out in the
    ''' drawing. The first successful symbol is placed at a picked point and anchors the layout: its
    ''' extents' max point is the anchor, its height starts the row height, and xMax sets the wrap
    ''' limit. Each later copy takes a picked point or the Automatic keyword, which then stays on
    ''' for the rest of the run. Rows turn green or red, problems go to the log, and the form
    ''' disposes itself only if everything went in.
    ''' </summary>
    Private Sub ButtInsertAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtInsertAll.Click
        Dim leftCorner As Point3d
        Dim maxHeight As Double
        Dim prevHeight As Double
        Dim symbolId As ObjectId
        Dim insertX As Double
        Dim insertY As Double
        Dim doc As Document
        Dim allInserted As Boolean
        Dim isAutomatic As Boolean
        Dim columnNo As Integer
        Dim ed As Editor
        Dim firstInserted As Boolean
        Dim rowIndex As Integer
        Dim xMax As Double
        Dim oSettings As HyDrawCAD2021_Utility.Settings
        Dim symbolProp As HyDrawCAD_InsertSymbol.SymbolProperty
        Dim promptOpts As PromptPointOptions
        Dim promptRes As PromptPointResult
        Dim modelCode As String
        Dim secondValue As String
        Dim quantity As Integer
        Dim thirdValue As String
        Dim fourthValue As String
        Dim count As Integer

        If LVBOM.Items.Count = 0 Then
            MsgBox(resManager.GetString("NoItemToInsert"), MsgBoxStyle.OkOnly, Me.Text)
        Else
            columnNo = 0
            If TxtModelCode.Text <> String.Empty Then
                If Char.IsDigit(CChar(TxtModelCode.Text)) Then
                    columnNo = CInt(TxtModelCode.Text)
                Else
                    ' Uses the same column parsing as the single insert; a column below 1,
                    ' including one from an empty box, clears the box and stops.
                    columnNo = AscW(TxtModelCode.Text.ToUpper()) - 64
                End If
            End If

            If columnNo <= 0 Then
                MsgBox(resManager.GetString("EnterValidColumnNumber"), MsgBoxStyle.OkOnly, Me.Text)
                TxtModelCode.Text = String.Empty
            Else
                If TxtModelCode.Text = String.Empty Then
                    If IsSearchByModelCode Then
                        MsgBox(resManager.GetString("EnterModelCodeColumnNumber"), MsgBoxStyle.OkOnly, Me.Text)
                    Else
                        MsgBox(resManager.GetString("EnterPartNumberColumnNumber"), MsgBoxStyle.OkOnly, Me.Text)
                    End If
                Else
                    If columnNo > LVBOM.Columns.Count Then
                        If IsSearchByModelCode Then
                            MsgBox(resManager.GetString("EnterValidModelCodeColumnNumber"), MsgBoxStyle.OkOnly, Me.Text)
                        Else
                            MsgBox(resManager.GetString("EnterValidPartNumberColumnNumber"), MsgBoxStyle.OkOnly, Me.Text)
                        End If
                    Else
                        ' Disabling the buttons and hiding the form keep the user in the drawing
                        ' prompts until the loop ends, and the buttons are enabled again
                        ' afterwards.
                        ButtCancel.Enabled = False
                        ButtInsert.Enabled = False
                        ButtInsertAll.Enabled = False
                        Me.Visible = False
                        allInserted = True
                        doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                        ed = doc.Editor
                        ' The starting value of 100 is replaced once the first symbol is placed,
                        ' and only automatic placement reads xMax, which cannot happen before
                        ' that.
                        xMax = 100
                        firstInserted = False
                        isAutomatic = False
                        ' The drawing unit in these settings decides the wrap distance below.
                        oSettings = HyDrawCAD2021_Utility.CUtility.ReadData(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
                        symbolProp = New HyDrawCAD_InsertSymbol.SymbolProperty(doc)

                        ' isAutomatic, firstInserted, leftCorner and both heights carry over from
                        ' row to row, so the layout continues across rows instead of restarting
                        ' for each one.
                        For rowIndex = 0 To LVBOM.Items.Count - 1
                            modelCode = String.Empty
                            secondValue = String.Empty
                            fourthValue = String.Empty
                            thirdValue = String.Empty
                            If columnNo = 1 Then
                                modelCode = LVBOM.Items(rowIndex).Text.Trim()
                            ElseIf TxtModelCode.Text <> String.Empty And columnNo <= LVBOM.Columns.Count And columnNo > 0 Then
                                modelCode = LVBOM.Items(rowIndex).SubItems(columnNo - 1).Text.Trim()
                            End If

                            ' Log row numbers are list positions plus one, and list positions
                            ' count only the sheet rows that had values.
                            If modelCode = String.Empty Then
                                If IsSearchByModelCode Then
                                    AddLogText("Row No. " & CStr(rowIndex + 1) & " : " & resManager.GetString("ModelCodeIsEmpty"))
                                Else
                                    AddLogText("Row No. " & CStr(rowIndex + 1) & " : " & resManager.GetString("PartNumberIsEmpty"))
                                End If
                                LVBOM.Items(rowIndex).BackColor = System.Drawing.Color.Red
                                allInserted = False
                            Else
                                quantity = 1
                                ' A quantity that cannot be converted becomes 0, so the copy loop
                                ' below does not run for this row; the row is marked red and
                                ' logged.
                                Try
                                    If QTYColumnNo = 1 Then
                                        quantity = CInt(LVBOM.Items(rowIndex).Text.Trim())
                                    ElseIf QTYColumnNo > 1 Then
                                        quantity = CInt(LVBOM.Items(rowIndex).SubItems(QTYColumnNo - 1).Text.Trim())
                                    End If
                                Catch ex As System.Exception
                                    quantity = 0
                                    AddLogText("Row No. " & CStr(rowIndex + 1) & " : " & ex.Message)
                                    LVBOM.Items(rowIndex).BackColor = System.Drawing.Color.Red
                                    allInserted = False
                                End Try

                                For count = 1 To quantity
                                    ' The first successful symbol of the whole run is placed at a
                                    ' picked point and becomes the anchor; if it fails, the next
                                    ' row tries again as the first.
                                    If Not firstInserted Then
                                        If InsertSymbol(modelCode, insertX, insertY, symbolId, True, rowIndex) Then
                                            LVBOM.Items(rowIndex).BackColor = System.Drawing.Color.PaleGreen
                                            symbolProp.UpdateAllDisplayPropertyValue(symbolId)
                                            GetSybmolInsertionData(doc, symbolId, leftCorner, maxHeight)
                                            ' The wrap limit lies a fixed distance to the right of
                                            ' the first symbol's max X: 10 drawing units for
                                            ' metric, or the rounded value below for imperial. A
                                            ' metric anchor at X 40 gives an xMax of 50.
                                            If oSettings.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kImperial Then
                                                xMax = leftCorner.X + Math.Round(0.3937007874015748, 6)
                                            Else
                                                xMax = leftCorner.X + 10
                                            End If
                                            firstInserted = True
                                        Else
                                            LVBOM.Items(rowIndex).BackColor = System.Drawing.Color.Red
                                            allInserted = False
                                            Exit For
                                        End If
                                    Else
                                        If Not isAutomatic Then
                                            ' Later copies prompt for the next point and offer the
                                            ' Automatic keyword as the default.
                                            promptOpts = New PromptPointOptions(vbLf & resManager.GetString("SpecifyNextInsertionPointOr") & " ")
                                            promptOpts.Keywords.Add(resManager.GetString("Automatic"))
                                            promptOpts.Keywords.Default = resManager.GetString("Automatic")
                                            promptRes = ed.GetPoint(promptOpts)
                                            ' Any status other than a point or a keyword, such as
                                            ' a cancel, abandons only the remaining copies of this
                                            ' row; the next row prompts again.
                                            If promptRes.Status <> PromptStatus.OK And promptRes.Status <> PromptStatus.Keyword Then
                                                Exit For
                                            End If
                                            ' Choosing Automatic switches the mode for the rest of
                                            ' the run. This first automatic symbol is inserted at
                                            ' the anchor and then moved, with the running
                                            ' maxHeight passed as the previous height.
                                            If promptRes.Status = PromptStatus.Keyword Then
                                                isAutomatic = True
                                                insertX = leftCorner.X
                                                insertY = leftCorner.Y
                                                If InsertSymbol(modelCode, insertX, insertY, symbolId, False, rowIndex) Then
                                                    LVBOM.Items(rowIndex).BackColor = System.Drawing.Color.PaleGreen
                                                    RelocateSybmol(doc, symbolId, xMax, leftCorner, maxHeight, symbolProp, maxHeight)
                                                    symbolProp.UpdateAllDisplayPropertyValue(symbolId)
                                                    GetSybmolInsertionData(doc, symbolId, leftCorner, prevHeight)
                                                Else
                                                    LVBOM.Items(rowIndex).BackColor = System.Drawing.Color.Red
                                                    allInserted = False
                                                    Exit For
                                                End If
                                            ElseIf promptRes.Status = PromptStatus.OK Then
                                                ' A picked point places the symbol there and leaves
                                                ' the anchor unchanged, so later automatic placement
                                                ' still continues from the first symbol or the last
                                                ' automatic one.
                                                insertX = promptRes.Value.X
                                                insertY = promptRes.Value.Y
                                                If InsertSymbol(modelCode, insertX, insertY, symbolId, False, rowIndex) Then
                                                    LVBOM.Items(rowIndex).BackColor = System.Drawing.Color.PaleGreen
                                                    symbolProp.UpdateAllDisplayPropertyValue(symbolId)
                                                Else
                                                    LVBOM.Items(rowIndex).BackColor = System.Drawing.Color.Red
                                                    allInserted = False
                                                    Exit For
                                                End If
                                            End If
                                        Else
                                            ' In automatic mode the symbol is inserted at the
                                            ' anchor without a prompt. RelocateSybmol then moves
                                            ' it beside the previous symbol, and prevHeight is
                                            ' refreshed from its extents for the next one.
                                            insertX = leftCorner.X
                                            insertY = leftCorner.Y
                                            If InsertSymbol(modelCode, insertX, insertY, symbolId, False, rowIndex) Then
                                                LVBOM.Items(rowIndex).BackColor = System.Drawing.Color.PaleGreen
                                                RelocateSybmol(doc, symbolId, xMax, leftCorner, maxHeight, symbolProp, prevHeight)
                                                symbolProp.UpdateAllDisplayPropertyValue(symbolId)
                                                GetSybmolInsertionData(doc, symbolId, leftCorner, prevHeight)
                                            Else
                                                LVBOM.Items(rowIndex).BackColor = System.Drawing.Color.Red
                                                allInserted = False
                                                Exit For
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        Next

                        symbolProp = Nothing
                        HyDrawCAD_CommonFunction.MiscMethods.acedPostCommandPrompt()
                        ButtCancel.Enabled = True
                        ButtInsert.Enabled = True
                        ButtInsertAll.Enabled = True
                        ' Disposing on full success also clears myInstance through the Disposed
                        ' handler; otherwise the form comes back so the red rows and the log can
                        ' be inspected.
                        If allInserted Then
                            Me.Dispose()
                        Else
                            Me.Visible = True
                            ButtInsert.Enabled = True
                            ButtInsertAll.Enabled = True
                            ButtCancel.Enabled = True
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads a placed block reference's geometric extents and returns their max point through
    ''' LeftConrner and their height through MaxHeight: extents from (2,1) to (6,4) give (6,4) and
    ''' 3. On any error the transaction is aborted and both outputs keep their incoming values.
    ''' </summary>
    Private Sub GetSybmolInsertionData(ByVal acDoc As Document, ByVal SymbolID As ObjectId, ByRef LeftConrner As Point3d, ByRef MaxHeight As Double)
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try
            Dim symbolRef As BlockReference
            Dim extents As Extents3d
            Try
                symbolRef = acTrans.GetObject(SymbolID, OpenMode.ForRead)
                extents = symbolRef.GeometricExtents
                MaxHeight = extents.MaxPoint.Y - extents.MinPoint.Y
                LeftConrner = symbolRef.GeometricExtents.MaxPoint
                acTrans.Commit()
            Catch ex As Exception
                acTrans.Abort()
            End Try
        Finally
            acTrans.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Moves a freshly inserted symbol so that its extents' min corner sits beside the previous
    ''' symbol: 0.25 right of LeftConrner.X, at LeftConrner.Y minus prevHeight, which is the
    ''' previous symbol's bottom. If its right edge would pass xMax, it goes to X 0 and up by
    ''' MaxHeight + 0.25. With previous extents (0,0)-(4,3) and an xMax of 14, a symbol 2 wide lands
    ''' at (4.25, 0). A symbol 10 wide would reach 14.25, so it wraps to (0, 3.25).
    ''' </summary>
    Private Sub RelocateSybmol(ByVal acDoc As Document, ByVal SymbolID As ObjectId, ByVal xMax As Double, ByRef LeftConrner As Point3d, ByRef MaxHeight As Double, ByVal symbolProp As HyDrawCAD_InsertSymbol.SymbolProperty, ByVal prevHeight As Double)
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try
            Dim symbolRef As BlockReference
            Dim displacement As Matrix3d
            Dim extents As Extents3d
            Dim symbolHeight As Double
            Dim newPosition As Point3d
            Dim newX As Double
            Dim newY As Double
            Dim symbolWidth As Double
            Try
                symbolRef = acTrans.GetObject(SymbolID, OpenMode.ForWrite)
                extents = symbolRef.GeometricExtents
                symbolWidth = extents.MaxPoint.X - extents.MinPoint.X
                symbolHeight = extents.MaxPoint.Y - extents.MinPoint.Y
                newX = LeftConrner.X
                newY = LeftConrner.Y - prevHeight
                newX += 0.25
                ' MaxHeight reaches the caller by reference and stays the tallest symbol height
                ' seen so far, which is what the wrap step climbs by.
                If MaxHeight < symbolHeight Then
                    MaxHeight = symbolHeight
                End If
                If newX + symbolWidth > xMax Then
                    newX = 0
                    newY = newY + MaxHeight + 0.25
                End If
                newPosition = New Point3d(newX, newY, 0)
                ' The move is a displacement from the current min corner to the target, so the
                ' block's own insertion base does not affect where it ends up.
                displacement = Matrix3d.Displacement(extents.MinPoint.GetVectorTo(newPosition))
                symbolRef.TransformBy(displacement)
                ' The balloon redraw runs in the same transaction, before the commit.
                symbolProp.ReDrawSymbolsBalloons(acTrans, symbolRef, True, True)
                acTrans.TransactionManager.QueueForGraphicsFlush()
                ' The max point passed back is the moved symbol's new one and serves as the anchor
                ' for the next placement.
                LeftConrner = symbolRef.GeometricExtents.MaxPoint
                acTrans.Commit()
            Catch ex As Exception
                acTrans.Abort()
            End Try
        Finally
            acTrans.Dispose()
        End Try
        ' The screen is updated after the transaction is disposed, even when the move was aborted.
        acDoc.Editor.UpdateScreen()
    End Sub

    ''' <summary>
    ''' Appends to the shared log text with a blank line between entries; the first entry is stored
    ''' on its own.
    ''' </summary>
    Private Sub AddLogText(ByVal LogText As String)
        If Log.LogText <> "" Then
            Log.LogText = Log.LogText & vbCrLf & vbCrLf & LogText
        Else
            Log.LogText = LogText
        End If
    End Sub

    ''' <summary>
    ''' Resolves a model code or part number to one symbol drawing and inserts it, returning True
    ''' and the new object's id on success. Several matching symbols open a chooser, and an empty
    ''' choice cancels. A library id of 0 falls back to the library named Hydraulic Symbols. The
    ''' library row gives the menu data and symbol folders, and the symbol details give the folder,
    ''' application and component type for CInsertSymbol. Lookup failures are logged with the row
    ''' number, while a failed insertion shows its error message.
    ''' </summary>
    Private Function InsertSymbol(ByVal modelCode As String, ByVal x As Double, ByVal y As Double, ByRef SymbolId As ObjectId, ByVal oAskInsertionPoint As Boolean, ByVal RowNumber As Integer) As Boolean
        Dim componentTypeId As Integer
        Dim databaseName As String
        Dim compData As New HyDrawCAD_DataInterface.ComponentData
        Dim libraryName As String
        Dim genData As HyDrawCAD_DataInterface.HyDrawGenData
        Dim symLibData As HyDrawCAD_DataInterface.SymbolLibraryData
        Dim libraryId As Integer
        Dim menuDataPath As String
        Dim dtSymbolDetails As System.Data.DataTable
        Dim util As HyDrawCAD2021_Utility.CUtility
        Dim libraryPath As String
        Dim drawingFolderPath As String
        Dim errorMessage As String
        Dim symbolFolder As String
        Dim symbolsPath As String
        Dim tempValue As String
        Dim drawingName As String
        Dim applicationId As Integer
        Dim dtSymbols As New System.Data.DataTable
        Dim frmSelectSymbol As FSelectSymbol
        Dim symbolIndex As Integer
        Dim oInsertSymbol As HyDrawCAD_InsertSymbol.CInsertSymbol
        Dim detailIndex As Integer

        If IsSearchByModelCode Then
            dtSymbols = compData.GetSymbolNamesFromModelCode(modelCode)
        Else
            dtSymbols = compData.GetSymbolNamesFromPartNumber(modelCode)
        End If
        errorMessage = String.Empty

        If dtSymbols.Rows.Count = 0 Then
            If IsSearchByModelCode Then
                AddLogText("Row No. " & CStr(RowNumber + 1) & " : " & resManager.GetString("ModelCode") & " '" & modelCode & "' " & resManager.GetString("DoesNotExistsInTheLibraryOrNoSymboIIsLinkedWithIt"))
            Else
                AddLogText("Row No. " & CStr(RowNumber + 1) & " : " & resManager.GetString("PartNumber") & " '" & modelCode & "' " & resManager.GetString("DoesNotExistsInTheLibraryOrNoSymboIIsLinkedWithIt"))
            End If
            compData.Dispose()
            Return False
        Else
            If dtSymbols.Rows.Count > 1 Then
                FSelectSymbol.SetResourceManager(resManager)
                frmSelectSymbol = New FSelectSymbol(dtSymbols, modelCode, IsSearchByModelCode)
                frmSelectSymbol.ShowDialog()
                drawingName = frmSelectSymbol.SelectedDrawingName()
                If drawingName <> String.Empty Then
                    ' The chosen name is matched back to its row to get the library; if nothing
                    ' matches, libraryId stays 0 and the fallback below applies.
                    For symbolIndex = 0 To dtSymbols.Rows.Count - 1
                        If dtSymbols.Rows(symbolIndex)("SymbolName").ToString() = drawingName Then
                            libraryId = Integer.Parse(CStr(dtSymbols.Rows(symbolIndex)("LibraryID")))
                            Exit For
                        End If
                    Next
                Else
                    compData.Dispose()
                    Return False
                End If
            Else
                drawingName = dtSymbols.Rows(0)("SymbolName").ToString()
                libraryId = Integer.Parse(CStr(dtSymbols.Rows(0)("LibraryID")))
            End If
            dtSymbols = Nothing

            genData = New HyDrawCAD_DataInterface.HyDrawGenData
            If libraryId = 0 Then
                libraryId = genData.GetLibraryID("Hydraulic Symbols")
            End If
            If libraryId = 0 Then
                AddLogText(resManager.GetString("TheSymbolDoesnotExistInYourLibrary"))
                genData.Dispose()
                compData.Dispose()
                Return False
            Else
                dtSymbols = genData.GetLibraryDetail(libraryId)
                util = New HyDrawCAD2021_Utility.CUtility
                databaseName = CStr(dtSymbols.Rows(0)("DatabaseName"))
                libraryPath = CStr(dtSymbols.Rows(0)("SymbolLibraryPath"))
                libraryName = CStr(dtSymbols.Rows(0)("LibraryName"))
                menuDataPath = String.Empty
                symbolsPath = String.Empty
                ' Subsystem libraries read from the shared subsystem data folder, and other
                ' libraries read from their own folder under the symbol library path.
                If dtSymbols.Rows(0)("IsSubSystem") = True Then
                    menuDataPath = util.SubSystemDataPath & "\MenuData\" & databaseName
                    symbolsPath = util.SubSystemDataPath & "\Symbols"
                Else
                    menuDataPath = util.SymbolLibraryPath & "\" & libraryPath & "\MenuData\" & databaseName
                    symbolsPath = util.SymbolLibraryPath & "\" & libraryPath & "\Symbols"
                End If
                dtSymbols = Nothing

                symLibData = New HyDrawCAD_DataInterface.SymbolLibraryData(menuDataPath)
                dtSymbolDetails = symLibData.GetSymbolDetailsByDrawingName(drawingName)
                symLibData.Dispose()
                symLibData = Nothing

                symbolFolder = String.Empty
                tempValue = String.Empty
                If dtSymbolDetails IsNot Nothing Then
                    ' Each detail row overwrites the previous values, so the last row supplies
                    ' them. A row that throws midway keeps whatever fields it set before the
                    ' error.
                    For detailIndex = 0 To dtSymbolDetails.Rows.Count - 1
                        Try
                            symbolFolder = CStr(dtSymbolDetails.Rows(detailIndex)("Path"))
                            applicationId = CInt(dtSymbolDetails.Rows(detailIndex)("ApplicationID"))
                            componentTypeId = CInt(util.isNullThenBlank(dtSymbolDetails.Rows(detailIndex)("ComponentTypeID")))
                        Catch ex As Exception
                        End Try
                    Next

                    oInsertSymbol = New HyDrawCAD_InsertSymbol.CInsertSymbol
                    ' The drawing folder repeats the symbol folder name with "dwg" appended, so
                    ' folder Valves gives Symbols\Valves\Valvesdwg.
                    drawingFolderPath = symbolsPath & "\" & symbolFolder & "\" & symbolFolder & "dwg"
                    oInsertSymbol.DrawingFolderPath = drawingFolderPath
                    oInsertSymbol.DrawingName = drawingName & ".dwg"
                    oInsertSymbol.SymbolType = genData.GetApplicationName(applicationId)
                    oInsertSymbol.ComponentType = compData.GetCompTypeFromCompTypeID(componentTypeId)
                    oInsertSymbol.AskInsertionPoint = oAskInsertionPoint
                    oInsertSymbol.InsertPointX = x
                    oInsertSymbol.InsertPointY = y
                    oInsertSymbol.DataLibrary = libraryName
                    oInsertSymbol.SymbolType = genData.GetApplicationName(applicationId)
                    If IsSearchByModelCode Then
                        oInsertSymbol.ModelCode = modelCode
                    Else
                        oInsertSymbol.PartNumber = modelCode
                    End If

                    ' The data objects are released before insertion; only the inserter and util
                    ' are still used after this.
                    genData.Dispose()
                    genData = Nothing
                    compData.Dispose()
                    compData = Nothing

                    ' On failure the inserter's error text is shown in a message box rather than
                    ' logged; on success the new id goes to UpdateActiveHyDrawSystem before True
                    ' is returned.
                    If Not oInsertSymbol.InsertSymbol(SymbolId, errorMessage, False) Then
                        MsgBox(errorMessage, MsgBoxStyle.OkOnly, DIALOGBOXCAPTION)
                        oInsertSymbol = Nothing
                        Return False
                    Else
                        oInsertSymbol = Nothing
                        HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(SymbolId)
                        util = Nothing
                        Return True
                    End If
                Else
                    util = Nothing
                    AddLogText(resManager.GetString("TheSymbolDoesnotExistInYourLibrary"))
                    genData.Dispose()
                    compData.Dispose()
                    Return False
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Matches one or more ASCII letters, in either case.
    ''' </summary>
    Private Function IsAlphabetic(ByVal str As String)
        Dim reg As New System.Text.RegularExpressions.Regex("^[a-zA-Z]+$")
        Return reg.IsMatch(str)
    End Function
    ''' <summary>
    ''' Accepts a column number or letters and rejects anything else. Clearing the box raises this
    ''' handler again with empty text, which passes.
    ''' </summary>
    Private Sub TxtColName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtModelCode.TextChanged
        If (TxtModelCode.Text.Trim() <> String.Empty) Then
            If (Not IsNumeric(TxtModelCode.Text)) Then
                If (IsAlphabetic(TxtModelCode.Text) = False) Then
                    MsgBox(resManager.GetString("EnterAValidColumnNumber"), MsgBoxStyle.OkOnly, DIALOGBOXCAPTION)
                    TxtModelCode.Text = String.Empty
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Releasing the single-instance reference lets GetInstance build a new form.
    ''' </summary>
    Private Sub fInsertfromBOM_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
        myInstance = Nothing
    End Sub
    ''' <summary>
    ''' Once enabled, Insert stays enabled when the selection is cleared; ButtInsert_Click covers
    ''' that with its own selection check.
    ''' </summary>
    Private Sub LVBOM_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LVBOM.SelectedIndexChanged
        If LVBOM.SelectedItems.Count > 0 Then
            ButtInsert.Enabled = True
        End If
    End Sub

    Private Sub fInsertfromBOM_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub

    ''' <summary>
    ''' Restores the header choice, then applies the default parts list format's start row and
    ''' column and the search mode. Setting ChkHeader.Checked can raise ChkHeader_CheckedChanged,
    ''' which relabels the row box and saves the setting again.
    ''' </summary>
    Private Sub fInsertfromBOM_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If My.Settings.IncludeHeader = True Then
            ChkHeader.Checked = True
        Else
            ChkHeader.Checked = False
        End If

        Dim oSettings As New HyDrawCAD2021_Utility.Settings
        oSettings = HyDrawCAD2021_Utility.CUtility.ReadData(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)

        LoadPartslistFormats()

        Dim format As Formats = Nothing
        Dim sDefaultFormat As String = String.Empty
        Dim customformats() As Formats = New Formats() {}
        ' Without readable formats the loop below sees an empty array and nothing is prefilled.
        If oPartsList IsNot Nothing AndAlso oPartsList.Lists("PartsList").Format IsNot Nothing Then
            sDefaultFormat = oPartsList.Lists("PartsList").DefaultFormat
            customformats = oPartsList.Lists("PartsList").Format
        End If

        ' The default format is found by name, ignoring surrounding spaces, and the first match
        ' wins.
        For i As Integer = 0 To customformats.Length - 1
            If customformats(i).Name.Trim = sDefaultFormat.Trim Then
                format = customformats(i)
                Exit For
            End If
        Next

        ' Only a format with a template path fills the boxes, and the column box accepts either a
        ' number or a letter.
        If format IsNot Nothing AndAlso Not format.TemplatePath = "" Then
            TxtStartingRowNo.Text = format.StartRow
            TxtModelCode.Text = format.StartColumn
        End If

        Dim oSearchCriteria As SearchCriteria = ReadSearchCriteriaXmlFile()
        ' Only the exact text PARTNUMBER switches to part number search; anything else, including
        ' a default from an unreadable file, keeps model code search.
        If oSearchCriteria.SearchUsing = "PARTNUMBER" Then
            IsSearchByModelCode = False
            Label2.Text = resManager.GetString("PartNumberColumnNumber")
        End If
        oSettings = Nothing

    End Sub

    ''' <summary>
    ''' Deserializes the search criteria file. Any error, such as a missing file, is swallowed and a
    ''' new default SearchCriteria is returned. Once the reader has opened, the inner Finally closes
    ''' it.
    ''' </summary>
    Private Function ReadSearchCriteriaXmlFile() As SearchCriteria
        Dim util As HyDrawCAD2021_Utility.CUtility
        Dim oSearchCriteria As New SearchCriteria
        util = New HyDrawCAD2021_Utility.CUtility
        Try
            Dim reader As System.IO.StreamReader
            Dim fileName As String
            Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(SearchCriteria))
            fileName = util.SearchCriteriaSettingsFile
            reader = Nothing
            reader = New System.IO.StreamReader(fileName)
            Try
                oSearchCriteria = CType(serializer.Deserialize(reader), SearchCriteria)
            Finally
                reader.Close()
            End Try
        Catch ex As System.Exception
        End Try
        Return oSearchCriteria
    End Function

    ''' <summary>
    ''' Fills oPartsList from the lists settings file. A deserialization error shows the no-format
    ''' message and leaves oPartsList unchanged, which is Nothing on first load. A file without
    ''' parts list formats shows the same message but keeps the settings it read.
    ''' </summary>
    Private Sub LoadPartslistFormats()
        Dim bf As New System.Xml.Serialization.XmlSerializer(GetType(ListSettings))

        Dim util As New HyDrawCAD2021_Utility.CUtility
        Dim fileName As String = util.ListsSettingsFile
        util = Nothing

        Dim reader As New System.IO.StreamReader(fileName)

        Try
            oPartsList = CType(bf.Deserialize(reader), ListSettings)
        Catch ex As System.Exception
            MsgBox(resManager.GetString("NoPartsListFormatExistsCreateAPartsListFormatAndTryAgain"), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        Finally
            reader.Close()
        End Try

        If oPartsList.Lists("PartsList").Format Is Nothing Then
            MsgBox(resManager.GetString("NoPartsListFormatExistsCreateAPartsListFormatAndTryAgain"), MsgBoxStyle.OkOnly, Nothing)
        End If

    End Sub
    ''' <summary>
    ''' Non-numeric text is cleared, while zero or negative numbers only get a warning and stay in
    ''' the box.
    ''' </summary>
    Private Sub TxtStartingRowNo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtStartingRowNo.TextChanged
        If (TxtStartingRowNo.Text.Trim() <> String.Empty) Then
            If (Not IsNumeric(TxtStartingRowNo.Text)) Then
                MsgBox(resManager.GetString("EnterAValidRowNumber"), MsgBoxStyle.OkOnly, DIALOGBOXCAPTION)
                TxtStartingRowNo.Text = String.Empty
            ElseIf (CDbl(TxtStartingRowNo.Text) <= 0) Then
                MsgBox(resManager.GetString("RowNoShouldBeGraterThanZero"), MsgBoxStyle.OkOnly, DIALOGBOXCAPTION)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The label says whether the row number points at a header or at the first data row, and the
    ''' choice is saved for the next session.
    ''' </summary>
    Private Sub ChkHeader_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkHeader.CheckedChanged
        If (ChkHeader.Checked = False) Then
            LblStRowNo.Text = resManager.GetString("PartListStartingRowAt")
            My.Settings.IncludeHeader = False
        Else
            LblStRowNo.Text = resManager.GetString("PartListHeaderRowAt")
            My.Settings.IncludeHeader = True
        End If
        My.Settings.Save()
    End Sub
    ''' <summary>
    ''' A disposed log window is replaced by a new one before it is shown modeless.
    ''' </summary>
    Private Sub BtnLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLog.Click
        If (oLog.IsDisposed = True Or oLog Is Nothing) Then
            oLog = New Log
        End If
        Application.ShowModelessDialog(oLog)
    End Sub

    ''' <summary>
    ''' Clearing the shared text means each new opening of this form starts with an empty log.
    ''' </summary>
    Private Sub fInsertfromBOM_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Log.LogText = ""
        If oLog IsNot Nothing Then
            If oLog.IsDisposed = False Then
                oLog.Close()
            End If
        End If
    End Sub
#End Region
End Class
