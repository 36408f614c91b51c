' Edits a symbol drawing in its own AutoCAD document. Load opens the drawing at mvrDwgPath and
' lists every "PORT" block reference in DataGridViewPorts, one row per reference, keyed by its
' handle. Grid edits, checkbox changes and combo choices are written back to the attributes and
' "PortName" XData of those references through the acDoc field, which every drawing method shares.
' Inserting a port, adding or rotating display-property attribute definitions and deleting ports
' all act on that document. Saving picks a Plugged or Open file name, saves, then reopens the file
' to capture a GIF preview. Closing any other way discards the drawing. SetResourceManager has to
' run before the form is constructed, and Load has to run before any grid or button handler,
' because they use acDoc.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawControls
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_CommonFunction
Imports HyDrawCAD_LibraryExplorer
Imports HyDrawCAD_DataInterface

Friend Class FModifyPort
    Inherits System.Windows.Forms.Form
    Dim DrawWindowCaption As String 'Drawing path and name. Property of form. To avoid database locking warning.
    Dim DrawGrpWindowCaption As String 'Group name without path, stored as a property of form. To avoid database locking warning.
    Dim ConnectionPts(7, 1) As Double 'To Store Connection Points
    Dim ConnectionPtsTag(7) As String
    Dim NoOfConnPts As Short 'Store Total no of connection points in Control array index of training point controls
    Dim CustPropVal() As String 'To store Custome property value
    Dim NoOfCustProp As Short 'To store no of custome property
    Dim oWindow As Window
    Dim IsControlText As Boolean
    Dim ClosedFrmGUI As Boolean 'To prevent form close again after it is closed automatically
    Dim NeedToCreateGIF As Boolean
    Dim AddConnToMouse As Boolean
    Dim SelectedPortRow As Short
    ''' <summary>
    ''' The symbol drawing opened by Load. Because it is declared WithEvents, each assignment moves
    ''' the BeginDocumentClose handler to the newly assigned document. Setting it to Nothing
    ''' detaches the handler and also tells FormClosed that no document is left to discard.
    ''' </summary>
    Dim WithEvents acDoc As Document
    Dim SaveAndClose As Boolean
    Dim saveAndCancel As Boolean
    Dim isWindowVisible As Boolean
    Dim CpointSwitchedon As Boolean = False
    Dim strDrawingName As String
    Dim LTop As Boolean
    Dim LBottom As Boolean
    Dim LRight As Boolean
    Dim LLeft As Boolean
    ''' <summary>
    ''' Stays False until Load has filled the grid and set chkName. Readports sets chkName.Checked,
    ''' which raises chkName_CheckedChanged, so without this guard that change would rewrite the
    ''' port attributes before the form is ready.
    ''' </summary>
    Dim PageLoad As Boolean = False
    Dim AddedDisplayShape() As String
    ''' <summary>
    ''' Project settings read from the active document in Load. BtnAdd_Click uses its
    ''' DisplayTextSizeMM to space new display texts.
    ''' </summary>
    Dim oHydSettings As HyDrawCAD2021_Utility.Settings
    Dim mvarCompType As String
    ''' <summary>
    ''' Kept so that SaveImage can reopen the saved file and cmdSave_Click can re-activate whichever
    ''' document is active afterwards.
    ''' </summary>
    Dim acDocMgr As DocumentCollection
    Dim oSymbol As BlockReference
    Dim minBoundryExt(1) As Double
    Dim maxBoundryExt(1) As Double
    ''' <summary>
    ''' Shared by every instance of the form. It must be set through SetResourceManager before New
    ''' runs, because the constructor localises the controls through it straight away.
    ''' </summary>
    Private Shared resManager As RenneRo.ResManager
    ''' <summary>
    ''' Set when an Escape key press is confirmed with OK. CmdCancel_Click then records the close as
    ''' not done by the form itself.
    ''' </summary>
    Dim PressedESC As Boolean = False
    ''' <summary>
    ''' Set when the Escape confirmation is answered Cancel. The next CmdCancel_Click then skips
    ''' closing and clears this flag.
    ''' </summary>
    Dim PressedESCANDCancel As Boolean = False
    ''' <summary>
    ''' Caption for message boxes. Load sets it to the "EditSymbol" text, and InsertPort replaces it
    ''' with the port-editing caption.
    ''' </summary>
    Dim msgboxCap As String = String.Empty
    ''' <summary>
    ''' Display-property rows loaded once by LocadDisplayProperty. Column 2 holds the display name
    ''' shown in listProps, and column 1 holds the internal tag that GetInternalName maps that name
    ''' to.
    ''' </summary>
    Dim oDisplayPropTable As System.Data.DataTable = Nothing

    ''' <summary>
    ''' Builds the designer controls, deletes the previous VESTEditSymbolLog.txt from the local
    ''' settings folder, then replaces control texts and tooltips with localised resources.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Any failure to delete the log, such as a missing folder, is swallowed so the form still
        ' opens.
        Try
            Dim oCUtility As New HyDrawCAD2021_Utility.CUtility
            System.IO.File.Delete(oCUtility.LocalSettingsPath + "\VESTEditSymbolLog.txt")
            oCUtility = Nothing
        Catch ex As System.Exception
        End Try
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)
    End Sub
    ''' <summary>
    ''' Stores the resource manager used by every instance. Call it before the first New.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As RenneRo.ResManager)
        resManager = oResourceManager
    End Sub
    ''' <summary>
    ''' Closes the form unless the Escape prompt was just answered Cancel. In that case only the
    ''' flag is cleared, so the first click after the prompt is swallowed and a later click closes
    ''' the form.
    ''' </summary>
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        If PressedESC Then
            ClosedFrmGUI = False
        ElseIf PressedESCANDCancel = False Then
            ClosedFrmGUI = True
        End If
        If PressedESCANDCancel = False Then
            ReleasesMemory()
            Me.Close()
        End If
        ' The flag is cleared on every path, so a Cancel answer to the Escape prompt suppresses at
        ' most one close.
        PressedESCANDCancel = False
    End Sub
    ''' <summary>
    ''' Hides the form while InsertPort asks for a point in the drawing. The Finally shows the form
    ''' again even if an AutoCAD exception is thrown. acedPostCommandPrompt then puts the command
    ''' prompt back in the editor.
    ''' </summary>
    Private Sub cmdInsert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInsert.Click
        MyBase.Visible = False
        Try
            InsertPort()
            MiscMethods.acedPostCommandPrompt()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Finally
            MyBase.Visible = True
        End Try
    End Sub
    ''' <summary>
    ''' Inserts one reference of the library's Port.dwg block at a picked point, creates its
    ''' attributes and writes the typed name into PORT_NAME. An empty name or a missing library file
    ''' stops it with a message before the drawing is touched. On success the new port is appended
    ''' to the grid.
    ''' </summary>
    Public Sub InsertPort()
        msgboxCap = resManager.GetString("EditPortMasterSymbol")
        If TxtPortName.Text.Trim = "" Then
            MsgBox(resManager.GetString("EnterPortName"), , msgboxCap)
            Exit Sub
        End If
        Dim oCUtility As New HyDrawCAD2021_Utility.CUtility
        Dim DWG_PATH As String = oCUtility.SymbolLibraryPath + "\Miscellaneous Symbols\dwg\Port.dwg"
        If File.Exists(DWG_PATH) = False Then
            MsgBox(resManager.GetString("PortSymbolNotExistInLibrary"), , msgboxCap)
            Exit Sub
        End If
        Dim PortName As String = TxtPortName.Text
        Dim DWG_BLOCK_NAME As String = "Port"
        ' The text box is cleared before the point prompt, so cancelling the prompt also discards
        ' the typed name.
        TxtPortName.Text = String.Empty
        Dim result As PromptPointResult = acDoc.Editor.GetPoint(New PromptPointOptions(resManager.GetString("SpecifyPortInsertionPoint")))
        ' Escape or any other non-OK status ends the insert before a transaction or lock exists.
        If result.Status <> PromptStatus.OK Then Exit Sub
        Dim location As Point3d = result.Value

        Dim otrans As Transaction
        Dim oDocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
        ' The document lock is needed because the form is modeless and changes the database
        ' outside a command.
        otrans = acDoc.Database.TransactionManager.StartTransaction()
        oDocLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        Try
            Dim bt As BlockTable
            bt = otrans.GetObject(acDoc.Database.BlockTableId, _
                OpenMode.ForRead, False)

            Dim ms As BlockTableRecord
            ms = otrans.GetObject(bt(BlockTableRecord.ModelSpace), _
                OpenMode.ForWrite, False)

            Dim id As ObjectId
            Dim btrBlock As BlockTableRecord
            'check if block already exists in the drawing
            If bt.Has(DWG_BLOCK_NAME) = False Then
                ' The block is not in this drawing yet, so Port.dwg is read into a side database
                ' and inserted as a block definition. The side database is disposed as soon as the
                ' Using block ends.
                Using dbDWGsymbol As New Database(False, True)

                    dbDWGsymbol.ReadDwgFile(DWG_PATH, System.IO.FileShare.Read, True, "")
                    ' Inserting with an empty block name returns the id of the new block record,
                    ' which is then renamed "Port" so that later inserts take the Else branch and
                    ' reuse it.
                    id = acDoc.Database.Insert(String.Empty, dbDWGsymbol, True)
                End Using

                btrBlock = otrans.GetObject(id, OpenMode.ForWrite)
                btrBlock.Name = DWG_BLOCK_NAME
            Else
                ' Reuses the existing "Port" definition, so the drawing holds one definition
                ' however many ports are inserted.
                btrBlock = otrans.GetObject(bt(DWG_BLOCK_NAME), OpenMode.ForRead)
                id = btrBlock.Id

            End If

            ' Block references need to be appended to model space and registered with the
            ' transaction before their attribute collection can take attributes.
            Dim bref As BlockReference = New BlockReference(location, id)
            ms.AppendEntity(bref)
            otrans.AddNewlyCreatedDBObject(bref, True)

            Dim oAttr As AttributeReference = Nothing
            Dim oConnPoint As Line = Nothing
            ' Each attribute definition in the block gets a matching attribute reference placed
            ' through the reference's block transform. Other entities in the block are left alone.
            Dim myEnumerator As BlockTableRecordEnumerator = btrBlock.GetEnumerator()
            While myEnumerator.MoveNext
                Dim ent As Entity = CType(otrans.GetObject(myEnumerator.Current, OpenMode.ForWrite), Entity)
                If TypeOf ent Is AttributeDefinition Then
                    Dim attDef As AttributeDefinition = CType(ent, AttributeDefinition)
                    Dim attRef As New AttributeReference
                    Dim aId As ObjectId
                    'Set Attribute Values
                    attRef.SetAttributeFromBlock(attDef, bref.BlockTransform)

                    'Append Attribute into table
                    aId = bref.AttributeCollection.AppendAttribute(attRef)
                    otrans.AddNewlyCreatedDBObject(attRef, True)
                    ' The tag match ignores case here. The save paths compare "PORT_NAME" exactly.
                    If attRef.Tag.ToUpper = "PORT_NAME" Then
                        oAttr = attRef
                        SavePortName(otrans, attRef, PortName)
                    End If
                End If
            End While
            ' Regen runs after Commit, so the new reference and its attributes are drawn.
            otrans.Commit()
            acDoc.Editor.Regen()

            ' The grid row is added only after the commit succeeds. A failed insert is aborted and
            ' adds no row.
            addNewPortToList(PortName, bref)

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            otrans.Abort()
        Finally
            oDocLock.Dispose()
            otrans.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Appends a grid row for a newly inserted port. Cell 0 is the 1-based row number and cell 1
    ''' the name. The cell's Tag keeps the name so CellEndEdit can tell whether it changed. The row
    ''' Tag holds the reference's handle value, which SavePortName, DiplayPortName and
    ''' DeletePortName use to find the reference again.
    ''' </summary>
    Private Sub addNewPortToList(ByVal PortName As String, ByVal PortblkRef As BlockReference)
        Dim rowIndex As Integer
        rowIndex = DataGridViewPorts.Rows.Add()
        DataGridViewPorts.Rows(rowIndex).Cells(0).Value = rowIndex + 1
        DataGridViewPorts.Rows(rowIndex).Cells(1).Value = PortName
        DataGridViewPorts.Rows(rowIndex).Cells(1).Tag = PortName
        ' A handle stays the same while the drawing is open, unlike an ObjectId, so it is stored
        ' as a Long and compared later.
        DataGridViewPorts.Rows(rowIndex).Tag = CType(PortblkRef, DBObject).Handle.Value
        DataGridViewPorts.Enabled = True
    End Sub
    ''' <summary>
    ''' Saves and closes the symbol drawing, regenerates its GIF preview, refreshes the library
    ''' explorer and closes the form. With no command running, the file name may first be changed by
    ''' CheckIfPlugged. Otherwise the running command is cancelled and the drawing is closed by
    ''' command, and no renaming takes place.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
        If Not acDoc Is Nothing Then
            If acDoc.CommandInProgress = "" Then
                'Added for Custom Plug Port Symbol Issue
                Dim OldDwgPath As String = mvrDwgPath
                Dim oldGifPath As String = mvrrGIFPath

                ' May rewrite mvrDwgPath and mvrrGIFPath, so the old values are captured first to
                ' detect the rename.
                CheckIfPlugged()

                ' Writes the drawing to the possibly new path, so a rename leaves two files until
                ' the old pair is deleted below.
                acDoc.CloseAndSave(mvrDwgPath)

                'Added for Custom Plug Port Symbol Issue
                If OldDwgPath.Equals(mvrDwgPath) = False Then
                    ' The old drawing and its old preview are removed only when the name actually
                    ' changed.
                    System.IO.File.Delete(OldDwgPath)
                    System.IO.File.Delete(oldGifPath)
                End If
            Else
                ' Two Chr(3) characters (Ctrl+C) cancel whatever command is running before _CLOSE
                ' is queued. Both run asynchronously, after this handler.
                acDoc.SendStringToExecute(Chr(3) & Chr(3), True, False, False)
                acDoc.SendStringToExecute("_CLOSE ", True, False, False)
            End If
        End If
        Try
            ' SaveImage reopens mvrDwgPath, so it must run after the save above has written the
            ' file.
            SaveImage()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
        VESTCommands.UpdateLibraryExplorer(False)

        ' acDoc is reset to whatever document is now active and brought to the front. It is then
        ' set to Nothing so FormClosed finds no document to discard.
        acDoc = acDocMgr.MdiActiveDocument
        acDoc.Window.WindowState = Autodesk.AutoCAD.Windows.Window.State.Maximized
        acDocMgr.CurrentDocument = acDoc
        acDoc = Nothing
        Me.Close()
    End Sub
    ''' <summary>
    ''' This picks the library file name from the plugged state. A path containing "Plugged" or
    ''' "Open" (case-sensitive) swaps that word when the checkbox disagrees with it. Any other path
    ''' gets a suffix _PluggedN or _OpenN. N is the lowest number, from 1 up, that no file in
    ''' custom\dwg contains. Example: with Valve.dwg checked and the folder listing
    ''' A_Plugged1.dwg then B_Plugged2.dwg, N becomes 3 and the path becomes Valve_Plugged3.dwg.
    ''' </summary>
    Private Sub CheckIfPlugged()
        '**************
        'Added for Plug port Symbol Issue - START [Custom Plug Symbol]

        If mvrDwgPath.Contains("Plugged") Then
            'this step will prevent existing symbols(plugged) to copy again in user library on edit & save
            If chkIsPlugged.Checked = False Then
                ' The word is swapped in both paths so the drawing and its preview keep matching
                ' names.
                mvrDwgPath = mvrDwgPath.Replace("Plugged", "Open")
                mvrrGIFPath = mvrrGIFPath.Replace("Plugged", "Open")
            End If
        ElseIf mvrDwgPath.Contains("Open") Then
            'this step will prevent existing symbols(Open) to copy again in user library on edit & save
            If chkIsPlugged.Checked = True Then  'user has changed symbols from open to plugged
                mvrDwgPath = mvrDwgPath.Replace("Open", "Plugged")
                mvrrGIFPath = mvrrGIFPath.Replace("Open", "Plugged")
            End If
        Else
            Dim mvrLibrary As New HyDrawCAD2021_Utility.CUtility
            Dim mvrDestinationPath = mvrLibrary.SymbolLibraryPath & "\Miscellaneous Symbols\custom\dwg\"
            ' Full paths of every file in the custom dwg folder, searched for the numbered
            ' suffixes below.
            Dim mvrEditSymbolPath() As String = System.IO.Directory.GetFiles(mvrDestinationPath)

            Dim mvrPlugValue, mvrOpenValue As Integer
            mvrPlugValue = 1
            mvrOpenValue = 1
            If chkIsPlugged.Checked = True Then
                'this loop will help to keep track on existing symbols name on user library 
                While Array.Exists(mvrEditSymbolPath, Function(fileitem) fileitem.Contains("Plugged" + CStr(mvrPlugValue)))
                    ' The test is a substring match. With only Pump_Plugged10.dwg present, N = 1
                    ' still matches "Plugged1", so N moves on to 2.
                    mvrPlugValue = mvrPlugValue + 1
                End While
                mvrDwgPath = mvrDwgPath.Replace(".dwg", "_Plugged" + CStr(mvrPlugValue) + ".dwg")
                mvrrGIFPath = mvrrGIFPath.Replace(".dwg", "_Plugged" + CStr(mvrPlugValue) + ".dwg")
            Else
                'this loop will help to keep track on existing symbols name on user library 
                While Array.Exists(mvrEditSymbolPath, Function(fileitem) fileitem.Contains("Open" + CStr(mvrOpenValue)))
                    mvrOpenValue = mvrOpenValue + 1
                End While
                mvrDwgPath = mvrDwgPath.Replace(".dwg", "_Open" + CStr(mvrOpenValue) + ".dwg")
                mvrrGIFPath = mvrrGIFPath.Replace(".dwg", "_Open" + CStr(mvrOpenValue) + ".dwg")
            End If
        End If

        'Added for Plug port Symbol Issue - END [Custom Plug Symbol]
        '*********************
    End Sub
    ''' <summary>
    ''' Runs a forced garbage collection once the form is disposed.
    ''' </summary>
    Private Sub FModifyMaster_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ReleasesMemory()
    End Sub
    ''' <summary>
    ''' Discards the symbol drawing whenever the form closes with acDoc still set. cmdSave_Click
    ''' clears acDoc first, so a saved drawing is not discarded here. Errors while closing are
    ''' swallowed so the form can still close.
    ''' </summary>
    Private Sub FModifyMaster_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            If Not acDoc Is Nothing Then

                If acDoc.CommandInProgress = "" Then
                    acDoc.CloseAndDiscard()
                Else
                    'close the document using sendstringtoexecute

                    acDoc.SendStringToExecute(Chr(3) & Chr(3), True, False, False)
                    acDoc.SendStringToExecute("_Close ", True, False, False)
                End If
            End If
        Catch ex As System.Exception

        End Try
    End Sub
    ''' <summary>
    ''' Compares the message's WParam with the Escape key code. On Escape it asks for confirmation
    ''' and records the answer in the two flags read by CmdCancel_Click. The key is always passed on
    ''' to the base class, whatever the answer.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If msg.WParam.ToInt32() = CInt(Keys.Escape) Then
            If MsgBox(resManager.GetString("AreYouSureYouWantToClose"), MsgBoxStyle.OkCancel, msgboxCap) = MsgBoxResult.Ok Then
                PressedESC = True
                PressedESCANDCancel = False
            Else
                PressedESC = False
                PressedESCANDCancel = True
            End If
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
    ''' <summary>
    ''' Scales a size given at 96 DPI to the form's horizontal DPI. For example, 206 at 144 DPI
    ''' gives 206 × 1.5 = 309. With no form the value is returned unchanged.
    ''' </summary>
    Public Shared Function ChangeDimValueAccordingToDPI(ByVal Value As Double, ByVal CurrentForm As Form) As Double
        Try
            If CurrentForm IsNot Nothing Then
                Dim g As Graphics = CurrentForm.CreateGraphics()

                Dim ScaleFactor As Double = g.DpiX / 96
                ChangeDimValueAccordingToDPI = Value * ScaleFactor
                g.Dispose()
            Else
                ChangeDimValueAccordingToDPI = Value
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Function
    Private Sub FModifyMaster_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' The splitter position and both form widths are designed at 96 DPI and scaled through
        ' ChangeDimValueAccordingToDPI.
        SplitContainer1.SplitterDistance = ChangeDimValueAccordingToDPI(206, Me)

        ' Restores the expanded or collapsed right-hand panel that butMax_Click saved in the
        ' settings.
        If My.Settings.PortExpanded Then
            butMax.Text = "<<"
            SplitContainer1.Panel2Collapsed = False
            Me.Width = ChangeDimValueAccordingToDPI(427, Me)
        Else
            butMax.Text = ">>"
            SplitContainer1.Panel2Collapsed = True
            Me.Width = ChangeDimValueAccordingToDPI(220, Me)
        End If

        msgboxCap = resManager.GetString("EditSymbol")
        ' Until the symbol file is opened below, acDoc is the drawing that was active when the
        ' form loaded. The settings are read from that drawing.
        acDoc = Core.Application.DocumentManager.MdiActiveDocument
        oWindow = acDoc.Window
        WindowState = oWindow.WindowState
        WindowState = FormWindowState.Normal
        Try
            oHydSettings = HyDrawCAD2021_Utility.CUtility.ReadData(Core.Application.DocumentManager.MdiActiveDocument)
            Control.CheckForIllegalCrossThreadCalls = False
            ' If the symbol file is missing, acDoc is cleared and Load stops. The grid stays empty
            ' and FormClosed has nothing to discard.
            If File.Exists(mvrDwgPath) = False Then
                MsgBox(resManager.GetString("DrawingFileNotExistOrUsingEvalVersion"), , msgboxCap)
                acDoc = Nothing
                Exit Sub
            End If
            Try
                acDocMgr = Core.Application.DocumentManager
                ' Opens the symbol drawing writable. From here on, acDoc and every handler work on
                ' it, not on the drawing that was active before.
                acDoc = acDocMgr.Open(mvrDwgPath, False)
                ' Queues zoom extents so the whole symbol is visible.
                acDoc.SendStringToExecute("_Zoom" & vbCr & "_E" & vbCr, True, False, False)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                MsgBox(resManager.GetString("UnableToOpenDrawing"), , msgboxCap)
                acDoc = Nothing
                Exit Sub
            End Try
            ' The combo lists are filled before Readports adds rows, so the combo cells already
            ' have their items.
            AddApplicationTypeDGV()
            AddConnectionTypeDGV()
            AddPortTypeDGV()
            ' Adds one row per PORT reference and sets chkName from the stored display mode.
            Readports()
            If DataGridViewPorts.Rows.Count = 0 Then DataGridViewPorts.Enabled = False

            ' Mono's grid, in EditOnEnter, begins editing the first row's cell as that row is added (Windows
            ' waits for the focus), before its name is loaded; the sort would commit that empty editor over
            ' the name, so the edit is dropped first.
            DataGridViewPorts.CancelEdit()
            ' Sorting by name reorders the rows but not the numbers in cell 0. Rows are matched by
            ' their handle Tag, so the order does not affect saving.
            DataGridViewPorts.Sort(DataGridViewPorts.Columns("NewName"), System.ComponentModel.ListSortDirection.Ascending)
            ' Only after this point do checkbox changes rewrite the drawing.
            PageLoad = True
            SetControlState()
            LocadDisplayProperty()
            DataGridViewPorts.ClearSelection()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub
    ''' <summary>
    ''' The order matters. SavePortName maps item 0 to "INT" and item 1 to "EXT" when writing
    ''' PORT_TYPE, so inserting an item before them would change what is stored.
    ''' </summary>
    Private Sub AddPortTypeDGV()

        PortType.Items.Clear()
        With PortType
            .Items.Add(resManager.GetString("Internal"))
            .Items.Add(resManager.GetString("External"))
        End With
    End Sub
    ''' <summary>
    ''' Items come from resources. ComboBox_SelectedIndexChanged compares the selection with the
    ''' localised "Electrical" text to lock the other two editable cells.
    ''' </summary>
    Private Sub AddApplicationTypeDGV()
        ApplicationType.Items.Clear()
        With ApplicationType
            .Items.Add(resManager.GetString("Hydraulic"))
            .Items.Add(resManager.GetString("Pneumatic"))
            .Items.Add(resManager.GetString("Electrical"))
        End With
    End Sub
    ''' <summary>
    ''' These connection types are fixed English strings. They are not localised.
    ''' </summary>
    Private Sub AddConnectionTypeDGV()
        ConnectionType.Items.Clear()
        With ConnectionType
            .Items.Add("Pressure")
            .Items.Add("Tank")
            .Items.Add("Pilot")
            .Items.Add("Drain")
            .Items.Add("Suction")
        End With

    End Sub
    ''' <summary>
    ''' Switches the named layer on or off. If no layer has that name, it creates one as yellow,
    ''' 0.25 mm line weight, with the requested state. Name matching is exact and stops at the first
    ''' hit.
    ''' </summary>
    Private Sub ChangeSolinoidLayer(ByVal LayerName As String, ByVal IsVisible As Boolean)

        Dim otrans As Transaction
        Dim oDocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
        otrans = acDoc.Database.TransactionManager.StartTransaction()
        oDocLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        Try
            Dim blnLayerExists As Boolean = False
            Dim LayerTable As LayerTable
            LayerTable = otrans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead, False)

            Dim oLayer As LayerTableRecord
            Dim Siter As SymbolTableEnumerator

            Try
                Siter = LayerTable.GetEnumerator
                Do While Siter.MoveNext
                    Dim oLyrId As ObjectId = Siter.Current
                    oLayer = otrans.GetObject(oLyrId, OpenMode.ForRead)
                    If oLayer.Name = LayerName Then
                        blnLayerExists = True
                        oLayer.UpgradeOpen()
                        oLayer.IsOff = Not IsVisible
                        Exit Do
                    End If
                Loop

            Finally
                If Not Siter Is Nothing Then
                    Siter.Dispose()
                End If
            End Try

            ' The layer table is opened for write only when a new layer has to be added.
            If blnLayerExists = False Then
                LayerTable.UpgradeOpen()
                oLayer = New LayerTableRecord
                oLayer.Name = LayerName
                oLayer.Color = Autodesk.AutoCAD.Colors.Color.FromColor(System.Drawing.Color.Yellow)
                oLayer.LineWeight = LineWeight.LineWeight025
                oLayer.IsOff = Not IsVisible
                LayerTable.Add(oLayer)
                otrans.AddNewlyCreatedDBObject(oLayer, True)
            End If

            otrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            otrans.Abort()
        Finally
            otrans.Dispose()
            oDocLock.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Builds the library preview image. It reopens the saved file, erases its attribute
    ''' definitions, takes the combined extents of the visible entities, then captures a GIF of
    ''' clamped size under a white background with HQGEOM and LINESMOOTHING off. Afterwards it
    ''' restores those settings and discards the document, so the erasures never reach the file.
    ''' Assigning acDoc here moves its WithEvents handler to the reopened document.
    ''' </summary>
    Private Sub SaveImage()
        ' The file is reopened because cmdSave_Click has already closed the edited document.
        acDoc = acDocMgr.Open(mvrDwgPath)

        Dim symbolHeight As UInteger
        Dim symbolWidth As UInteger
        Dim oDocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
        Dim otrans As Transaction
        Dim boundryMin(1) As Double
        Dim boundryMax(1) As Double
        otrans = acDoc.Database.TransactionManager.StartTransaction()
        oDocLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim bt As BlockTable
        bt = otrans.GetObject(acDoc.Database.BlockTableId, _
            OpenMode.ForRead, False)

        Dim ms As BlockTableRecord
        ms = otrans.GetObject(bt(BlockTableRecord.ModelSpace), _
            OpenMode.ForWrite, False)
        Dim myEnumerator As BlockTableRecordEnumerator = ms.GetEnumerator()
        Dim bIsFirst As Boolean = True
        Try
            While myEnumerator.MoveNext
                Dim ent As Entity = CType(otrans.GetObject(myEnumerator.Current,
                   OpenMode.ForRead, False), Entity)
                ' Attribute definitions are erased so placeholder texts such as "<property>" do
                ' not appear in the preview.
                If TypeOf ent Is AttributeDefinition Then
                    ent.UpgradeOpen()
                    ent.Erase()
                Else
                    ' Only visible entities widen the box. The first one seeds it. If model space
                    ' has nothing visible, the box stays at zero and the clamps below give a 116 ×
                    ' 40 image.
                    If ent.Visible = True Then
                        Dim oExts As Autodesk.AutoCAD.DatabaseServices.Extents3d
                        oExts = ent.GeometricExtents
                        If bIsFirst Then
                            boundryMin(0) = oExts.MinPoint.X
                            boundryMin(1) = oExts.MinPoint.Y
                            boundryMax(0) = oExts.MaxPoint.X
                            boundryMax(1) = oExts.MaxPoint.Y
                            bIsFirst = False
                        Else
                            If oExts.MinPoint.X <= boundryMin(0) Then boundryMin(0) = oExts.MinPoint.X
                            If oExts.MinPoint.Y <= boundryMin(1) Then boundryMin(1) = oExts.MinPoint.Y
                            If oExts.MaxPoint.X >= boundryMax(0) Then boundryMax(0) = oExts.MaxPoint.X
                            If oExts.MaxPoint.Y >= boundryMax(1) Then boundryMax(1) = oExts.MaxPoint.Y
                        End If
                    End If
                End If
            End While
            ' The commit only affects the reopened copy, which is discarded at the end.
            otrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            otrans.Abort()
        Finally
            oDocLock.Dispose()
            otrans.Dispose()

        End Try
        ' Recolours the symbol for the capture before the editor regenerates the view.
        ChangeSymbolToNonColor(acDoc)
        acDoc.Editor.Regen()
        'get symbol dimension
        symbolWidth = Math.Abs(boundryMax(0) - boundryMin(0))
        symbolHeight = Math.Abs(boundryMax(1) - boundryMin(1))
        'convert dimension value to pixel
        symbolWidth = symbolWidth * 3.9
        symbolHeight = symbolHeight * 3.9
        'Width is limited to 116..256 pixels, height to at least 40 pixels

        If symbolWidth > 256 Then
            symbolHeight = symbolHeight * 256 / symbolWidth
            symbolWidth = 256
        ElseIf symbolWidth < 116 Then
            symbolWidth = 116
        End If
        If symbolHeight < 40 Then
            symbolHeight = 40
        End If
        Dim oexistingBackground As UInteger
        Try
            oexistingBackground = Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor
            ' The current model background is kept and set to white for the capture. Failures in
            ' reading or writing the preference are ignored.
            Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor = Convert.ToUInt32(ColorTranslator.ToOle(System.Drawing.Color.White))
        Catch

        End Try
        Dim oexistingLinesSmoothing As Object
        Dim oexistingHQGEOM As Object

        ' HQGEOM is turned off only if it was 1, and is restored afterwards from the saved value
        ' either way.
        oexistingHQGEOM = Core.Application.GetSystemVariable("HQGEOM")
        If oexistingHQGEOM = 1 Then
            Core.Application.SetSystemVariable("HQGEOM", 0)
        End If
        oexistingLinesSmoothing = Core.Application.GetSystemVariable("LINESMOOTHING")
        Core.Application.SetSystemVariable("LINESMOOTHING", 0)

        ' CaptureImage writes the preview to mvrrGIFPath at the computed pixel size.
        CaptureImage(acDoc, mvrrGIFPath, CInt(symbolWidth), CInt(symbolHeight), Me)
        Core.Application.SetSystemVariable("LINESMOOTHING", oexistingLinesSmoothing)
        Core.Application.SetSystemVariable("HQGEOM", oexistingHQGEOM)
        Try
            Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor = oexistingBackground
        Catch

        End Try
        ' Discarding also fires BeginDocumentClose, because acDoc now points at this reopened
        ' document.
        acDoc.CloseAndDiscard()
    End Sub
    ''' <summary>
    ''' Returns True when the text carries XData under any of the four solenoid application names,
    ''' checked in order and stopping at the first one found.
    ''' </summary>
    Private Function IsSolenoidTextEntity(ByVal blkEntity As DBText) As Boolean
        Dim oRBuffer As ResultBuffer
        oRBuffer = CType(blkEntity, DBObject).GetXDataForApplication("Solenoid1ID")
        If Not oRBuffer Is Nothing Then
            Return True
        End If

        oRBuffer = CType(blkEntity, DBObject).GetXDataForApplication("Solenoid2ID")
        If Not oRBuffer Is Nothing Then
            Return True
        End If
        oRBuffer = CType(blkEntity, DBObject).GetXDataForApplication("Solenoid1Function")
        If Not oRBuffer Is Nothing Then
            Return True
        End If
        oRBuffer = CType(blkEntity, DBObject).GetXDataForApplication("Solenoid2Function")
        If Not oRBuffer Is Nothing Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Writes every grid row back to its port reference. Cell 1 goes to PORT_NAME through the
    ''' three-argument SavePortName, cell 4 to PORT_TYPE as INT, EXT or empty, cell 3 to FREE2 and
    ''' cell 2 to FREE1. A cell whose value is Nothing leaves its attribute unchanged. It returns
    ''' False only if an AutoCAD exception escapes the loop.
    ''' </summary>
    Private Function SavePortName() As Boolean
        Try
            Dim CurrentRow As Integer
            ' Each row gets its own lock and transaction and rescans all of model space, so the
            ' cost grows with rows × entities. A failure on one row aborts only that row.
            For CurrentRow = 0 To DataGridViewPorts.RowCount - 1
                Dim oDocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
                oDocLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
                Dim startTransaction As Transaction
                startTransaction = acDoc.Database.TransactionManager.StartTransaction()
                Try
                    Dim bt As BlockTable
                    bt = startTransaction.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)

                    Dim btr As BlockTableRecord
                    btr = startTransaction.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                    Dim myEnumerator As BlockTableRecordEnumerator = btr.GetEnumerator()
                    Dim ent As DBObject, oblkRef As BlockReference
                    While myEnumerator.MoveNext
                        ent = startTransaction.GetObject(myEnumerator.Current,
                           OpenMode.ForRead, False)
                        If TypeOf ent Is BlockReference Then
                            oblkRef = ent
                            If oblkRef.Name.ToUpper = "PORT" Then

                                Dim oAttrCollection As AttributeCollection
                                oAttrCollection = oblkRef.AttributeCollection
                                Dim oattref As AttributeReference
                                Dim AI As Integer
                                For AI = 0 To oAttrCollection.Count - 1
                                    oattref = startTransaction.GetObject(oAttrCollection.Item(AI), OpenMode.ForRead)
                                    If oattref.Tag = "PORT_NAME" Then
                                        ' A reference is updated only by the row whose Tag holds
                                        ' its handle value.
                                        If oblkRef.Handle.Value = DataGridViewPorts.Rows(CurrentRow).Tag Then
                                            SavePortName(startTransaction, oattref, DataGridViewPorts.Rows(CurrentRow).Cells(1).Value)
                                        End If
                                    ElseIf oattref.Tag = "PORT_TYPE" Then
                                        If oblkRef.Handle.Value = DataGridViewPorts.Rows(CurrentRow).Tag Then
                                            If DataGridViewPorts.Rows(CurrentRow).Cells(4).Value Is Nothing = False Then
                                                oattref.UpgradeOpen()
                                                ' The localised combo text is mapped to the codes
                                                ' stored in the drawing. Any value matching neither
                                                ' item clears the attribute.
                                                If DataGridViewPorts.Rows(CurrentRow).Cells(4).Value = PortType.Items.Item(0) Then
                                                    oattref.TextString = "INT"
                                                ElseIf DataGridViewPorts.Rows(CurrentRow).Cells(4).Value = PortType.Items.Item(1) Then
                                                    oattref.TextString = "EXT"
                                                Else
                                                    oattref.TextString = ""
                                                End If
                                            End If
                                        End If
                                    ElseIf oattref.Tag = "FREE2" Then
                                        ' FREE2 and FREE1 take the cell text as it is.
                                        If oblkRef.Handle.Value = DataGridViewPorts.Rows(CurrentRow).Tag Then
                                            If DataGridViewPorts.Rows(CurrentRow).Cells(3).Value Is Nothing = False Then
                                                oattref.UpgradeOpen()
                                                oattref.TextString = DataGridViewPorts.Rows(CurrentRow).Cells(3).Value
                                            End If
                                        End If
                                    ElseIf oattref.Tag = "FREE1" Then
                                        If oblkRef.Handle.Value = DataGridViewPorts.Rows(CurrentRow).Tag Then
                                            If DataGridViewPorts.Rows(CurrentRow).Cells(2).Value Is Nothing = False Then
                                                oattref.UpgradeOpen()
                                                oattref.TextString = DataGridViewPorts.Rows(CurrentRow).Cells(2).Value
                                            End If
                                        End If
                                    End If
                                Next


                            End If
                        End If
                    End While

                    startTransaction.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    startTransaction.Abort()

                Finally
                    oDocLock.Dispose()
                    startTransaction.Dispose()
                End Try
            Next
            Return True
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Rewrites PORT_NAME on every port reference from the name in its matching grid row. The
    ''' checkbox handlers call it so that the current chkName state is applied to all ports in one
    ''' transaction.
    ''' </summary>
    Private Sub DiplayPortName()
        Dim oDocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
        oDocLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim startTransaction As Transaction
        startTransaction = acDoc.Database.TransactionManager.StartTransaction()
        Try
            Dim bt As BlockTable
            bt = startTransaction.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)

            Dim btr As BlockTableRecord
            btr = startTransaction.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            Dim myEnumerator As BlockTableRecordEnumerator = btr.GetEnumerator()
            Dim ent As DBObject, oblkRef As BlockReference
            While myEnumerator.MoveNext
                ent = startTransaction.GetObject(myEnumerator.Current,
                   OpenMode.ForRead, False)
                If TypeOf ent Is BlockReference Then
                    oblkRef = ent

                    If oblkRef.Name.ToUpper = "PORT" Then

                        Dim oAttrCollection As AttributeCollection
                        oAttrCollection = oblkRef.AttributeCollection
                        Dim oattref As AttributeReference
                        Dim AI As Integer
                        For AI = 0 To oAttrCollection.Count - 1
                            oattref = startTransaction.GetObject(oAttrCollection.Item(AI), OpenMode.ForRead)
                            If oattref.Tag = "PORT_NAME" Then
                                Dim CurrentRow As Integer
                                ' Every row whose Tag equals the reference's handle is applied, so
                                ' duplicate rows would each write in turn and the last one wins.
                                For CurrentRow = 0 To DataGridViewPorts.Rows.Count - 1
                                    If oblkRef.Handle.Value = DataGridViewPorts.Rows(CurrentRow).Tag Then
                                        SavePortName(startTransaction, oattref, DataGridViewPorts.Rows(CurrentRow).Cells(1).Value)
                                    End If
                                Next
                            End If
                        Next


                    End If
                End If
            End While

            startTransaction.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            startTransaction.Abort()

        Finally
            oDocLock.Dispose()
            startTransaction.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Stores a port name on a PORT_NAME attribute. The text shows the trimmed name when chkName is
    ''' checked, with display mode 2, and is empty otherwise, with mode 3. It writes "PortName"
    ''' XData as name string then mode real, which GetPortNameOfShape reads back, and then hides the
    ''' attribute.
    ''' </summary>
    Private Sub SavePortName(ByVal otrans As Transaction, ByVal oAttr As AttributeReference, ByVal PortName As String)
        Dim Display As Double
        ' A Nothing name becomes empty so the XData string value is never null.
        If PortName Is Nothing Then PortName = String.Empty
        CType(oAttr, DBObject).UpgradeOpen()
        CType(oAttr, DBText).TextString = String.Empty
        If chkName.Checked Then
            CType(oAttr, DBText).TextString = PortName.Trim
            Display = 2

        ElseIf chkName.Checked Then
            CType(oAttr, DBText).TextString = PortName
            Display = 0

        ElseIf chkName.Checked = False Then

            CType(oAttr, DBText).TextString = String.Empty
            Display = 3
        End If

        Dim oResultBuffer1 As ResultBuffer
        oResultBuffer1 = New ResultBuffer()
        oResultBuffer1.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "PortName"))
        oResultBuffer1.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, PortName))
        oResultBuffer1.Add(New TypedValue(DxfCode.ExtendedDataReal, Display))

        Dim RegAppId As ObjectId = acDoc.Database.RegAppTableId
        Dim acRegAppTbl As RegAppTable
        acRegAppTbl = RegAppId.GetObject(OpenMode.ForWrite)

        ' The "PortName" application must be in the RegApp table before XData can be attached
        ' under it, so it is added once per drawing when missing.
        If acRegAppTbl.Has(oResultBuffer1.AsArray()(0).Value) = False Then
            Dim acRegAppTblRec As New RegAppTableRecord
            acRegAppTblRec.Name = oResultBuffer1.AsArray()(0).Value()
            acRegAppTbl.Add(acRegAppTblRec)
            otrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
        End If
        ' Setting XData under "PortName" replaces any earlier "PortName" data on the attribute.
        CType(oAttr, DBObject).XData = oResultBuffer1
        ' The attribute is hidden whatever text was set above.
        CType(oAttr, Entity).Visible = False
    End Sub
    ''' <summary>
    ''' Sets up the grid and adds one row per PORT reference in model space. Each row holds the name
    ''' and handle read through GetPortNameOfShape. A reference without a PORT_NAME attribute still
    ''' gets a row, because the row is added before the attributes are read. Afterwards chkName is
    ''' set from the display mode read last.
    ''' </summary>
    Private Sub Readports()
        Dim PorName As String = String.Empty
        Dim opName As String = String.Empty
        Dim oSymbolProperty As New SymbolProperty(acDoc)
        'Adding Properties to Grid at run time

        Try
            With DataGridViewPorts
                .ColumnHeadersHeight = ChangeDimValueAccordingToDPI(25, Me)
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .AllowUserToOrderColumns = False
                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            End With
            Dim DisplayName As String = String.Empty
            ' Passed ByRef to GetPortNameOfShape for each port, so it ends as the mode of the last
            ' port that had one, or 0 when there are no ports.
            Dim chk As Integer = 0


            Dim oDocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
            oDocLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Dim startTransaction As Transaction
            startTransaction = acDoc.Database.TransactionManager.StartTransaction()
            Try
                Dim bt As BlockTable
                bt = startTransaction.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
                Dim btr As BlockTableRecord
                btr = startTransaction.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                Dim myEnumerator As BlockTableRecordEnumerator = btr.GetEnumerator()
                Dim ent As DBObject, oblkRef As BlockReference
                While myEnumerator.MoveNext
                    ent = startTransaction.GetObject(myEnumerator.Current,
                       OpenMode.ForRead, False)
                    If TypeOf ent Is BlockReference Then
                        oblkRef = ent

                        If oblkRef.Name.ToUpper = "PORT" Then
                            Dim RowIndex As Integer
                            RowIndex = DataGridViewPorts.Rows.Add()
                            Dim oAttrCollection As AttributeCollection
                            oAttrCollection = oblkRef.AttributeCollection
                            Dim oattref As AttributeReference
                            Dim AI As Integer
                            For AI = 0 To oAttrCollection.Count - 1
                                oattref = startTransaction.GetObject(oAttrCollection.Item(AI), OpenMode.ForRead)
                                If oattref.Tag = "PORT_NAME" Then
                                    DataGridViewPorts.Rows(RowIndex).Cells(0).Value = RowIndex + 1
                                    ' Reads the name from XData, or creates that XData from the
                                    ' attribute text when it is missing, so the drawing may be
                                    ' changed while it is only being read. That is why a write
                                    ' lock is taken.
                                    GetPortNameOfShape(startTransaction, oattref, DisplayName, chk)
                                    DataGridViewPorts.Rows(RowIndex).Cells(1).Value = DisplayName
                                    DataGridViewPorts.Rows(RowIndex).Cells(1).Tag = DisplayName
                                    DataGridViewPorts.Rows(RowIndex).Tag = CType(oblkRef, DBObject).Handle.Value
                                    ' Column 5 is the delete column that CellPainting and
                                    ' CellClick handle.
                                    DataGridViewPorts.Rows(RowIndex).Cells(5).ToolTipText = resManager.GetString("DeletePort") '  "Delete port"
                                End If
                            Next

                        End If
                    End If
                End While

                startTransaction.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                startTransaction.Abort()
            Finally
                oDocLock.Dispose()
                startTransaction.Dispose()
            End Try
            ' Only a mode of 3 unchecks chkName. Modes 0, 2 and any other value leave it checked.
            ' PageLoad is still False here, so the change does not rewrite the drawing.
            If chk = 0 Then
                chkName.Checked = True
            ElseIf chk = 3 Then
                chkName.Checked = False
            Else
                chkName.Checked = True
            End If


        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns a port's name and display mode from its "PortName" XData. The name is the first
    ''' ASCII string and the mode is the last real. If the XData is missing, it first creates it
    ''' from the attribute text, with an empty second string and a mode taken from chkName (0 or 3).
    ''' It then shows the name in the attribute only when the mode is 0.
    ''' </summary>
    Private Sub GetPortNameOfShape(ByVal oTrans As Transaction, ByVal oattref As AttributeReference, ByRef PortName As String, ByRef Display As Double)

        Try
            ' Opened for write up front because both the XData and the text may be changed below.
            CType(oattref, DBObject).UpgradeOpen()
            Dim oResultBuffer As ResultBuffer
            oResultBuffer = CType(oattref, DBObject).GetXDataForApplication("PortName")
            If Not oResultBuffer Is Nothing Then
                Dim oTypeValue As TypedValue
                Dim ctr As Integer = 0
                ' The created XData holds two strings, so ctr keeps only the first one as the name
                ' and ignores the empty second one.
                For Each oTypeValue In oResultBuffer
                    If oTypeValue.TypeCode = DxfCode.ExtendedDataAsciiString Then
                        If ctr = 0 Then PortName = oTypeValue.Value
                        ctr = ctr + 1
                    End If
                    ' If the buffer has no real value, Display keeps the value the caller passed
                    ' in.
                    If oTypeValue.TypeCode = DxfCode.ExtendedDataReal Then Display = oTypeValue.Value

                Next
            Else
                ' Only the checkbox state decides the default mode: checked gives 0, unchecked
                ' gives 3.
                If chkName.Checked = True Then
                    Display = 0
                ElseIf chkName.Checked = True Then
                    Display = 0
                ElseIf chkName.Checked = False Then
                    Display = 3
                End If
                Dim oResultBuffer1 As ResultBuffer
                oResultBuffer1 = New ResultBuffer()
                oResultBuffer1.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "PortName"))
                oResultBuffer1.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, CType(oattref, DBText).TextString))
                ' The extra empty string is skipped on read-back because only the first string
                ' counts as the name.
                oResultBuffer1.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, String.Empty))
                oResultBuffer1.Add(New TypedValue(DxfCode.ExtendedDataReal, Display))
                Dim RegAppId As ObjectId = acDoc.Database.RegAppTableId
                Dim acRegAppTbl As RegAppTable
                acRegAppTbl = RegAppId.GetObject(OpenMode.ForWrite)
                If acRegAppTbl.Has(oResultBuffer1.AsArray()(0).Value) = False Then
                    Dim acRegAppTblRec As New RegAppTableRecord
                    acRegAppTblRec.Name = oResultBuffer1.AsArray()(0).Value()
                    acRegAppTbl.Add(acRegAppTblRec)
                    oTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                End If
                CType(oattref, DBObject).XData = oResultBuffer1
                PortName = CType(oattref, DBText).TextString

            End If
            CType(oattref, DBText).TextString = String.Empty
            ' A stored mode of 0 puts the name back into the text. Any other mode, such as 2 or 3,
            ' leaves the text empty.
            If Display = 0 Then
                CType(oattref, DBText).TextString = PortName
            Else
                CType(oattref, DBText).TextString = String.Empty
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' On failure the name falls back to whatever text the attribute currently holds.
            MsgBox(ex.Message)
            PortName = CType(oattref, DBText).TextString
        End Try


    End Sub
    ''' <summary>
    ''' Waits for pending finalizers, then forces a garbage collection. Only AutoCAD exceptions are
    ''' caught.
    ''' </summary>
    Private Sub ReleasesMemory()
        Try

            System.GC.WaitForPendingFinalizers()
            System.GC.Collect()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Perpendicular distance from point (X, Y) to the infinite line through (X1, Y1) and (X2, Y2):
    ''' the cross product divided by the segment length. Example: (0, 1) against (0, 0)–(2, 0) gives
    ''' A = −2, B = 2, result 1. Equal end points give 0 / 0, so the result is NaN.
    ''' </summary>
    Public Function DistanceFromPointToLine(ByVal X As Double, ByVal Y As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Double
        Dim A As Double
        Dim B As Double
        Dim L As Double

        ' A is twice the signed area of the triangle formed by the point and the segment. Its sign
        ' depends on which side the point lies, so the absolute value is taken at the end.
        A = (X2 - X1) * (Y1 - Y) - (X1 - X) * (Y2 - Y1) ' Area
        B = System.Math.Sqrt((X2 - X1) * (X2 - X1) + (Y2 - Y1) * (Y2 - Y1))  ' Length of Line Segment
        L = A / B ' Distance from Line
        DistanceFromPointToLine = System.Math.Abs(L)

    End Function

    ''' <summary>
    ''' Validates a finished cell edit and writes every row back to the drawing. A blank name shows
    ''' a message and saves nothing.
    ''' </summary>
    Private Sub DataGridViewPorts_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewPorts.CellEndEdit
        If DataGridViewPorts.Rows(e.RowIndex).Cells(1).Value Is Nothing Then
            MsgBox(resManager.GetString("PortNameCanNotBeBlank"), , msgboxCap)
        ElseIf DataGridViewPorts.Rows(e.RowIndex).Cells(1).Value.ToString.Trim = String.Empty Then
            MsgBox(resManager.GetString("PortNameCanNotBeBlank"), , msgboxCap)
        Else
            ' The comparison with the name loaded for the row ignores case, so a change of case
            ' alone skips the duplicate check.
            If DataGridViewPorts.Rows(e.RowIndex).Cells(1).Value.ToString.ToUpper <> DataGridViewPorts.Rows(e.RowIndex).Cells(1).Tag.ToString.ToUpper Then
                Dim ctr, Jctr As Integer
                ctr = 0
                For Jctr = 0 To DataGridViewPorts.RowCount - 1
                    ' This comparison is case-sensitive and includes the edited row itself, so a
                    ' count above 1 means at least one other row has the same name.
                    If DataGridViewPorts.Rows(e.RowIndex).Cells(1).Value = DataGridViewPorts.Rows(Jctr).Cells(1).Value.ToString Then
                        ctr = ctr + 1
                    End If
                Next
                ' Answering No leaves the duplicate in the grid but does not write it to the
                ' drawing.
                If ctr > 1 Then
                    If MsgBox(resManager.GetString("PortName") + " " & DataGridViewPorts.Rows(e.RowIndex).Cells(1).Value & " " & resManager.GetString("AlreadyExist") & vbCrLf & _
                              resManager.GetString("AreYouSureYouToUseTheSameName"), MsgBoxStyle.YesNo _
                              , msgboxCap) = MsgBoxResult.No Then
                        Exit Sub
                    End If
                End If
            End If
            ' Saves all rows, not only the edited one.
            SavePortName()
        End If

    End Sub

#Region "Delete port name"
    ''' <summary>
    ''' Starts editing on a single click and selects the cell's content.
    ''' </summary>
    Private Sub DataGridViewPorts_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridViewPorts.CellMouseClick
        Try
            If Not (DataGridViewPorts.CurrentCell Is Nothing) Then
                DataGridViewPorts.BeginEdit(True)
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
    ''' <summary>
    ''' A click on the delete icon in column 5 of a real row, after confirmation, erases the
    ''' reference that the row's handle points to.
    ''' </summary>
    Private Sub DataGridViewPorts_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewPorts.CellClick
        If e.ColumnIndex = 5 And e.RowIndex >= 0 Then
            If MsgBox(resManager.GetString("AreYouSureToDeletePort"), MsgBoxStyle.YesNo _
                               , msgboxCap) = MsgBoxResult.Yes Then
                Dim PortNameHandle As Long
                PortNameHandle = CType(Me.DataGridViewPorts.Rows(e.RowIndex).Tag, Long)
                DeletePortName(PortNameHandle)
                ' The row is hidden, not removed, so the other rows keep their indexes and
                ' numbers.
                Me.DataGridViewPorts.Rows(e.RowIndex).Visible = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Erases the first model-space block reference whose handle value equals the given one. The
    ''' screen is refreshed even when nothing matched or the transaction was aborted.
    ''' </summary>
    Private Sub DeletePortName(ByVal PortNameHandle As Long)
        Dim startTransaction As Transaction
        startTransaction = acDoc.Database.TransactionManager.StartTransaction()
        Dim oDocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
        oDocLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Dim bt As BlockTable
            bt = startTransaction.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)

            Dim btr As BlockTableRecord
            btr = startTransaction.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim myEnumerator As BlockTableRecordEnumerator = btr.GetEnumerator()
            Dim ent As DBObject, oblkRef As BlockReference
            While myEnumerator.MoveNext
                ent = startTransaction.GetObject(myEnumerator.Current,
                   OpenMode.ForRead, False)
                If TypeOf ent Is BlockReference Then
                    oblkRef = ent
                    ' Handles are compared as their decimal strings, which gives the same result
                    ' as comparing the numbers.
                    If oblkRef.Handle.Value.ToString() = PortNameHandle.ToString Then
                        oblkRef.UpgradeOpen()
                        oblkRef.Erase()
                        Exit While
                    End If
                End If
            End While

            startTransaction.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            startTransaction.Abort()

        Finally
            acDoc.Editor.UpdateScreen()
            oDocLock.Dispose()
            startTransaction.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Paints column 5 normally, then draws the DeleteSmall icon 7 pixels right and 3 down from the
    ''' cell corner. Setting Handled stops the grid from painting over it.
    ''' </summary>
    Private Sub DataGridViewPorts_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles DataGridViewPorts.CellPainting
        If e.ColumnIndex = 5 And e.RowIndex >= 0 Then
            e.Paint(e.CellBounds, DataGridViewPaintParts.All)

            e.Graphics.DrawImage(My.Resources.DeleteSmall, e.CellBounds.Left + 7, e.CellBounds.Top + 3)
            e.Handled = True
        End If
    End Sub
