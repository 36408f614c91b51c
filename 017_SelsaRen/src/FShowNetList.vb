''' <summary>
''' Shows the nets that CNetList reads or builds from a selection of symbols, ports and connection
''' lines, as rows of a grid. The user can rename nets and enter pressures, and the row with the
''' current cell has its net's connector entities highlighted in the drawing. The grid can be
''' exported to an Excel workbook or inserted as one or more AutoCAD tables in model space.
''' PrepareNetInfo must fill objectIdColl and oNetLists before the form loads, because Load builds
''' the grid from them. The format from the list settings, the net collection and the saved line
''' weights are shared by the sort, fill, highlight and insert steps. The document's UserData key
''' "NetListOpen" records the open form so it can be hidden and shown again as documents switch.
''' </summary>
Public Class FShowNetList

    ''' <summary>
    ''' Declared WithEvents so the DocumentBecameCurrent and DocumentToBeDestroyed handlers below
    ''' can hide, re-show or close the form as the user moves between drawings.
    ''' </summary>
    Private WithEvents docmanager As Autodesk.AutoCAD.ApplicationServices.DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
    ''' <summary>
    ''' Taken from the document that is active when the form is constructed. Every transaction, lock
    ''' and selection in the form works on this document, not on whichever one is active later. Only
    ''' DocumentToBeDestroyed replaces it.
    ''' </summary>
    Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
    ''' <summary>
    ''' Taken once from acDoc at construction, so it still refers to the original editor if acDoc is
    ''' replaced later.
    ''' </summary>
    Private oEditor As Autodesk.AutoCAD.EditorInput.Editor = acDoc.Editor
    ''' <summary>
    ''' While this is True, the loop in BackgroundWorker1_DoWork stops blinking the Clear Dots
    ''' button. cmdClearDots_Click sets it to True while the dots are erased.
    ''' </summary>
    Private Logviewd As Boolean = False
    Private RecreateClick As Boolean = False
    ''' <summary>
    ''' Reads nets stored in the drawing, builds new ones, and writes names and pressures back when
    ''' OK is clicked. Each rebuild replaces it with a fresh instance.
    ''' </summary>
    Private oCreateNets As CNetList
    ''' <summary>
    ''' The nets shown in the grid. The code indexes it both by position (when sorting and filling)
    ''' and by net name (when renaming, highlighting and saving pressures).
    ''' </summary>
    Private oNetLists As NetLists
    ''' <summary>
    ''' True while the grid is being filled, so that CellValueChanged ignores values written by
    ''' code. Load and RecreateNetList set it to False only after filling ends.
    ''' </summary>
    Private LoadingNetList As Boolean = True
    ''' <summary>
    ''' The entities picked in PrepareNetInfo. RecreateNetList reuses them, so a rebuild does not
    ''' prompt again unless this is still Nothing.
    ''' </summary>
    Private objectIdColl As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
    ''' <summary>
    ''' Counts how many grid rows have already been placed into tables across successive
    ''' InsertNetList calls. ButtInsert_Click resets it to 0 and loops until it reaches the row
    ''' count.
    ''' </summary>
    Private noOfRowsCreated As Int16 = 1
    ''' <summary>
    ''' Set by InsertNetList from the drawing settings. The table style methods read it to choose
    ''' cell margins.
    ''' </summary>
    Private DrawingUnit As HyDrawCAD2021_Utility.Settings.EnumDrawingLengthUnit
    Private textHeight As Double
    ''' <summary>
    ''' Only GetInstance assigns this field, and no code here clears it.
    ''' </summary>
    Shared myInstance As FShowNetList
    ''' <summary>
    ''' Shared by all instances. SetResourceManager must run before the constructor, because New and
    ''' every message box read localized text through it.
    ''' </summary>
    Private Shared resManager As RenneRo.ResManager
    ''' <summary>
    ''' The list settings deserialized from the settings file. populateDataGridNet stops early when
    ''' this is still Nothing.
    ''' </summary>
    Private oNetsListSetting As ListSettings
    Private selectedColumns() As Columns = Nothing
    ''' <summary>
    ''' The format chosen in ReadNetsListSettings. It controls sort direction, upper case, header
    ''' placement and text sizes for both export and table insertion.
    ''' </summary>
    Private CurrentFormat As Formats = Nothing
    ''' <summary>
    ''' Maps "Key" plus a column's upper-cased internal name to its alignment code: 0 is left, 1 is
    ''' centre, 2 is right. Both table alignment passes read it.
    ''' </summary>
    Private AlignmentHashTable As Hashtable
    ''' <summary>
    ''' Set only during RecreateNetList, where it holds each grid row's pressure keyed by the row's
    ''' net name. populateDataGridNet uses it to carry pressures over to the rebuilt nets, and it is
    ''' reset to Nothing afterwards.
    ''' </summary>
    Private OldNetPressure As Collection = Nothing
    ''' <summary>
    ''' Table column widths in drawing units, one for each selected column position. InsertNetList
    ''' reads these when it creates table columns.
    ''' </summary>
    Private oArrayofWidth() As Double
    ''' <summary>
    ''' Display name of the pressure unit, appended to the pressure column header. An empty value
    ''' means the lookup failed and no unit is shown.
    ''' </summary>
    Private pressureUnit As String = String.Empty
    Private DrawingSetting As HyDrawCAD2021_Utility.Settings
    Private ScaleFactor As Double = 1
    Private MsgCaption As String
    Private oHydUtil As HyDrawCAD2021_Utility.Settings

    'Added on 07_June_2021 To Color the Lines as per the Line Type when Hightlited
    Private LineWeightDict As New Dictionary(Of Autodesk.AutoCAD.DatabaseServices.ObjectId,
                                           Autodesk.AutoCAD.DatabaseServices.LineWeight)

    ''' <summary>
    ''' Must be called before any instance is created, because the constructor uses the manager
    ''' straight away.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As RenneRo.ResManager)
        resManager = oResourceManager
    End Sub

    ''' <summary>
    ''' Localizes every control and the form title from the resource file, then caches the message
    ''' box caption used by most prompts.
    ''' </summary>
    Public Sub New()
        'This call is required by the windows form designer.
        InitializeComponent()
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        MsgCaption = resManager.GetString("NetList")
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Creates the form on the first call only. Every later call returns Nothing, so callers must
    ''' check the result before showing it.
    ''' </summary>
    Public Shared Function GetInstance() As FShowNetList

        If myInstance Is Nothing Then
            myInstance = New FShowNetList
            Return myInstance
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Any failure inside the export is shown as one generic localized message instead of the
    ''' exception text.
    ''' </summary>
    Private Sub cmdExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExport.Click
        Try
            ExporttoExcelFile()
        Catch ex As Exception
            MsgBox(resManager.GetString("ErrorOccurredWhileExportingNetListToExcel"), , MsgCaption)
        End Try
    End Sub

    ''' <summary>
    ''' Drives a hidden, late-bound Excel instance. It writes the grid's header and cell values to
    ''' the first sheet, asks for a file name, and saves the workbook in the format that matches the
    ''' chosen extension. The Finally block quits Excel and drops the COM references on every path
    ''' once the workbook step has begun, including when the user cancels the save dialog.
    ''' </summary>
    Public Sub ExporttoExcelFile()

        Dim xlApp As Object

        Try
            Dim clsidExcel As New Guid("00024500-0000-0000-C000-000000000046")
            ' CreateObject fails when Excel cannot be started. The method then reports it and
            ' returns before touching the grid.
            xlApp = CreateObject("Excel.Application")
        Catch ex As Exception
            MsgBox(resManager.GetString("ErrorOccurredWhileExportingNetListToExcel"), , MsgCaption)
            Exit Sub
        End Try

        ' The instance stays invisible; the user only sees the save dialog.
        xlApp.Visible = False

        Try
            ' Turning alerts off stops SaveAs from prompting when it overwrites an existing file.
            ' If the property cannot be set, that failure is ignored.
            xlApp.DisplayAlerts = False
        Catch
        End Try

        Dim xlWB As Microsoft.Office.Interop.Excel.Workbook
        Dim xlsheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim xlRange As Microsoft.Office.Interop.Excel.Range

        Try
        ' A freshly started Excel may have no workbook open, so one is added before the sheet is
        ' addressed.
        If xlApp.ActiveWorkbook Is Nothing Then 'Added 19th Sep 2006 to handle error
            xlApp.Workbooks.Add()
        End If
        If xlApp.ActiveWorkbook.Sheets.Count = 0 Then
            xlApp.ActiveWorkbook.Sheets.Add()
        End If

        xlsheet = xlApp.ActiveWorkbook.Sheets(1)

        ' Clears A1:Z1000 of the first sheet before anything is written.
        xlsheet.Range("A1:Z1000").Clear()
        xlRange = xlsheet.Cells
        'In a workbook rows are added from top to bottom, start at row 1
        Dim introw As Integer = 1
        Dim HeaderRowIndex As Integer
        Dim DataStartRow As Integer = introw
        Dim AddHeader As Boolean = True

        ' Header placement follows the current format. For example, with 4 grid rows, "Above" puts
        ' the header in row 1 and data in rows 2 to 5. "Below" puts data in rows 1 to 4 and the
        ' header in row 5. "NoHeader" writes data from row 1 and skips the header loop.
        If CurrentFormat.Heading = "Above" Then
            HeaderRowIndex = introw
            DataStartRow = introw + 1
        ElseIf CurrentFormat.Heading = "Below" Then
            HeaderRowIndex = introw + NetListDataGridView.Rows.Count
            DataStartRow = introw
        ElseIf CurrentFormat.Heading = "NoHeader" Then
            AddHeader = False
        End If

        ' The loop stops one column short of the end because the last grid column is the Status
        ' image column, which is never exported.
        For intColRowIndex As Integer = 0 To (NetListDataGridView.Columns.Count - 2) 'changed on 8th nov for window vista

            If AddHeader = True Then

                'Write the Header Text
                xlRange.Cells(HeaderRowIndex, 1 + intColRowIndex) = NetListDataGridView.Columns(intColRowIndex).HeaderText  'Changed on Oct 18,2006

                'Make the Header Font Bold
                xlRange.Cells(HeaderRowIndex, 1 + intColRowIndex).Font.FontStyle = "Bold"

                'Set the Header Font Size to 10
                xlRange.Cells(HeaderRowIndex, 1 + intColRowIndex).Font.Size = 10

            End If

        Next


        For RowIndex As Int32 = 0 To (NetListDataGridView.Rows.Count - 1) 'changed on 8th nov for window vista
            For intColRowIndex As Integer = 0 To (NetListDataGridView.Columns.Count - 2) 'changed on 8th nov for window vista

                ' Cells whose value is Nothing are skipped, which leaves a blank worksheet cell.
                If Not (NetListDataGridView.Rows(RowIndex).Cells(intColRowIndex).Value Is Nothing) Then
                    If Not (NetListDataGridView.Rows(RowIndex).Cells(intColRowIndex).Value Is Nothing) Then

                        'Write the value
                        xlRange.Cells((DataStartRow + RowIndex), (intColRowIndex + 1)) = NetListDataGridView.Rows(RowIndex).Cells(intColRowIndex).Value.ToString()
                    End If
                End If
            Next intColRowIndex
        Next

        'Autofit the columns
        xlsheet.Range("A1:Z" & Me.NetListDataGridView.Rows.Count).Columns.AutoFit()

        ' The dialog opens in My Documents with the localized net list name as the suggested file
        ' name.
        Me.SaveFileDialog1.DefaultExt = ".xls;.xlsx"
        Me.SaveFileDialog1.FileName = resManager.GetString("NetList")
        Me.SaveFileDialog1.Title = resManager.GetString("SaveNetList")
        Me.SaveFileDialog1.AddExtension = True
        Me.SaveFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Me.SaveFileDialog1.Filter = "Excel Workbook (.xlsx)|*.xlsx|Excel 97-2003 Workbook (.xls)|*.xls|Excel Macro Enabled Workbook (*.xlsm)|*.xlsm"

        Try
            If SaveFileDialog1.ShowDialog(Me) = DialogResult.OK Then
                ' The extension decides the Excel format: .xls gives the 97-2003 format, .xlsx
                ' gives Open XML, and .xlsm gives macro-enabled Open XML. Any other extension
                ' falls back to the 97-2003 format.
                Dim extension = System.IO.Path.GetExtension(Me.SaveFileDialog1.FileName).ToLowerInvariant()
                Dim fileFormat As Long

                If extension = ".xls" Then
                    fileFormat = Microsoft.Office.Interop.Excel.XlFileFormat.xlExcel8
                ElseIf extension = ".xlsx" Then
                    fileFormat = Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook
                ElseIf extension = ".xlsm" Then
                    fileFormat = Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbookMacroEnabled
                Else
                    fileFormat = Microsoft.Office.Interop.Excel.XlFileFormat.xlExcel8
                End If
                xlsheet.SaveAs(Me.SaveFileDialog1.FileName, fileFormat)
            End If
        Catch ex As Exception
            ' A failed save, typically because the target file is locked, shows the exception text
            ' plus a hint that the file may be open elsewhere. The method still goes on to quit
            ' Excel.
            MsgBox(ex.Message & Environment.NewLine & resManager.GetString("ItMayBeOpenInAnotherApplication"), , Me.Text)
        End Try

        Finally
        ' Quit runs in Finally so the hidden Excel process does not outlive the export, whether
        ' the save worked, failed or was cancelled.
        xlApp.Quit()

        xlApp = Nothing
        xlWB = Nothing
        xlsheet = Nothing
        xlRange = Nothing

        ' Forcing a collection lets the released COM wrappers be finalized, so the Excel process
        ' can exit.
        GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Erases every entity in the drawing that carries xdata for the app "HyDrawNetListErrorDot",
    ''' all in one transaction under a document lock. It returns False if anything threw; the
    ''' transaction is then aborted and no dot is erased. The editor regenerates at the end in both
    ''' cases.
    ''' </summary>
    Private Function ClearErrorDots() As Boolean
        ClearErrorDots = True
        Dim acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction
        acTrans = acDoc.Database.TransactionManager.StartTransaction()
        Dim DocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
        ' The lock is needed because this runs from a button on a modeless form, outside any
        ' command, and it writes to the database.
        DocLock = acDoc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Try
                Dim ErrorDot(0 To 0) As Autodesk.AutoCAD.DatabaseServices.TypedValue
                ErrorDot.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.ExtendedDataRegAppName, "HyDrawNetListErrorDot"), 0)
                ' SelectAll with an xdata app-name filter searches the whole drawing, not just the
                ' entities picked for the net list.
                Dim AcSelRes As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = acDoc.Editor.SelectAll(New Autodesk.AutoCAD.EditorInput.SelectionFilter(ErrorDot))
                If AcSelRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                    If AcSelRes.Value.GetObjectIds.Count() > 0 Then
                        For Each ObjectId As Autodesk.AutoCAD.DatabaseServices.ObjectId In AcSelRes.Value.GetObjectIds
                            Dim oEntity As Autodesk.AutoCAD.DatabaseServices.Entity = acTrans.GetObject(ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                            oEntity.Erase()
                        Next
                    End If
                End If
                oEditor.UpdateScreen()
                acTrans.Commit()
            Catch ex As System.Exception
                acTrans.Abort()
                ClearErrorDots = False
            End Try
        Finally
            DocLock.Dispose()
            acTrans.Dispose()
        End Try
        ' The regen runs after the lock and transaction are released, so the erased dots disappear
        ' from the display.
        oEditor.Regen()
        Return ClearErrorDots
    End Function

    Private Sub cmdClearDots_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClearDots.Click
        ' The blink loop never checks for cancellation; it watches Logviewd instead, which is set
        ' to True while the dots are cleared.
        BackgroundWorker1.CancelAsync()
        Logviewd = True
        ' The button is disabled only when erasing succeeded. Its colours go back to the system
        ' defaults in either case, undoing any blink state.
        If ClearErrorDots() = True Then cmdClearDots.Enabled = False
        cmdClearDots.BackColor = SystemColors.Control
        cmdClearDots.UseVisualStyleBackColor = True
        cmdClearDots.ForeColor = SystemColors.ControlText
        Logviewd = False
    End Sub

    ''' <summary>
    ''' Restores the highlight and line weight of every named net in the grid. A failure anywhere
    ''' ends the loop silently, so Cancel, OK and close still go ahead.
    ''' </summary>
    Private Sub UnhighlighAllRows()
        Try
            For i = 0 To NetListDataGridView.Rows.Count - 1
                Dim strNetName As String = NetListDataGridView.Rows(i).Cells("NetName").Value

                If strNetName <> "" Then
                    UnHighLightNet(strNetName)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Any exception is shown in a message and the form stays open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Net names and data are written to the drawing before the pressures are assigned to
        ' entities. Highlights are restored and the form closes only if all three steps succeed;
        ' otherwise the error is shown and the form stays open with the user's edits.
        Try
            oCreateNets.SaveNetInfoInDrawing()
            oCreateNets.AssignNetPressureToEntities()
            Me.UnhighlighAllRows()
            oEditor.UpdateScreen()
            Me.Close()
        Catch ex As System.Exception
            MsgBox(ex.Message, , MsgCaption)
        End Try
    End Sub

    ''' <summary>
    ''' Applies a user's edit to oNetLists. It acts only on NetName and NetPressure cells after
    ''' loading has finished. The NetName cell's Tag holds the name the net currently has in
    ''' oNetLists, while its Value already holds the edited text. An invalid rename is therefore
    ''' undone by writing the Tag back into the cell.
    ''' </summary>
    Private Sub NetListDataGridView_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles NetListDataGridView.CellValueChanged
        If LoadingNetList = False Then
            If e.ColumnIndex = NetListDataGridView.Columns("NetName").Index And e.RowIndex >= 0 Then
                Dim strNetName, strNewNetName As String
                ' The Tag, not the Value, is the lookup key, because the Value already holds the
                ' user's new text.
                strNetName = NetListDataGridView.Rows(e.RowIndex).Cells("NetName").Tag.ToString
                strNewNetName = CStr(NetListDataGridView.Rows(e.RowIndex).Cells("NetName").Value)

                ' Writing the old name back re-raises this event. That second pass finds the new
                ' and old names equal and exits.
                If (strNewNetName Is Nothing) = True Then
                    MsgBox(resManager.GetString("NetNameIsMissingEnterName"), , Me.Text)
                    NetListDataGridView.Rows(e.RowIndex).Cells("NetName").Value = strNetName
                    Exit Sub
                End If
                If strNewNetName.Trim = String.Empty Then
                    MsgBox(resManager.GetString("NetNameIsMissingEnterName"), , Me.Text)
                    NetListDataGridView.Rows(e.RowIndex).Cells("NetName").Value = strNetName
                    Exit Sub
                End If

                ' A change only in letter case exits without renaming. For example, "net-1" over
                ' "NET-1" leaves the net stored as "NET-1" while the cell shows the typed text.
                If strNewNetName.ToUpper(resManager.GetEnCurrentCulture) = strNetName.ToUpper(resManager.GetEnCurrentCulture) Then Exit Sub
                ' The rename goes ahead only when looking up the new name returns Nothing, meaning
                ' no other net already has it.
                If oNetLists(strNewNetName) Is Nothing Then
                    oNetLists(strNetName).NetName = strNewNetName
                    NetListDataGridView.Rows(e.RowIndex).Cells("NetName").Tag = strNewNetName
                    ' The column's Tag remembers which net is highlighted. Keeping it in step
                    ' means CurrentCellChanged can still unhighlight that net under its new name.
                    If CStr(NetListDataGridView.Columns("NetName").Tag) = strNetName Then
                        NetListDataGridView.Columns("NetName").Tag = strNewNetName
                    End If
                Else
                    ' A duplicate name is reported and the cell reverts to the stored name.
                    MsgBox(strNewNetName & " " & resManager.GetString("AlreadyExistsEnterADifferentName"), , MsgCaption)
                    NetListDataGridView.Rows(e.RowIndex).Cells("NetName").Value = strNetName
                End If
            ElseIf e.ColumnIndex = NetListDataGridView.Columns("NetPressure").Index And e.RowIndex >= 0 Then
                Dim strNetName As String
                strNetName = NetListDataGridView.Rows(e.RowIndex).Cells("NetName").Tag.ToString
                ' The pressure is stored as the raw cell value, together with the unit held in the
                ' pressure column's Tag.
                oNetLists(strNetName).NetPressure = NetListDataGridView.Rows(e.RowIndex).Cells("NetPressure").Value
                oNetLists(strNetName).NetUnit = NetListDataGridView.Columns("NetPressure").Tag
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the first ASCII string found in the polyline's "HyDrawNetInfo" xdata. It returns an
    ''' empty string when that xdata is missing or contains no string.
    ''' </summary>
    Private Function ReadNetInfoData(ByVal oLine As Autodesk.AutoCAD.DatabaseServices.Polyline) As String
        Dim oResBuff As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = oLine.GetXDataForApplication("HyDrawNetInfo")
        If oResBuff Is Nothing Then Return String.Empty

        For Each TVal As Autodesk.AutoCAD.DatabaseServices.TypedValue In oResBuff
            Try
                If (TVal.TypeCode = DxfCode.ExtendedDataAsciiString) Then
                    Return CType(TVal.Value, String)
                End If
            Catch ex As Exception
            End Try
        Next
        Return String.Empty
    End Function

    ''' <summary>
    ''' The NetName column's Tag holds the net highlighted last. That net is unhighlighted, the net
    ''' of the current row is highlighted, and the Tag is updated. When the current cell is cleared,
    ''' CurrentRow is Nothing and the highlight is left as it was. Any exception is swallowed so
    ''' that moving around the grid never fails.
    ''' </summary>
    Private Sub NetListDataGridView_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NetListDataGridView.CurrentCellChanged

        Try
            If Not (NetListDataGridView.CurrentRow Is Nothing) Then

                Dim StrSelectedNet As String = NetListDataGridView.CurrentRow.Cells("NetName").Value
                Dim strNetNameTag As String = NetListDataGridView.Columns("NetName").Tag
                If Not (strNetNameTag = "") Then
                    UnHighLightNet(strNetNameTag)
                End If
                If Not (StrSelectedNet = "") Then HighLightNet(StrSelectedNet)
                NetListDataGridView.Columns("NetName").Tag = StrSelectedNet
            End If

            oEditor.UpdateScreen()
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Highlights each connector element of the named net and raises its line weight to 0.30 mm,
    ''' which shows because Load turns LWDISPLAY on. The weights are changed inside a transaction
    ''' that is committed, and any failure aborts it.
    ''' </summary>
    Private Sub HighLightNet(ByVal StrNetName As String)
        Dim acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction
        acTrans = acDoc.Database.TransactionManager.StartTransaction()
        Dim DocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
        DocLock = acDoc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Try
                For Each oEl As NetElement In oNetLists(StrNetName)
                    If oEl.IsConnectorElement Then
                        Dim acEnt As Autodesk.AutoCAD.DatabaseServices.Entity = acTrans.GetObject(oEl.ObjectID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                        ' The entity is opened for read and then upgraded, so that it is only
                        ' writable for the few property changes that follow.
                        acEnt.UpgradeOpen()
                        acEnt.Highlight()
                        ' Only the first weight seen for an entity is saved. If it were saved on
                        ' every highlight, a second highlight would record 0.30 as the original
                        ' weight, and unhighlighting could never restore the real one.
                        If Not LineWeightDict.ContainsKey(oEl.ObjectID) Then
                            LineWeightDict.Add(oEl.ObjectID, acEnt.LineWeight)
                        End If
                        acEnt.LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.LineWeight030
                        acEnt.DowngradeOpen()
                        acEnt.Dispose()
                    End If

                Next
                oEditor.UpdateScreen()
                acTrans.Commit()
            Catch ex As System.Exception
                acTrans.Abort()
            End Try
        Finally
            DocLock.Dispose()
            acTrans.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reverses HighLightNet by removing the highlight and putting back the weight saved in
    ''' LineWeightDict. If an element was never highlighted, it has no entry; the lookup throws and
    ''' the whole transaction is aborted. This happens, for example, when Load unhighlights all rows
    ''' before any net has been highlighted.
    ''' </summary>
    Private Sub UnHighLightNet(ByVal StrNetName As String)
        Dim acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction
        ' An open-close transaction is used here, while HighLightNet uses a regular one. Both
        ' commit the same kind of property change.
        acTrans = acDoc.Database.TransactionManager.StartOpenCloseTransaction()
        Dim DocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
        DocLock = acDoc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Try
                For Each oEl As NetElement In oNetLists(StrNetName)
                    If oEl.IsConnectorElement Then
                        Dim acEnt As Autodesk.AutoCAD.DatabaseServices.Entity = acTrans.GetObject(oEl.ObjectID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead) 'Make it read only
                        acEnt.UpgradeOpen()
                        acEnt.Unhighlight()
                        acEnt.LineWeight = LineWeightDict(oEl.ObjectID)
                        acEnt.DowngradeOpen()
                        acEnt.Dispose()
                    End If

                Next
                oEditor.UpdateScreen()
                acTrans.Commit()

            Catch ex As System.Exception
                acTrans.Abort()
            End Try
        Finally
            DocLock.Dispose()
            acTrans.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Recursively collects the lines and arcs connected to acEntity, following their end points. A
    ''' candidate counts as connected when any of its end points lies within 0.001 of either end of
    ''' acEntity. Each match moves from EntitiesID to LnkedEntitiesID, and the search then continues
    ''' from that match. acEntity is late-bound, so it must expose StartPoint and EndPoint.
    ''' </summary>
    Private Sub GetLinkedEntities(ByVal acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal acEntity As Object, _
    ByRef EntitiesID As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection, ByRef LnkedEntitiesID As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection)

        ' The same 0.001 is used for both point and vector equality, in drawing units.
        Dim Tolerance As New Autodesk.AutoCAD.Geometry.Tolerance(0.001, 0.001)

        For Each objID As Autodesk.AutoCAD.DatabaseServices.ObjectId In EntitiesID
            Dim acEnt As Autodesk.AutoCAD.DatabaseServices.Entity = acTrans.GetObject(objID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

            If TypeOf acEnt Is Autodesk.AutoCAD.DatabaseServices.Line Then
                Dim acLineEntity As Autodesk.AutoCAD.DatabaseServices.Line = DirectCast(acEnt, Autodesk.AutoCAD.DatabaseServices.Line)
                If acLineEntity.StartPoint.IsEqualTo(acEntity.StartPoint, Tolerance) Or acLineEntity.StartPoint.IsEqualTo(acEntity.EndPoint, Tolerance) Or _
                acLineEntity.EndPoint.IsEqualTo(acEntity.StartPoint, Tolerance) Or acLineEntity.EndPoint.IsEqualTo(acEntity.EndPoint, Tolerance) Then
                    LnkedEntitiesID.Add(objID)
                    EntitiesID.Remove(objID)
                    GetLinkedEntities(acTrans, acLineEntity, EntitiesID, LnkedEntitiesID)
                End If

            ElseIf TypeOf acEnt Is Autodesk.AutoCAD.DatabaseServices.Arc Then
                Dim acArcEntity As Autodesk.AutoCAD.DatabaseServices.Arc = DirectCast(acEnt, Autodesk.AutoCAD.DatabaseServices.Arc)
                If acArcEntity.StartPoint.IsEqualTo(acEntity.StartPoint, Tolerance) Or acArcEntity.StartPoint.IsEqualTo(acEntity.EndPoint, Tolerance) Or _
                acArcEntity.EndPoint.IsEqualTo(acEntity.StartPoint, Tolerance) Or acArcEntity.EndPoint.IsEqualTo(acEntity.EndPoint, Tolerance) Then
                    LnkedEntitiesID.Add(objID)
                    EntitiesID.Remove(objID)
                    GetLinkedEntities(acTrans, acArcEntity, EntitiesID, LnkedEntitiesID)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Must run before the form is shown. It prompts for an envelope selection and returns False if
    ''' that is cancelled. It first tries nets already stored in the drawing. If none are stored, it
    ''' builds new nets from the selection. It returns True only when at least one net results. A
    ''' CreateNetException from either step is shown and gives False.
    ''' </summary>
    Public Function PrepareNetInfo() As Boolean
        oCreateNets = New CNetList
        objectIdColl = HyDrawCAD_CommonFunction.CCommand.SelectSymbolsPortConnectionLinesFromEnvelope(acDoc, True, True, True, String.Empty)
        If objectIdColl Is Nothing Then Return False
        If objectIdColl.Count > 0 Then
            Try
                oNetLists = oCreateNets.ReadNetList(objectIdColl)
            Catch ex As CreateNetException
                MsgBox(ex.Message, , Me.Text)
                Return False
            End Try
            ' If ReadNetList returns Nothing, the method returns False without any message.
            If Not oNetLists Is Nothing Then
                If oNetLists.Count > 0 Then
                    Return True
                Else
                    Try
                        ' Building from scratch happens only when the drawing has no stored nets
                        ' for this selection.
                        oNetLists = oCreateNets.CreateNetList(objectIdColl)
                    Catch ex As CreateNetException
                        MsgBox(ex.Message, , Me.Text)
                        Return False
                    End Try

                    If oNetLists.Count > 0 Then
                        Return True
                    Else
                        MsgBox(resManager.GetString("NoNetToDisplaySelectedSymbolsAreNotConnected"), , MsgCaption)
                        Return False
                    End If
                End If
            Else
                Return False
            End If
        Else
            MsgBox(resManager.GetString("NoManifoldSelected"), , MsgCaption)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Restores highlights, turns LWDISPLAY back to 0, then clears CNetList.isinitialize and
    ''' removes the "NetListOpen" marker in Finally, so both resets happen even if the cleanup
    ''' throws.
    ''' </summary>
    Private Sub FShowNetList_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' This local shadows the field and refers to whichever document is active at close time.
        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Try
            'Changed to Form_Unload event
            If Not acDoc Is Nothing Then
                If Not acDoc.Database Is Nothing Then
                    UnhighlighAllRows()
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("LWDISPLAY", 0)
                    oEditor.UpdateScreen()
                End If
            End If
        Catch ex As System.Exception
            Me.Close()
        Finally
            ' Resetting the shared flag in Finally means the next opening of a net list starts
            ' uninitialized, whatever happened above.
            CNetList.isinitialize = False
            If Not (acDoc Is Nothing) Then
                If Not (acDoc.Database Is Nothing) Then
                    If acDoc.UserData.ContainsKey("NetListOpen") Then
                        acDoc.UserData.Remove("NetListOpen")
                    End If
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The order matters. Line weight display goes on first so highlighted weights are visible.
    ''' Then the grid is filled, and any dots in the drawing start the button blinking.
    ''' LoadingNetList is cleared only after that, so the fill itself is not treated as user edits.
    ''' Finally, the form is registered in the document's UserData.
    ''' </summary>
    Private Sub FShowNetList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("LWDISPLAY", 1)
        populateDataGridNet()
        UnhighlighAllRows()
        If IsErrorDotsExists(objectIdColl) = False Then
            cmdClearDots.Enabled = False
        Else
            BackgroundWorker1.CancelAsync()
            If BackgroundWorker1.IsBusy = False Then BackgroundWorker1.RunWorkerAsync()
        End If
        LoadingNetList = False
        If acDoc.UserData.ContainsKey("NetListOpen") = False Then
            ' The marker lets DocumentBecameCurrent show this form again when its document becomes
            ' active. It is added only once for each document.
            acDoc.UserData.Add("NetListOpen", Me)
        End If
    End Sub

    ''' <summary>
    ''' Runs on a worker thread and polls the clock in a tight loop. Each time more than 0.8 s has
    ''' passed, it toggles the Clear Dots button's colour on the UI thread. intCounter goes up each
    ''' time the button turns highlighted, and the loop ends once the counter passes 5 or Logviewd
    ''' becomes True. For example, without interruption there are 11 toggles about 0.8 s apart, six
    ''' of them highlighted, and the button ends highlighted.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim lastTime As TimeSpan = Now.TimeOfDay
        Dim intCounter As Integer = 0
        While Logviewd = False And intCounter <= 5
            If Now.TimeOfDay.TotalSeconds - lastTime.TotalSeconds > 0.8 Then
                ' Invoke is required because the button belongs to the UI thread. The lambda
                ' captures intCounter, so the counter changed on the UI thread is what the loop
                ' condition reads.
                Me.Invoke(New MethodInvoker(Sub()
                                                If cmdClearDots.BackColor = SystemColors.Highlight Then
                                                    cmdClearDots.BackColor = Me.BackColor
                                                Else
                                                    cmdClearDots.BackColor = SystemColors.Highlight
                                                    intCounter = intCounter + 1
                                                End If
                                            End Sub))
                lastTime = Now.TimeOfDay
            End If
        End While

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from oNetLists. It loads the list formats, creates columns for the chosen
    ''' format, sorts and renumbers the nets, then adds one row per net. It sets LoadingNetList to
    ''' True but leaves resetting it to the caller. If no settings could be read, it returns with
    ''' the grid unchanged.
    ''' </summary>
    Private Sub populateDataGridNet()
        LoadingNetList = True
        Dim ShowErrMsg As Boolean = False
        LoadNetslistFormats()
        If oNetsListSetting Is Nothing Then Exit Sub
        ReadNetsListSettings()

        'Sort the Net names
        If CurrentFormat.Ascending Then
            SortRowsNetNameAscending()
            RenameNetsSeriallyAscending()
        Else
            SortRowsNetNameDescending()
            RenameNetsSeriallyDecending()
        End If

        NetListDataGridView.Rows.Clear()
        ' Nets with a blank name or a blank net string get no row, so grid row positions can
        ' differ from positions in oNetLists.
        For i = 0 To oNetLists.Count - 1
            Dim oNet As NetList = oNetLists(i)
            If oNet.NetName.Trim <> String.Empty And oNet.NetListString.Trim <> String.Empty Then
                Dim Index As Int32 = NetListDataGridView.Rows.Add()

                ' In upper-case mode the Tag holds the same upper-cased name as the Value, so
                ' later renames compare against the name as it is displayed.
                If CurrentFormat.UpperCase Then
                    NetListDataGridView.Rows(Index).Cells("NetName").Tag = oNet.NetName.ToUpperInvariant
                    NetListDataGridView.Rows(Index).Cells("NetName").Value = oNet.NetName.ToUpperInvariant
                    NetListDataGridView.Rows(Index).Cells("NetList").Value = oNet.NetListString.ToUpperInvariant
                Else
                    NetListDataGridView.Rows(Index).Cells("NetName").Tag = oNet.NetName
                    NetListDataGridView.Rows(Index).Cells("NetName").Value = oNet.NetName
                    NetListDataGridView.Rows(Index).Cells("NetList").Value = oNet.NetListString
                End If

                Try


                    ' OldNetPressure exists only during a rebuild. A rebuilt net gets the pressure
                    ' that was entered for its old name, in both the cell and the net itself.
                    ' Cells then take their unit from pressureUnit. Otherwise the pressure and
                    ' unit already stored on the net are shown.
                    If Not OldNetPressure Is Nothing Then
                        If OldNetPressure.Contains(oNet.OldName) Then
                            NetListDataGridView.Rows(Index).Cells("NetPressure").Value = OldNetPressure.Item(oNet.OldName)
                            oNet.NetPressure = OldNetPressure.Item(oNet.OldName)
                        End If
                        If Not pressureUnit.Trim = "" Then
                            NetListDataGridView.Rows(Index).Cells("NetPressure").Tag = pressureUnit
                        End If
                    Else
                        NetListDataGridView.Rows(Index).Cells("NetPressure").Value = oNet.NetPressure
                        NetListDataGridView.Rows(Index).Cells("NetPressure").Tag = oNet.NetUnit
                    End If
                Catch
                End Try
                ' A net flagged as changed gets the error icon and a tooltip, and marks the whole
                ' list as needing a rebuild.
                If oNet.ErrorInNet = True Then
                    ' The status image goes in the Status column, which is always added last.
                    NetListDataGridView.Rows(Index).Cells("Status").Value = My.Resources.NetErr
                    ShowErrMsg = True
                    NetListDataGridView.Rows(Index).Cells("Status").ToolTipText = resManager.GetString("NetListHasChanged")
                Else
                    NetListDataGridView.Rows(Index).Cells("Status").Value = My.Resources.GreenTick
                    NetListDataGridView.Rows(Index).Cells("Status").ToolTipText = String.Empty
                End If

            End If
        Next

        ' Clearing the current cell means no net starts highlighted after a fill.
        NetListDataGridView.CurrentCell = Nothing
        ' If any net is in error, export and insert are disabled and the Recreate button is
        ' flagged. A clean fill re-enables both buttons.
        If ShowErrMsg = True Then
            cmdExport.Enabled = False
            ButtInsert.Enabled = False

            EnableRecreate()
        Else
            cmdExport.Enabled = True
            ButtInsert.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Each name that contains "NET-" anywhere (case-sensitive) is replaced by NET-n, numbered from
    ''' 1 in list order among such names. Other names are left alone. For example, [NET-7, PUMP,
    ''' NET-3] becomes [NET-1, PUMP, NET-2], while "net-4" would not change.
    ''' </summary>
    Private Sub RenameNetsSeriallyAscending()
        Dim Cnt As Integer = 1
        For i = 0 To oNetLists.Count - 1
            Dim oNet As NetList = oNetLists(i)
            Dim Str As String = "NET-" + Cnt.ToString()
            If oNet.NetName.Contains("NET-") Then
                If Not oNet.NetName = Str Then
                    oNet.NetName = Str
                End If
                Cnt = Cnt + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Counting starts at the number of NET- names. With 3 nets,
    ''' [NET-7, PUMP, NET-3] becomes [NET-2, PUMP, NET-1].
    ''' </summary>
    Private Sub RenameNetsSeriallyDecending()
        ' The first pass counts the NET- names, so that the second pass can count down from that
        ' total to 1.
        Dim Cnt As Integer = 0
        For i = 0 To oNetLists.Count - 1
            If oNetLists(i).NetName.Contains("NET-") Then Cnt = Cnt + 1
        Next
        For i = 0 To oNetLists.Count - 1
            Dim oNet As NetList = oNetLists(i)
            Dim Str As String = "NET-" + (Cnt).ToString()
            ' The same "NET-" containment test as the first pass keeps the count and the renaming
            ' in step.
            If oNet.NetName.Contains("NET-") Then
                If Not oNet.NetName = Str Then
                    oNet.NetName = Str
                End If
                Cnt = Cnt - 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Decides whether the first name sorts after the second. Each name is split into a text part
    ''' and an integer part. If both first parts are integers, they are compared as numbers. If both
    ''' are text, they are compared upper-cased, and ties are broken by the second parts,
    ''' numerically when both are integers. Otherwise the whole names are compared upper-cased. For
    ''' example, "NET-10" splits into "NET-" and "10" and "NET-9" into "NET-" and "9", so 10 &gt; 9
    ''' and NET-10 sorts after NET-9, unlike a plain text compare.
    ''' </summary>
    Private Function IsGreaterInPosition(ByVal StringToComapre As String, ByVal StringComapreWith As String) As Boolean
        Dim FirstPart As String = String.Empty
        Dim SecondPart As String = String.Empty
        Dim FirstPartFromStringComapreWith As String = String.Empty
        Dim SecondPartFromStringComapreWith As String = String.Empty

        SplitToTextAndNumberPart(StringToComapre, FirstPart, SecondPart)
        SplitToTextAndNumberPart(StringComapreWith, FirstPartFromStringComapreWith, SecondPartFromStringComapreWith)

        If IsNumeric(FirstPart) And IsNumeric(FirstPartFromStringComapreWith) Then
            If CDbl(FirstPart) > CDbl(FirstPartFromStringComapreWith) Then
                Return True
            ElseIf CDbl(FirstPart) < CDbl(FirstPartFromStringComapreWith) Then
                Return False
            ElseIf CDbl(FirstPart) = CDbl(FirstPartFromStringComapreWith) Then
                If IsNumeric(SecondPart) And IsNumeric(SecondPartFromStringComapreWith) Then
                    Return Math.Abs(CDbl(SecondPart)) > Math.Abs(CDbl(SecondPartFromStringComapreWith))
                ElseIf (UCase(SecondPart) > UCase(SecondPartFromStringComapreWith)) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        ElseIf IsNumeric(FirstPart) = False And IsNumeric(FirstPartFromStringComapreWith) = False Then
            If (UCase(FirstPart) > UCase(FirstPartFromStringComapreWith)) Then
                Return True
            ElseIf (UCase(FirstPart) < UCase(FirstPartFromStringComapreWith)) Then
                Return False
            ElseIf UCase(FirstPart) = UCase(FirstPartFromStringComapreWith) Then
                If IsNumeric(SecondPart) And IsNumeric(SecondPartFromStringComapreWith) Then
                    If (Math.Abs(CDbl(SecondPart)) > Math.Abs(CDbl(SecondPartFromStringComapreWith))) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    If (UCase(SecondPart) > UCase(SecondPartFromStringComapreWith)) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Else
                Return False
            End If
        Else
            If (UCase(StringToComapre) > UCase(StringComapreWith)) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Hides the Visual Basic IsNumeric inside this class. It is True only for text that
    ''' Integer.TryParse accepts: an Int32 with optional sign and surrounding white space. So "3.5"
    ''' and "99999999999" both give False.
    ''' </summary>
    Private Function IsNumeric(ByVal Val As String) As Boolean
        Dim Num As Integer
        Try
            If Integer.TryParse(Val, Num) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Sorts oNetLists in place with a simple exchange sort. Each position is compared with every
    ''' later one and the two are swapped when the earlier name is greater, which takes n·(n−1)/2
    ''' comparisons. The collection must allow its items to be assigned by index.
    ''' </summary>
    Public Sub SortRowsNetNameAscending()
        Dim StringToCompare As String = String.Empty
        Dim StringComapreWith As String = String.Empty
        For i = 0 To oNetLists.Count - 1
            For j = i + 1 To oNetLists.Count - 1
                StringToCompare = oNetLists(i).NetName
                StringComapreWith = oNetLists(j).NetName

                If IsGreaterInPosition(StringToCompare, StringComapreWith) Then
                    Dim Temp As NetList = oNetLists(i)
                    oNetLists(i) = oNetLists(j)
                    oNetLists(j) = Temp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Descending order swaps whenever the earlier name is not greater. Equal names are therefore
    ''' swapped too, so their relative order is not kept.
    ''' </summary>
    Public Sub SortRowsNetNameDescending()
        Dim StringToCompare As String = String.Empty
        Dim StringComapreWith As String = String.Empty
        For i = 0 To oNetLists.Count - 1
            For j = i + 1 To oNetLists.Count - 1
                StringToCompare = oNetLists(i).NetName
                StringComapreWith = oNetLists(j).NetName

                If IsGreaterInPosition(StringToCompare, StringComapreWith) = False Then
                    Dim Temp As NetList = oNetLists(i)
                    oNetLists(i) = oNetLists(j)
                    oNetLists(j) = Temp
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Searches the whole drawing for entities that carry error-dot xdata. It returns True as soon
    ''' as the selection holds at least one.
    ''' </summary>
    Private Function IsErrorDotsExists(ByVal objectIdColl As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection) As Boolean
        Dim ErrorDot(0 To 0) As Autodesk.AutoCAD.DatabaseServices.TypedValue
        ErrorDot.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.ExtendedDataRegAppName, "HyDrawNetListErrorDot"), 0)
        Dim AcSelRes As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = acDoc.Editor.SelectAll(New Autodesk.AutoCAD.EditorInput.SelectionFilter(ErrorDot))
        If AcSelRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            If AcSelRes.Value.GetObjectIds.Count() > 0 Then
                Return True
            End If
        End If
        Return False
    End Function
    Private Sub EnableRecreate()
        ' lastTime starts one second in the past, so the 0.8 s test always passes and each call
        ' toggles the Recreate button's colour exactly once.
        Dim lastTime As TimeSpan = Now.TimeOfDay - TimeSpan.FromSeconds(1)

        If Now.TimeOfDay.TotalSeconds - lastTime.TotalSeconds > 0.8 Then
            If BtnRecreate.BackColor = SystemColors.Highlight Then
                BtnRecreate.BackColor = Me.BackColor
            Else
                BtnRecreate.BackColor = SystemColors.Highlight
            End If
            lastTime = Now.TimeOfDay
        End If

    End Sub
    ''' <summary>
    ''' Rescales every error-dot block reference so that it keeps a constant size on screen, using
    ''' the viewport's pixels per drawing unit at the dot's position. Imperial uses 15 ÷ pixels.
    ''' Metric uses 381 ÷ pixels × 0.03937, which is also about 15 ÷ pixels. For example, at 30
    ''' pixels per unit the scale is 0.5. Each call opens its own transaction and lock.
    ''' </summary>
    Private Sub ResizeErrorDot(sender As Object, e As Autodesk.AutoCAD.EditorInput.PointMonitorEventArgs)
        Dim acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction
        Dim AllinOne As Boolean = False
        acTrans = acDoc.Database.TransactionManager.StartTransaction()
        Dim DocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
        DocLock = acDoc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try

            ' The drawing settings are read again on every call, so a change of units takes effect
            ' on the next call.
            DrawingSetting = HyDrawCAD2021_Utility.CUtility.ReadData(acDoc)
            Dim intScale As Double
            If DrawingSetting.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric Then
                intScale = Math.Round(1 / 25.4, 6)
            Else
                intScale = 1
            End If

            Dim ErrorDot(0 To 0) As Autodesk.AutoCAD.DatabaseServices.TypedValue
            ErrorDot.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.ExtendedDataRegAppName, "HyDrawNetListErrorDot"), 0)
            Dim AcSelRes As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = acDoc.Editor.SelectAll(New Autodesk.AutoCAD.EditorInput.SelectionFilter(ErrorDot))
            If AcSelRes.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                If AcSelRes.Value.GetObjectIds.Count() > 0 Then
                    For Each ObjectId As Autodesk.AutoCAD.DatabaseServices.ObjectId In AcSelRes.Value.GetObjectIds
                        ' Every tagged entity must be a block reference. Any other type throws,
                        ' which aborts the rescale of all dots.
                        Dim oEntity As Autodesk.AutoCAD.DatabaseServices.BlockReference = acTrans.GetObject(ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                        Dim ptPosition As Autodesk.AutoCAD.Geometry.Point3d = oEntity.Position
                        Dim newScale As Double = e.Context.DrawContext.Viewport.GetNumPixelsInUnitSquare(ptPosition).X
                        If DrawingSetting.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric Then
                            newScale = 381 / newScale
                        Else
                            newScale = 15 / newScale
                        End If
                        oEntity.ScaleFactors = New Autodesk.AutoCAD.Geometry.Scale3d(intScale * newScale)
                    Next
                End If
            End If
            acTrans.Commit()
        Catch ex As System.Exception
            acTrans.Abort()
        Finally
            DocLock.Dispose()
            acTrans.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' The form is hidden while the nets are rebuilt, so the drawing stays reachable if a new
    ''' selection prompt appears. It is shown again afterwards even if the rebuild exits early.
    ''' </summary>
    Private Sub BtnRecreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRecreate.Click

        RecreateClick = True
        UnhighlighAllRows()
        Me.Visible = False
        RecreateNetList()
        Me.Visible = True

    End Sub

    ''' <summary>
    ''' Rebuilds the nets from the same selection and discards stored net data. Pressures are first
    ''' saved under each row's current name, so populateDataGridNet can map them onto the new nets
    ''' through their old names. After the grid is refilled, the saved pressures are dropped and the
    ''' dot blinking is restarted if dots exist.
    ''' </summary>
    Private Sub RecreateNetList()
        Try
            OldNetPressure = New Collection
            For intIndex As Integer = 0 To (NetListDataGridView.Rows.Count) 'changed on 8th nov for window vista
                If Not (NetListDataGridView.Rows(intIndex).Cells("NetPressure").Value Is Nothing) Then
                    ' Collection keys are the net names shown in the grid. Any exception,
                    ' including a duplicate key, ends the copy loop but keeps the entries already
                    ' added.
                    OldNetPressure.Add(NetListDataGridView.Rows(intIndex).Cells("NetPressure").Value, NetListDataGridView.Rows(intIndex).Cells("NetName").Value.ToString(), , )
                End If
            Next
        Catch ex As System.Exception
        End Try
        oCreateNets = New CNetList
        ' A new selection prompt appears only when no selection was stored earlier.
        If objectIdColl Is Nothing Then
            objectIdColl = HyDrawCAD_CommonFunction.CCommand.SelectSymbolsPortConnectionLines(acDoc, True, True, True, False, String.Empty)
        End If


        If objectIdColl Is Nothing Then
            Exit Sub
        End If
        If objectIdColl.Count > 0 Then
            Try
                oNetLists = oCreateNets.CreateNetList(objectIdColl)
            Catch ex As CreateNetException
                MsgBox(ex.Message, , Me.Text)
                Exit Sub
            Finally
                ' The form is re-enabled in Finally, so a failed rebuild does not leave it
                ' disabled.
                Me.Enabled = True
            End Try


            ' When the rebuild finds no nets, the old rows stay in the grid.
            If oNetLists.Count = 0 Then
                MsgBox(resManager.GetString("NoNetToDispaySelectedSymbolsAreNotConnected"), , MsgCaption)
                Exit Sub
            End If
            ' Clear Dots is enabled before the refill and disabled again below if no dots exist.
            cmdClearDots.Enabled = True
            populateDataGridNet()

            ' Resetting this makes later fills show the pressures stored on the nets instead of
            ' remapping old ones.
            OldNetPressure = Nothing
            If IsErrorDotsExists(objectIdColl) = False Then
                cmdClearDots.Enabled = False
            Else
                BackgroundWorker1.CancelAsync()
                If BackgroundWorker1.IsBusy = False Then BackgroundWorker1.RunWorkerAsync()
            End If

            LoadingNetList = False
        End If

    End Sub

    ''' <summary>
    ''' Restores highlights and closes without saving. The form closes even if restoring fails.
    ''' </summary>
    Private Sub ButCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCancel.Click
        Try
            UnhighlighAllRows()
            oEditor.UpdateScreen()
            Me.Close()
        Catch ex As System.Exception
            Me.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Points the data, title and header cell styles of the table style at the drawing's "Standard"
    ''' text style.
    ''' </summary>
    Private Sub SetTableTextStyle(acDoc As Autodesk.AutoCAD.ApplicationServices.Document, acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction, acTableStyle As Autodesk.AutoCAD.DatabaseServices.TableStyle)
        'to set textstyle of table with style name "Standard" which is always present with autocad
        Dim acTextStyleTbl As Autodesk.AutoCAD.DatabaseServices.TextStyleTable
        acTextStyleTbl = acTrans.GetObject(acDoc.Database.TextStyleTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
        Dim acStandardTextStyle As Autodesk.AutoCAD.DatabaseServices.ObjectId = acTextStyleTbl("Standard") 'Default Autocad Textstyle

        'Set the textstyle of each row 
        acTableStyle.SetTextStyle(acStandardTextStyle, "_DATA")
        acTableStyle.SetTextStyle(acStandardTextStyle, "_TITLE")
        acTableStyle.SetTextStyle(acStandardTextStyle, "_HEADER")
    End Sub
    ''' <summary>
    ''' Inserts one table per call, filling a box that the user picks with two corners. The box
    ''' height limits how many grid rows fit, starting at grid row noOfRowsCreated. The table hangs
    ''' from the upper corner. It uses the "HyDraw Net List" table style, creating it if it is
    ''' missing, sets column widths and alignments from the current format, advances noOfRowsCreated
    ''' by the data rows placed, and appends the table to model space. UserCancelled becomes True on
    ''' a cancelled prompt or any failure, which stops the loop in ButtInsert_Click.
    ''' </summary>
    Private Sub InsertNetList(ByRef UserCancelled As Boolean)

        Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acEditor As Autodesk.AutoCAD.EditorInput.Editor = acDoc.Editor
        Dim acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction
        Dim DocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock

        Dim Cpo As New Autodesk.AutoCAD.EditorInput.PromptPointOptions(vbLf & resManager.GetString("SelectAreaToCreateNetListSpecifyFirstCorner"))
        Dim Result As Autodesk.AutoCAD.EditorInput.PromptPointResult
        Dim Point1 As Autodesk.AutoCAD.Geometry.Point3d
        Dim Point2 As Autodesk.AutoCAD.Geometry.Point3d
        Dim Height As Double

        Result = acEditor.GetPoint(Cpo)
        ' Cancelling either corner prompt sets UserCancelled and restores the command prompt
        ' before leaving.
        If Not (Result.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK) Then
            UserCancelled = True
            HyDrawCAD_CommonFunction.MiscMethods.acedPostCommandPrompt()
            Exit Sub
        End If
        Point1 = Result.Value


        Dim Ccp As New Autodesk.AutoCAD.EditorInput.PromptCornerOptions(vbLf & resManager.GetString("SpecifyOppositeCorner"), Point1)
        Result = acEditor.GetCorner(Ccp)
        If Not (Result.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK) Then
            UserCancelled = True
            HyDrawCAD_CommonFunction.MiscMethods.acedPostCommandPrompt()
            Exit Sub
        End If

        HyDrawCAD_CommonFunction.MiscMethods.acedPostCommandPrompt()

        ' The box height is the vertical distance between the corners, and the higher corner
        ' becomes the insertion point, including its X. For example, corners at Y=40 then Y=100
        ' give a height of 60, with the table placed at the second corner.
        Height = Math.Abs(Point1.Y - Result.Value.Y)
        If Point1.Y < Result.Value.Y Then Point1 = Result.Value

        'If we reach here, then selection is successful.
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acEditor = acDoc.Editor
        Dim acDb As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database
        ' The lock and transaction are taken only after both prompts succeed, so cancelling leaves
        ' the database untouched.
        acTrans = acDb.TransactionManager.StartTransaction()
        DocLock = acDoc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Dim oSettings As New HyDrawCAD2021_Utility.Settings
            oSettings = HyDrawCAD2021_Utility.CUtility.ReadData(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
            ' When the settings report kMetric, the format's inch text size and kInch are taken.
            ' Otherwise the millimetre size and kMm are used. DrawingUnit then decides the cell
            ' margins in the style methods.
            If oSettings.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric Then
                textHeight = CurrentFormat.TextSizeInch
                DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumDrawingLengthUnit.kInch
            Else
                textHeight = CurrentFormat.TextSizeMM
                DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumDrawingLengthUnit.kMm
            End If
            Dim acBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
            acBlkTbl = acTrans.GetObject(acDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

            Dim acDicTbl As Autodesk.AutoCAD.DatabaseServices.DBDictionary
            acDicTbl = acTrans.GetObject(acDoc.Database.TableStyleDictionaryId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead) 'Only For Reading
            Dim objTableStyleId As Autodesk.AutoCAD.DatabaseServices.ObjectId

            Dim acTableStyle As Autodesk.AutoCAD.DatabaseServices.TableStyle
            ' GetAt throws when the style is missing, and the Catch block then creates and
            ' registers the style. When the style exists, it is updated so that text height and
            ' margins follow the current format.
            Try
                objTableStyleId = acDicTbl.GetAt("HyDraw Net List") ' To Read the TableStyle from the Drawing
                acTableStyle = acTrans.GetObject(objTableStyleId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                UpdateTableStyleProperties(acTableStyle)
                SetTableTextStyle(acDoc, acTrans, acTableStyle)
            Catch ex As System.Exception
                'If for some reason the Table style is not present in the Dictionary, then Add it to the Table dictionary
                acDicTbl.UpgradeOpen()
                Dim acTableStyle1 As New Autodesk.AutoCAD.DatabaseServices.TableStyle
                objTableStyleId = acDicTbl.SetAt("HyDraw Net List", acTableStyle1)
                SetTableStyleProperties(acTableStyle1)
                SetTableTextStyle(acDoc, acTrans, acTableStyle1)
                ' The new style is added to the dictionary first and then registered with the
                ' transaction, so that it is committed along with the table.
                acTrans.AddNewlyCreatedDBObject(acTableStyle1, True)
            End Try

            'Now add the Net List Table to the Drawing
            Dim acBlkTblRec As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(Autodesk.AutoCAD.DatabaseServices.BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            Dim TableId As Autodesk.AutoCAD.DatabaseServices.Table
            TableId = New Autodesk.AutoCAD.DatabaseServices.Table()
            TableId.TableStyle = objTableStyleId
            TableId.Position = Point1

            ' With the header above, row 0 holds the header texts. Column 0 reuses the table's
            ' existing column, and each further column is inserted with its width. The Status
            ' column is left out by stopping one column short. Data rows are then inserted below
            ' the header.
            If CurrentFormat.Heading = "Above" Then
                TableId.Cells(0, -1).Style = "_HEADER"
                For i = 0 To NetListDataGridView.ColumnCount - 2
                    If i = 0 Then
                        TableId.Columns(i).Width = oArrayofWidth(i)
                        TableId.Cells(0, i).TextString = NetListDataGridView.Columns(i).HeaderText
                    Else
                        TableId.InsertColumns(i, oArrayofWidth(i), 1)
                        TableId.Cells(0, i).TextString = NetListDataGridView.Columns(i).HeaderText
                    End If
                Next
                Dim TopLeftCell As Integer
                Autodesk.AutoCAD.DatabaseServices.CellRange.Create(TableId, 0, 0, TableId.Rows.Count - 1, TableId.Columns.Count - 1)
                TopLeftCell = 1

                'To create the Table
                TableId.GenerateLayout()
                'Get the Extents of the New Table and then start populating the table with data
                Dim NumOfRows As Short = noOfRowsCreated
                ' Each pass regenerates the layout to measure the table. The loop stops once the
                ' table reaches the box height, but only after at least one data row has been
                ' added, so every table holds one or more rows. For example, with noOfRowsCreated
                ' at 3, the first pass has NumOfRows = 3, which is not greater than 3, so grid row
                ' 3 is always placed.
                For RowIndex As Int32 = noOfRowsCreated To NetListDataGridView.RowCount - 1
                    TableId.GenerateLayout()
                    If Height <= TableId.Height And NumOfRows > noOfRowsCreated Then   'Check Height for Inserting Table In Single column
                        Exit For
                    End If
                    TableId.InsertRows(TopLeftCell, 0.25, 1)

                    For i = 0 To NetListDataGridView.ColumnCount - 2
                        If Not (NetListDataGridView.Rows(RowIndex).Cells(i).Value Is Nothing) Then
                            TableId.Cells(TopLeftCell, i).TextString = NetListDataGridView.Rows(RowIndex).Cells(i).Value.ToString()
                        Else
                            TableId.Cells(TopLeftCell, i).TextString = String.Empty
                        End If
                    Next
                    TopLeftCell = TopLeftCell + 1
                    NumOfRows = NumOfRows + 1
                Next
            ElseIf CurrentFormat.Heading = "Below" Then
                TableId.Cells(0, -1).Style = "_HEADER"
                For i = 0 To NetListDataGridView.ColumnCount - 2
                    If i = 0 Then
                        TableId.Columns(i).Width = oArrayofWidth(i)
                    Else
                        TableId.InsertColumns(i, oArrayofWidth(i), 1)
                    End If
                Next
                Dim TopLeftCell As Integer
                Autodesk.AutoCAD.DatabaseServices.CellRange.Create(TableId, 0, 0, TableId.Rows.Count - 1, TableId.Columns.Count - 1)
                TopLeftCell = 1

                'To create the Table
                TableId.GenerateLayout()
                'Get the Extents of the New Table and then start populating the table with data
                Dim NumOfRows As Short = noOfRowsCreated
                For RowIndex As Int32 = noOfRowsCreated To NetListDataGridView.RowCount - 1
                    TableId.GenerateLayout()
                    If Height <= TableId.Height And NumOfRows > noOfRowsCreated Then   'Check Height for Inserting Table In Single column
                        Exit For
                    End If
                    TableId.InsertRows(TopLeftCell, 0.25, 1)

                    For i = 0 To NetListDataGridView.ColumnCount - 2
                        If Not (NetListDataGridView.Rows(RowIndex).Cells(i).Value Is Nothing) Then
                            TableId.Cells(TopLeftCell - 1, i).TextString = NetListDataGridView.Rows(RowIndex).Cells(i).Value.ToString()
                        Else
                            TableId.Cells(TopLeftCell - 1, i).TextString = String.Empty
                        End If
                    Next
                    TopLeftCell = TopLeftCell + 1
                    NumOfRows = NumOfRows + 1
                Next
                ' The header texts go into whatever row is last once all data rows have been
                ' placed.
                For i = 0 To NetListDataGridView.ColumnCount - 2
                    TableId.Cells(TableId.Rows.Count - 1, i).TextString = NetListDataGridView.Columns(i).HeaderText
                Next
            Else
                ' Without a header, the first data row fills the existing row 0 and rows are only
                ' inserted from the second one on, so the table has no empty row.
                TableId.Cells(0, -1).Style = "_HEADER"
                For i = 0 To NetListDataGridView.ColumnCount - 2
                    If i = 0 Then
                        TableId.Columns(i).Width = oArrayofWidth(i)
                    Else
                        TableId.InsertColumns(i, oArrayofWidth(i), 1)
                    End If
                Next
                Dim TopLeftCell As Integer
                Autodesk.AutoCAD.DatabaseServices.CellRange.Create(TableId, 0, 0, TableId.Rows.Count - 1, TableId.Columns.Count - 1)
                TopLeftCell = 0

                'To create the Table
                TableId.GenerateLayout()
                'Get the Extents of the New Table and then start populating the table with data
                Dim NumOfRows As Short = noOfRowsCreated
                For RowIndex As Int32 = noOfRowsCreated To NetListDataGridView.RowCount - 1
                    TableId.GenerateLayout()
                    If Height <= TableId.Height And NumOfRows > noOfRowsCreated Then   'Check Height for Inserting Table In Single column
                        Exit For
                    End If
                    If TopLeftCell > 0 Then
                        TableId.InsertRows(TopLeftCell, 0.25, 1)
                    End If
                    For i = 0 To NetListDataGridView.ColumnCount - 2
                        If Not (NetListDataGridView.Rows(RowIndex).Cells(i).Value Is Nothing) Then
                            TableId.Cells(TopLeftCell, i).TextString = NetListDataGridView.Rows(RowIndex).Cells(i).Value.ToString()
                        Else
                            TableId.Cells(TopLeftCell, i).TextString = String.Empty
                        End If
                    Next
                    TopLeftCell = TopLeftCell + 1
                    NumOfRows = NumOfRows + 1
                Next

            End If
            'Change the alignment of each column
            For i As Int32 = 0 To NetListDataGridView.ColumnCount - 2
                ' The alignment comes from AlignmentHashTable, keyed by the column's upper-cased
                ' name. A missing key or an unknown code gives left alignment.
                Dim Alignment As Int32 = 0
                If AlignmentHashTable.Contains("Key" & NetListDataGridView.Columns(i).Name.ToUpper(resManager.GetEnCurrentCulture)) Then
                    Alignment = CInt(AlignmentHashTable.Item("Key" & NetListDataGridView.Columns(i).Name.ToUpper(resManager.GetEnCurrentCulture)))
                End If
                Select Case Alignment
                    Case 0
                        'Align Left
                        TableId.Columns(i).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleLeft
                    Case 1
                        'Align Center
                        TableId.Columns(i).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleCenter
                    Case 2
                        'Align Right
                        TableId.Columns(i).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleRight
                    Case Else
                        'Align Left
                        TableId.Columns(i).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleLeft
                End Select
            Next
            ' Tables with a header have one row that is not data, so it is left out of the count.
            ' For example, a table with 1 header row and 5 data rows has Rows.Count 6 and advances
            ' noOfRowsCreated by 5.
            If CurrentFormat.Heading = "Above" Or CurrentFormat.Heading = "Below" Then
                noOfRowsCreated = CType(noOfRowsCreated + TableId.Rows.Count - 1, Int16)
            Else
                noOfRowsCreated = CType(noOfRowsCreated + TableId.Rows.Count, Int16)
            End If
            ' Sets the header and data cell styles, along with cell-level alignment, on specific
            ' rows after the column alignment pass.
            SetAllignmentForCell(TableId, CurrentFormat.Heading)
            Dim objRange As Autodesk.AutoCAD.DatabaseServices.CellRange
            ' The text height is applied to every cell directly, so it holds whatever the table
            ' style says.
            objRange = Autodesk.AutoCAD.DatabaseServices.CellRange.Create(TableId, 0, 0, TableId.Rows.Count - 1, TableId.Columns.Count - 1)

            objRange.TextHeight = textHeight
            TableId.GenerateLayout()

            ' The table is added to model space and the transaction committed only after all rows
            ' and styles are set. Any exception aborts it, shows the message and stops further
            ' inserts.
            acBlkTblRec.AppendEntity(TableId)
            acTrans.AddNewlyCreatedDBObject(TableId, True)
            acTrans.Commit()
        Catch ex As System.Exception
            acTrans.Abort()
            MsgBox(ex.Message, , MsgCaption)
            UserCancelled = True
        Finally
            DocLock.Dispose()
            acTrans.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' For "Above", row 0 gets the header style and row 1 the data style, and row 1's cells take
    ''' the column alignments. For "Below", the last row gets the header style, and both row 0 and
    ''' the row before the last get the data style and the alignments. For example, a 4-row table
    ''' puts the header in row 3 and data styling on rows 0 and 2. Other headings change nothing.
    ''' Errors are only shown in a message box.
    ''' </summary>
    Private Sub SetAllignmentForCell(ByRef netlistlistTable As Autodesk.AutoCAD.DatabaseServices.Table, ByVal HeadingStyle As String)
        Try
            If HeadingStyle = "Above" Then
                netlistlistTable.Rows(0).Style = "_HEADER"
                netlistlistTable.Rows(1).Style = "_DATA"
                Dim intAlignment As Int32 = 0
                For j As Int32 = 0 To NetListDataGridView.ColumnCount - 2
                    intAlignment = 0
                    If AlignmentHashTable.Contains("Key" & NetListDataGridView.Columns(j).Name.ToUpper(resManager.GetEnCurrentCulture)) Then
                        intAlignment = CInt(AlignmentHashTable.Item("Key" & NetListDataGridView.Columns(j).Name.ToUpper(resManager.GetEnCurrentCulture)))
                    End If
                    Select Case intAlignment
                        Case 0
                            'Align Left
                            netlistlistTable.Cells(1, j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleLeft
                        Case 1
                            'Align Center
                            netlistlistTable.Cells(1, j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleCenter
                        Case 2
                            'Align Right
                            netlistlistTable.Cells(1, j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleRight
                        Case Else
                            'Align Left
                            netlistlistTable.Cells(1, j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleLeft
                    End Select
                Next
            ElseIf HeadingStyle = "Below" Then
                netlistlistTable.Rows(netlistlistTable.Rows.Count - 1).Style = "_HEADER"
                netlistlistTable.Rows(netlistlistTable.Rows.Count - 2).Style = "_DATA"
                netlistlistTable.Rows(0).Style = "_DATA"
                Dim intAlignment As Int32 = 0
                For j As Int32 = 0 To NetListDataGridView.ColumnCount - 2
                    intAlignment = 0
                    If AlignmentHashTable.Contains("Key" & NetListDataGridView.Columns(j).Name.ToUpper(resManager.GetEnCurrentCulture)) Then
                        intAlignment = CInt(AlignmentHashTable.Item("Key" & NetListDataGridView.Columns(j).Name.ToUpper(resManager.GetEnCurrentCulture)))
                    End If
                    Select Case intAlignment
                        Case 0
                            'Align Left
                            netlistlistTable.Cells(0, j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleLeft
                            netlistlistTable.Cells(netlistlistTable.Rows.Count - 2, j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleLeft
                        Case 1
                            'Align Center
                            netlistlistTable.Cells(0, j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleCenter
                            netlistlistTable.Cells(netlistlistTable.Rows.Count - 2, j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleCenter
                        Case 2
                            'Align Right
                            netlistlistTable.Cells(0, j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleRight
                            netlistlistTable.Cells(netlistlistTable.Rows.Count - 2, j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleRight
                        Case Else
                            'Align Left
                            netlistlistTable.Cells(0, j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleLeft
                            netlistlistTable.Cells(netlistlistTable.Rows.Count - 2, j).Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleLeft
                    End Select
                Next

            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Estimates a column width from the longest text, counted in characters and not by rendered
    ''' width, among the header and the cells. That text is measured as DBText at the current
    ''' height, and two text heights are added as padding; for example, at height 2.5 the padding is
    ''' 5.
    ''' </summary>
    Private Function GetColWidth(ByVal ColIndex As Integer) As Double
        Dim Text As New Autodesk.AutoCAD.DatabaseServices.DBText
        Text.Height = textHeight
        Text.TextString = NetListDataGridView.Columns(ColIndex).HeaderText
        Text.SetDatabaseDefaults()
        For i = 0 To NetListDataGridView.RowCount - 1
            Dim Str As String
            Str = NetListDataGridView.Rows(i).Cells(ColIndex).Value.ToString()
            If Str.Length > Text.TextString.Length Then
                Text.TextString = Str
            End If
        Next
        GetColWidth = Text.GeometricExtents.MaxPoint.X - Text.GeometricExtents.MinPoint.X + (textHeight * 2) 'Change from 5 to 2
    End Function

    ''' <summary>
    ''' Refreshes an existing table style with the current text height. It sets margins of 0.04 when
    ''' DrawingUnit is kInch and 1 otherwise, on all four sides of the data, title and header cell
    ''' styles.
    ''' </summary>
    Private Sub UpdateTableStyleProperties(ByRef acTableStyle As Autodesk.AutoCAD.DatabaseServices.TableStyle)
        acTableStyle.SetTextHeight(textHeight, 1) 'For Data Row
        acTableStyle.SetTextHeight(textHeight, 2) 'For Title Row
        acTableStyle.SetTextHeight(textHeight, 4) 'For Header Row

        Dim mView As Double = 1
        If DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumDrawingLengthUnit.kInch Then mView = 0.04
        acTableStyle.SetMargin(Autodesk.AutoCAD.DatabaseServices.CellMargins.Top, mView, "_DATA")
        acTableStyle.SetMargin(Autodesk.AutoCAD.DatabaseServices.CellMargins.Bottom, mView, "_DATA")
        acTableStyle.SetMargin(Autodesk.AutoCAD.DatabaseServices.CellMargins.Left, mView, "_DATA")
        acTableStyle.SetMargin(Autodesk.AutoCAD.DatabaseServices.CellMargins.Right, mView, "_DATA")

        acTableStyle.SetMargin(Autodesk.AutoCAD.DatabaseServices.CellMargins.Top, mView, "_TITLE")
        acTableStyle.SetMargin(Autodesk.AutoCAD.DatabaseServices.CellMargins.Bottom, mView, "_TITLE")
        acTableStyle.SetMargin(Autodesk.AutoCAD.DatabaseServices.CellMargins.Left, mView, "_TITLE")
        acTableStyle.SetMargin(Autodesk.AutoCAD.DatabaseServices.CellMargins.Right, mView, "_TITLE")

        acTableStyle.SetMargin(Autodesk.AutoCAD.DatabaseServices.CellMargins.Top, mView, "_HEADER")
        acTableStyle.SetMargin(Autodesk.AutoCAD.DatabaseServices.CellMargins.Bottom, mView, "_HEADER")
        acTableStyle.SetMargin(Autodesk.AutoCAD.DatabaseServices.CellMargins.Left, mView, "_HEADER")
        acTableStyle.SetMargin(Autodesk.AutoCAD.DatabaseServices.CellMargins.Right, mView, "_HEADER")
    End Sub
    ''' <summary>
    ''' Configures a newly created style. It does the same as UpdateTableStyleProperties, and also
    ''' sets a localized description and suppresses the title row. An existing style keeps its own
    ''' title setting.
    ''' </summary>
    Private Sub SetTableStyleProperties(ByVal acTableStyle As Autodesk.AutoCAD.DatabaseServices.TableStyle)
        acTableStyle.Description = resManager.GetString("StyleForHydrawNetList")
        acTableStyle.IsTitleSuppressed = True
        acTableStyle.SetTextHeight(textHeight, 1) 'For Data Row
        acTableStyle.SetTextHeight(textHeight, 2) 'For Title Row
        acTableStyle.SetTextHeight(textHeight, 4) 'For Header Row

        Dim mView As Double = 1
        If DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumDrawingLengthUnit.kInch Then mView = 0.04
        acTableStyle.SetMargin(Autodesk.AutoCAD.DatabaseServices.CellMargins.Top, mView, "_DATA")
        acTableStyle.SetMargin(Autodesk.AutoCAD.DatabaseServices.CellMargins.Bottom, mView, "_DATA")
        acTableStyle.SetMargin(Autodesk.AutoCAD.DatabaseServices.CellMargins.Left, mView, "_DATA")
        acTableStyle.SetMargin(Autodesk.AutoCAD.DatabaseServices.CellMargins.Right, mView, "_DATA")

        acTableStyle.SetMargin(Autodesk.AutoCAD.DatabaseServices.CellMargins.Top, mView, "_TITLE")
        acTableStyle.SetMargin(Autodesk.AutoCAD.DatabaseServices.CellMargins.Bottom, mView, "_TITLE")
        acTableStyle.SetMargin(Autodesk.AutoCAD.DatabaseServices.CellMargins.Left, mView, "_TITLE")
        acTableStyle.SetMargin(Autodesk.AutoCAD.DatabaseServices.CellMargins.Right, mView, "_TITLE")

        acTableStyle.SetMargin(Autodesk.AutoCAD.DatabaseServices.CellMargins.Top, mView, "_HEADER")
        acTableStyle.SetMargin(Autodesk.AutoCAD.DatabaseServices.CellMargins.Bottom, mView, "_HEADER")
        acTableStyle.SetMargin(Autodesk.AutoCAD.DatabaseServices.CellMargins.Left, mView, "_HEADER")
        acTableStyle.SetMargin(Autodesk.AutoCAD.DatabaseServices.CellMargins.Right, mView, "_HEADER")

    End Sub
    ''' <summary>
    ''' Hides the form so the user can pick points in the drawing. It then calls InsertNetList again
    ''' and again, one table per box, until every grid row is placed or the user cancels. For
    ''' example, 20 rows in boxes of 8 rows each take three tables of 8, 8 and 4 rows.
    ''' </summary>
    Private Sub ButtInsert_Click(sender As Object, e As EventArgs) Handles ButtInsert.Click
        Me.Hide()
        ' Starting from 0 makes each Insert place the full list again, not just what remained
        ' after a previous insert.
        noOfRowsCreated = 0
        Dim UserCancelled As Boolean = False
        Do While noOfRowsCreated < NetListDataGridView.RowCount And UserCancelled = False
            InsertNetList(UserCancelled)
        Loop
        oEditor.UpdateScreen()
        Me.Show()
    End Sub

    ''' <summary>
    ''' Gives the same ordering as IsGreaterInPosition, but as −1, 0 or 1. It uses case-insensitive
    ''' String.Compare for text ties and mixed cases.
    ''' </summary>
    Private Function CompareNetName(ByVal strA As String, ByVal strB As String) As Integer
        Dim FirstPart As String = String.Empty
        Dim SecondPart As String = String.Empty
        Dim FirstPartFromStringComapreWith As String = String.Empty
        Dim SecondPartFromStringComapreWith As String = String.Empty

        SplitToTextAndNumberPart(strA, FirstPart, SecondPart)
        SplitToTextAndNumberPart(strB, FirstPartFromStringComapreWith, SecondPartFromStringComapreWith)

        If IsNumeric(FirstPart) And IsNumeric(FirstPartFromStringComapreWith) Then
            If CDbl(FirstPart) > CDbl(FirstPartFromStringComapreWith) Then
                Return 1
            ElseIf CDbl(FirstPart) < CDbl(FirstPartFromStringComapreWith) Then
                Return -1
            ElseIf CDbl(FirstPart) = CDbl(FirstPartFromStringComapreWith) Then
                If IsNumeric(SecondPart) And IsNumeric(SecondPartFromStringComapreWith) Then Return Math.Abs(CDbl(SecondPart)).CompareTo(Math.Abs(CDbl(SecondPartFromStringComapreWith)))
                Return String.Compare(SecondPart, SecondPartFromStringComapreWith, True)
            End If
        ElseIf IsNumeric(FirstPart) = False And IsNumeric(FirstPartFromStringComapreWith) = False Then
            If (UCase(FirstPart) > UCase(FirstPartFromStringComapreWith)) Then
                Return 1
            ElseIf (UCase(FirstPart) < UCase(FirstPartFromStringComapreWith)) Then
                Return -1
            ElseIf UCase(FirstPart) = UCase(FirstPartFromStringComapreWith) Then
                If IsNumeric(SecondPart) And IsNumeric(SecondPartFromStringComapreWith) Then
                    If (Math.Abs(CDbl(SecondPart)).Equals(Math.Abs(CDbl(SecondPartFromStringComapreWith)))) Then
                        Return 0
                    ElseIf (Math.Abs(CDbl(SecondPart)) > Math.Abs(CDbl(SecondPartFromStringComapreWith))) Then
                        Return 1
                    ElseIf (Math.Abs(CDbl(SecondPart)) < Math.Abs(CDbl(SecondPartFromStringComapreWith))) Then
                        Return -1
                    End If
                Else
                    Return String.Compare(strA, strB, True)
                End If
            End If
        Else
            Return String.Compare(strA, strB, True)
        End If
    End Function

    ''' <summary>
    ''' Splits a trimmed name into a leading integer and the rest, or into the rest and a trailing
    ''' integer. A wholly numeric name goes entirely into FirstPart. For example, "12AB" gives "12"
    ''' and "AB", "NET-10" gives "NET-" and "10", and "PUMP" gives "PUMP" and "". An empty name
    ''' counts as wholly numeric and yields two empty parts.
    ''' </summary>
    Private Sub SplitToTextAndNumberPart(ByVal TextToSplit As String, ByRef FirstPart As String, ByRef SecondPart As String)
        FirstPart = ""
        SecondPart = ""
        TextToSplit = Trim(TextToSplit)
        Dim TextLength As Integer = Len(TextToSplit)
        Dim VarIndexNum As Integer
        '****************Code For Making SplitString into Text and Number started*************************
        If IsCompleteStringNumeric(TextToSplit) Then
            FirstPart = TextToSplit

            Exit Sub
        End If
        'Start from the left
        If IsNumeric(SubStringFromLeft(TextToSplit, 1)) = True Then
            For VarIndexNum = 1 To TextLength
                ' Each longer prefix must still parse and must end in a digit. Without the digit
                ' check, "12 AB" would take "12 " as its number, because TryParse accepts trailing
                ' white space.
                If IsNumeric(SubStringFromLeft(TextToSplit, VarIndexNum)) = True And IsNumeric(SubStringFromRight(SubStringFromLeft(TextToSplit, VarIndexNum), 1)) Then
                    FirstPart = SubStringFromLeft(TextToSplit, VarIndexNum)
                    SecondPart = SubStringFromRight(TextToSplit, TextLength - VarIndexNum)
                Else
                    Exit For
                End If
            Next
        ElseIf IsNumeric(SubStringFromRight(TextToSplit, 1)) = True Then
            For VarIndexNum = 1 To TextLength
                ' Requiring the suffix to start with a digit stops at a sign or space. So in
                ' "A-10" the number is "10", not "-10".
                If IsNumeric(SubStringFromRight(TextToSplit, VarIndexNum)) = True And IsNumeric(SubStringFromLeft(SubStringFromRight(TextToSplit, VarIndexNum), 1)) Then
                    SecondPart = SubStringFromRight(TextToSplit, VarIndexNum)
                    FirstPart = SubStringFromLeft(TextToSplit, TextLength - VarIndexNum)
                Else
                    Exit For
                End If
            Next

        Else
            FirstPart = TextToSplit

        End If
        '****************Code For Making SplitString into Text and Number completes*************************
    End Sub
    ''' <summary>
    ''' True when every prefix of the text parses as an integer. For example, "123" passes and "12a"
    ''' fails. Empty text passes because the loop never runs.
    ''' </summary>
    Private Function IsCompleteStringNumeric(ByRef StrToCheck As String) As Boolean
        Dim Length As Integer = Len(StrToCheck)
        Dim VarIndexNum As Integer
        For VarIndexNum = 1 To Length
            If (IsNumeric(SubStringFromLeft(StrToCheck, VarIndexNum)) = False) Then
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Substring throws if Length exceeds the text length. The callers keep Length between 1 and
    ''' the trimmed length.
    ''' </summary>
    Private Function SubStringFromLeft(ByVal Text As String, ByVal Length As Integer) As String
        Return Text.Substring(0, Length)
    End Function
    Private Function SubStringFromRight(ByVal Text As String, ByVal Length As Integer) As String
        Return Text.Substring(Text.Length - Length, Length)
    End Function
    Private Sub NetListDataGridView_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles NetListDataGridView.SortCompare

    End Sub

    Private Sub FShowNetList_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
    End Sub

    ''' <summary>
    ''' Places the form according to the current screen layout once it is first shown.
    ''' </summary>
    Private Sub FShowNetList_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown

        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)

    End Sub

    ''' <summary>
    ''' When another document becomes current, the form stored under that document's "NetListOpen"
    ''' key is shown, late-bound; it may be a different instance. This form is hidden if the new
    ''' document has no marker or is not active.
    ''' </summary>
    Private Sub docmanager_DocumentBecameCurrent(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs) Handles docmanager.DocumentBecameCurrent
        If e.Document Is Nothing OrElse e.Document.IsActive = False Then
            Me.Hide()
        ElseIf e.Document.UserData.ContainsKey("NetListOpen") Then
            e.Document.UserData.Item("NetListOpen").Show()
        Else
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Deserializes the list settings XML from the utility's settings file path. On any read or
    ''' parse error it shows a message and returns, leaving oNetsListSetting as it was. The reader
    ''' is closed in Finally whichever way the method leaves.
    ''' </summary>
    Private Sub LoadNetslistFormats()
        Dim FilePath As String
        Dim objReader As IO.StreamReader
        Dim xmlSerializer As System.Xml.Serialization.XmlSerializer
        xmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(ListSettings))
        Dim HydUtils As New HyDrawCAD2021_Utility.CUtility
        FilePath = HydUtils.ListsSettingsFile
        objReader = Nothing

        Try
            objReader = New IO.StreamReader(FilePath)
            oNetsListSetting = CType(xmlSerializer.Deserialize(objReader), ListSettings)
            objReader.Close()
        Catch ex As Exception

            MsgBox(resManager.GetString("NoNetsListFormatExistsCreateAPartsListFormatAndTryAgain"))
            Exit Sub
        Finally
            If objReader IsNot Nothing Then objReader.Close()
        End Try

        ' Settings without any formats are reported to the user.
        If oNetsListSetting.Lists.Formats Is Nothing Then
            MsgBox(resManager.GetString("NoNetsListFormatExistsCreateAPartsListFormatAndTryAgain"))
            Exit Sub
        End If

        'Now select the default (or current chosen after creation) format
        Dim SelIndex As Int32 = 0
        Dim CurrentFormatName As String

        CurrentFormatName = oNetsListSetting.Lists("NetsList").DefaultFormat
        Dim oForm() As Formats = oNetsListSetting.Lists("NetsList").Format

        For i As Int32 = 0 To oForm.Length - 1
            If oForm(i).Name.Trim = CurrentFormatName.Trim Then
                SelIndex = i
            End If
        Next

    End Sub
    ''' <summary>
    ''' Rebuilds the grid's columns for the default "NetsList" format. CurrentFormat is replaced
    ''' only when a format name matches, so the first format is used only while CurrentFormat is
    ''' still Nothing. Each selected column becomes a text column with alignment, editability and a
    ''' table width, and an image column named "Status" is added last.
    ''' </summary>
    Private Sub ReadNetsListSettings()

        Dim oSettings As New HyDrawCAD2021_Utility.Settings
        oSettings = HyDrawCAD2021_Utility.CUtility.ReadData(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
        Dim strCurrentFormatName As String = oNetsListSetting.Lists("NetsList").DefaultFormat
        Dim oForm() As Formats = oNetsListSetting.Lists("NetsList").Format
        'Read Settings to load columns
        For i As Integer = 0 To oForm.Length - 1
            If oForm(i).Name.Trim = strCurrentFormatName.Trim Then
                selectedColumns = oForm(i).Columns
                CurrentFormat = oForm(i)
                Exit For
            End If
        Next
        If CurrentFormat Is Nothing Then
            CurrentFormat = oForm(0)
            selectedColumns = oForm(0).Columns
        End If

        ' Clearing the columns also removes every row, so the grid is empty after this.
        NetListDataGridView.Columns.Clear()
        AlignmentHashTable = New Hashtable
        ' The width array is sized by the number of selected columns and indexed by each column's
        ' position in the format.
        ReDim oArrayofWidth(selectedColumns.Length - 1)

        For intIndex As Integer = 0 To selectedColumns.Length - 1 'changed on 8th nov for window vista
            ' Format columns without an internal name get no grid column, no alignment entry and
            ' no width.
            If selectedColumns(intIndex).InternalName <> String.Empty Then
                Dim colIndex As Integer = NetListDataGridView.Columns.Add(selectedColumns(intIndex).InternalName, selectedColumns(intIndex).Name)
                ' Grid column widths are in pixels and separate from the table widths stored
                ' below.
                NetListDataGridView.Columns(colIndex).MinimumWidth = 120
                If (selectedColumns(intIndex).IntColAlignment = 0) Then
                    NetListDataGridView.Columns(colIndex).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    NetListDataGridView.Columns(colIndex).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                ElseIf selectedColumns(intIndex).IntColAlignment = 1 Then
                    NetListDataGridView.Columns(colIndex).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    NetListDataGridView.Columns(colIndex).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                Else
                    NetListDataGridView.Columns(colIndex).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    NetListDataGridView.Columns(colIndex).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                End If
                ' The net string column takes up whatever width the other columns leave.
                If selectedColumns(intIndex).InternalName = "NetList" Then
                    NetListDataGridView.Columns(colIndex).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                End If

                ' Only the name and pressure columns accept edits; every other column is
                ' read-only.
                If selectedColumns(intIndex).InternalName = "NetName" Then
                    NetListDataGridView.Columns(colIndex).ReadOnly = False
                ElseIf selectedColumns(intIndex).InternalName = "NetPressure" Then
                    NetListDataGridView.Columns(colIndex).ReadOnly = False
                    NetListDataGridView.Columns(colIndex).Width = 140
                    Dim MyGetUnitsObject As New HyDrawCAD2021_Utility.HyDrawUnits(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument, False)
                    Dim LineLengthUnit As String
                    ' When the settings report kMetric, the unit name is taken from the imperial
                    ' primary pressure unit, otherwise from the metric one. Its display name is
                    ' appended to the header in parentheses.
                    If oSettings.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric Then
                        LineLengthUnit = MyGetUnitsObject.Categories.UnitByInternalName("Pressure").PrimaryUnitImperial
                    Else
                        LineLengthUnit = MyGetUnitsObject.Categories.UnitByInternalName("Pressure").PrimaryUnitMetric
                    End If
                    ' If the unit lookup fails, pressureUnit keeps its earlier value, and when
                    ' that value is empty the header stays unchanged.
                    Try
                        pressureUnit = MyGetUnitsObject.Categories.UnitByInternalName("Pressure").UnitByInternalName(LineLengthUnit).DisplayName
                    Catch ex As Exception
                    End Try
                    If Not pressureUnit = String.Empty Then
                        NetListDataGridView.Columns(colIndex).HeaderText = NetListDataGridView.Columns(colIndex).HeaderText & " (" & pressureUnit & ")"
                    Else
                        NetListDataGridView.Columns(colIndex).HeaderText = NetListDataGridView.Columns(colIndex).HeaderText
                    End If
                    MyGetUnitsObject = Nothing
                Else
                    NetListDataGridView.Columns(colIndex).ReadOnly = True
                End If


                ' Upper case applies to header texts as well as the cell values written in
                ' populateDataGridNet.
                If CurrentFormat.UpperCase = True Then
                    NetListDataGridView.Columns(colIndex).HeaderText = NetListDataGridView.Columns(colIndex).HeaderText.ToUpperInvariant
                End If
                ' Columns cannot be sorted by clicking, so the grid keeps the order in which the
                ' sort methods left oNetLists.
                NetListDataGridView.Columns(colIndex).SortMode = DataGridViewColumnSortMode.NotSortable
                ' Hashtable.Add throws if two columns share an internal name after upper-casing.
                AlignmentHashTable.Add("Key" & selectedColumns(intIndex).InternalName.ToUpper(resManager.GetEnCurrentCulture), selectedColumns(intIndex).IntColAlignment)
                ' The table width comes from the column's own conversion for the drawing's unit
                ' setting.
                oArrayofWidth(intIndex) = selectedColumns(intIndex).GetWidthinCurrentUnit(oSettings.DrawingUnit)
                If DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumDrawingLengthUnit.kMm Then
                    oArrayofWidth(intIndex) = oArrayofWidth(intIndex)
                End If
            End If
        Next

        ' Add a column of DataGridViewImageColumn type.
        Dim colStatus As New DataGridViewImageColumn
        colStatus.Name = "Status"
        If CurrentFormat.UpperCase = True Then
            colStatus.HeaderText = "STATUS"
        Else
            colStatus.HeaderText = "Status"
        End If
        ' Status is always the last column, which is why export and table insertion stop one
        ' column before the end.
        NetListDataGridView.Columns.Add(colStatus)
        oSettings = Nothing
    End Sub
    ''' <summary>
    ''' For any document that is about to be destroyed, acDoc is pointed at that document, and the
    ''' form closes if it is visible. A hidden form stays open.
    ''' </summary>
    Private Sub docmanager_DocumentToBeDestroyed(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs) Handles docmanager.DocumentToBeDestroyed
        If e.Document Is Nothing Then Exit Sub
        acDoc = e.Document
        If Not Me Is Nothing Then
            If Me.Visible Then
                Me.Close()
            End If
        End If

    End Sub
End Class
