' Shows the design notes and item IDs of a set of selected drawing entities in a grid. The user
' can reorder or delete the rows, export them to an Excel workbook, or place them in model space
' as one or more AutoCAD tables. On Load the form reads a list-settings XML file, takes the
' default design-note format from it to build grid columns, alignments and column widths, and
' sorts rows by the first column with a text-then-number comparison. Inserting repeatedly prompts
' for a rectangle and fills a table until its height reaches the rectangle's, carrying the next
' unplaced grid row in a field across calls. A shared instance field keeps at most one form alive,
' and the shared resource manager must be set before any form is built.
Imports System.IO
Imports System.IO.Path
Imports Microsoft.Office.Interop
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Imports VB = Microsoft.VisualBasic
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports RenneRo
Imports ZalviNex2021_Utility
Imports ZalviNex_InsertSymbol

Imports System.Xml.Serialization
''' <summary>
''' Lifecycle: a caller sets the resource manager, asks GetInstance for a form and shows it. Load
''' fills and sorts the grid. Closing the form, whether after Insert, Cancel or an empty grid,
''' clears the shared instance so a new form can be created.
''' </summary>
Public Class FDesignNoteList

#Region "Variables"
    'create an instance of the resManager
    Private Shared resManager As ResManager
    ''' <summary>
    ''' Holds the one live form; set by GetInstance and cleared only in FormClosed.
    ''' </summary>
    Private Shared myInstance As FDesignNoteList
    ''' <summary>
    ''' Index of the next grid row not yet placed in a drawing table. ButtInsert_Click resets it to
    ''' 0, and each InsertDesignNoteList call advances it by the data rows that call placed.
    ''' </summary>
    Private noOfRowsCreated As Int16 = 1
    ''' <summary>
    ''' Length unit and text height chosen in InsertDesignNoteList from the drawing's settings. They
    ''' must be set before the table style is created or updated, since both style routines read
    ''' them.
    ''' </summary>
    Private DrawingUnit As ZalviNex2021_Utility.Settings.EnumDrawingLengthUnit
    Private textHeight As Double
    ''' <summary>
    ''' Format picked in ReadDesignNoteSettings, with its columns. CurrentFormat.Heading ("Above",
    ''' "Below", or anything else for no header) drives both the Excel layout and the drawing table
    ''' layout.
    ''' </summary>
    Private selectedColumns() As Columns = Nothing
    Private CurrentFormat As Formats = Nothing
    ''' <summary>
    ''' Deserialized list-settings file. It is left Nothing when the file cannot be read or has no
    ''' design-note list, which makes Load close the form.
    ''' </summary>
    Private oDesignNoteListSetting As ListSettings
    ''' <summary>
    ''' Maps "Key" plus the upper-cased internal column name to that column's alignment code (0
    ''' left, 1 center, 2 right). It is looked up by grid column Name, which equals the internal
    ''' name.
    ''' </summary>
    Private AlignmentHashTable As Hashtable
    ''' <summary>
    ''' Entities whose design notes are listed; read once during Load.
    ''' </summary>
    Private SelectedSymbolsId As ObjectIdCollection
    Private oSymbolProperty As SymbolProperty
    ''' <summary>
    ''' Column widths in drawing units, indexed by position in selectedColumns. InsertDesignNoteList
    ''' reads it by grid column index, so the two line up only while no format column has an empty
    ''' internal name.
    ''' </summary>
    Private oArrayofWidth() As Double
#End Region

#Region "SetResourceManager"
    ''' <summary>
    ''' Must be called before GetInstance: the constructor and almost every handler read resManager
    ''' for localized strings.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub
#End Region

