' Checks a schematic drawing for unconnected symbol ports and external ports, and marks each
' finding with an error dot entity tagged with the "SchematicCheckErrorDot" application name. The
' Run button collects the selection, builds the report, then checks symbol connections and
' unconnected lines. If any dot exists, a background worker makes the Clear Dots button blink.
' Clearing erases every tagged entity. Several methods share the form-level oDoc, oSymbolproperty
' and BlkRefCollection, so BtnRun_Click must set them before the checks run.
Imports RenneRo
Imports Autodesk.AutoCAD.Internal
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD_ObjectsManager
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices.Marshal

Partial Public Class SchematicCheck
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Looks up the entity's model item by its handle value, as text, in the active HyDraw system,
    ''' so items already known there are reused. Otherwise it builds a new item and fills it with
    ''' ReadData: a Port for a block reference that is a port symbol when port checking is on, a
    ''' Component for any other block reference, and an Envelope for every other entity. The result
    ''' is also left in mvarComponent.
    ''' </summary>
    Private Function AddComponent(ByVal oEntity As Entity) As Object
        mvarComponent = New Object
        mvarComponent = HyDrawCAD_ObjectsManager.HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(oEntity.Handle.Value.ToString)
        If mvarComponent Is Nothing Then
            If TypeOf oEntity Is BlockReference Then
                If ChkPorts.Checked AndAlso oSymbolproperty.IsPortSymbol(oEntity) Then
                    mvarComponent = New HyDrawSystem.Port
                Else
                    mvarComponent = New HyDrawSystem.Component
                End If
            Else
                mvarComponent = New HyDrawSystem.Envelope
            End If
            oSymbolproperty.ReadData(oEntity, mvarComponent)
        End If
        Return mvarComponent
    End Function

    ''' <summary>
    ''' Builds a closed four-vertex rectangle with zero widths and bulges, counterclockwise from the
    ''' minimum corner. The polyline is not added to any database here.
    ''' </summary>
    Function CreateBoundary(ByVal Extents As Extents3d) As Polyline

        Dim pLine As New Polyline
        pLine.SetDatabaseDefaults()
        pLine.AddVertexAt(0, New Point2d(Extents.MinPoint.X, Extents.MinPoint.Y), 0, 0, 0)
        pLine.AddVertexAt(1, New Point2d(Extents.MaxPoint.X, Extents.MinPoint.Y), 0, 0, 0)
        pLine.AddVertexAt(2, New Point2d(Extents.MaxPoint.X, Extents.MaxPoint.Y), 0, 0, 0)
        pLine.AddVertexAt(3, New Point2d(Extents.MinPoint.X, Extents.MaxPoint.Y), 0, 0, 0)
        pLine.Closed = True
        Return pLine

    End Function

    ''' <summary>
    ''' Only three corners of each box are needed: A gives min X and min Y, B gives max X, and C
    ''' gives max Y.
    ''' </summary>
    Function CanLineIntersectWith(ByVal Line1 As Polyline, _
                                  ByVal Line2 As Polyline) As Boolean
        'A----B
        'C----D
        Dim A As Point3d = New Point3d(Line1.GeometricExtents.MinPoint.X, Line1.GeometricExtents.MinPoint.Y, 0)
        Dim B As Point3d = New Point3d(Line1.GeometricExtents.MaxPoint.X, Line1.GeometricExtents.MinPoint.Y, 0)
        Dim C As Point3d = New Point3d(Line1.GeometricExtents.MinPoint.X, Line1.GeometricExtents.MaxPoint.Y, 0)

        'A1---B1
        'C1---D1
        Dim A1 As Point3d = New Point3d(Line2.GeometricExtents.MinPoint.X, Line2.GeometricExtents.MinPoint.Y, 0)
        Dim B1 As Point3d = New Point3d(Line2.GeometricExtents.MaxPoint.X, Line2.GeometricExtents.MinPoint.Y, 0)
        Dim C1 As Point3d = New Point3d(Line2.GeometricExtents.MinPoint.X, Line2.GeometricExtents.MaxPoint.Y, 0)

        Return PointsIntersectsWith(A, B, C, A1, B1, C1)

    End Function

    ''' <summary>
    ''' Axis-aligned box overlap test with a 0.05 tolerance on each side, so boxes that touch or
    ''' nearly touch count as overlapping. Example: box 1 spans X 0..10 and box 2 spans X 10.03..20;
    ''' 0 &lt; 20.05 and 10.03 &lt; 10.05, so the boxes overlap in X and the Y test decides.
    ''' </summary>
    Function PointsIntersectsWith(ByVal Boundry1Pt As Point3d, _
                                   ByVal Boundry1Pt1 As Point3d, _
                                   ByVal Boundry1Pt2 As Point3d, _
                                   ByVal Boundry2Pt As Point3d, _
                                   ByVal Boundry2Pt1 As Point3d, _
                                   ByVal Boundry2Pt2 As Point3d) As Boolean
        Dim n As Double = 0.05
        Return (((Boundry1Pt.X < (Boundry2Pt1.X + n)) AndAlso (Boundry2Pt.X < (Boundry1Pt1.X + n))) AndAlso ((Boundry1Pt.Y < (Boundry2Pt2.Y + n)) AndAlso (Boundry2Pt.Y < (Boundry1Pt2.Y + n))))
    End Function

    ''' <summary>
    ''' Saves the four check-box states to user settings before closing, so the next session starts
    ''' with the same options.
    ''' </summary>
    Private Sub CommandCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CommandCancel.Click
        My.Settings.Components = ChkComponents.Checked
        My.Settings.Connection = ChkConnections.Checked
        My.Settings.Ports = ChkPorts.Checked
        My.Settings.Envelopes = ChkEnvelope.Checked
        My.Settings.Save()
        Me.Close()
    End Sub

    Private Sub UnhighlightAllConnection()
        Dim oDoc As Document = Core.Application.DocumentManager.MdiActiveDocument

        If oDoc Is Nothing Then
            Exit Sub
        End If
        ' The document is locked because the lineweight writes come from a modeless form.
        Dim oDocLock As DocumentLock = oDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim oDB As Transaction = oDoc.Database.TransactionManager.StartTransaction
        Try
            ' Each grid row's Tag holds the ObjectId of an entity the report highlighted. Each
            ' entity is upgraded to write, unhighlighted, and given back the stored lineweight,
            ' unless that lineweight is 0.
            If Me.ConUC.ShowReportDatagrid.Rows.Count > 0 Then
                Dim ent As Entity
                Dim EntLineweight As Double = Me.ConUC.EntLineweight
                For Each oRow As DataGridViewRow In Me.ConUC.ShowReportDatagrid.Rows
                    ent = CType(oDB.GetObject(oRow.Tag, OpenMode.ForRead), Entity)
                    ent.UpgradeOpen()
                    ent.Unhighlight()
                    If EntLineweight <> 0 Then
                        ent.LineWeight = EntLineweight
                    End If
                    ent.DowngradeOpen()
                Next
            End If

            If Me.EnvelopesUC.ShowReportDatagrid.Rows.Count > 0 Then
                Dim ent As Entity
                Dim EnvLineweight As Double = Me.EnvelopesUC.EnvLineweight
                For Each oRow As DataGridViewRow In Me.EnvelopesUC.ShowReportDatagrid.Rows
                    ent = CType(oDB.GetObject(oRow.Tag, OpenMode.ForRead), Entity)
                    ent.UpgradeOpen()
                    ent.Unhighlight()
                    If EnvLineweight <> 0 Then
                        ent.LineWeight = EnvLineweight
                    End If
                    ent.DowngradeOpen()
                Next
            End If
            ' The commit comes before UpdateScreen so the restored display shows. If AutoCAD
            ' throws, all lineweight changes are rolled back together.
            oDB.Commit()
            oDoc.Editor.UpdateScreen()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oDB.Abort()
        Finally
            oDB.Dispose()
        End Try
        ' The lock is released only after the transaction is disposed.
        oDocLock.Dispose()
    End Sub

    Private Sub BtnRun_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles BtnRun.Click
        If Core.Application.DocumentManager.MdiActiveDocument Is Nothing Then Exit Sub
        oDoc = Core.Application.DocumentManager.MdiActiveDocument
        oView = oDoc.Editor.GetCurrentView
        ' The symbol helper and the object collection are rebuilt on every run, so results from an
        ' earlier document or run are not reused.
        oSymbolproperty = New HyDrawCAD_InsertSymbol.SymbolProperty(oDoc)
        objCollection = New ObjectIdCollection
        GetSelection()

        Dim chkZoomState As Boolean = Me.chkZoom.CheckState
        Try
            If objCollection.Count > 0 Then

                ' Zooming is switched off while entities are checked and reported, and the user's
                ' choice is restored afterwards, both on success and on an AutoCAD exception.
                Me.chkZoom.Checked = False
                CreateReport()

                ' AutoCAD errors from the symbol checks are swallowed, so the unconnected-line
                ' check still runs.
                Try
                    CheckSymbolsConnection()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception

                End Try

                CheckForUnconnectedConnectionLines()
                oDoc.Editor.UpdateScreen()
                If Not IsErrorDotsExists() Then
                    Me.Btn_ClearDots.Enabled = False
                Else
                    Me.Btn_ClearDots.Enabled = True
                    ' CancelAsync comes before the busy test. A new blink cycle starts only when
                    ' no earlier worker is still running.
                    BackgroundWorker1.CancelAsync()
                    If Not BackgroundWorker1.IsBusy Then
                        BackgroundWorker1.RunWorkerAsync()
                    End If
                End If
                Me.chkZoom.Checked = chkZoomState
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Me.chkZoom.Checked = chkZoomState
            oDoc.Editor.WriteMessage(vbLf & ex.Message)
        End Try
        ' The Cancel button is relabelled with the localized "Close" text once a run is attempted.
        Me.CommandCancel.Text = oResManager.GetString("Close")
    End Sub
   
    Private Sub Btn_ClearDots_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles Btn_ClearDots.Click
        BackgroundWorker1.CancelAsync()
        ' Logviewd is held True while dots are cleared, so the blink loop ends. It is reset
        ' afterwards so a later run can blink again.
        Logviewd = True
        If ClearErrorDots() Then
            Me.Btn_ClearDots.Enabled = False
        End If
        Me.Btn_ClearDots.BackColor = System.Drawing.SystemColors.Control
        Me.Btn_ClearDots.UseVisualStyleBackColor = True
        Me.Btn_ClearDots.ForeColor = System.Drawing.SystemColors.ControlText
        Logviewd = False
    End Sub

    ''' <summary>
    ''' Finds every entity carrying extended data registered as "SchematicCheckErrorDot" and erases
    ''' them all in one transaction. Returns False when no document is open, because Exit Function
    ''' leaves the default value. It also returns False when AutoCAD throws, in which case the
    ''' erases are rolled back.
    ''' </summary>
    Private Function ClearErrorDots() As Boolean
        oDoc = Core.Application.DocumentManager.MdiActiveDocument
        If oDoc Is Nothing Then Exit Function
        Dim blnAns As Boolean = True
        Dim oDB As Transaction = oDoc.Database.TransactionManager.StartTransaction
        Dim oDocLock As DocumentLock = oDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Dim pFltrVals(0) As TypedValue
            pFltrVals(0) = New TypedValue(DxfCode.ExtendedDataRegAppName, "SchematicCheckErrorDot")
            Dim pFltr As SelectionFilter = New SelectionFilter(pFltrVals)
            Dim AllselRes As PromptSelectionResult = oDoc.Editor.SelectAll(pFltr)
            If AllselRes.Status = PromptStatus.OK Then
                If AllselRes.Value.GetObjectIds.Count > 0 Then
                    Dim allids As ObjectId() = AllselRes.Value.GetObjectIds
                    For cnt As Integer = 0 To allids.Length - 1
                        Dim ent As Entity = CType(oDB.GetObject(allids(cnt), OpenMode.ForWrite), Entity)
                        ent.Erase()
                    Next
                End If
            End If
            oDoc.Editor.UpdateScreen()
            oDB.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oDB.Abort()
            blnAns = False
        Finally
            oDocLock.Dispose()
            oDB.Dispose()
        End Try
        ' The regeneration runs after the lock and transaction are released so the erased dots
        ' disappear from the display.
        oDoc.Editor.Regen()
        Return blnAns
    End Function

    ''' <summary>
    ''' Toggles the Clear Dots button between the highlight colour and the form colour about every
    ''' 0.8 seconds. Changes go through Invoke because the work runs on a worker thread. cnt counts
    ''' only switches to highlight, so the loop stops after six highlight phases or as soon as
    ''' Logviewd becomes True.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, _
                                         ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        Dim timer As TimeSpan = Now.TimeOfDay
        Dim cnt As Integer = 0

        Do While (Logviewd = False) And (cnt <= 5)

            If Now.TimeOfDay.TotalSeconds - timer.TotalSeconds > 0.8 Then
                Me.Invoke(New MethodInvoker(Sub()
                                                If Me.Btn_ClearDots.BackColor = System.Drawing.SystemColors.Highlight Then
                                                    Me.Btn_ClearDots.BackColor = Me.BackColor
                                                Else
                                                    Me.Btn_ClearDots.BackColor = System.Drawing.SystemColors.Highlight
                                                    cnt = cnt + 1
                                                End If
                                            End Sub))
                timer = Now.TimeOfDay
            End If

        Loop
    End Sub

    ''' <summary>
    ''' Reads the form-level oDoc, so it needs BtnRun_Click to have set it. Any single entity
    ''' carrying the error-dot application name makes it return True.
    ''' </summary>
    Private Function IsErrorDotsExists() As Boolean
        Dim pFltrVals(0) As TypedValue
        pFltrVals(0) = New TypedValue(DxfCode.ExtendedDataRegAppName, "SchematicCheckErrorDot")
        Dim pFltr As SelectionFilter = New SelectionFilter(pFltrVals)
        Dim AllselRes As PromptSelectionResult = oDoc.Editor.SelectAll(pFltr)
        If AllselRes.Status = PromptStatus.OK Then
            If AllselRes.Value.GetObjectIds.Count > 0 Then
                Return True
            End If
        End If
        Return False
    End Function

    Private Sub CheckSymbolsConnection()
        ' BlkRefCollection is indexed from 1. Envelopes are skipped, port symbols get the
        ' external-port check, and every other block gets the symbol-port check.
        For LoopCnt As Integer = 1 To BlkRefCollection.Count
            If oSymbolproperty.IsEnvelope(BlkRefCollection(LoopCnt)) = False Then
                If oSymbolproperty.IsPortSymbol(BlkRefCollection(LoopCnt)) = False Then
                    CheckSymbolPortConnection(BlkRefCollection(LoopCnt))
                Else
                    CheckExternalPortConnection(BlkRefCollection(LoopCnt))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs only when component checking is on. It walks the block definition for nested block
    ''' references whose upper-cased name equals SymbolPortBlockName, so the match works only if
    ''' that constant is upper case.
    ''' </summary>
    Private Sub CheckSymbolPortConnection(ByVal blkRef As BlockReference)
        If ChkComponents.Checked Then
            Dim trans As Transaction = oDoc.Database.TransactionManager.StartTransaction
            Try
                Dim _PtInsertBase As Point3d
                Dim _PtEntBase As Point3d
                Dim OBJ As DBObject
                Dim ent As Entity
                Dim blkRec As BlockTableRecord
                Dim iter As BlockTableRecordEnumerator

                blkRec = CType(trans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                iter = blkRec.GetEnumerator

                While iter.MoveNext
                    OBJ = trans.GetObject(iter.Current, OpenMode.ForRead)
                    If TypeOf OBJ Is BlockReference Then
                        ent = CType(OBJ, BlockReference)
                        If CType(ent, BlockReference).Name.ToUpper = SymbolPortBlockName Then
                            Dim blk1 As BlockReference = CType(ent, BlockReference)
                            _PtEntBase = blk1.Position
                            ' A port position is stored in block-definition coordinates.
                            ' BlockTransform maps it to drawing coordinates, for example to
                            ' account for insertion point, rotation and scale.
                            _PtInsertBase = _PtEntBase.TransformBy(blkRef.BlockTransform)

                            If IsSymbolPortConnected(blkRef, blk1) = False Then
                                ' A dot is placed only when the port has no connection and its
                                ' drawing point is not on the shape's bounding box.
                                If Not IsPointOnShapeBoundingBox(blkRef, _PtInsertBase.X, _PtInsertBase.Y) Then
                                    InsertErrorDot(blkRef.ObjectId, OBJ.ObjectId)
                                End If
                            End If
                        End If
                    End If
                End While
                trans.Commit()
            Catch ex As System.Exception
                ' Any exception, not only an AutoCAD one, aborts this block's transaction.
                trans.Abort()
            Finally
                trans.Dispose()
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Same nested-port scan as CheckSymbolPortConnection, but it runs only when port checking is
    ''' on and uses IsErrorDot as a counter of one.
    ''' </summary>
    Private Sub CheckExternalPortConnection(ByVal blkRef As BlockReference)
        If ChkPorts.Checked Then
            Dim IsErrorDot As Boolean
            Dim trans As Transaction = oDoc.Database.TransactionManager.StartTransaction
            Try

                Dim _PtInsertBase As Point3d
                Dim _PtEntBase As Point3d
                Dim OBJ As DBObject
                Dim ent As Entity
                Dim blkRec As BlockTableRecord
                Dim iter As BlockTableRecordEnumerator

                blkRec = CType(trans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                iter = blkRec.GetEnumerator
                IsErrorDot = False
                While iter.MoveNext
                    OBJ = trans.GetObject(iter.Current, OpenMode.ForRead)
                    If TypeOf OBJ Is BlockReference Then
                        ent = CType(OBJ, BlockReference)
                        If CType(ent, BlockReference).Name.ToUpper = SymbolPortBlockName Then
                            Dim blk1 As BlockReference = CType(ent, BlockReference)
                            _PtEntBase = blk1.Position
                            _PtInsertBase = _PtEntBase.TransformBy(blkRef.BlockTransform)

                            If IsSymbolPortConnected(blkRef, blk1) = False Then
                                If Not IsPointOnShapeBoundingBox(blkRef, _PtInsertBase.X, _PtInsertBase.Y) Then
                                    ' The first unconnected port in the block only sets the flag.
                                    ' Dots are inserted only for the second and later unconnected
                                    ' ports, so a block with one unconnected port gets no dot.
                                    If Not IsErrorDot Then
                                        IsErrorDot = True
                                    Else
                                        InsertErrorDot(blkRef.ObjectId, OBJ.ObjectId)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End While
                trans.Commit()
            Catch ex As System.Exception
                trans.Abort()
            Finally
                trans.Dispose()
            End Try
        End If

    End Sub

End Class
