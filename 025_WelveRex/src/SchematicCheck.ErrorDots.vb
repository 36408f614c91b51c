' Schematic check helpers for the SchematicCheck form. They decide whether a symbol's port is
' connected, either through a connection whose start or end records that port and symbol, or
' through a terminator entity touching a tiny circle at the port's world point. Problems are
' marked by inserting the SchematicCheckErrorDot block. Both InsertErrorDot overloads load that
' block from ErrorDot.dwg beside the assembly on first use, reuse it by name afterwards, and tag
' each dot with xdata through AddXdataToErrorDot. CheckForUnconnectedConnectionLines reads the
' shared oConnections field, which must already be filled, for example by IsSymbolPortConnected.
' The rest handles form load, close and dispose events, persisted check box settings, and a model
' space scan into objCollection and BlkRefCollection.
Imports System.Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry


Imports HyDrawCAD_Connections
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD2021_Utility
Imports RenneRo
Imports HyDrawCAD_ObjectsManager
Imports HyDrawControls


Partial Public Class SchematicCheck
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The port's Position is in the symbol's definition coordinates, so it is mapped through
    ''' SymbolBlk.BlockTransform to get the world point. For example, a symbol inserted at (10,5)
    ''' with scale 2 and no rotation maps a port at (1,0) to (12,5). The result is True if a
    ''' connection records this port and symbol at either end, or else if any terminator crosses a
    ''' 0.01-radius circle around that point.
    ''' </summary>
    Public Function IsSymbolPortConnected(ByVal SymbolBlk As BlockReference, ByVal PortBlockRef As BlockReference) As Boolean
        Dim RetValue As Boolean = False
        Dim myT As Transaction = oDoc.Database.TransactionManager.StartTransaction

        Dim InsertionPointCol = New Point3dCollection
        Try

            Dim midPt As New Point3d
            Dim vectorint As New IntPtr

            vectorint = Nothing

            ' Reloads every connection, so the shared oConnections field reflects the drawing at
            ' this call; CheckForUnconnectedConnectionLines later reads this same field.
            oConnections = ConnectionsManager.GetAllConnections(oDoc)

            midPt = PortBlockRef.Position().TransformBy(SymbolBlk.BlockTransform)

            ' The 0.01-unit radius gives the terminator test a small tolerance around the exact
            ' port point.
            Using SymbolBoundingCircle As New Circle(midPt, Vector3d.ZAxis, 0.01)

            ' The symbol ID must match as well as the port ID, because the port reference lives in
            ' the block definition and is shared by every insertion of that symbol.
            For Each objConnection As Connection In oConnections.Connections
                If objConnection.EndConnectedToPortID.Equals(PortBlockRef.ObjectId) And objConnection.EndConnectedToSymbolID.Equals(SymbolBlk.ObjectId) Then
                    RetValue = True
                    Exit For
                End If
                If (objConnection.StartConnectedToPortID.Equals(PortBlockRef.ObjectId) And objConnection.StartConnectedToSymbolID.Equals(SymbolBlk.ObjectId)) Then
                    RetValue = True
                    Exit For
                End If
            Next
            If RetValue = False Then

                ' Terminator IDs are gathered once, on the first call that reaches here, by
                ' selecting every entity carrying HyDrawTerminator xdata. Later calls reuse the
                ' cached collection, so terminators added afterwards are not seen while
                ' TerminatorsID stays non-Nothing.
                If TerminatorsID Is Nothing Then
                    TerminatorsID = New ObjectIdCollection
                    Dim filterList(0) As TypedValue
                    filterList(0) = New TypedValue(DxfCode.ExtendedDataRegAppName, "HyDrawTerminator")
                    Dim oSelFilter As SelectionFilter = New SelectionFilter(filterList)
                    Dim oPromptSelectionResult As PromptSelectionResult = oDoc.Editor.SelectAll(oSelFilter)
                    Dim oSelSet As SelectionSet = oPromptSelectionResult.Value
                    ' When nothing matches, Value is Nothing and TerminatorsID stays an empty
                    ' collection rather than Nothing, so the selection is not repeated on later
                    ' calls.
                    If Not oSelSet Is Nothing Then
                        Dim SelArray As ObjectId() = oSelSet.GetObjectIds
                        For Each Objid As ObjectId In SelArray
                            TerminatorsID.Add(Objid)
                        Next
                    End If
                End If

                ' Each cached ID is cast to BlockReference. InsertionPointCol is never cleared,
                ' but the loop exits on the first hit, so a nonzero count always comes from the
                ' current terminator.
                For Each Objid As ObjectId In TerminatorsID
                    Dim TermLineObj As BlockReference = myT.GetObject(Objid, OpenMode.ForRead)

                    TermLineObj.IntersectWith(SymbolBoundingCircle, Intersect.OnBothOperands, InsertionPointCol, vectorint, vectorint)
                    If InsertionPointCol.Count > 0 Then
                        RetValue = True
                        Exit For
                    End If
                Next
            End If
            End Using
            myT.Commit()
        Catch ex As System.Exception
            myT.Abort()
        Finally
            myT.Dispose()
        End Try

        Return RetValue
    End Function

    ''' <summary>
    ''' For each connection, an end attached neither to another connection nor to a symbol gets an
    ''' error dot at the polyline's start or end point, so a line loose at both ends gets two dots.
    ''' The connection's ObjectId must open as a Polyline; otherwise the cast throws, the
    ''' transaction aborts and the remaining connections are skipped.
    ''' </summary>
    Private Sub CheckForUnconnectedConnectionLines()

        Dim tr As Transaction = oDoc.Database.TransactionManager.StartTransaction
        Try
            Dim ConPoly As Polyline

            ' InsertErrorDot starts its own transactions while tr is open, so they are nested
            ' inside it and the dots persist only once tr commits.
            For Each objC As Connection In oConnections.Connections
                If objC.isStartContsToConnection = False Then
                    If objC.isStartContsToSymbol = False Then
                        ConPoly = tr.GetObject(objC.ObjectId, OpenMode.ForRead)
                        InsertErrorDot(ConPoly.StartPoint)
                    End If
                End If

                If objC.isEndContsToConnection = False Then
                    If objC.isEndContsToSymbol = False Then
                        ConPoly = tr.GetObject(objC.ObjectId, OpenMode.ForRead)
                        InsertErrorDot(ConPoly.EndPoint)
                    End If
                End If
            Next
            tr.Commit()
        Catch ex As System.Exception
            tr.Abort()
        Finally
            tr.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Places one error dot at a given world point, scaled by the drawing's unit setting rather
    ''' than by a symbol.
    ''' </summary>
    Public Sub InsertErrorDot(ByVal oPoint As Point3d)
        Dim BlockName As String = "SchematicCheckErrorDot"
        Dim oTr As Transaction
        Dim DocLock As DocumentLock

        Dim BlockScale As Double
        Dim utilty As New CUtility

        Dim FlagDwgPath As String = My.Application.Info.DirectoryPath & "\ErrorDot.dwg"


        ' When ErrorDot.dwg is missing beside the assembly, a localized message is written and the
        ' method returns before any transaction or document lock exists.
        If System.IO.File.Exists(FlagDwgPath) = False Then
            oDoc.Editor.WriteMessage(oResManager.GetString("ErrorFlagDrawingNotExist") & vbLf)
            Exit Sub
        Else
            oTr = oDoc.Database.TransactionManager.StartTransaction
            ' The document lock lets the write succeed when this runs from the form rather than
            ' inside a command.
            DocLock = oDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        End If

        Dim oSett As Settings = CUtility.ReadData(oDoc)

        ' Metric drawings scale the dot by 1/25.4 rounded to six places, which is 0.03937; every
        ' other unit setting uses 1.
        If oSett.DrawingUnit = Settings.EnumUnitType.kMetric Then
            BlockScale = Math.Round(1 / 25.4, 6)
        Else
            BlockScale = 1
        End If

        Try
            Dim oBlockTable As BlockTable
            oBlockTable = oTr.GetObject(oDoc.Database.BlockTableId, OpenMode.ForRead)

            Dim oBTRec As BlockTableRecord
            oBTRec = oTr.GetObject(oBlockTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim oId As ObjectId
            ' The dot definition is loaded only once per drawing; later calls find it by name in
            ' the block table.
            If oBlockTable.Has(BlockName) Then
                Dim errorDotRec As BlockTableRecord = oTr.GetObject(oBlockTable.Item(BlockName), OpenMode.ForRead)
                oId = errorDotRec.Id
            Else
                Using acCurDb As New Database(False, True)
                    acCurDb.ReadDwgFile(FlagDwgPath, IO.FileShare.Read, True, "")

                    ' The returned ID is the new block definition. It is renamed below so that the
                    ' Has check above finds it next time.
                    oId = oDoc.Database.Insert(String.Empty, acCurDb, True)
                    ' The side database is disposed once Insert has copied its contents into the
                    ' current drawing, or when reading or inserting it throws.
                End Using

                Dim bRec As BlockTableRecord = oTr.GetObject(oId, OpenMode.ForWrite)
                bRec.Name = BlockName
                bRec.Dispose()
            End If

            Dim oBlkRef As New BlockReference(oPoint, oId)
            ' A single-value Scale3d applies the same factor to X, Y and Z.
            oBlkRef.ScaleFactors = New Scale3d(BlockScale)

            oBTRec.AppendEntity(oBlkRef)
            oTr.AddNewlyCreatedDBObject(oBlkRef, True)
            ' The xdata is attached before Commit, so it is saved together with the new reference.
            AddXdataToErrorDot(oTr, oBlkRef)

            oTr.Commit()

        Catch ex As System.Exception
            ' On any exception, nothing from this call is kept: a newly created definition and the
            ' dot are rolled back with the transaction.
            oTr.Abort()
        Finally
            ' Both the lock and the transaction exist here, because the missing-file path returned
            ' before either was created.
            DocLock.Dispose()
            oTr.Dispose()
        End Try

    End Sub


    ''' <summary>
    ''' Places a dot on a symbol's port. It works like the point overload, but the position is the
    ''' port's definition-space Position mapped through the symbol's BlockTransform, and the dot
    ''' takes the symbol's scale factors instead of the unit-based scale.
    ''' </summary>
    Public Sub InsertErrorDot(ByVal SymbolObjID As ObjectId, ByVal PortBlockObjID As ObjectId)
        Dim BlockName As String = "SchematicCheckErrorDot"

        Dim oTr As Transaction

        Dim DocLock As DocumentLock
        Dim utilty As New CUtility

        Dim FlagDwgPath As String = My.Application.Info.DirectoryPath & "\ErrorDot.dwg"

        If System.IO.File.Exists(FlagDwgPath) = False Then
            oDoc.Editor.WriteMessage(oResManager.GetString("ErrorFlagDrawingNotExist") & vbLf)
            Exit Sub
        Else
            oTr = oDoc.Database.TransactionManager.StartTransaction
            DocLock = oDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        End If

        Try
            Dim oBlockTable As BlockTable
            oBlockTable = oTr.GetObject(oDoc.Database.BlockTableId, OpenMode.ForRead)

            Dim oBTRec As BlockTableRecord
            oBTRec = oTr.GetObject(oBlockTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim oId As ObjectId
            If oBlockTable.Has(BlockName) Then
                Dim errorDotRec As BlockTableRecord = oTr.GetObject(oBlockTable.Item(BlockName), OpenMode.ForRead)
                oId = errorDotRec.Id
            Else
                Using acCurDb As New Database(False, True)
                    acCurDb.ReadDwgFile(FlagDwgPath, IO.FileShare.Read, True, "")

                    oId = oDoc.Database.Insert(String.Empty, acCurDb, True)
                End Using

                Dim bRec As BlockTableRecord = oTr.GetObject(oId, OpenMode.ForWrite)
                bRec.Name = BlockName
                bRec.Dispose()
            End If

            Dim SymbolBlkRef As BlockReference
            ' Both IDs must open as BlockReference; the port's Position is treated as coordinates
            ' inside the symbol's definition, which is why the symbol transform is applied.
            SymbolBlkRef = oTr.GetObject(SymbolObjID, OpenMode.ForRead)
            Dim PortBlkRef As BlockReference = oTr.GetObject(PortBlockObjID, OpenMode.ForRead)

            Dim point1 = PortBlkRef.Position
            Dim midPt = point1.TransformBy(SymbolBlkRef.BlockTransform)

            Dim oBlkRef As New BlockReference(midPt, oId)

            ' Copying ScaleFactors makes the dot follow the symbol; for example, a symbol inserted
            ' at scale 2 gets a dot twice the definition size.
            oBlkRef.ScaleFactors = SymbolBlkRef.ScaleFactors
            oBTRec.AppendEntity(oBlkRef)
            oTr.AddNewlyCreatedDBObject(oBlkRef, True)
            AddXdataToErrorDot(oTr, oBlkRef)

            oTr.Commit()

        Catch ex As System.Exception
            oTr.Abort()
        Finally
            DocLock.Dispose()
            oTr.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Tags a dot with the SchematicCheckErrorDot application name plus an ASCII string of the same
    ''' text. Exceptions are swallowed, so a failure here still lets the caller commit the dot, just
    ''' without xdata.
    ''' </summary>
    Private Sub AddXdataToErrorDot(ByVal acTrans As Transaction, ByVal ErrorDotBlkRef As BlockReference)
        Try
            Dim acRegAppTbl As RegAppTable
            acRegAppTbl = acTrans.GetObject(oDoc.Database.RegAppTableId, OpenMode.ForWrite)

            ' XData can only be attached under a registered application name, so the record is
            ' added once per drawing and reused afterwards.
            If acRegAppTbl.Has("SchematicCheckErrorDot") = False Then
                Dim acRegAppTblRec As New RegAppTableRecord
                acRegAppTblRec.Name = "SchematicCheckErrorDot"
                acRegAppTbl.Add(acRegAppTblRec)
                acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
            End If

            Dim rb1 As New ResultBuffer
            rb1.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "SchematicCheckErrorDot"))
            rb1.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "SchematicCheckErrorDot"))
            ErrorDotBlkRef.XData = rb1
        Catch ex As System.Exception
        End Try

    End Sub

    ''' <summary>
    ''' Walks model space. Every block reference adds its ID to objCollection and its entity to
    ''' BlkRefCollection. Every polyline adds its ID to objCollection, but adds its entity only when
    ''' oSymbolproperty.IsEnvelope returns True. Other entity types are ignored.
    ''' </summary>
    Private Sub GetSelection()
        Dim acCurDb As Database = oDoc.Database
        Dim acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

        Dim acBlkTbl As BlockTable
        Dim acBlkePortc2 As BlockTableRecord

        Try

            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            acBlkePortc2 = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)

            ' BlkRefCollection is recreated on each call, whereas objCollection is only appended
            ' to here.
            BlkRefCollection = New Collection
            For Each oId As ObjectId In acBlkePortc2
                Dim oEnt As Entity = acTrans.GetObject(oId, OpenMode.ForRead)

                If TypeOf oEnt Is BlockReference Then
                    objCollection.Add(oId)
                    BlkRefCollection.Add(oEnt)
                ElseIf TypeOf oEnt Is Polyline Then
                    If oSymbolproperty.IsEnvelope(oEnt) = True Then
                        BlkRefCollection.Add(oEnt)
                    End If
                    objCollection.Add(oId)
                End If

            Next
            acTrans.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Highlights are cleared first. The saved view oView is restored only when the active document
    ''' is still oDoc, so closing after switching drawings does not apply that view to another
    ''' drawing.
    ''' </summary>
    Private Sub SchematicCheck_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        UnhighlightAllConnection()
        If Not Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.CurrentDocument Is Nothing Then
            If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.CurrentDocument = oDoc Then
                oDoc.Editor.SetCurrentView(oView)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clearing myInstance drops the shared reference to this form once it is disposed.
    ''' </summary>
    Private Sub SchematicCheck_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        myInstance = Nothing
    End Sub

    ''' <summary>
    ''' Each of the four report panels gets a 24-unit height scaled for screen DPI and title image
    ''' index 1. The check boxes are then restored from My.Settings, and control text is updated
    ''' from the resource file.
    ''' </summary>
    Private Sub SchematicCheck_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        PortsUC.Height = ChangeDimValueAccordingToDPI(24.0, Me)
        ComponentsUC.Height = ChangeDimValueAccordingToDPI(24.0, Me)
        ConUC.Height = ChangeDimValueAccordingToDPI(24.0, Me)
        EnvelopesUC.Height = ChangeDimValueAccordingToDPI(24.0, Me)

        PortsUC.lblTitle.ImageIndex = 1
        ComponentsUC.lblTitle.ImageIndex = 1
        ConUC.lblTitle.ImageIndex = 1
        EnvelopesUC.lblTitle.ImageIndex = 1

        chkZoom.Checked = My.Settings.Zoom
        ChkComponents.Checked = My.Settings.Components
        ChkConnections.Checked = My.Settings.Connection
        ChkPorts.Checked = My.Settings.Ports
        ChkEnvelope.Checked = My.Settings.Envelopes
        oResManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub

    ''' <summary>
    ''' Writes the zoom choice straight back to My.Settings, so the next load restores it.
    ''' </summary>
    Private Sub chkZoom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkZoom.CheckedChanged
        My.Settings.Zoom = chkZoom.Checked
    End Sub

    ''' <summary>
    ''' Clearing the grid selection when focus leaves the panel keeps a stale row from staying
    ''' selected.
    ''' </summary>
    Private Sub ComponentsUC_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles ComponentsUC.Leave
        Me.ComponentsUC.ShowReportDatagrid.ClearSelection()
    End Sub

    Private Sub ConUC_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles ConUC.Leave
        Me.ConUC.ShowReportDatagrid.ClearSelection()
    End Sub

    Private Sub PortsUC_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles PortsUC.Leave
        Me.PortsUC.ShowReportDatagrid.ClearSelection()
    End Sub

    Private Sub EnvelopesUC_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles EnvelopesUC.Leave
        Me.EnvelopesUC.ShowReportDatagrid.ClearSelection()
    End Sub

    Private Sub SchematicCheck_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        CUtility.GetFormLocationAsPerScreen(Me)
    End Sub

    ''' <summary>
    ''' Returns True when the point lies on an edge of any box in SymbolBoundingBoxColl other than
    ''' blkRef's own. Coordinates are rounded to three decimals; a point is on a horizontal edge
    ''' when X is within XMin..XMax and Y is less than 0.01 from YMin or YMax, and likewise for
    ''' vertical edges. For example, with X 0 to 10 and Y 0 to 5, (4, 5.005) differs by 0.005 and
    ''' returns True, while (4, 5.02) differs by 0.02 and does not.
    ''' </summary>
    Private Function IsPointOnShapeBoundingBox(ByVal blkRef As BlockReference, ByVal X As Double, ByVal Y As Double) As Boolean
        For Each oinfo As AlignmentBoxData In SymbolBoundingBoxColl
            ' Skipping the box whose handle matches blkRef keeps a port lying on its own symbol's
            ' outline from counting.
            If oinfo.ShapeHandle <> blkRef.Handle.ToString Then
                If Math.Round(X, 3) >= Math.Round(oinfo.XMin, 3) And Math.Round(X, 3) <= Math.Round(oinfo.XMax, 3) Then
                    If Math.Abs(Math.Round(Y, 3) - Math.Round(oinfo.YMin, 3)) < 0.01 Then
                        Return True
                    ElseIf Math.Abs(Math.Round(Y, 3) - Math.Round(oinfo.YMax, 3)) < 0.01 Then
                        Return True
                    End If
                End If

                If Math.Round(Y, 3) >= Math.Round(oinfo.YMin, 3) And Math.Round(Y, 3) <= Math.Round(oinfo.YMax, 3) Then
                    If Math.Abs(Math.Round(X, 3) - Math.Round(oinfo.XMin, 3)) < 0.01 Then
                        Return True
                    ElseIf Math.Abs(Math.Round(X, 3) - Math.Round(oinfo.XMax, 3)) < 0.01 Then
                        Return True
                    End If
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Scans the nested block references in blkRef's definition whose uppercased name equals
    ''' SymbolPortBlockName, so matching ignores case only when that name is uppercase. For each
    ''' port that is neither connected, according to IsSymbolPortConnected with the passed
    ''' connections, nor lying on another shape's bounding box edge, it reads the PORT_NAME
    ''' attribute into PortName; if several attributes carry that tag, the last one wins.
    ''' </summary>
    Private Sub CheckSymbolPortConnection(ByVal blkRef As BlockReference, ByVal oConnections As Connections)
        Dim myT As Transaction = oDoc.Database.TransactionManager.StartTransaction
        Try
            Dim oRefDoc As BlockTableRecord = myT.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead)
            Dim RefEnumerator As BlockTableRecordEnumerator = oRefDoc.GetEnumerator
            While RefEnumerator.MoveNext
                Dim dbObj As DBObject = myT.GetObject(RefEnumerator.Current, OpenMode.ForRead)
                If TypeOf dbObj Is BlockReference Then
                    Dim oPortBlkRef As BlockReference = dbObj
                    If oPortBlkRef.Name.ToUpper = SymbolPortBlockName Then
                        Dim SymbolPortXform As Point3d = oPortBlkRef.Position()
                        ' This is the port's world point, derived the same way as in
                        ' IsSymbolPortConnected.
                        Dim PortPtTransformWithScale = SymbolPortXform.TransformBy(blkRef.BlockTransform)
                        If IsSymbolPortConnected(blkRef, oPortBlkRef, oConnections) = False Then
                            If Not IsPointOnShapeBoundingBox(blkRef, PortPtTransformWithScale.X, PortPtTransformWithScale.Y) Then
                                Dim PortName As String = ""
                                Dim MyAttCol As AttributeCollection = oPortBlkRef.AttributeCollection
                                For I = 0 To MyAttCol.Count - 1
                                    Dim Aref As AttributeReference = myT.GetObject(MyAttCol(I), OpenMode.ForRead)
                                    If Aref.Tag = "PORT_NAME" Then
                                        PortName = Aref.TextString
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            End While
            myT.Commit()
        Catch ex As System.Exception
            myT.Abort()
        Finally
            myT.Dispose()
        End Try
    End Sub

End Class