#Region "Function to have only one instance of the form"
    ''' <summary>
    ''' Returns a new form only when none is alive and Nothing otherwise, so callers must test the
    ''' result before showing it. The form stays the single instance until FormClosed clears
    ''' myInstance.
    ''' </summary>
    Public Shared Function GetInstance(ByVal SymbolsId As ObjectIdCollection) As FDesignNoteList

        If myInstance Is Nothing Then
            myInstance = New FDesignNoteList(SymbolsId)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function
#End Region

#Region "constructor"
    ''' <summary>
    ''' Stores the selected entity IDs for Load, then localizes control texts and tooltips through
    ''' the shared resource manager.
    ''' </summary>
    Public Sub New(ByVal SymbolsId As ObjectIdCollection)
        InitializeComponent()
        SelectedSymbolsId = SymbolsId
        'Localize this dialog
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTip1)
    End Sub
#End Region

#Region "Cmd Export Click to Excel File"
    ''' <summary>
    ''' Any exception escaping the export, other than those it handles itself, is reported with one
    ''' generic localized message.
    ''' </summary>
    Private Sub cmdExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExport.Click
        Try
            ExporttoExcelFile()
        Catch
            MsgBox(resManager.GetString("ErrorOccurredWhileExportingDesignNoteListToExcel"), vbOKOnly, Me.Text)
        End Try
    End Sub
#End Region

#Region "Export the grid to excel file"
    ''' <summary>
    ''' create an excel file showing the result
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ExporttoExcelFile()

        ' Writes the grid into the first sheet of a hidden Excel instance, following the current
        ' format's header position, then asks for a file name and saves. Excel is quit whether or
        ' not the user saves.
        Dim X, intTop, intLeft, i As Integer

        '-----------Create a Excel Workbook---------------'
        Dim ExcelApp As Object
        Dim ExcelBook As Microsoft.Office.Interop.Excel.Workbook
        Dim ExcelRange As Microsoft.Office.Interop.Excel.Range
        Dim ExcelSheet As Microsoft.Office.Interop.Excel.Worksheet
        ' Excel is created through COM interop. The handle is typed Object, so the workbook calls
        ' below are resolved at run time.
        Try
            ExcelApp = New Microsoft.Office.Interop.Excel.Application
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message, vbOKOnly, Me.Text)
            Exit Sub
        End Try
        ExcelApp.Visible = False
        Try
            ' Turning alerts off keeps SaveAs from prompting, for example before overwriting an
            ' existing file. A failure to set it is ignored so the export continues.
            ExcelApp.DisplayAlerts = False
        Catch
        End Try

        ' A fresh Excel instance may have no workbook or no sheets, so one of each is ensured
        ' before sheet 1 is used.
        If ExcelApp.ActiveWorkbook Is Nothing Then
            ExcelApp.Workbooks.Add()
        End If
        If ExcelApp.ActiveWorkbook.Sheets.Count = 0 Then
            ExcelApp.ActiveWorkbook.Sheets.Add()
        End If

        ExcelSheet = ExcelApp.ActiveWorkbook.Sheets(1)
        ' Only A1:Z1000 is cleared before writing.
        ExcelSheet.Range("A1:Z1000").Clear()

        ExcelRange = ExcelSheet.Cells
        i = 1
        X = i
        ' Row placement, with Excel rows counted from 1. For "Above" the header goes in row 1 and
        ' data starts at row 2. For "Below" data fills rows 1..n and the header goes in row n+1,
        ' so 3 grid rows put the header in row 4. For "NoHeader" data starts at row 1 and no
        ' header is written.
        Dim bHeaderVisible As Boolean = True
        If CurrentFormat.Heading = "Above" Then
            intTop = i
            X = i + 1
        ElseIf CurrentFormat.Heading = "Below" Then
            intTop = i + Me.DesinNoteDataGridView.Rows.Count
            X = i
        ElseIf CurrentFormat.Heading = "NoHeader" Then
            bHeaderVisible = False
        End If

        For intLeft = 0 To Me.DesinNoteDataGridView.Columns.Count - 1
            If bHeaderVisible Then
                ExcelRange(intTop, 1 + intLeft) = DesinNoteDataGridView.Columns(intLeft).HeaderText
                ExcelRange(intTop, 1 + intLeft).Font.FontStyle = "Bold"
                ExcelRange(intTop, 1 + intLeft).Font.Size = 10
            End If
        Next
        ' Text format is applied to columns A:Z before the data is written, so IDs such as "007"
        ' or "1-2" keep their exact text instead of being turned into numbers or dates.
        ExcelSheet.Range("A:Z").NumberFormat = "@"

        ' Convert.ToString turns empty cells (Nothing) into empty strings.
        For i = 0 To Me.DesinNoteDataGridView.Rows.Count - 1
            For intLeft = 0 To Me.DesinNoteDataGridView.Columns.Count - 1
                ExcelRange(X + i, intLeft + 1) = Convert.ToString(DesinNoteDataGridView.Rows(i).Cells(intLeft).Value)
            Next
        Next

        ' Fit the range to the contents
        ExcelSheet.Range("A1:Z" + CStr(Me.DesinNoteDataGridView.Rows.Count)).Columns.AutoFit()
        ' The dialog filter offers .xlsx, .xls and .xlsm, and the chosen extension selects the
        ' format code passed to SaveAs.
        SaveFileDialog1.DefaultExt = ".xls;.xlsx"
        SaveFileDialog1.FileName = resManager.GetString("DesignNoteList")
        SaveFileDialog1.Title = resManager.GetString("SaveDesignNoteList")
        SaveFileDialog1.AddExtension = True
        SaveFileDialog1.InitialDirectory = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonDocuments)
        SaveFileDialog1.Filter = "Excel Workbook (.xlsx)|*.xlsx|" + "Excel 97-2003 Workbook (.xls)|*.xls|" + "Excel Macro Enabled Workbook (*.xlsm)|*.xlsm"

        Dim iSaveOption As Long
        Try
            If SaveFileDialog1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                Dim sExtension As String = System.IO.Path.GetExtension(SaveFileDialog1.FileName).ToLowerInvariant()

                ' Extension matching ignores case because of ToLowerInvariant; an unrecognized
                ' extension gets the same code as .xls.
                If sExtension = ".xls" Then
                    iSaveOption = 56
                ElseIf sExtension = ".xlsx" Then
                    iSaveOption = 51
                ElseIf sExtension = ".xlsm" Then
                    iSaveOption = 52
                Else
                    iSaveOption = 56
                End If

                ' A save failure is reported with a localized hint that the file may be open in
                ' another application, and Excel is still quit below.
                ExcelSheet.SaveAs(SaveFileDialog1.FileName, iSaveOption)
            End If
        Catch ex As System.Exception
            MsgBox(ex.Message & Environment.NewLine & resManager.GetString("ItMayBeOpenInAnotherApplication"), vbOKOnly, Me.Text)
        End Try
        ' Quitting and dropping every COM reference before GC.Collect lets the runtime release the
        ' COM objects so the hidden Excel instance can exit.
        ExcelApp.Quit()
        ExcelApp = Nothing
        ExcelBook = Nothing
        ExcelSheet = Nothing
        ExcelRange = Nothing
        GC.Collect()
    End Sub
#End Region

#Region "Insert Click"
    ''' <summary>
    ''' Hides the form so the user can pick points in the drawing, then places tables one after
    ''' another, each in its own rectangle. This continues until every grid row is placed or a
    ''' prompt is cancelled, and the form is closed afterwards either way.
    ''' </summary>
    Private Sub ButtInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtInsert.Click
        Me.Hide()
        noOfRowsCreated = 0
        Dim UserCancelled As Boolean = False
        ' Example: 10 rows where each rectangle fits 4 rows take three calls, moving
        ' noOfRowsCreated 0 → 4 → 8 → 10.
        Do While noOfRowsCreated < Me.DesinNoteDataGridView.RowCount And UserCancelled = False
            InsertDesignNoteList(UserCancelled)
        Loop
        Me.Close()
    End Sub
#End Region

#Region "create Table Style"
    ''' <summary>
    ''' Points the data, title and header cell styles of the table style at the drawing's "Standard"
    ''' text style, looked up by name in the text style table.
    ''' </summary>
    Private Sub SetTableTextStyle(ByVal acDoc As Document, ByVal acTrans As Transaction, ByVal acTableStyle As TableStyle)
        ' Get the text style table
        Dim acTextStyleTbl As TextStyleTable
        acTextStyleTbl = acTrans.GetObject(acDoc.Database.TextStyleTableId, OpenMode.ForRead)

        Dim objidStandard As ObjectId = acTextStyleTbl.Item("Standard")
        ' Set the content cell text style to Standard text style
        acTableStyle.SetTextStyle(objidStandard, "_DATA")

        ' Set the title cell text style to Standard text style
        acTableStyle.SetTextStyle(objidStandard, "_TITLE")

        ' Set the header cell text style to Standard text style
        acTableStyle.SetTextStyle(objidStandard, "_HEADER")

    End Sub
#End Region