#End Region

    Private Sub BtnOpenBuildSymbol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Enables the expand button, the right-hand panel and the two display buttons once Load has a
    ''' drawing.
    ''' </summary>
    Private Sub SetControlState()

        butMax.Enabled = True
        SplitContainer1.Panel2.Enabled = True
        BtnAddDispProp.Enabled = True
        BtnSolenoidInfo.Enabled = True
    End Sub

    ''' <summary>
    ''' Same behaviour as chkName_CheckedChanged. Before PageLoad nothing happens.
    ''' </summary>
    Private Sub ChkOtherName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If PageLoad = True Then
            DiplayPortName()
            acDoc.Editor.Regen()

            Dim oDocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
            oDocLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            acDoc.Editor.UpdateScreen()
            oDocLock.Dispose()
        End If

    End Sub


    ''' <summary>
    ''' Handles both chkName and chkIsPlugged. It rewrites every port name with the current chkName
    ''' state, then regenerates and refreshes the screen. chkIsPlugged's own state is read only
    ''' later, by CheckIfPlugged on save.
    ''' </summary>
    Private Sub chkName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkName.CheckedChanged, chkIsPlugged.CheckedChanged
        If PageLoad Then
            DiplayPortName()
            acDoc.Editor.Regen()

            ' UpdateScreen is called under a document lock, which is released right after.
            Dim oDocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
            oDocLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            acDoc.Editor.UpdateScreen()
            oDocLock.Dispose()

        End If
    End Sub

    ''' <summary>
    ''' Toggles the right-hand panel with DPI-scaled widths and saves the choice, so Load opens the
    ''' form the same way next time.
    ''' </summary>
    Private Sub butMax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butMax.Click
        If butMax.Text = ">>" Then
            butMax.Text = "<<"
            SplitContainer1.Panel2Collapsed = False
            Me.Width = ChangeDimValueAccordingToDPI(427, Me)
            My.Settings.PortExpanded = True
        Else
            butMax.Text = ">>"
            SplitContainer1.Panel2Collapsed = True
            Me.Width = ChangeDimValueAccordingToDPI(220, Me)
            My.Settings.PortExpanded = False
        End If
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Loads the display-property table and lists each display name from column 2 in listProps. The
    ''' list order gives the index that BtnAdd_Click uses for spacing.
    ''' </summary>
    Private Sub LocadDisplayProperty()
        Try
            Dim oExternalPortData As New ExternalPortData

            oDisplayPropTable = oExternalPortData.GetDisplayProperties()
            oExternalPortData.Dispose()
            oExternalPortData = Nothing
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
        Dim J As Integer
        For J = 0 To oDisplayPropTable.Rows.Count - 1
            listProps.Items.Add(oDisplayPropTable.Rows(J)(2))
        Next
    End Sub
    ''' <summary>
    ''' Maps a display name to its internal tag with a linear search. If nothing matches, it returns
    ''' an empty string.
    ''' </summary>
    Private Function GetInternalName(ByVal DisplayName As String) As String
        Dim J As Integer
        For J = 0 To oDisplayPropTable.Rows.Count - 1
            If oDisplayPropTable.Rows(J)(2) = DisplayName Then
                Return oDisplayPropTable.Rows(J)(1)
            End If
        Next
        Return String.Empty
    End Function

    ''' <summary>
    ''' Adds or updates the attribute definition for the selected display property. The text is
    ''' "&lt;display name&gt;" at height 2.5.
    ''' </summary>
    Private Sub BtnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddProp.Click

        Dim TextHeight As Double = 2.5
        Dim DistanceFromItemID As Double

        ' Offset below ITEM#, growing with the list position. For example, with text size 2.5 and
        ' index 2: 2.5 × 1.5 + 2.5 × 2 = 8.75.
        DistanceFromItemID = oHydSettings.DisplayTextSizeMM * 1.5 + oHydSettings.DisplayTextSizeMM * listProps.SelectedIndex
        Dim InternalName As String
        Dim TextString As String

        InternalName = GetInternalName(listProps.SelectedItem)
        TextString = "<" & listProps.SelectedItem & ">"
        AddDisplayTextShape(listProps.SelectedItem, InternalName, TextString, TextHeight, True, DistanceFromItemID)
        Dim I As Integer = listProps.SelectedIndex
        ' Setting the index to −1 and back raises SelectedIndexChanged twice. The second time it
        ' sees the new definition, disabling Add and enabling rotate and delete.
        listProps.SelectedIndex = -1
        listProps.SelectedIndex = I

    End Sub
    ''' <summary>
    ''' Finds a model-space attribute definition whose tag matches PropInternalName, ignoring case.
    ''' If found, it updates the text, height and invisibility. Otherwise it creates one below the
    ''' ITEM# definition on layer ISO_TEX_DES with colour index 192, marked Preset. The text is
    ''' oText followed by the property's units, trimmed so that empty units leave no trailing space.
    ''' </summary>
    Public Sub AddDisplayTextShape(ByVal PropDisplayName As String, ByVal PropInternalName As String, _
                                   ByVal oText As String, ByVal TextHeight As Double, _
                                   ByVal Visible As Boolean, ByVal DistanceFromItemID As Double)

        Using oDocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

            Dim otrans As Transaction
            otrans = acDoc.Database.TransactionManager.StartTransaction()

            Try
                Dim oAttdef As AttributeDefinition = Nothing
                Dim blnIsPropertyExists As Boolean = False
                Dim oPosition As Point3d

                Dim bt As BlockTable
                bt = otrans.GetObject(acDoc.Database.BlockTableId, _
                    OpenMode.ForRead, False)

                Dim ms As BlockTableRecord
                ms = otrans.GetObject(bt(BlockTableRecord.ModelSpace), _
                    OpenMode.ForWrite, False)
                Dim myEnumerator As BlockTableRecordEnumerator = ms.GetEnumerator()
                Dim myEnumerator1 As BlockTableRecordEnumerator = Nothing

                Try
                    myEnumerator1 = ms.GetEnumerator()
                    ' The scan stops at a match. If none is found, the loop runs to the end and
                    ' oPosition holds the last ITEM# position seen, or the origin if there is no
                    ' ITEM# at all.
                    While myEnumerator1.MoveNext
                        Dim ent As Entity = CType(otrans.GetObject(myEnumerator1.Current, OpenMode.ForRead, False), Entity)
                        If TypeOf ent Is AttributeDefinition Then
                            oAttdef = ent
                            If oAttdef.Tag.ToUpper = PropInternalName.ToUpper Then
                                oAttdef.UpgradeOpen()
                                CType(oAttdef, DBText).TextString = (oText + " " + GetUnitsString(PropDisplayName)).Trim
                                CType(oAttdef, DBText).Height = TextHeight
                                oAttdef.Invisible = Not Visible
                                blnIsPropertyExists = True
                                Exit While
                            ElseIf oAttdef.Tag.ToUpper = "ITEM#".ToUpper Then
                                'Find the Position of Item#
                                oPosition = CType(oAttdef, DBText).Position
                            End If
                        End If
                    End While
                Finally
                    If Not myEnumerator1 Is Nothing Then
                        myEnumerator1.Dispose()
                    End If
                End Try

                If blnIsPropertyExists = False Then
                    oAttdef = New AttributeDefinition
                    oAttdef.Tag = PropInternalName
                    oAttdef.Visible = True
                    CType(oAttdef, DBText).TextString = (oText + " " + GetUnitsString(PropDisplayName)).Trim
                    ' The new text sits at ITEM#'s X and DistanceFromItemID below its Y, at Z = 0.
                    CType(oAttdef, DBText).Position = New Point3d(oPosition.X, oPosition.Y - DistanceFromItemID, 0.0)
                    CType(oAttdef, DBText).Height = TextHeight
                    ' GetLayer supplies the layer id inside this transaction.
                    oAttdef.LayerId = GetLayer(acDoc, otrans, "ISO_TEX_DES")
                    oAttdef.ColorIndex = 192
                    oAttdef.Preset = True
                    ms.AppendEntity(oAttdef)
                    otrans.AddNewlyCreatedDBObject(oAttdef, True)
                End If

                otrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                otrans.Abort()
                MsgBox(ex.Message)
            Finally
                otrans.Dispose()
            End Try

        End Using

    End Sub


    ''' <summary>
    ''' Rotates the first model-space attribute definition with the given tag (case ignored) by
    ''' RotationAngle degrees added to its current rotation. An unknown tag changes nothing.
    ''' </summary>
    Private Sub RotateDisplayText(ByVal RotationAngle As Double, ByVal PropertyName As String)
        Dim otrans As Transaction
        otrans = acDoc.Database.TransactionManager.StartTransaction()
        Dim oDocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
        oDocLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Dim bt As BlockTable
            bt = otrans.GetObject(acDoc.Database.BlockTableId, _
               OpenMode.ForRead, False)

            Dim ms As BlockTableRecord
            ms = otrans.GetObject(bt(BlockTableRecord.ModelSpace), _
                OpenMode.ForWrite, False)
            Dim myEnumerator As BlockTableRecordEnumerator = ms.GetEnumerator()
            Dim myEnumerator1 As BlockTableRecordEnumerator = Nothing

            Try
                myEnumerator1 = ms.GetEnumerator()
                While myEnumerator1.MoveNext
                    Dim objid As ObjectId = myEnumerator1.Current
                    Dim ent As Entity = CType(otrans.GetObject(objid, OpenMode.ForRead, False), Entity)
                    If TypeOf ent Is AttributeDefinition Then
                        Dim AttDef As AttributeDefinition = ent
                        If AttDef.Tag.ToUpper = PropertyName.ToUpper Then
                            CType(AttDef, DBObject).UpgradeOpen()
                            ' Degrees are converted to radians. For example, 90 adds π/2 ≈ 1.5708
                            ' to the rotation.
                            AttDef.Rotation = AttDef.Rotation + (System.Math.PI / 180) * RotationAngle
                            ' Recalculates the alignment point for the new rotation so that
                            ' justified text is placed correctly.
                            AttDef.AdjustAlignment(acDoc.Database)
                            Exit While
                        End If
                    End If
                End While
            Finally
                If Not myEnumerator1 Is Nothing Then
                    myEnumerator1.Dispose()
                End If
            End Try
            otrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            otrans.Abort()
        Finally
            acDoc.Editor.UpdateScreen()
            oDocLock.Dispose()
            otrans.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Rotates the selected property's text by +90 degrees, which is counter-clockwise.
    ''' </summary>
    Private Sub BtnRotateLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRotateLeft.Click
        If listProps.SelectedItem Is Nothing = False Then
            Dim InternalName As String
            InternalName = GetInternalName(listProps.SelectedItem)
            RotateDisplayText(90, InternalName)

        End If

    End Sub

    ''' <summary>
    ''' Rotates the selected property's text by −90 degrees, which is clockwise.
    ''' </summary>
    Private Sub BtnRotateRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRotateRight.Click
        If listProps.SelectedItem Is Nothing = False Then
            Dim InternalName As String
            InternalName = GetInternalName(listProps.SelectedItem)
            RotateDisplayText(-90, InternalName)

        End If
    End Sub

    ''' <summary>
    ''' Sets the buttons from whether the selected property already has a definition in the drawing.
    ''' When it has none, only Add is enabled here, and the rotate and delete buttons keep their
    ''' previous state.
    ''' </summary>
    Private Sub listProps_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles listProps.SelectedIndexChanged
        If listProps.SelectedItem Is Nothing = False Then
            Dim InternalName As String
            InternalName = GetInternalName(listProps.SelectedItem)
            Dim DisplayExists As Boolean = GetChildShape(InternalName)
            If DisplayExists = True Then
                BtnAddProp.Enabled = False
                BtnRotateRight.Enabled = True
                BtnRotateLeft.Enabled = True
                butDeleteProp.Enabled = True
            Else
                BtnAddProp.Enabled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True if model space holds an attribute definition with the given tag, ignoring case.
    ''' </summary>
    Private Function GetChildShape(ByVal InternalName As String) As Boolean
        Dim otrans As Transaction
        otrans = acDoc.Database.TransactionManager.StartTransaction()
        Dim oDocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
        oDocLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try


            Dim bt As BlockTable
            bt = otrans.GetObject(acDoc.Database.BlockTableId, _
               OpenMode.ForRead, False)
            Dim ms As BlockTableRecord
            ms = otrans.GetObject(bt(BlockTableRecord.ModelSpace), _
                OpenMode.ForWrite, False)
            Dim myEnumerator As BlockTableRecordEnumerator = ms.GetEnumerator()
            Dim myEnumerator1 As BlockTableRecordEnumerator = Nothing

            Try
                myEnumerator1 = ms.GetEnumerator()
                While myEnumerator1.MoveNext
                    Dim objid As ObjectId = myEnumerator1.Current
                    Dim ent As Entity = CType(otrans.GetObject(objid, OpenMode.ForRead, False), Entity)
                    If TypeOf ent Is AttributeDefinition Then
                        Dim AttDef As AttributeDefinition = ent
                        CType(AttDef, DBObject).UpgradeOpen()
                        If AttDef.Tag.ToUpper = InternalName.ToUpper Then
                            ' Returning inside the Try still runs both Finally blocks, so the
                            ' transaction is disposed without Commit and rolled back. Nothing here
                            ' needs saving.
                            Return True
                        End If
                    End If
                End While
            Finally
                If Not myEnumerator1 Is Nothing Then
                    myEnumerator1.Dispose()
                End If
            End Try
            otrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            otrans.Abort()
        Finally
            acDoc.Editor.UpdateScreen()
            oDocLock.Dispose()
            otrans.Dispose()
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Erases every attribute definition whose tag matches the selected property, ignoring case.
    ''' The loop does not stop at the first match, so duplicates are removed too.
    ''' </summary>
    Private Sub butDeleteProp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDeleteProp.Click
        If listProps.SelectedItem Is Nothing = False Then
            Dim otrans As Transaction
            otrans = acDoc.Database.TransactionManager.StartTransaction()
            Dim oDocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
            oDocLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Try
                Dim InternalName As String
                InternalName = GetInternalName(listProps.SelectedItem)

                Dim bt As BlockTable
                bt = otrans.GetObject(acDoc.Database.BlockTableId, _
                   OpenMode.ForRead, False)

                Dim ms As BlockTableRecord
                ms = otrans.GetObject(bt(BlockTableRecord.ModelSpace), _
                    OpenMode.ForWrite, False)
                Dim myEnumerator As BlockTableRecordEnumerator = ms.GetEnumerator()
                Dim myEnumerator1 As BlockTableRecordEnumerator = Nothing

                Try
                    myEnumerator1 = ms.GetEnumerator()
                    While myEnumerator1.MoveNext
                        Dim objid As ObjectId = myEnumerator1.Current
                        Dim ent As Entity = CType(otrans.GetObject(objid, OpenMode.ForRead, False), Entity)
                        If TypeOf ent Is AttributeDefinition Then
                            Dim AttDef As AttributeDefinition = ent
                            If AttDef.Tag.ToUpper = InternalName.ToUpper Then
                                CType(AttDef, DBObject).UpgradeOpen()
                                CType(AttDef, DBObject).Erase()
                            End If
                        End If
                    End While
                Finally
                    If Not myEnumerator1 Is Nothing Then
                        myEnumerator1.Dispose()
                    End If
                End Try
                otrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                otrans.Abort()
            Finally
                acDoc.Editor.UpdateScreen()
                oDocLock.Dispose()
                otrans.Dispose()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Takes focus when the mouse enters, so the modeless form gets keys such as Escape without a
    ''' click.
    ''' </summary>
    Private Sub FModifyMaster_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        If Me.Focused = False Then
            Me.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Positions the form once it is first shown.
    ''' </summary>
    Private Sub FModifyMaster_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub

    ''' <summary>
    ''' Closing the symbol drawing from AutoCAD closes the form as well, which runs FormClosed.
    ''' </summary>
    Private Sub acDoc_BeginDocumentClose(sender As Object, e As Autodesk.AutoCAD.ApplicationServices.DocumentBeginCloseEventArgs) Handles acDoc.BeginDocumentClose
        Me.Close()
    End Sub

    ''' <summary>
    ''' Columns 2 to 4 are combo columns. Their editing control is hooked so that each selection is
    ''' saved immediately, not when the edit ends.
    ''' </summary>
    Private Sub DataGridViewPorts_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles DataGridViewPorts.EditingControlShowing
        If DataGridViewPorts.CurrentCell.ColumnIndex = 2 Or DataGridViewPorts.CurrentCell.ColumnIndex = 3 Or DataGridViewPorts.CurrentCell.ColumnIndex = 4 Then
            Dim combo As ComboBox = e.Control
            If Not combo Is Nothing Then
                ' Remove an existing event-handler, if present, to avoid 
                ' adding multiple handlers when the editing control is reused.
                RemoveHandler combo.SelectedIndexChanged, _
                    New EventHandler(AddressOf ComboBox_SelectedIndexChanged)

                ' Add the event handler. 
                AddHandler combo.SelectedIndexChanged, _
                    New EventHandler(AddressOf ComboBox_SelectedIndexChanged)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves all rows on every combo selection. Choosing the localised "Electrical" makes cells 3
    ''' and 4 of the current row read-only, and any other choice makes them editable again.
    ''' </summary>
    Private Sub ComboBox_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim oCbo As ComboBox = TryCast(sender, ComboBox)
        If Not (oCbo.SelectedItem Is Nothing) Then
            SavePortName()
            If oCbo.SelectedItem = resManager.GetString("Electrical") Then
                DataGridViewPorts.CurrentRow.Cells(3).ReadOnly = True
                DataGridViewPorts.CurrentRow.Cells(4).ReadOnly = True
            Else
                DataGridViewPorts.CurrentRow.Cells(3).ReadOnly = False
                DataGridViewPorts.CurrentRow.Cells(4).ReadOnly = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows combo drop-down buttons only on the current row and hides them on all other rows, so
    ''' the combos look like plain text until their row is selected.
    ''' </summary>
    Private Sub DataGridViewPorts_SelectionChanged(sender As Object, e As EventArgs) Handles DataGridViewPorts.SelectionChanged
        If DataGridViewPorts.RowCount > 0 Then
            Dim oRow As DataGridViewRow
            oRow = DataGridViewPorts.CurrentRow
            For Each oRow In DataGridViewPorts.Rows
                If oRow.Index = DataGridViewPorts.CurrentRow.Index Then
                    CType(oRow.Cells("PortType"), DataGridViewComboBoxCell).DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
                    CType(oRow.Cells("ConnectionType"), DataGridViewComboBoxCell).DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
                    CType(oRow.Cells("ApplicationType"), DataGridViewComboBoxCell).DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
                Else
                    CType(oRow.Cells("PortType"), DataGridViewComboBoxCell).DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                    CType(oRow.Cells("ConnectionType"), DataGridViewComboBoxCell).DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                    CType(oRow.Cells("ApplicationType"), DataGridViewComboBoxCell).DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                End If
            Next
        End If
    End Sub

End Class
