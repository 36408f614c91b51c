' Edits a master subsystem drawing inside AutoCAD. On load, the form opens the drawing at
' mvrDwgPath, shows one of two solenoid text layers according to the naming style, and fills the
' ports grid. Saving closes and saves that drawing, then reopens it to render a preview image
' sized from the model-space extents, discards that copy, and stamps the symbol's modification
' date in its library database. The acDoc member carries the open document between these steps.
' cmdSave clears it before closing the form, so FormClosed, which discards any document still
' held, leaves the active drawing open.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows

Partial Friend Class FModifyMasterSubSys
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared by every instance of the form and used for all localized message and list texts.
    ''' Load, ProcessCmdKey and the Add...DGV methods read from it, so it must refer to an instance
    ''' before any of them runs.
    ''' </summary>
    Private Shared resManager As RenneRo.ResManager


    ''' <summary>
    ''' Order matters here: the edited drawing is saved and closed first, then SaveImage reopens the
    ''' same file from disk to build the preview, and only then is the library record updated and
    ''' the form closed.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
        If acDoc IsNot Nothing Then
            ' CloseAndSave is only attempted when no command is running. Otherwise, two Ctrl+C
            ' characters (Chr(3)) cancel the active command and a _CLOSE command is queued behind
            ' them.
            If acDoc.CommandInProgress = "" Then
                acDoc.CloseAndSave(mvrDwgPath)
            Else
                acDoc.SendStringToExecute(Chr(3) & Chr(3), True, False, False)
                acDoc.SendStringToExecute("_CLOSE ", True, False, False)

            End If
        End If
        Try
            ' Only AutoCAD runtime exceptions from building the preview are ignored, so a failed
            ' image does not stop the date update or the closing of the form. Other exception
            ' types still propagate.
            SaveImage()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
        Dim oSymbolLibDT As DataTable
        Dim oHydData As HyDrawCAD_DataInterface.HyDrawGenData
        Dim oSymbolLibData As HyDrawCAD_DataInterface.SymbolLibraryData
        Dim oCUtility As HyDrawCAD2021_Utility.CUtility
        Dim myMDBConnectString As String

        oHydData = New HyDrawCAD_DataInterface.HyDrawGenData
        ' The library's detail table must hold at least one row, because its first row supplies
        ' the database file name used just below.
        oSymbolLibDT = oHydData.GetLibraryDetail(mvrLibraryID)
        oHydData.Dispose()
        oHydData = Nothing

        oCUtility = New HyDrawCAD2021_Utility.CUtility
        ' The database path is built as the utility's subsystem data folder, then "\MenuData\",
        ' then the DataBaseName column of that first row.
        myMDBConnectString = oCUtility.SubSystemDataPath & "\MenuData\" & oSymbolLibDT.Rows(0).Item("DataBaseName")

        oCUtility.Dispose()
        oCUtility = Nothing
        oSymbolLibData = New HyDrawCAD_DataInterface.SymbolLibraryData(myMDBConnectString)
        ' Marks the symbol named strSymbolName as modified in that library database; each data
        ' object is disposed as soon as its single call is done.
        oSymbolLibData.UpdateDateModified(strSymbolName, False)
        oSymbolLibData.Dispose()
        oSymbolLibData = Nothing


        ' Copies the form's window state back to the window captured in Load.
        oWindow.WindowState = Me.WindowState

        ' SaveImage discarded the document it opened, so acDoc is repointed at whatever document
        ' is now active. That document is minimized and made current, and acDoc is then cleared so
        ' the FormClosed handler finds nothing to close or discard.
        acDoc = acDocMgr.MdiActiveDocument
        ClosedFrmGUI = True
        acDoc.Window.WindowState = Window.State.Minimized
        acDocMgr.CurrentDocument = acDoc
        acDoc = Nothing
        Me.Close()

    End Sub


    ''' <summary>
    ''' Runs when the form is disposed, after FormClosed, so cleanup happens on every way the form
    ''' goes away.
    ''' </summary>
    Private Sub FModifyMasterSubSys_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ReleasesMemory()
    End Sub

    ''' <summary>
    ''' Both branches do the same thing: a document still held in acDoc is discarded without saving,
    ''' or, if a command is running, that command is cancelled and a close is queued. After a normal
    ''' save acDoc is already Nothing, so only a cancelled or failed session reaches the discard.
    ''' </summary>
    Private Sub FModifyMasterSubSys_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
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

        ' Clearing myInstance lets a new form be created the next time the command is run.
        myInstance = Nothing
    End Sub

    ''' <summary>
    ''' Escape asks for confirmation and records the answer in two flags that are always opposite
    ''' each other: OK sets PressedESC, Cancel sets PressedESCANDCancel. The key is still passed to
    ''' the base handler either way.
    ''' </summary>
    Protected Overloads Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If msg.WParam.ToInt32 = Keys.Escape Then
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
    ''' Scales a size given at 96 DPI to the form's actual horizontal DPI. For example, 262 on a 144
    ''' DPI screen gives 262 * 1.5 = 393. With no form, the value is returned unchanged.
    ''' </summary>
    Public Shared Function ChangeDimValueAccordingToDPI(ByVal Value As Double, ByVal CurrentForm As System.Windows.Forms.Form) As Double
        Dim dNewValue As Double
        Try
            If CurrentForm IsNot Nothing Then
                Dim oGraphics As System.Drawing.Graphics = CurrentForm.CreateGraphics()
                Dim dScale As Double = oGraphics.DpiX / 96.0F
                dNewValue = Value * dScale
                oGraphics.Dispose()
            Else
                dNewValue = Value
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
        Return dNewValue
    End Function

    Private Sub FModifyMasterSubSys_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Splitter position, list height and form widths are design values at 96 DPI and are
        ' scaled before use.
        SplitContainer1.SplitterDistance = ChangeDimValueAccordingToDPI(262, Me)
        listProps.Height = ChangeDimValueAccordingToDPI(96, Me)
        ' The saved Expanded setting decides whether the second panel is shown. Expanded gives a
        ' 493-wide form with a "<<" button; collapsed gives a 270-wide form with ">>".
        If My.Settings.Expanded Then
            Me.butMax.Text = "<<"
            SplitContainer1.Panel2Collapsed = False
            Me.Width = ChangeDimValueAccordingToDPI(493, Me)
        Else
            Me.butMax.Text = ">>"
            SplitContainer1.Panel2Collapsed = True
            Me.Width = ChangeDimValueAccordingToDPI(270, Me) ' 270
        End If

        msgboxCap = resManager.GetString("EditMasterSubSystem")

        ' The document active before the drawing is opened is captured here. Its window state is
        ' mirrored onto the form and written back by cmdSave.
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        oWindow = acDoc.Window

        Me.WindowState = oWindow.WindowState
        'Dialog issue, may be bug in AutoCAD.Net, if Windows State is maximized, and user call open file overui dialog,
        'when the diaog closed,the AutoCAD window is resized. as parent form is maximized,so it will appear blank. it is bug about moving windows.
        'so we need to set WindowState = Normal to avoid it.
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal


        Try

            oHydSettings = HyDrawCAD2021_Utility.CUtility.ReadData(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)

            System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False

            ' A missing drawing file ends loading right away. acDoc is cleared first so FormClosed
            ' does not close the document that is currently active.
            If IO.File.Exists(mvrDwgPath) = False Then
                MsgBox(resManager.GetString("DrawingFileNotExistOrUsingEvalVersion"), MsgBoxStyle.OkOnly, msgboxCap)
                acDoc = Nothing
                Me.Close()
                Exit Sub
            End If
            Try
                acDocMgr = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager

                ' Opens the drawing for writing, since the second argument declines read-only
                ' mode, and queues a zoom to extents on it.
                acDoc = acDocMgr.Open(mvrDwgPath, False)

                '04/07/2008 for can't zoom extents by code when closeall
                acDoc.SendStringToExecute("_Zoom" & vbCr & "_E" & vbCr, True, False, False)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                MsgBox(resManager.GetString("UnableToOpenDrawing"), MsgBoxStyle.OkOnly, msgboxCap)
                acDoc = Nothing
                Me.Close()
                Exit Sub
            End Try

            ' Naming style 1 shows the EU solenoid text layer and hides the US one; any other
            ' value does the reverse. Missing layers are created by ChangeSolinoidLayer.
            If oHydSettings.SolinoidNamingStyle = 1 Then
                'MainlyEU
                Call ChangeSolinoidLayer("ISO_TEX_DES_EU", True)
                Call ChangeSolinoidLayer("ISO_TEX_DES_US", False)
            Else
                'MainlyUS
                Call ChangeSolinoidLayer("ISO_TEX_DES_EU", False)
                Call ChangeSolinoidLayer("ISO_TEX_DES_US", True)
            End If

            Readports(Application)

            ' With no ports read from the drawing, the grid is disabled rather than left empty but
            ' editable.
            If DataGridViewPorts.Rows.Count = 0 Then
                Me.DataGridViewPorts.Enabled = False
            End If

            ' Mono's grid, in EditOnEnter, begins editing the first row's cell as that row is added (Windows
            ' waits for the focus), before its name is loaded; the sort would commit that empty editor over
            ' the name, so the edit is dropped first.
            Me.DataGridViewPorts.CancelEdit()
            ' The grid is sorted by the NewName column. PageLoad is raised only after the grid is
            ' filled and sorted.
            Me.DataGridViewPorts.Sort(Me.DataGridViewPorts.Columns("NewName"), System.ComponentModel.ListSortDirection.Ascending)
            PageLoad = True

            SetControlState()
            LocadDisplayProperty()
            Me.DataGridViewPorts.ClearSelection()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Clears the list before adding, so repeated calls never duplicate entries. The item order
    ''' gives Internal the first position and External the second.
    ''' </summary>
    Private Sub AddPortTypeDGV()
        PortType.Items.Clear()

        PortType.Items.Add(resManager.GetString("Internal"))
        PortType.Items.Add(resManager.GetString("External"))

    End Sub

    ''' <summary>
    ''' Same clear-then-add pattern, with the three application types taken from the localized
    ''' resources.
    ''' </summary>
    Private Sub AddApplicationTypeDGV()
        ApplicationType.Items.Clear()

        ApplicationType.Items.Add(resManager.GetString("Hydraulic"))
        ApplicationType.Items.Add(resManager.GetString("Pneumatic"))
        ApplicationType.Items.Add(resManager.GetString("Electrical"))

    End Sub

    ''' <summary>
    ''' Unlike the other lists, these connection types are fixed English strings and are not
    ''' localized.
    ''' </summary>
    Private Sub AddConnectionTypeDGV()
        ConnectionType.Items.Clear()

        ConnectionType.Items.Add("Pressure")
        ConnectionType.Items.Add("Tank")
        ConnectionType.Items.Add("Pilot")
        ConnectionType.Items.Add("Drain")
        ConnectionType.Items.Add("Suction")

    End Sub

    ''' <summary>
    ''' Turns a layer on or off by name, creating it if absent. A new layer is yellow with a 0.25 mm
    ''' lineweight, and its on/off state is set before it is added. Works on whatever document acDoc
    ''' currently holds.
    ''' </summary>
    Private Sub ChangeSolinoidLayer(ByVal LayerName As String, ByVal IsVisible As Boolean)

        Dim acTrans As Transaction
        acTrans = acDoc.Database.TransactionManager.StartTransaction()

        ' The lock is taken after the transaction starts, and in the Finally block the transaction
        ' is disposed before the lock is released.
        Dim DocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = acDoc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Try
                Dim acLyrTbl As LayerTable
                Dim acLyrTblRec As LayerTableRecord

                Dim contined As Boolean
                contined = False

                acLyrTbl = acTrans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)

                ' Layer names are compared exactly as written. The first match is upgraded to
                ' write, switched, and the loop stops.
                For Each oId As ObjectId In acLyrTbl
                    acLyrTblRec = acTrans.GetObject(oId, OpenMode.ForRead)
                    If acLyrTblRec.Name = LayerName Then
                        contined = True
                        acLyrTblRec.UpgradeOpen()
                        acLyrTblRec.IsOff = Not IsVisible
                        Exit For
                    End If
                Next

                If contined = False Then

                    acLyrTbl.UpgradeOpen()

                    acLyrTblRec = New LayerTableRecord
                    acLyrTblRec.Name = LayerName
                    acLyrTblRec.Color = Colors.Color.FromColor(System.Drawing.Color.Yellow)
                    acLyrTblRec.LineWeight = LineWeight.LineWeight025
                    acLyrTblRec.IsOff = Not IsVisible

                    ' Add the new layer to the Layer table and the transaction
                    acLyrTbl.Add(acLyrTblRec)
                    acTrans.AddNewlyCreatedDBObject(acLyrTblRec, True)

                End If
                ' Commit happens only when the lookup or creation finished without an AutoCAD
                ' exception. Otherwise the transaction is aborted and the layer table is left as
                ' it was.
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
            End Try
        Finally
            acTrans.Dispose()
            DocLock.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reopens the saved drawing, prepares it for a preview, renders the image to mvrrGIFPath and
    ''' discards the document. Every edit made here, including port heights, hidden layers and
    ''' erased entities, affects only this copy and never reaches the file.
    ''' </summary>
    Private Sub SaveImage()
        acDoc = acDocMgr.Open(mvrDwgPath)
        ChangePortName()

        ' Both solenoid text layers are turned off, so neither naming style appears in the
        ' preview.
        Call ChangeSolinoidLayer("ISO_TEX_DES_EU", False)
        Call ChangeSolinoidLayer("ISO_TEX_DES_US", False)

        Dim acBlkTblRec As BlockTableRecord
        Dim acBlkTblRecEnumator As BlockTableRecordEnumerator
        Dim minimumPoint As Double()
        Dim maximumPoint As Double()
        minimumPoint = New Double(1) {}
        maximumPoint = New Double(1) {}

        Dim BackColr As Object
        Dim LineSmootGeo As Object

        Dim acTrans As Transaction
        acTrans = acDoc.Database.TransactionManager.StartTransaction()

        Dim DocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = acDoc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim acBlkTbl As BlockTable
        acBlkTbl = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
        acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

        acBlkTblRecEnumator = acBlkTblRec.GetEnumerator()

        Try
            ' Loop for each item in the block table record.

            Dim intital As Boolean
            intital = True
            ' One pass over model space removes attribute definitions and solenoid-tagged text,
            ' and grows a 2D bounding box over every other visible entity. Plain DBText that is
            ' not solenoid text is neither erased nor counted in the box.
            While acBlkTblRecEnumator.MoveNext()
                Dim entId As ObjectId = acBlkTblRecEnumator.Current
                Dim acEnt As Entity
                ' Get the object ID stored by the iterator.
                acEnt = acTrans.GetObject(entId, OpenMode.ForRead)

                If TypeOf acEnt Is AttributeDefinition Then
                    acEnt.UpgradeOpen()
                    acEnt.Erase()
                    Continue While
                ElseIf TypeOf acEnt Is DBText Then
                    If IsSolenoidTextEntity(acEnt) Then
                        acEnt.UpgradeOpen()
                        acEnt.Erase()
                        Continue While
                    End If
                Else
                    If acEnt.Visible = True Then
                        Dim oExtents As Extents3d
                        oExtents = acEnt.GeometricExtents
                        ' The first counted entity sets the box outright. Later ones only widen
                        ' it, so the box always covers every counted entity.
                        If intital = True Then
                            minimumPoint(0) = oExtents.MinPoint.X
                            minimumPoint(1) = oExtents.MinPoint.Y
                            maximumPoint(0) = oExtents.MaxPoint.X
                            maximumPoint(1) = oExtents.MaxPoint.Y
                            intital = False
                        Else
                            If oExtents.MinPoint.X <= minimumPoint(0) Then
                                minimumPoint(0) = oExtents.MinPoint.X
                            End If
                            If oExtents.MinPoint.Y <= minimumPoint(1) Then
                                minimumPoint(1) = oExtents.MinPoint.Y
                            End If

                            If oExtents.MaxPoint.X >= maximumPoint(0) Then
                                maximumPoint(0) = oExtents.MaxPoint.X
                            End If
                            If oExtents.MaxPoint.Y >= maximumPoint(1) Then
                                maximumPoint(1) = oExtents.MaxPoint.Y
                            End If
                        End If


                    End If
                End If
            End While
            acTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
        Finally
            DocLock.Dispose()
            acTrans.Dispose()
        End Try

        ChangeSymbolToNonColor(acDoc)
        acDoc.Editor.Regen()


        Dim imageWidth As UInteger
        Dim imageHeight As UInteger
        ' With nothing counted, both points stay at zero, giving 0 by 0. After the rules below,
        ' that becomes 116 by 40.
        imageWidth = System.Math.Abs(maximumPoint(0) - minimumPoint(0))
        imageHeight = System.Math.Abs(maximumPoint(1) - minimumPoint(1))

        ' Drawing extents are scaled by 3.9 to pixels. Example: extents of 100 by 40 units give
        ' 390 by 156; the width is over 256, so the height becomes 156 * 256 / 390 = 102.4,
        ' stored as 102, and the width becomes 256.
        imageWidth = CUInt(imageWidth * 3.9)
        imageHeight = CUInt(imageHeight * 3.9)

        ' Widths are capped at 256 with the height scaled in proportion, or raised to at least 116
        ' with the height left unchanged.
        If imageWidth > 256 Then
            imageHeight = imageHeight * 256 / imageWidth
            imageWidth = 256
        ElseIf imageWidth < 116 Then
            imageWidth = 116
        End If

        'Resize image height as least as 40 as the installed part can not display the text otherwise
        If imageHeight < 40 Then
            imageHeight = 40
        End If
        Dim oldpreferences As UInteger
        Try
            ' Model background is forced to white for the render, and the old value is kept for
            ' restoring. Failures on either side are ignored.
            oldpreferences = Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor
            Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor = Convert.ToUInt32(System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.White))
        Catch ex As System.Exception

        End Try

        ' HQGEOM is turned off only when it was 1, and line smoothing is always turned off. Both
        ' are restored to their earlier values right after CreateImage.
        BackColr = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("HQGEOM")
        If BackColr = 1 Then
            Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("HQGEOM", 0)
        End If

        LineSmootGeo = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("LINESMOOTHING")
        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("LINESMOOTHING", 0)

        CreateImage(acDoc, mvrrGIFPath, imageWidth, imageHeight)

        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("LINESMOOTHING", LineSmootGeo)
        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("HQGEOM", BackColr)
        Try
            Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor = oldpreferences
        Catch ex As System.Exception

        End Try

        ' Discarding rather than saving keeps the preview edits out of the drawing on disk.
        acDoc.CloseAndDiscard()

    End Sub

    ''' <summary>
    ''' Returns True when the text carries extended data under a registered application whose name
    ''' contains "ID" or "Function", and that application's data can be read back. Text without
    ''' XData, or with only other application names, returns False. For example, an application
    ''' named "PART_ID" with data attached makes this return True.
    ''' </summary>
    Private Function IsSolenoidTextEntity(blkEntity As DBText) As Boolean
        Dim rb As ResultBuffer

        If blkEntity.XData IsNot Nothing Then
            rb = blkEntity.XData

            For Each tv As TypedValue In rb
                If tv.TypeCode = DxfCode.ExtendedDataRegAppName Then
                    If tv.Value.ToString.Contains("ID") Then
                        Dim xdataApps As ResultBuffer = blkEntity.GetXDataForApplication(tv.Value.ToString)
                        If xdataApps IsNot Nothing Then
                            Return True
                        End If
                    End If

                    If tv.Value.ToString.Contains("Function") Then
                        Dim xdataApps As ResultBuffer = blkEntity.GetXDataForApplication(tv.Value.ToString)
                        If xdataApps IsNot Nothing Then
                            Return True
                        End If
                    End If
                End If
            Next

        End If

        Return False
    End Function

    ''' <summary>
    ''' Sets the height of every PORT_NAME attribute on "PORT" block references in model space to
    ''' 2.0. The block name is compared case-insensitively; the tag is compared exactly as written.
    ''' </summary>
    Private Sub ChangePortName()
        Try
            ' The lock is taken before the transaction here, and the outer Try also catches an
            ' AutoCAD exception thrown while locking, so a failure just leaves the port heights
            ' unchanged.
            Dim DocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = acDoc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

            Dim acTrans As Transaction
            acTrans = acDoc.Database.TransactionManager.StartTransaction()

            Try
                Dim iblkTblRec As BlockTableRecord
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)

                iblkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)

                Dim acBlkTblRecEnumator As BlockTableRecordEnumerator
                acBlkTblRecEnumator = iblkTblRec.GetEnumerator()

                While acBlkTblRecEnumator.MoveNext()
                    Dim prmDBObject As DBObject = acTrans.GetObject(acBlkTblRecEnumator.Current, OpenMode.ForRead)

                    If TypeOf prmDBObject Is BlockReference Then
                        Dim prmReference As BlockReference = prmDBObject

                        If prmReference.Name.ToUpper = "PORT" Then
                            Dim acAttCol As AttributeCollection
                            Dim acAttRef As AttributeReference

                            acAttCol = prmReference.AttributeCollection

                            Dim iCount As Integer
                            For iCount = 0 To acAttCol.Count - 1
                                acAttRef = acTrans.GetObject(acAttCol(iCount), OpenMode.ForRead)
                                If acAttRef.Tag = "PORT_NAME" Then
                                    acAttRef.UpgradeOpen()
                                    acAttRef.Height = 2.0
                                End If
                            Next
                        End If
                    End If

                End While
                ' All height changes are committed together; an AutoCAD exception part way through
                ' aborts the transaction and undoes every change.
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
            Finally
                DocLock.Dispose()
                acTrans.Dispose()
            End Try

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Sub
End Class