#Region "insert Design Note List"
    '''<summary>
    ''' This method can be used to insert a table object
    ''' into the current drawing
    ''' </summary>
    Private Sub InsertDesignNoteList(ByRef UserCancelled As Boolean)
        ' Builds one table from grid rows starting at noOfRowsCreated, sized to fit a rectangle
        ' the user picks, appends it to model space and advances noOfRowsCreated. UserCancelled is
        ' set when either corner prompt is not OK, so the caller's loop stops.
        Dim acCurDb As Database
        ' Get the current document and database
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Dim acCurEditor As Editor = acDoc.Editor

        ' Define a point face
        Dim ptStartP1 As PromptPointOptions = New PromptPointOptions(vbLf & resManager.GetString("SelectAreaToCreateDesignNoteListSpecifyFirstCorner"))
        Dim rPtRes1 As PromptPointResult

        ' Save the location of the selected point.
        rPtRes1 = acCurEditor.GetPoint(ptStartP1)

        ' A cancelled or failed prompt ends the insert loop; the command prompt is reposted before
        ' returning, as it is on success below.
        If rPtRes1.Status <> PromptStatus.OK Then
            UserCancelled = True
            Call ZalviNex_CommonFunction.MiscMethods.acedPostCommandPrompt()
            Exit Sub
        End If

        Dim pPt1 As Point3d
        pPt1 = rPtRes1.Value

        ' Define a point face
        Dim ptStartP2 As PromptCornerOptions = New PromptCornerOptions(vbLf & resManager.GetString("SpecifyOppositeCorner"), pPt1)
        Dim rPtRes2 As PromptPointResult

        ' Save the location of the selected point.
        rPtRes2 = acCurEditor.GetCorner(ptStartP2)
        If rPtRes2.Status <> PromptStatus.OK Then
            UserCancelled = True
            Call ZalviNex_CommonFunction.MiscMethods.acedPostCommandPrompt()
            Exit Sub
        End If

        Call ZalviNex_CommonFunction.MiscMethods.acedPostCommandPrompt()

        ' Only the vertical size limits the table. Example: corners at Y=100 and Y=40 allow 60
        ' drawing units of table height.
        Dim dHeightAvailable As Double = Math.Abs(pPt1.Y - rPtRes2.Value.Y)

        ' A table grows downward from its Position, so the upper corner becomes the insertion
        ' point; when the second corner is the higher one, its X is used as well.
        If pPt1.Y < rPtRes2.Value.Y Then
            pPt1 = rPtRes2.Value()
        End If

        acCurDb = acDoc.Database

        ' Start a transaction
        Dim acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

        ' The document lock is held for the whole write and released in Finally, before the
        ' transaction is disposed.
        Dim acDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, _
    Nothing, False)
        Try
            ' Imperial drawings take the format's inch text size and inch unit; all others take
            ' the millimetre ones. These fields must be set here, before the table style code
            ' below reads them.
            Dim oSettings As New ZalviNex2021_Utility.Settings
            oSettings = CUtility.ReadData(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
            If oSettings.DrawingUnit = ZalviNex2021_Utility.Settings.EnumUnitType.kImperial Then
                textHeight = CurrentFormat.TextSizeInch
                DrawingUnit = ZalviNex2021_Utility.Settings.EnumDrawingLengthUnit.kInch
            Else
                textHeight = CurrentFormat.TextSizeMM
                DrawingUnit = ZalviNex2021_Utility.Settings.EnumDrawingLengthUnit.kMm
            End If

            'Open the Block table for write
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForWrite)
            Dim acTableDictionary As DBDictionary
            acTableDictionary = acTrans.GetObject(acDoc.Database.TableStyleDictionaryId, OpenMode.ForRead)
            Dim idNewTableStyle As ObjectId
            Dim acDesNoteTableStyle As TableStyle
            ' GetAt throws when the named style does not exist, and that exception is what routes
            ' to the Catch that creates it. An existing style has its heights and margins
            ' refreshed to the current format.
            Try
                idNewTableStyle = acTableDictionary.GetAt("HyDraw Design Note List")
                acDesNoteTableStyle = acTrans.GetObject(idNewTableStyle, OpenMode.ForWrite)
                UpdateTableStyleProperties(acDesNoteTableStyle)
                SetTableTextStyle(acDoc, acTrans, acDesNoteTableStyle)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' The dictionary was opened for read, so it is upgraded before the new style is
                ' added under the fixed name. Title suppression and the description are set only
                ' on this creation path.
                acTableDictionary.UpgradeOpen()
                acDesNoteTableStyle = New TableStyle()
                idNewTableStyle = acTableDictionary.SetAt("HyDraw Design Note List", acDesNoteTableStyle)
                SetTableStyleProperties(acDesNoteTableStyle)
                SetTableTextStyle(acDoc, acTrans, acDesNoteTableStyle)
                acTrans.AddNewlyCreatedDBObject(acDesNoteTableStyle, True)
            End Try
            ' Model space is opened for write because the finished table is appended to it.
            Dim acBlkTblModelSpaceRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ' Create a table object
            Dim acTable As New Table()

            ' Set the table style defined prevously
            acTable.TableStyle = idNewTableStyle

            ' Set the insertion point for the table, this sets the top left cell of table 
            acTable.Position = pPt1
            ' rowNumber is the table row that receives the next grid row. It starts at 1 when a
            ' header occupies row 0 ("Above") and at 0 otherwise.
            Dim rowNumber As Integer = 1

            ' Above: row 0 is the header and each grid row is inserted after the previous one, so
            ' a table with n data rows has n+1 rows.
            If CurrentFormat.Heading = "Above" Then
                acTable.Cells(0, -1).Style = ("_HEADER")
                ' The table's first column is resized, and the remaining grid columns are inserted
                ' after it, each with its width from oArrayofWidth.
                For i = 0 To DesinNoteDataGridView.ColumnCount - 1

                    If i = 0 Then
                        acTable.Columns(i).Width = oArrayofWidth(i)
                        acTable.Cells(0, i).TextString = DesinNoteDataGridView.Columns(i).HeaderText
                    Else
                        acTable.InsertColumns(i, oArrayofWidth(i), 1)
                        acTable.Cells(0, i).TextString = DesinNoteDataGridView.Columns(i).HeaderText
                    End If
                Next
                CellRange.Create(acTable, 0, 0, acTable.Rows.Count - 1, acTable.Columns.Count - 1)
                rowNumber = 1
                ' Each pass lays the table out first so Height is current, then stops once the
                ' table already fills the picked height. The i > noOfRowsCreated test forces at
                ' least one data row per table, so a too-small rectangle cannot stall the insert
                ' loop.
                For i = noOfRowsCreated To DesinNoteDataGridView.RowCount - 1
                    acTable.GenerateLayout()
                    If dHeightAvailable <= acTable.Height And i > noOfRowsCreated Then
                        Exit For
                    End If
                    ' New rows are inserted at rowNumber with a nominal height of 0.25 drawing
                    ' units.
                    acTable.InsertRows(rowNumber, 0.25, 1)
                    For j = 0 To DesinNoteDataGridView.ColumnCount - 1
                        ' Empty grid cells become empty strings in the table.
                        If DesinNoteDataGridView.Rows(i).Cells(j).Value IsNot Nothing Then
                            acTable.Cells(rowNumber, j).TextString = DesinNoteDataGridView.Rows(i).Cells(j).Value.ToString
                        Else
                            acTable.Cells(rowNumber, j).TextString = String.Empty
                        End If
                    Next
                    rowNumber = rowNumber + 1
                Next
            ElseIf CurrentFormat.Heading = "Below" Then    'Below Header
                ' Below: each insertion adds a trailing row while the grid row is written one row
                ' above it, so data fills rows 0..n-1 and the last inserted row stays empty for
                ' the header. Trace with two grid rows: insert at 1, fill row 0; insert at 2, fill
                ' row 1; the header goes into row 2.
                acTable.Cells(0, -1).Style = ("_HEADER")
                For i = 0 To DesinNoteDataGridView.ColumnCount - 1

                    If i = 0 Then
                        acTable.Columns(i).Width = oArrayofWidth(i)
                    Else
                        acTable.InsertColumns(i, oArrayofWidth(i), 1)
                    End If
                Next
                CellRange.Create(acTable, 0, 0, acTable.Rows.Count - 1, acTable.Columns.Count - 1)
                rowNumber = 1
                For i = noOfRowsCreated To DesinNoteDataGridView.RowCount - 1
                    acTable.GenerateLayout()
                    If dHeightAvailable <= acTable.Height And i > noOfRowsCreated Then
                        Exit For
                    End If
                    acTable.InsertRows(rowNumber, 0.25, 1)
                    For j = 0 To DesinNoteDataGridView.ColumnCount - 1
                        If DesinNoteDataGridView.Rows(i).Cells(j).Value IsNot Nothing Then
                            acTable.Cells(rowNumber - 1, j).TextString = DesinNoteDataGridView.Rows(i).Cells(j).Value.ToString
                        Else
                            acTable.Cells(rowNumber - 1, j).TextString = String.Empty
                        End If
                    Next
                    rowNumber = rowNumber + 1
                Next
                ' The header text goes into the last row, which received no data.
                For i = 0 To DesinNoteDataGridView.ColumnCount - 1
                    acTable.Cells(acTable.Rows.Count - 1, i).TextString = DesinNoteDataGridView.Columns(i).HeaderText
                Next
            Else          'No Header
                acTable.Cells(0, -1).Style = ("_HEADER")
                For i = 0 To DesinNoteDataGridView.ColumnCount - 1

                    If i = 0 Then
                        acTable.Columns(i).Width = oArrayofWidth(i)
                    Else
                        acTable.InsertColumns(i, oArrayofWidth(i), 1)
                    End If
                Next
                CellRange.Create(acTable, 0, 0, acTable.Rows.Count - 1, acTable.Columns.Count - 1)
                ' No header: the first grid row fills the existing row 0 without an insertion, and
                ' later rows are inserted at rowNumber, so n data rows give exactly n table rows.
                rowNumber = 0
                For i = noOfRowsCreated To DesinNoteDataGridView.RowCount - 1
                    acTable.GenerateLayout()
                    If dHeightAvailable <= acTable.Height And i > noOfRowsCreated Then
                        Exit For
                    End If
                    If rowNumber > 0 Then
                        acTable.InsertRows(rowNumber, 0.25, 1)
                    End If
                    For j = 0 To DesinNoteDataGridView.ColumnCount - 1
                        If DesinNoteDataGridView.Rows(i).Cells(j).Value IsNot Nothing Then
                            acTable.Cells(rowNumber, j).TextString = DesinNoteDataGridView.Rows(i).Cells(j).Value.ToString
                        Else
                            acTable.Cells(rowNumber, j).TextString = String.Empty
                        End If
                    Next
                    rowNumber = rowNumber + 1
                Next
            End If
            ' Column alignment comes from AlignmentHashTable by the grid column's Name; a missing
            ' key or any code other than 1 or 2 gives middle-left.
            For i = 0 To DesinNoteDataGridView.ColumnCount - 1
                Dim iAlignment As Integer = 0
                If AlignmentHashTable.Contains("Key" & DesinNoteDataGridView.Columns(i).Name.ToUpper(resManager.GetEnCurrentCulture)) Then
                    iAlignment = AlignmentHashTable("Key" & DesinNoteDataGridView.Columns(i).Name.ToUpper(resManager.GetEnCurrentCulture))
                End If
                Select Case iAlignment
                    Case 0
                        acTable.Columns(i).Alignment = CellAlignment.MiddleLeft
                    Case 1
                        acTable.Columns(i).Alignment = CellAlignment.MiddleCenter
                    Case 2
                        acTable.Columns(i).Alignment = CellAlignment.MiddleRight
                    Case Else
                        acTable.Columns(i).Alignment = CellAlignment.MiddleLeft
                End Select
            Next

            ' The header row is not counted as placed data. Example: starting at 0, an "Above"
            ' table with 5 rows places 4 grid rows, so the next call starts at grid row 4. A
            ' no-header table with 5 rows moves the cursor by 5.
            If CurrentFormat.Heading = "Above" Or CurrentFormat.Heading = "Below" Then
                noOfRowsCreated = noOfRowsCreated + acTable.Rows.Count - 1
            Else
                noOfRowsCreated = noOfRowsCreated + acTable.Rows.Count
            End If

            ' Row styles and row-level alignment are applied after the table is complete, since
            ' they address its first and last rows.
            SetAllignmentForCell(acTable, CurrentFormat.Heading)
            ' One text height is applied to every cell so header and data both match the format's
            ' size for the drawing unit.
            Dim acCellRng As CellRange = CellRange.Create(acTable, 0, 0, acTable.Rows.Count - 1, acTable.Columns.Count - 1)
            acCellRng.TextHeight = textHeight
            ' Layout is regenerated after the final text height is set; the table is then appended
            ' and registered with the transaction before Commit.
            acTable.GenerateLayout()
            acBlkTblModelSpaceRec.AppendEntity(acTable)
            acTrans.AddNewlyCreatedDBObject(acTable, True)
            acTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
        Finally
            acDocLock.Dispose()
            acTrans.Dispose()
        End Try
    End Sub
