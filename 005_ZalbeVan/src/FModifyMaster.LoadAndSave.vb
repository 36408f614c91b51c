' Opens a symbol drawing for editing beside a form, then saves it and renders a preview image of
' it. On load, settings are read from the active drawing and `oWindow` keeps that drawing's
' window. The symbol file at `MModifySymbol.mvrDwgPath` is then opened, one of the two solenoid
' text layers is shown, and all entities are shifted so `INSBASE` becomes the origin before the
' port grid and solenoid data are loaded. On save, the drawing is closed with changes, reopened by
' `SaveImage` to strip texts and capture an image, and discarded again; then the library's
' modified date is updated and the form closes. `acDoc`, `acDocMgr` and `ClosedFrmGUI` are shared
' across handlers, and `FormClosed` discards whatever drawing `acDoc` still references, so `acDoc`
' must be cleared when it points at a drawing that must stay open.
Imports System.ComponentModel
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Windows
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD2021_Utility.Settings
Imports RenneRo

Partial Friend Class FModifyMaster
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Solenoid edits are pushed into the drawing before it is closed, and the close must come
    ''' before `SaveImage`, which reopens the same file from disk to build the preview.
    ''' </summary>
    Private Sub cmdSave_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdSave.Click
        UpdateSolenoid()

        If acDoc IsNot Nothing Then
            ' With a command running, `CloseAndSave` is not called; instead the two Chr(3)
            ' characters cancel the command and `_CLOSE` is queued to run after it.
            If acDoc.CommandInProgress = "" Then
                acDoc.CloseAndSave(MModifySymbol.mvrDwgPath)
            Else
                acDoc.SendStringToExecute(Chr(3) & Chr(3), True, False, False)
                acDoc.SendStringToExecute("_CLOSE ", True, False, False)
            End If
        End If

        ' AutoCAD errors while building the preview are swallowed, so the library date update and
        ' the form close still run.
        Try

            Call SaveImage()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

        Dim mvdt As System.Data.DataTable
        Dim objSymbolLibraryData As SymbolLibraryData
        Dim oSymbol As HyDrawGenData
        oSymbol = New HyDrawGenData
        ' The library detail table must hold at least one row; `Rows(0)` throws on an empty
        ' result. Example: `SymbolLibraryPath` "D:\Libs", LibraryName "Hyd", DataBaseName
        ' "Sym.mdb" gives "D:\Libs\Hyd\MenuData\Sym.mdb".
        mvdt = oSymbol.GetLibraryDetail(MModifySymbol.mvrLibraryID)
        oSymbol.Dispose()
        oSymbol = Nothing

        Dim mvrLibraryDataPath As String
        Dim oUtility As New HyDrawCAD2021_Utility.CUtility
        mvrLibraryDataPath = oUtility.SymbolLibraryPath & "\" & mvdt.Rows(0).Item("LibraryName") & "\MenuData\" & mvdt.Rows(0).Item("DataBaseName")
        oUtility = Nothing
        objSymbolLibraryData = New SymbolLibraryData(mvrLibraryDataPath)
        Call objSymbolLibraryData.UpdateDateModified(MModifySymbol.strSymbolName, False)
        objSymbolLibraryData.Dispose()
        objSymbolLibraryData = Nothing

        ' `oWindow` is the window of the drawing that was active when the form loaded, so that
        ' drawing gets back the form's window state.
        oWindow.WindowState = Me.WindowState

        ' The symbol drawing is closed by now, so the active document is the user's own drawing
        ' again.
        acDoc = acDocMgr.MdiActiveDocument

        ' The flag is set before `Me.Close` so `FormClosed` sees it.
        ClosedFrmGUI = True
        acDoc.Window.WindowState = Window.State.Minimized
        acDocMgr.CurrentDocument = acDoc
        ' Clearing `acDoc` keeps `FormClosed` from closing the user's active drawing fetched just
        ' above.
        acDoc = Nothing
        Me.Close()
    End Sub
    ''' <summary>
    ''' Runs after `FormClosed`, once the form's resources are released.
    ''' </summary>
    Private Sub FModifyMaster_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        Call ReleasesMemory()
    End Sub

    Private Sub FModifyMaster_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Whether or not `ClosedFrmGUI` is set, any drawing still held in `acDoc` is discarded,
        ' queuing `_Close` after a cancel if a command is running; errors are ignored so the form
        ' still finishes closing.
        Try
            If ClosedFrmGUI = True Then
                If acDoc IsNot Nothing Then
                    If acDoc.CommandInProgress = "" Then
                        acDoc.CloseAndDiscard()
                    Else
                        acDoc.SendStringToExecute(Chr(3) & Chr(3), True, False, False)
                        acDoc.SendStringToExecute("_Close ", True, False, False)
                    End If
                End If
            Else
                If acDoc IsNot Nothing Then
                    If acDoc.CommandInProgress = "" Then
                        acDoc.CloseAndDiscard()
                    Else
                        acDoc.SendStringToExecute(Chr(3) & Chr(3), True, False, False)
                        acDoc.SendStringToExecute("_Close ", True, False, False)
                    End If
                End If
            End If

        Catch ex As System.Exception

        End Try

        ' Clearing the instance lets a fresh form be created next time.
        myInstance = Nothing
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        ' Escape is detected from the message's `WParam`; the user's answer is recorded in
        ' `PressedESC` or `PressedESCANDCancel` for other handlers, and the key is still passed to
        ' the base handler either way.
        If msg.WParam.ToInt32() = CInt(Keys.Escape) Then
            If MsgBox(resManager.GetString("AreYouSureYouWantToClose"), vbOKCancel, msgboxCap) = vbOK Then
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
    ''' Scales a 96-DPI design value by the form's horizontal DPI. Example: 262 at 144 DPI gives 262
    ''' × 1.5 = 393. A null form returns the value unchanged, and if an AutoCAD exception is caught
    ''' the result is left at 0.
    ''' </summary>
    Public Shared Function ChangeDimValueAccordingToDPI(Value As Double, CurrentForm As Form) As Double
        Try
            If CurrentForm IsNot Nothing Then
                Dim grfx As Graphics = CurrentForm.CreateGraphics
                Dim dpiX As Double = grfx.DpiX / 96

                ChangeDimValueAccordingToDPI = Value * dpiX
                grfx.Dispose()
            Else
                ChangeDimValueAccordingToDPI = Value
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Function

    Private Sub FModifyMaster_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load

        ToolTip1.SetToolTip(Me.BtnAddSol, resManager.GetString("AddNewSolenoid"))
        ToolTip1.SetToolTip(Me.butAddUpdateSolInfo, resManager.GetString("AddOrUpdateSolenoidInformation"))

        Dim grafx As Graphics = Me.CreateGraphics

        ' The Double result is rounded when assigned to the integer properties, so 82 at 120 DPI
        ' becomes 102.5, which rounds to 102.
        SplitContainer1.SplitterDistance = ChangeDimValueAccordingToDPI(262, Me)
        listProps.Height = ChangeDimValueAccordingToDPI(82, Me)

        ' The saved `Expanded` setting decides whether the second panel shows and which design
        ' width, 493 or 270, the form takes.
        With My.Settings
            If .Expanded = True Then
                butMax.Text = "<<"
                SplitContainer1.Panel2Collapsed = False
                Me.Width = ChangeDimValueAccordingToDPI(493, Me)
            Else
                butMax.Text = ">>"
                SplitContainer1.Panel2Collapsed = True
                Me.Width = ChangeDimValueAccordingToDPI(270, Me)
            End If
        End With
        grafx.Dispose()

        msgboxCap = resManager.GetString("EditSymbol")

        ' Captured before the symbol drawing is opened, so `oWindow` and the settings below come
        ' from the user's drawing.
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        oWindow = acDoc.Window
        Me.WindowState = oWindow.WindowState
        Me.WindowState = FormWindowState.Normal

        Try
            oHydSettings = HyDrawCAD2021_Utility.CUtility.ReadData(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
            CheckForIllegalCrossThreadCalls = False

            ' With no file, `acDoc` is cleared so a later `FormClosed` will not discard the user's
            ' drawing, and the form stays open without a drawing.
            If Not System.IO.File.Exists(MModifySymbol.mvrDwgPath) Then
                MsgBox(resManager.GetString("DrawingFileNotExistOrUsingEvalVersion"), vbOKOnly, msgboxCap)
                acDoc = Nothing
                Exit Sub
            End If

            Try
                acDocMgr = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager

                ' The second argument opens the file for writing; zoom-extents is queued to run
                ' once the drawing is active.
                acDoc = acDocMgr.Open(MModifySymbol.mvrDwgPath, False)
                acDoc.SendStringToExecute("_Zoom" & vbCr & "_E" & vbCr, True, False, False)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' `acDoc` is cleared before `Me.Close` so `FormClosed` does not discard the
                ' still-active user drawing.
                MsgBox(resManager.GetString("UnableToOpenDrawing"), vbOKOnly, msgboxCap)
                acDoc = Nothing
                Me.Close()
                Exit Sub
            End Try

            ' Exactly one of the two solenoid text layers is left on, chosen by the naming style;
            ' either layer is created if missing.
            If oHydSettings.SolinoidNamingStyle = EnumSolenoidNamingStyle.kEurope Then
                ChangeSolinoidLayer("ISO_TEX_DES_EU", True)
                ChangeSolinoidLayer("ISO_TEX_DES_US", False)
            Else
                ChangeSolinoidLayer("ISO_TEX_DES_EU", False)
                ChangeSolinoidLayer("ISO_TEX_DES_US", True)
            End If

            ' Needs `acDoc` to be the symbol drawing, so it must follow the open above.
            MoveAllEntitytoOrigin()

            Readports(Application)

            ' An empty port list leaves the grid disabled.
            If DataGridViewPorts.Rows.Count = 0 Then
                DataGridViewPorts.Enabled = False
            End If


            ' Mono's grid, in EditOnEnter, begins editing the first row's cell as that row is added (Windows
            ' waits for the focus), before its name is loaded; the sort would commit that empty editor over
            ' the name, so the edit is dropped first.
            DataGridViewPorts.CancelEdit()
            ' Ports are shown sorted by their new name, ascending.
            DataGridViewPorts.Sort(DataGridViewPorts.Columns.Item("NewName"), ListSortDirection.Ascending)

            PageLoad = True

            LoadSolenoidInfo()
            LocadDisplayProperty()

            ' Leaves no row selected after loading.
            DataGridViewPorts.ClearSelection()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shifts every entity by the vector from `INSBASE` to the origin, then resets `INSBASE` to the
    ''' origin. Example: `INSBASE` (10,5,0) gives (-10,-5,0), so a point at (12,7) moves to (2,2).
    ''' Nothing happens when `INSBASE` is already the origin.
    ''' </summary>
    Private Sub MoveAllEntitytoOrigin()
        Dim Result As PromptSelectionResult
        Dim objSS As SelectionSet
        Dim ssIds() As ObjectId
        Dim ed As Editor = acDoc.Editor
        Dim acTrans As Transaction
        Dim objEnt As Entity
        Dim ObjId As ObjectId

        Dim PanelKeypoint As Point3d

        PanelKeypoint = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("INSBASE")

        Dim StartPoint As Point3d = PanelKeypoint
        If StartPoint.IsEqualTo(Point3d.Origin) Then
            Exit Sub
        Else
            Dim LastPoint As New Point3d(0, 0, 0)

            ' Selection covers what `SelectAll` returns, and an empty or failed selection moves
            ' nothing.
            Result = ed.SelectAll()

            If Result.Status = PromptStatus.OK Then
                objSS = Result.Value()
                ssIds = Result.Value.GetObjectIds()

                If ssIds.Length > 0 Then

                    Dim mTransform As Matrix3d = Matrix3d.Displacement(StartPoint.GetVectorTo(LastPoint))
                    acTrans = acDoc.Database.TransactionManager.StartTransaction()
                    ' An AutoCAD error aborts the transaction, so no entity is moved, yet
                    ' `INSBASE` is still reset below.
                    Try

                        For Each ObjId In ssIds
                            objEnt = acTrans.GetObject(ObjId, OpenMode.ForWrite)
                            objEnt.TransformBy(mTransform)
                        Next

                        acTrans.Commit()
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        acTrans.Abort()
                    Finally
                        acTrans.Dispose()
                    End Try
                End If
            End If

            ' Runs whether or not entities were moved.
            Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("INSBASE", LastPoint)
        End If
    End Sub
    ''' <summary>
    ''' Builds seven columns: a hidden ID, two text name columns, three combo columns and an unnamed
    ''' button column. Among columns sized by Fill, width is shared by `FillWeight`; NewName and
    ''' OtherName alone would split about 48% to 52%.
    ''' </summary>
    Private Sub AddColumnsToDGV()
        Dim nColumn As New DataGridViewColumn
        nColumn = New DataGridViewTextBoxColumn
        With nColumn
            .Name = "ID"
            .HeaderText = "ID"
            .Visible = False
            .FillWeight = 100.0
        End With
        DataGridViewPorts.Columns.Add(nColumn)

        nColumn = New DataGridViewTextBoxColumn
        With nColumn
            .Name = "NewName"
            .HeaderText = "Name"
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .MinimumWidth = 5
            .Width = 60
            .FillWeight = 64.84334
        End With
        DataGridViewPorts.Columns.Add(nColumn)

        nColumn = New DataGridViewTextBoxColumn
        With nColumn
            .Name = "OtherName"
            .HeaderText = "Other Name"
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .MinimumWidth = 5
            .Width = 60
            .FillWeight = 70.0
        End With
        DataGridViewPorts.Columns.Add(nColumn)

        Dim portTypeColumn = New DataGridViewComboBoxColumn()
        With portTypeColumn
            .Name = "PortType"
            .HeaderText = "Port type"
            .MinimumWidth = 5
            .Width = 65
            .DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
            .FillWeight = 64.84334
        End With
        DataGridViewPorts.Columns.Add(portTypeColumn)


        portTypeColumn = New DataGridViewComboBoxColumn()
        With portTypeColumn
            .Name = "ConnectionType"
            .HeaderText = "Connection type"
            .MinimumWidth = 5
            .Width = 80
            .DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
            .FillWeight = 64.84334
        End With
        DataGridViewPorts.Columns.Add(portTypeColumn)


        portTypeColumn = New DataGridViewComboBoxColumn()
        With portTypeColumn
            .Name = "ApplicationType"
            .HeaderText = "Application"
            .MinimumWidth = 5
            .Width = 85
            .DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
            .FillWeight = 64.84334
        End With
        DataGridViewPorts.Columns.Add(portTypeColumn)

        nColumn = New DataGridViewButtonColumn
        With nColumn
            .MinimumWidth = 5
            .Width = 30
            .FillWeight = 100.0
        End With
        DataGridViewPorts.Columns.Add(nColumn)

        DataGridViewPorts.RowHeadersVisible = False
        ' In `EditOnEnter`, a cell starts editing as soon as it gets focus.
        DataGridViewPorts.EditMode = DataGridViewEditMode.EditOnEnter
    End Sub

    Private Sub AddPortTypeDGV()
        ' The list is cleared first, so repeated calls do not duplicate items, and the items are
        ' localized through `resManager`.
        PortType.Items.Clear()
        PortType.Items.Add(resManager.GetString("Internal"))
        PortType.Items.Add(resManager.GetString("External"))
    End Sub
    Private Sub AddApplicationTypeDGV()
        ApplicationType.Items.Clear()
        ApplicationType.Items.Add(resManager.GetString("Hydraulic"))
        ApplicationType.Items.Add(resManager.GetString("Pneumatic"))
        ApplicationType.Items.Add(resManager.GetString("Electrical"))
    End Sub
    Private Sub AddConnectionTypeDGV()
        ConnectionType.Items.Clear()
        ' Connection types are literal strings, unlike the localized port and application types.
        ConnectionType.Items.Add("Pressure")
        ConnectionType.Items.Add("Tank")
        ConnectionType.Items.Add("Pilot")
        ConnectionType.Items.Add("Drain")
        ConnectionType.Items.Add("Suction")
    End Sub

    ''' <summary>
    ''' Sets the named layer's off state to the opposite of `IsVisible`, creating the layer as
    ''' yellow with a 0.25 lineweight if no layer of that name exists. Any AutoCAD error aborts the
    ''' transaction, and the lock and transaction are always released.
    ''' </summary>
    Private Sub ChangeSolinoidLayer(LayerName As String, IsVisible As Boolean)
        Dim acTrans As Transaction
        acTrans = acDoc.Database.TransactionManager.StartTransaction()
        Dim acLocDoc As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim it As SymbolTableEnumerator
        Try
            Dim acLyTbl As LayerTable
            Dim Exists As Boolean
            Exists = False
            acLyTbl = acTrans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)
            Dim acLyTblRec As LayerTableRecord
            Try
                it = acLyTbl.GetEnumerator
                Dim nId As ObjectId
                ' Stops at the first layer whose name matches exactly.
                While it.MoveNext
                    nId = it.Current
                    acLyTblRec = acTrans.GetObject(nId, OpenMode.ForRead)
                    If acLyTblRec.Name = LayerName Then
                        Exists = True
                        acLyTblRec.UpgradeOpen()
                        acLyTblRec.IsOff = Not IsVisible
                        Exit While
                    End If
                End While
            Finally
                If it IsNot Nothing Then
                    it.Dispose()
                End If
            End Try
            If Exists = False Then
                acLyTbl.UpgradeOpen()
                acLyTblRec = New LayerTableRecord()
                acLyTblRec.Name = LayerName
                acLyTblRec.Color = Autodesk.AutoCAD.Colors.Color.FromColor(System.Drawing.Color.Yellow)
                acLyTblRec.LineWeight = LineWeight.LineWeight025
                acLyTblRec.IsOff = Not IsVisible
                acLyTbl.Add(acLyTblRec)
                acTrans.AddNewlyCreatedDBObject(acLyTblRec, True)
            End If
            acTrans.Commit()
        Catch generatedExceptionName As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
            acLocDoc.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reopens the saved symbol file and hides both solenoid text layers. It erases attribute
    ''' definitions and solenoid-tagged texts, and gathers the 2D bounding box of the remaining
    ''' visible entities to size and capture the preview. The drawing is discarded afterwards, so
    ''' none of these edits reach the file.
    ''' </summary>
    Private Sub SaveImage()
        Dim bkColor As UInt32
        acDoc = acDocMgr.Open(MModifySymbol.mvrDwgPath)
        ChangePortName()

        ChangeSolinoidLayer("ISO_TEX_DES_EU", False)
        ChangeSolinoidLayer("ISO_TEX_DES_US", False)

        Dim MinPt(1), MaxPt(1) As Double
        Dim acTrans As Transaction
        acTrans = acDoc.Database.TransactionManager.StartTransaction()
        Dim acLocDoc As DocumentLock
        Dim BlkTblRcd As BlockTableRecord
        Dim BlkTblRcdEnum As BlockTableRecordEnumerator
        Dim blTable As BlockTable
        acLocDoc = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        blTable = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
        BlkTblRcd = acTrans.GetObject(blTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
        BlkTblRcdEnum = BlkTblRcd.GetEnumerator()
        Try
            Dim FirstTime As Boolean = True
            Do While BlkTblRcdEnum.MoveNext()
                Dim ent As Entity = acTrans.GetObject(BlkTblRcdEnum.Current, OpenMode.ForRead)

                If TypeOf (ent) Is AttributeDefinition Then
                    ent.UpgradeOpen()
                    ent.Erase()
                ElseIf TypeOf (ent) Is DBText Then
                    If IsSolenoidTextEntity(ent) Then
                        ent.UpgradeOpen()
                        ent.Erase()
                    End If
                ElseIf ent.Visible Then
                    Dim entExtents As Extents3d = ent.GeometricExtents
                    ' The first visible entity seeds the box. If none is visible, both corners
                    ' stay 0, and the size below falls to the 116 by 40 minimum.
                    If FirstTime Then
                        MinPt(0) = entExtents.MinPoint.X
                        MinPt(1) = entExtents.MinPoint.Y
                        MaxPt(0) = entExtents.MaxPoint.X
                        MaxPt(1) = entExtents.MaxPoint.Y
                        FirstTime = False
                    Else
                        If entExtents.MinPoint.X <= MinPt(0) Then MinPt(0) = entExtents.MinPoint.X
                        If entExtents.MinPoint.Y <= MinPt(1) Then MinPt(1) = entExtents.MinPoint.Y
                        If entExtents.MaxPoint.X >= MaxPt(0) Then MaxPt(0) = entExtents.MaxPoint.X
                        If entExtents.MaxPoint.Y >= MaxPt(1) Then MaxPt(1) = entExtents.MaxPoint.Y
                    End If
                End If
            Loop
            acTrans.Commit()
        Catch generatedExceptionName As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
        Finally
            acLocDoc.Dispose()
            acTrans.Dispose()
        End Try

        MModifySymbol.ChangeSymbolToNonColor(acDoc)
        acDoc.Editor.Regen()
        ' The extents span is rounded into unsigned integers, scaled by 3.9 and rounded again.
        ' Example: 100 by 30 gives 390 by 117; width over 256 rescales height to 117·256/390 =
        ' 76.8, rounding to 77, with width 256.
        Dim Width As UInteger = Math.Abs(MaxPt(0) - MinPt(0))
        Dim Height As UInteger = Math.Abs(MaxPt(1) - MinPt(1))
        Width *= 3.9
        Height *= 3.9
        If Width > 256 Then
            Height = CUInt((Height * 256) / Width)
            Width = 256
        ElseIf Width < 116 Then
            Width = 116
        End If

        If Height < 40 Then Height = 40

        Try
            ' The model background is set to white for the capture and restored afterwards;
            ' failures reading or setting it are ignored.
            bkColor = Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor
            Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor = Convert.ToUInt32(ColorTranslator.ToOle(System.Drawing.Color.White))
        Catch ex As System.Exception
        End Try

        ' `HQGEOM` is changed only when it reads 1, while `LINESMOOTHING` is always set to 0; both
        ' get back the values read here once the capture is done.
        Dim GEOMvalue = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("HQGEOM")
        If GEOMvalue = 1 Then
            Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("HQGEOM", 0)
        End If

        Dim Linesmoothingvalue = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("LINESMOOTHING")

        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("LINESMOOTHING", 0)

        ' The preview is written to `mvrrGIFPath` at the computed width and height.
        MModifySymbol.CaptureImage(acDoc, MModifySymbol.mvrrGIFPath, Width, Height, Me)

        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("LINESMOOTHING", Linesmoothingvalue)

        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("HQGEOM", GEOMvalue)
        Try
            Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor = bkColor
        Catch ex As System.Exception
        End Try

        ' Discarding keeps the erased texts, hidden layers and colour changes out of the saved
        ' drawing.
        acDoc.CloseAndDiscard()
    End Sub
    ''' <summary>
    ''' True when the text has XData whose registered application name contains "ID" or "Function"
    ''' and data can be read back for that name. The match is a plain substring test, so a name like
    ''' "VALID" also counts. Null XData returns False.
    ''' </summary>
    Private Function IsSolenoidTextEntity(ByVal blkEntity As DBText) As Boolean
        If blkEntity.XData IsNot Nothing Then
            For Each arg As TypedValue In blkEntity.XData
                If arg.TypeCode = DxfCode.ExtendedDataRegAppName Then     ' Application Name
                    If arg.Value.ToString.Contains("ID") Then
                        Dim objResBuff As ResultBuffer = blkEntity.GetXDataForApplication(arg.Value.ToString)
                        If objResBuff IsNot Nothing Then
                            Return True
                        End If
                    End If
                    If arg.Value.ToString.Contains("Function") Then
                        Dim objResBuff As ResultBuffer = blkEntity.GetXDataForApplication(arg.Value.ToString)
                        If objResBuff IsNot Nothing Then
                            Return True
                        End If
                    End If
                End If
            Next
        End If
        Return False
    End Function


End Class