#End Region

#Region "Set Cell Allignment in table "
    ''' <summary>
    ''' Sets row cell styles and row-level alignment according to the header position; the table
    ''' must already hold its header and data rows. With any heading other than "Above" or "Below",
    ''' nothing changes.
    ''' </summary>
    Private Sub SetAllignmentForCell(ByRef DesignNotelistlistTable As Table, ByVal HeadingStyle As String)
        Try
            If HeadingStyle = "Above" Then
                DesignNotelistlistTable.Rows(0).Style = ("_HEADER")
                DesignNotelistlistTable.Rows(1).Style = ("_DATA")
                Dim iRowAlignment As Integer = 0
                ' Above: row 0 takes the header style and row 1 the data style. The first two
                ' cells of row 1 are aligned by the alignment of the grid's second column, which
                ' needs at least two grid columns and two table rows.
                If AlignmentHashTable.Contains("Key" & DesinNoteDataGridView.Columns(1).Name.ToUpper(resManager.GetEnCurrentCulture)) Then
                    iRowAlignment = AlignmentHashTable("Key" & DesinNoteDataGridView.Columns(1).Name.ToUpper(resManager.GetEnCurrentCulture))
                End If
                Select Case iRowAlignment
                    Case 0
                        DesignNotelistlistTable.Cells(1, 0).Alignment = CellAlignment.MiddleLeft
                        DesignNotelistlistTable.Cells(1, 1).Alignment = CellAlignment.MiddleLeft
                    Case 1
                        DesignNotelistlistTable.Cells(1, 0).Alignment = CellAlignment.MiddleCenter
                        DesignNotelistlistTable.Cells(1, 1).Alignment = CellAlignment.MiddleCenter
                    Case 2
                        DesignNotelistlistTable.Cells(1, 0).Alignment = CellAlignment.MiddleRight
                        DesignNotelistlistTable.Cells(1, 1).Alignment = CellAlignment.MiddleRight
                    Case Else
                        DesignNotelistlistTable.Cells(1, 0).Alignment = CellAlignment.MiddleLeft
                        DesignNotelistlistTable.Cells(1, 1).Alignment = CellAlignment.MiddleLeft
                End Select
            ElseIf HeadingStyle = "Below" Then
                ' Below: the last row is the header, and both the row before it and row 0 are data
                ' rows. Each column's alignment is applied to those two data rows; with a single
                ' data row both indexes are 0.
                DesignNotelistlistTable.Rows(DesignNotelistlistTable.Rows.Count - 1).Style = ("_HEADER")
                DesignNotelistlistTable.Rows(DesignNotelistlistTable.Rows.Count - 2).Style = ("_DATA")
                DesignNotelistlistTable.Rows(0).Style = ("_DATA")

                For i = 0 To DesinNoteDataGridView.ColumnCount - 1
                    Dim iRowAlignment As Integer = 0
                    If AlignmentHashTable.Contains("Key" & DesinNoteDataGridView.Columns(i).Name.ToUpper(resManager.GetEnCurrentCulture)) Then
                        iRowAlignment = AlignmentHashTable("Key" & DesinNoteDataGridView.Columns(i).Name.ToUpper(resManager.GetEnCurrentCulture))
                    End If
                    Select Case iRowAlignment
                        Case 0
                            DesignNotelistlistTable.Cells(0, i).Alignment = CellAlignment.MiddleLeft
                            DesignNotelistlistTable.Cells(DesignNotelistlistTable.Rows.Count - 2, i).Alignment = CellAlignment.MiddleLeft
                        Case 1
                            DesignNotelistlistTable.Cells(0, i).Alignment = CellAlignment.MiddleCenter
                            DesignNotelistlistTable.Cells(DesignNotelistlistTable.Rows.Count - 2, i).Alignment = CellAlignment.MiddleCenter
                        Case 2
                            DesignNotelistlistTable.Cells(0, i).Alignment = CellAlignment.MiddleRight
                            DesignNotelistlistTable.Cells(DesignNotelistlistTable.Rows.Count - 2, i).Alignment = CellAlignment.MiddleRight
                        Case Else
                            DesignNotelistlistTable.Cells(0, i).Alignment = CellAlignment.MiddleLeft
                            DesignNotelistlistTable.Cells(DesignNotelistlistTable.Rows.Count - 2, i).Alignment = CellAlignment.MiddleLeft
                    End Select
                Next
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region

#Region "Update Table Style Properties"
    ''' <summary>
    ''' Refreshes an existing table style to the current text height and unit-based margins each
    ''' time a table is inserted, so a style saved with other settings follows the current format.
    ''' </summary>
    Private Sub UpdateTableStyleProperties(ByRef acTableStyle As TableStyle)
        'Define the text height for data else by default 0.09 is coming in model space but 
        'the column header is of different height which is 0.18 so dsplay Error is shwoing
        'so redefined the default text height
        acTableStyle.SetTextHeight(textHeight, RowType.DataRow)
        ' Set the title cell text height
        acTableStyle.SetTextHeight(textHeight, RowType.TitleRow)
        ' Set the header cell text height
        acTableStyle.SetTextHeight(textHeight, RowType.HeaderRow)
        ' Cell margins are 1 drawing unit for millimetre drawings and 0.04 for inch drawings. They
        ' are applied to all four sides of the data, title and header cell styles.
        Dim dCellMargin As Double = 1
        If DrawingUnit = ZalviNex2021_Utility.Settings.EnumDrawingLengthUnit.kInch Then
            dCellMargin = 0.04
        End If
        ' Set the cell margin data type of rows
        acTableStyle.SetMargin(CellMargins.Top, dCellMargin, "_DATA")
        acTableStyle.SetMargin(CellMargins.Bottom, dCellMargin, "_DATA")
        acTableStyle.SetMargin(CellMargins.Left, dCellMargin, "_DATA")
        acTableStyle.SetMargin(CellMargins.Right, dCellMargin, "_DATA")

        ' Set the cell margin of title
        acTableStyle.SetMargin(CellMargins.Top, dCellMargin, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Bottom, dCellMargin, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Left, dCellMargin, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Right, dCellMargin, "_TITLE")

        ' Set the cell margin of header
        acTableStyle.SetMargin(CellMargins.Top, dCellMargin, "_HEADER")
        acTableStyle.SetMargin(CellMargins.Bottom, dCellMargin, "_HEADER")
        acTableStyle.SetMargin(CellMargins.Left, dCellMargin, "_HEADER")
        acTableStyle.SetMargin(CellMargins.Right, dCellMargin, "_HEADER")
    End Sub
#End Region

#Region "Set Table style Properties"
    ''' <summary>
    ''' Configures a newly created table style: the title row is suppressed, text heights follow
    ''' textHeight for all three row types, and margins follow DrawingUnit.
    ''' </summary>
    Private Sub SetTableStyleProperties(ByVal acTableStyle As TableStyle)
        ' Set the table style description
        acTableStyle.Description = resManager.GetString("StyleForHydrawDesignNoteList")

        acTableStyle.IsTitleSuppressed = True

        'Define the text height for data
        acTableStyle.SetTextHeight(textHeight, RowType.DataRow)

        ' Set the title cell text height
        acTableStyle.SetTextHeight(textHeight, RowType.TitleRow)

        ' Set the header cell text height
        acTableStyle.SetTextHeight(textHeight, RowType.HeaderRow)

        ' Same margin rule as UpdateTableStyleProperties.
        Dim dCellMargin As Double = 1
        If DrawingUnit = ZalviNex2021_Utility.Settings.EnumDrawingLengthUnit.kInch Then
            dCellMargin = 0.04
        End If
        ' Set the cell margin data type of rows
        acTableStyle.SetMargin(CellMargins.Top, dCellMargin, "_DATA")
        acTableStyle.SetMargin(CellMargins.Bottom, dCellMargin, "_DATA")
        acTableStyle.SetMargin(CellMargins.Left, dCellMargin, "_DATA")
        acTableStyle.SetMargin(CellMargins.Right, dCellMargin, "_DATA")

        ' Set the cell margin of title
        acTableStyle.SetMargin(CellMargins.Top, dCellMargin, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Bottom, dCellMargin, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Left, dCellMargin, "_TITLE")
        acTableStyle.SetMargin(CellMargins.Right, dCellMargin, "_TITLE")

        ' Set the cell margin of header
        acTableStyle.SetMargin(CellMargins.Top, dCellMargin, "_HEADER")
        acTableStyle.SetMargin(CellMargins.Bottom, dCellMargin, "_HEADER")
        acTableStyle.SetMargin(CellMargins.Left, dCellMargin, "_HEADER")
        acTableStyle.SetMargin(CellMargins.Right, dCellMargin, "_HEADER")
    End Sub
#End Region

#Region "Load Design Note Formats into the Combo box"
    ''' <summary>
    ''' Load the formats for the design note into DesignNoteFormats combo box
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadDesignNoteFormats()

        ' Reads the list-settings file named by CUtility into oDesignNoteListSetting. A read or
        ' parse failure, or a missing design-note list, leaves the field Nothing, which Load
        ' treats as a signal to close.
        Dim oUtility As New CUtility
        Dim serializer As New XmlSerializer(GetType(ListSettings))
        Dim oFileName As String = oUtility.ListsSettingsFile

        'Deserialize the list settings from the list settings file.
        Dim reader As StreamReader = Nothing
        Dim j As Integer
        Try

            reader = New StreamReader(oFileName)
            oDesignNoteListSetting = serializer.Deserialize(reader)
            reader.Close()

        Catch ex As System.Exception
            MsgBox(resManager.GetString("NoDesignNoteFormatExistsCreateADesignNoteListFormatAndTryAgain"))
            Exit Sub
        Finally
            If reader IsNot Nothing Then
                reader.Close()
            End If
        End Try

        ' Lists is looked up by the key "DesignNote"; when that entry is missing, the settings are
        ' dropped so Load closes the form.
        If oDesignNoteListSetting.Lists("DesignNote") Is Nothing Then
            MsgBox(resManager.GetString("NoDesignNoteFormatExistsCreateADesignNoteFormatAndTryAgain"))
            oDesignNoteListSetting = Nothing
        Else
            Dim iDefaultIndex As Integer = 0
            Dim strDefaultformatforDesignNote As String = oDesignNoteListSetting.Lists("DesignNote").DefaultFormat
            Dim Formats() As Formats = oDesignNoteListSetting.Lists("DesignNote").Format

            ' Trimmed names are compared, so surrounding spaces in the file do not matter; if
            ' several formats match, the last index is kept.
            For j = 0 To Formats.Length - 1
                If Formats(j).Name.Trim() = strDefaultformatforDesignNote.Trim() Then
                    iDefaultIndex = j
                End If
            Next j
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Picks the format to use and rebuilds the grid columns, the alignment map and the width array
    ''' from it. It requires oDesignNoteListSetting to hold a design-note list with at least one
    ''' format.
    ''' </summary>
    Private Sub ReadDesignNoteSettings()
        Dim i, iColIndex As Integer
        Dim oSettings As New ZalviNex2021_Utility.Settings
        oSettings = CUtility.ReadData(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)

        Dim strDefaultformatforDesignNote As String = oDesignNoteListSetting.Lists("DesignNote").DefaultFormat
        Dim Formats() As Formats = oDesignNoteListSetting.Lists("DesignNote").Format

        ' The first format whose trimmed name equals the default name wins; with no match, format
        ' 0 supplies both the format and its columns.
        For j1 As Integer = 0 To Formats.Length - 1
            If Formats(j1).Name.Trim() = strDefaultformatforDesignNote.Trim() Then
                selectedColumns = Formats(j1).Columns
                CurrentFormat = Formats(j1)
                Exit For
            End If
        Next j1
        If CurrentFormat Is Nothing Then
            CurrentFormat = Formats(0)
        End If
        If selectedColumns Is Nothing Then
            selectedColumns = Formats(0).Columns
        End If
        ' Columns are cleared first so a repeated call does not duplicate them; AlignmentHashTable
        ' and oArrayofWidth are rebuilt along with them.
        Me.DesinNoteDataGridView.Columns.Clear()

        AlignmentHashTable = New Hashtable
        ' Sized to every format column, including skipped ones, whose width stays 0.
        ReDim oArrayofWidth(selectedColumns.Length - 1)
        For i = 0 To selectedColumns.Length - 1
            ' Columns with an empty internal name are skipped. The internal name becomes the grid
            ' column Name, which Load uses to fill "ItemID" and "DesignNote" and the table code
            ' uses to find alignments; the display name becomes the header.
            If Not selectedColumns(i).InternalName = String.Empty Then
                iColIndex = Me.DesinNoteDataGridView.Columns.Add(selectedColumns(i).InternalName, selectedColumns(i).Name)
                ' The design-note column takes the remaining grid width.
                If selectedColumns(i).InternalName = "DesignNote" Then Me.DesinNoteDataGridView.Columns(iColIndex).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

                ' Grid alignment: 0 is left, 1 is center and any other code is right, whereas the
                ' drawing table treats unknown codes as left.
                If selectedColumns(i).IntColAlignment = 0 Then
                    Me.DesinNoteDataGridView.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    Me.DesinNoteDataGridView.Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                ElseIf selectedColumns(i).IntColAlignment = 1 Then
                    Me.DesinNoteDataGridView.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Me.DesinNoteDataGridView.Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                Else
                    Me.DesinNoteDataGridView.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    Me.DesinNoteDataGridView.Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                End If
                ' Cells are read-only and column sorting is disabled, so row order changes only
                ' through the sort routines and the Up and Down buttons.
                Me.DesinNoteDataGridView.Columns(iColIndex).ReadOnly = True
                If (CurrentFormat.UpperCase = True) Then
                    Me.DesinNoteDataGridView.Columns(iColIndex).HeaderText = Me.DesinNoteDataGridView.Columns(iColIndex).HeaderText.ToUpperInvariant()
                End If

                Me.DesinNoteDataGridView.Columns(iColIndex).SortMode = DataGridViewColumnSortMode.NotSortable

                ' Hashtable.Add throws on a repeated key, so two format columns whose internal
                ' names match after upper-casing raise an exception here. The width is then
                ' converted to the drawing's current unit.
                Call AlignmentHashTable.Add("Key" & selectedColumns(i).InternalName.ToUpper(resManager.GetEnCurrentCulture), selectedColumns(i).IntColAlignment)
                ' Define the width of the column
                oArrayofWidth(i) = selectedColumns(i).GetWidthinCurrentUnit(oSettings.DrawingUnit)
                If DrawingUnit = ZalviNex2021_Utility.Settings.EnumDrawingLengthUnit.kMm Then
                    oArrayofWidth(i) = oArrayofWidth(i)
                End If
            End If
        Next
        oSettings = Nothing
    End Sub

#Region "Form Load"
    ''' <summary>
    ''' Order matters: the format file must load before columns are built, and columns must exist
    ''' before rows are filled by name and sorted.
    ''' </summary>
    Private Sub FDesignNoteList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        LoadDesignNoteFormats()
        ' Closing during Load is how a missing format aborts the form.
        If oDesignNoteListSetting Is Nothing Then
            Me.Close()
            Exit Sub
        End If
        ReadDesignNoteSettings()

        ' All selected entities are read inside one transaction, committed when done.
        oSymbolProperty = New SymbolProperty(acDoc)
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        'Open the Block table record Model space for read
        Try
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)

            For Each oObjectId As ObjectId In SelectedSymbolsId
                Dim strItemId As String = String.Empty
                Dim strDesignNote As String = String.Empty
                Dim oEntity As Entity = acTrans.GetObject(oObjectId, OpenMode.ForRead)
                strDesignNote = oSymbolProperty.ReadDesignNote(oEntity)

                ' Item IDs are read differently by entity kind: envelope polylines, other
                ' polylines and all remaining entities each use their own SymbolProperty call.
                If TypeOf oEntity Is Polyline Then
                    If oSymbolProperty.IsEnvelope(oEntity) = True Then
                        strItemId = oSymbolProperty.GetEnvelopeItemID(oEntity, acTrans)
                    Else
                        strItemId = oSymbolProperty.GetConnectionItemID(oEntity, acTrans)
                    End If
                Else
                    strItemId = oSymbolProperty.GetItemID(oObjectId)
                End If

                ' Only entities with a non-empty design note get a row. Values are written by
                ' column name, so the format must contain columns named "ItemID" and "DesignNote".
                If strDesignNote IsNot Nothing Then
                    If Not strDesignNote = String.Empty Then


                        Dim iRows As Integer = Me.DesinNoteDataGridView.Rows.Add

                        ' Uppercase formats store upper-cased values, using the invariant culture.
                        If (CurrentFormat.UpperCase = True) Then
                            Me.DesinNoteDataGridView.Rows(iRows).Cells("ItemID").Value = strItemId.ToUpperInvariant()
                            Me.DesinNoteDataGridView.Rows(iRows).Cells("DesignNote").Value = strDesignNote.ToUpperInvariant()
                        Else
                            Me.DesinNoteDataGridView.Rows(iRows).Cells("ItemID").Value = strItemId
                            Me.DesinNoteDataGridView.Rows(iRows).Cells("DesignNote").Value = strDesignNote
                        End If
                    End If
                End If
            Next
            acTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try

        ' Rows are ordered by the first grid column, ascending or descending as the format
        ' specifies.
        If CurrentFormat.Ascending = True Then
            SortRowsItemIDAscending()
        Else
            SortRowsItemIDDescending()
        End If

        ' Clearing the current cell leaves no row selected until the user clicks one.
        Me.DesinNoteDataGridView.CurrentCell = Nothing

        ' With no row to show, the form closes itself.
        If Me.DesinNoteDataGridView.RowCount = 0 Then
            Me.Close()
        End If
    End Sub

#End Region

#Region "Is GreaterInPosition"
    '''<summary>
    ''' Check  stringToComapre is greater than StringComapreWith in a sense of  BOQ position numbering
    ''' returns true if  StringToComapre > StringComapreWith by  compairing
    ''' The logic first compare the text part and then number part
    ''' </summary>
    ''' <param name="StringToComapre"></param>
    ''' <param name="StringComapreWith"></param>
    ''' <returns></returns>
    ''' <remarks>Check  stringToComapre is greater than StringComapreWith in a sense of generic string Compair</remarks>
    Private Function IsGreaterInPosition(ByVal StringToComapre As String, ByVal StringComapreWith As String) As Boolean
        ' Compares two item IDs by splitting each into a leading part and a trailing part and
        ' comparing those parts. Example: "A10" against "A9" splits into "A"/"10" and "A"/"9"; the
        ' text parts are equal and 10 > 9, so the result is True. An empty ID splits into two
        ' empty parts, so it is never greater than another ID.
        Dim strfirstPartToComapre As String = String.Empty
        Dim strSecondPartToComapre As String = String.Empty
        Dim strfirstPartComapreWith As String = String.Empty
        Dim strSecondPartComapreWith As String = String.Empty

        'Split string to Text and number part for string1
        Call SplitToTextAndNumberPart(StringToComapre, strfirstPartToComapre, strSecondPartToComapre)
        Call SplitToTextAndNumberPart(StringComapreWith, strfirstPartComapreWith, strSecondPartComapreWith)

        ' When both leading parts are whole numbers, they decide numerically. On a tie, trailing
        ' parts compare as numbers if both are numeric, otherwise as upper-cased strings. Example:
        ' "12B" against "12A" gives True.
        If (IsNumeric(strfirstPartToComapre) And IsNumeric(strfirstPartComapreWith)) Then
            If CDbl(strfirstPartToComapre) > CDbl(strfirstPartComapreWith) Then
                Return True
            ElseIf CDbl(strfirstPartToComapre) < CDbl(strfirstPartComapreWith) Then
                Return False
            ElseIf CDbl(strfirstPartToComapre) = CDbl(strfirstPartComapreWith) Then
                If IsNumeric(strSecondPartToComapre) And IsNumeric(strSecondPartComapreWith) Then
                    ' Math.Abs drops signs, so trailing parts "-5" and "5" count as equal and
                    ' neither is greater.
                    Return Math.Abs(CDbl(strSecondPartToComapre)) > Math.Abs(CDbl(strSecondPartComapreWith))
                ElseIf UCase(strSecondPartToComapre) > UCase(strSecondPartComapreWith) Then
                    Return True
                Else
                    Return False
                End If
            End If
        ElseIf (Not IsNumeric(strfirstPartToComapre) And Not IsNumeric(strfirstPartComapreWith)) Then
            ' When both leading parts are text, upper-cased string comparison decides. On a tie,
            ' the trailing parts compare numerically if both are numbers, otherwise as upper-cased
            ' strings.
            If UCase(strfirstPartToComapre) > UCase(strfirstPartComapreWith) Then
                Return True
            ElseIf UCase(strfirstPartToComapre) < UCase(strfirstPartComapreWith) Then
                Return False
            ElseIf UCase(strfirstPartToComapre) = UCase(strfirstPartComapreWith) Then
                'First part are Equal
                If IsNumeric(strSecondPartToComapre) And IsNumeric(strSecondPartComapreWith) Then
                    'Both Parts can be Numeric
                    If (Math.Abs(CDbl(strSecondPartToComapre))) > (Math.Abs(CDbl(strSecondPartComapreWith))) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    'Both parts can be Text
                    If UCase(strSecondPartToComapre) > UCase(strSecondPartComapreWith) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
        Else
            ' When one leading part is numeric and the other is not, the whole IDs are compared as
            ' upper-cased strings.
            If UCase(StringToComapre) > UCase(StringComapreWith) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
#End Region

#Region "Split To Text And Number Part"
    ''' <summary>
    ''' Get the Text and number part of string TextToSplit 
    ''' For Example  "ABC1".First part is "ABC" and second part is "1"
    ''' "1".First part is "1" and second part is ""
    ''' </summary>
    ''' <param name="TextToSplit">String for Split</param>
    ''' <param name="FirstPart">First Part of stringSTextToSplitl</param>
    ''' <param name="SecondPart">Second Part of String</param>
    Private Sub SplitToTextAndNumberPart(ByVal TextToSplit As String, ByRef FirstPart As String, ByRef SecondPart As String)

        ' Splits an ID into a leading and a trailing part. A fully numeric string goes wholly to
        ' FirstPart. One starting with a digit keeps in FirstPart its longest numeric prefix
        ' shorter than the whole. One ending with a digit keeps its longest numeric suffix in
        ' SecondPart. Anything else goes wholly to FirstPart. Examples: "12B" gives "12"/"B" and
        ' "AB12" gives "AB"/"12".
        Dim i As Long
        Dim iLength As Long
        FirstPart = String.Empty
        SecondPart = String.Empty
        ' Input is trimmed first, so surrounding spaces never affect the split; callers pass an
        ' empty string rather than Nothing.
        TextToSplit = TextToSplit.Trim()

        If TextToSplit = String.Empty Then Exit Sub

        iLength = TextToSplit.Length()
        If IsNumeric(TextToSplit) Then 'There is only Number
            FirstPart = TextToSplit
        Else
            'Check Number firstpart of string
            If IsNumeric(TextToSplit.Substring(0, 1)) Then  'Start with Number
                ' There is no early exit: every numeric prefix overwrites the previous one, so the
                ' longest wins. Substring(0, 0) is empty and never numeric.
                For i = 0 To iLength - 1
                    If IsNumeric(TextToSplit.Substring(0, i)) Then
                        FirstPart = TextToSplit.Substring(0, i)
                        SecondPart = TextToSplit.Substring(i, TextToSplit.Length - i)
                    End If
                Next
            ElseIf IsNumeric(TextToSplit.Substring(TextToSplit.Length - 1, 1)) Then 'End with number
                ' Scanning from the left, the first numeric suffix found is the longest one, hence
                ' Exit For.
                For i = 0 To iLength - 1
                    If IsNumeric(TextToSplit.Substring(i, TextToSplit.Length - i)) Then
                        SecondPart = TextToSplit.Substring(i, TextToSplit.Length - i)
                        FirstPart = TextToSplit.Substring(0, i)
                        Exit For
                    End If
                Next
            Else
                FirstPart = TextToSplit
            End If
        End If

    End Sub
#End Region

#Region "IsNumeric"
    ''' <summary>
    ''' Found about  100 fold higher speed by  using TryParse than by calling byVal.IsNumeric
    ''' or doing a try catch block on the conversion the right way is to use TryParse 
    ''' </summary>
    ''' <param name="Val">String having Leading and triling space</param>
    ''' <returns>Boolean</returns>
    ''' <remarks>Checking Somthing is numeric </remarks>
    Private Function IsNumeric(ByVal Val As String) As Boolean
        ' Replaces the language's IsNumeric inside this class: only strings that parse as a 32-bit
        ' Integer count. So "1.5", "" and values beyond Integer range such as "99999999999" are
        ' treated as text, while surrounding spaces and a leading sign are accepted by TryParse's
        ' default style.
        Try
            Dim iReturnValue As Integer
            If Integer.TryParse(Val, iReturnValue) Then
                ' Parse/Cast Succeeded
                Return True
            Else
                Return False
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        Return False

    End Function
#End Region


#Region "Display in the Grid based on the Sorted Row"
    ''' <summary>
    ''' Sort The Rows in Datagrid in the BOQ index Ascending order
    ''' </summary>
    ''' <remarks>Grid is sorted on the basis of BOQ number </remarks>
    Sub SortRowsItemIDAscending()

        ' Exchange sort on the first column: each position i is compared with every later row j,
        ' and the whole rows swap when row i is greater. After the inner loop, row i therefore
        ' holds the smallest remaining ID. The number of comparisons grows with the square of the
        ' row count.
        Dim i, j As Integer
        Dim stringA, stringB As String
        Dim numRows As Integer = Me.DesinNoteDataGridView.RowCount

        For i = 0 To numRows - 1
            For j = i + 1 To numRows - 1
                ' A cell without a value reads as an empty string, which IsGreaterInPosition never
                ' ranks above another ID.
                Try
                    stringA = Me.DesinNoteDataGridView.Rows(i).Cells(0).Value.ToString
                Catch
                    stringA = String.Empty
                End Try

                Try
                    stringB = Me.DesinNoteDataGridView.Rows(j).Cells(0).Value.ToString
                Catch
                    stringB = String.Empty
                End Try
                If IsGreaterInPosition(stringA, stringB) = True Then
                    Dim strTemp As String = String.Empty
                    For k As Integer = 0 To Me.DesinNoteDataGridView.Columns.Count - 1
                        If Not (Me.DesinNoteDataGridView.Rows(i).Cells(k).Value Is Nothing) Then
                            strTemp = Me.DesinNoteDataGridView.Rows(i).Cells(k).Value.ToString
                        Else
                            strTemp = String.Empty
                        End If


                        ' Rows are swapped cell by cell, and the value moving down is copied as a
                        ' string. After a swap, non-string cell values become text and Nothing
                        ' becomes an empty string.
                        Me.DesinNoteDataGridView.Rows(i).Cells(k).Value = Me.DesinNoteDataGridView.Rows(j).Cells(k).Value
                        Me.DesinNoteDataGridView.Rows(j).Cells(k).Value = strTemp
                    Next
                End If
            Next j
        Next i
    End Sub
    ''' <summary>
    ''' Sort The Rows in Datagrid in the BOQ index Descending order
    ''' </summary>
    ''' <remarks>Grid is sorted on the basis of BOQ number </remarks>
    Sub SortRowsItemIDDescending()

        ' Same exchange pass as the ascending sort with the test inverted: rows swap whenever row
        ' i is not greater than row j. Equal IDs swap too, and the largest remaining ID ends at
        ' position i.
        Dim i, j As Integer
        Dim stringA, stringB As String
        Dim numRows As Integer = Me.DesinNoteDataGridView.RowCount

        For i = 0 To numRows - 1
            For j = i + 1 To numRows - 1
                Try
                    stringA = Me.DesinNoteDataGridView.Rows(i).Cells(0).Value.ToString
                Catch
                    stringA = String.Empty
                End Try

                Try
                    stringB = Me.DesinNoteDataGridView.Rows(j).Cells(0).Value.ToString
                Catch
                    stringB = String.Empty
                End Try

                If IsGreaterInPosition(stringA, stringB) = False Then
                    Dim strTemp As String = String.Empty
                    For k As Integer = 0 To Me.DesinNoteDataGridView.Columns.Count - 1
                        If Not (Me.DesinNoteDataGridView.Rows(i).Cells(k).Value Is Nothing) Then
                            strTemp = Me.DesinNoteDataGridView.Rows(i).Cells(k).Value.ToString
                        Else
                            strTemp = String.Empty
                        End If
                        Me.DesinNoteDataGridView.Rows(i).Cells(k).Value = Me.DesinNoteDataGridView.Rows(j).Cells(k).Value
                        Me.DesinNoteDataGridView.Rows(j).Cells(k).Value = strTemp
                    Next
                End If
            Next j
        Next i
    End Sub
#End Region

#Region "form close"
#Region "Form closed"
    ''' <summary>
    ''' Clearing myInstance here is what allows GetInstance to build a new form, and every way of
    ''' closing passes through this handler.
    ''' </summary>
    Private Sub FDesignNoteList_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        oDesignNoteListSetting = Nothing
        myInstance = Nothing
    End Sub
#End Region

#Region "cancel button clicked"
    ''' <summary>
    ''' Closing routes through FormClosed, which clears the shared instance.
    ''' </summary>
    Private Sub ButCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCancel.Click
        Me.Close()
    End Sub
#End Region

#End Region

#Region "Delete Click DataGridView"
    ''' <summary>
    ''' Only the first selected row is removed, and only after a Yes confirmation.
    ''' </summary>
    Private Sub ButtDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtDelete.Click
        If Me.DesinNoteDataGridView.SelectedRows.Count = 0 Then
            Exit Sub
        End If
        If MsgBox(resManager.GetString("AreYouSureYouWantToDeleteTheSelectedItem"), MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, Me.Text) = MsgBoxResult.Yes Then
            Me.DesinNoteDataGridView.Rows.RemoveAt(Me.DesinNoteDataGridView.SelectedRows(0).Index)
        End If
        ' An emptied grid disables delete, export, insert and both move buttons.
        If Me.DesinNoteDataGridView.RowCount = 0 Then
            Me.ButtDelete.Enabled = False
            Me.cmdExport.Enabled = False
            Me.ButtInsert.Enabled = False
            Me.ButtDown.Enabled = False
            Me.ButtUp.Enabled = False
        End If

    End Sub
#End Region

#Region "Up Click DataGridView"
    ''' <summary>
    ''' Moves the selected row up by swapping cell values with the row above rather than moving the
    ''' row object. With no selection, the current row is selected first.
    ''' </summary>
    Private Sub ButtUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtUp.Click
        If Me.DesinNoteDataGridView.SelectedRows.Count = 0 Then
            If Me.DesinNoteDataGridView.CurrentRow Is Nothing Then Exit Sub
            Me.DesinNoteDataGridView.CurrentRow.Selected = True
        End If
        ' Row 0 cannot move up; otherwise the selection follows the moved values.
        Dim index As Integer = Me.DesinNoteDataGridView.SelectedRows(0).Index()
        If index > 0 Then
            For x As Integer = 0 To Me.DesinNoteDataGridView.Columns.Count - 1
                Dim val As String = Convert.ToString(DesinNoteDataGridView.Rows(index).Cells(x).Value)
                Me.DesinNoteDataGridView.Rows(index).Cells(x).Value = Me.DesinNoteDataGridView.Rows(index - 1).Cells(x).Value
                Me.DesinNoteDataGridView.Rows(index - 1).Cells(x).Value = val
            Next
            Me.DesinNoteDataGridView.Rows(index).Selected = False
            Me.DesinNoteDataGridView.Rows.Item(index - 1).Selected = True
        End If
    End Sub
#End Region

#Region "Down Click DataGridView"
    ''' <summary>
    ''' Mirror of the Up handler, except that with no selection it simply returns; the last row
    ''' cannot move down.
    ''' </summary>
    Private Sub ButtDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtDown.Click
        If Me.DesinNoteDataGridView.SelectedRows.Count = 0 Then
            Exit Sub
        End If

        Dim index As Integer = Me.DesinNoteDataGridView.SelectedRows(0).Index()
        If index < Me.DesinNoteDataGridView.Rows.Count - 1 Then
            For x As Integer = 0 To Me.DesinNoteDataGridView.Columns.Count - 1
                Dim val As String = Convert.ToString(Me.DesinNoteDataGridView.Rows(index).Cells(x).Value)
                Me.DesinNoteDataGridView.Rows(index).Cells(x).Value = Me.DesinNoteDataGridView.Rows(index + 1).Cells(x).Value
                Me.DesinNoteDataGridView.Rows(index + 1).Cells(x).Value = val
            Next
            Me.DesinNoteDataGridView.Rows(index).Selected = False
            Me.DesinNoteDataGridView.Rows.Item(index + 1).Selected = True
        End If
    End Sub
#End Region

#Region "FormShown"
    ''' <summary>
    ''' Form placement is handed to CUtility once the form is visible.
    ''' </summary>
    Private Sub FDesignNoteList_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        CUtility.GetFormLocationAsPerScreen(Me)
    End Sub
#End Region


End Class
