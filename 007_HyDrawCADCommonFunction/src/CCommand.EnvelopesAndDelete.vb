' Keeps the "envelope" lines and polylines of a drawing in step with the symbols and ports on
' them, and deletes symbols together with the drawing data attached to them. When a port moves,
' UpdateEnvelopeAtPort first rejoins the two pieces of line that met at the old port extents, then
' splits the line that crosses the new extents so that a gap is left across the port.
' DeleteSelectedSymbols clears each symbol's connections, balloons, terminators and design note
' before erasing it, then regenerates the port's envelope and fills the stack gap. Envelope
' entities are recognised by xdata under EnvelopeXdataAppName, which the AddXdataToEnvelope
' overloads write as an XML string stored as one binary chunk. Most helpers take an open
' Transaction from the caller, so nothing they change is saved until that caller commits.
Imports System.Xml.Linq
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD_ObjectsManager.CEnums
Imports HyDrawCAD_InsertSymbol

Imports GartaLix
Imports ValnoNex
Imports System.Text
Imports HyDrawCAD_Connections
Imports HyDrawSystem
Imports Autodesk.AutoCAD.ApplicationServices


Partial Public Class CCommand

    ''' <summary>
    ''' Forces a redraw of every envelope, and of every valid subsystem block whose definition holds
    ''' an envelope, so that changed z-values show. Candidates are only entities that carry xdata
    ''' registered to "VESTHyDraw".
    ''' </summary>
    Public Shared Sub RegenerateEnvelopes()

        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Try

                ' A one-entry filter on the xdata application name, so SelectAll returns only
                ' entities that have xdata for that application, whatever their type.
                Dim Values(0) As TypedValue
                Dim v As TypedValue
                v = New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDraw")
                Values.SetValue(v, 0)
                Dim sf As New SelectionFilter(Values)
                Dim oSymbolProperty As New SymbolProperty(acDoc)

                ' select all the entities in the drawing
                Dim res As PromptSelectionResult = acDoc.Editor.SelectAll(sf)
                Dim sel As SelectionSet = res.Value

                ' On a non-OK status, such as when nothing matches the filter, nothing is touched,
                ' but the empty transaction is still committed.
                If res.Status = PromptStatus.OK Then
                    ' get a selection set
                    sel = res.Value
                    If sel IsNot Nothing Then

                        Dim ids() As ObjectId = sel.GetObjectIds()
                        For Each id As ObjectId In ids
                            ' get an entity object using the object Id      

                            Dim ent = CType(acTrans.GetObject(id, OpenMode.ForRead), Entity)
                            If oSymbolProperty.IsEnvelope(ent) Then

                                ' The entity is opened ForRead, so it is upgraded before the
                                ' graphics flag is set and then downgraded again, leaving it in
                                ' the same open state for the rest of the loop.
                                ent.UpgradeOpen()
                                ent.RecordGraphicsModified(True) 'regenerate a polyline using its z-values

                                ent.DowngradeOpen()
                            ElseIf oSymbolProperty.IsValidSubSystem(ent) Then
                                ' IsValidSubSystem is taken to mean a block reference; this
                                ' implicit conversion fails for any other entity type, and that
                                ' lands in the Catch below, which aborts the whole pass.
                                Dim objBref As BlockReference = ent
                                Dim Btr As BlockTableRecord = acTrans.GetObject(objBref.BlockTableRecord, OpenMode.ForRead)
                                ' Walks the block definition, not the reference. Each envelope
                                ' found inside marks the outer reference as modified again, so a
                                ' block holding three envelopes is flagged three times.
                                For Each subId As ObjectId In Btr
                                    Dim acEntity As Entity = acTrans.GetObject(subId, OpenMode.ForRead)
                                    If oSymbolProperty.IsEnvelope(acEntity) Then

                                        ent.UpgradeOpen()
                                        ent.RecordGraphicsModified(True) 'regenerate a polyline using its z-values

                                        ent.DowngradeOpen()

                                    End If
                                Next
                            End If

                        Next

                    End If
                End If
                acTrans.Commit()
            Catch Ex As System.Exception
                 ' Any exception, from any entity, rolls back every graphics flag already set in
                 ' this pass.
                 acTrans.Abort()
            End Try
        End Using

    End Sub


    ''' <summary>
    ''' Call after the port has moved. BeforeGextents are the port's old extents and AfterGextents
    ''' its new ones. The envelope pieces meeting at the old position are rejoined first, then the
    ''' single line that crosses the new position is split around it. The caller owns the
    ''' transaction and must commit it.
    ''' </summary>
    Public Shared Sub UpdateEnvelopeAtPort(acDocumnet As Document, acTrans As Transaction, BeforeGextents As Extents3d, AfterGextents As Extents3d)
        'use after changing the port as the argu
        Dim lineColl As ObjectIdCollection = GetEnvelopeLinePassingThrough(acDocumnet, acTrans, AfterGextents)
        ' Read before the join below, because the join may erase the line found here; in that case
        ' the id is moved to the surviving line further down.
        Dim oLineID As New ObjectId
        ' The split is done only when exactly one envelope line passes through the new extents.
        ' Zero or several leave oLineID null, and only the join runs.
        If lineColl.Count = 1 Then
            oLineID = lineColl.Item(0)
        End If


        lineColl = GetEnvelopeLinePassingThrough(acDocumnet, acTrans, BeforeGextents)

        ' Two lines through the old extents are taken as the two halves left by the earlier split.
        ' Any other count leaves the lines as they are.
        If lineColl.Count = 2 Then
            Dim acLine_0 As Line = acTrans.GetObject(lineColl.Item(0), OpenMode.ForWrite)
            Dim acLine_1 As Line = acTrans.GetObject(lineColl.Item(1), OpenMode.ForWrite)
            ' Only direction is compared, so parallel lines are joined even if they are offset
            ' sideways. Example: line0 (0,0)-(10,0) and line1 (12,0)-(20,0). Start-to-start is 12
            ' and end-to-start is 2, so the join goes from line0's end. Start-to-start 12 is less
            ' than start-to-end 20, so line0's end becomes (20,0), giving (0,0)-(20,0).
            If acLine_0.StartPoint.GetVectorTo(acLine_0.EndPoint).IsParallelTo(acLine_1.StartPoint.GetVectorTo(acLine_1.EndPoint)) Then 'check the 2 lines drawn on the same line
                If acLine_0.StartPoint.DistanceTo(acLine_1.StartPoint) > acLine_0.EndPoint.DistanceTo(acLine_1.StartPoint) Then 'join from line1.EP
                    If acLine_0.StartPoint.DistanceTo(acLine_1.StartPoint) < acLine_0.StartPoint.DistanceTo(acLine_1.EndPoint) Then 'check reverse join
                        acLine_0.EndPoint = acLine_1.EndPoint
                    Else
                        acLine_0.EndPoint = acLine_1.StartPoint
                    End If
                Else
                    If acLine_0.StartPoint.DistanceTo(acLine_1.StartPoint) < acLine_0.StartPoint.DistanceTo(acLine_1.EndPoint) Then 'check reverse join
                        acLine_0.StartPoint = acLine_1.EndPoint
                    Else
                        acLine_0.StartPoint = acLine_1.StartPoint
                    End If
                End If


                ' If the line picked for splitting was the half just erased, the split is moved to
                ' the joined line, which now covers it.
                If oLineID.IsNull = False Then
                    If oLineID = acLine_1.ObjectId Then oLineID = acLine_0.ObjectId
                End If

                ' Only the second piece is erased; line0 is kept and stretched, so its ObjectId
                ' stays valid.
                acLine_1.Erase()

            End If
        End If

        ' A line counts as horizontal when its ends differ in Y by at most 0.01; every other line,
        ' sloped ones included, takes the vertical branch.
        If oLineID.IsNull = False Then
            Dim LineBroken As Boolean = False
            Dim MaxPt As Point3d = AfterGextents.MaxPoint
            Dim MinPt As Point3d = AfterGextents.MinPoint
            Dim acLine As Line = acTrans.GetObject(oLineID, OpenMode.ForWrite)
            Dim AcLine2 As Line = acLine.Clone
            ' AcLine2 is an unsaved copy that becomes the far piece of the split. It is added to
            ' the database only if the split actually happens.
            If Math.Abs(acLine.StartPoint.Y - acLine.EndPoint.Y) <= 0.01 Then  'horizontal line

                Dim LinePt2 As New Point3d, LinePt1 As New Point3d
                ' The cut points are where the port's middle line meets its left and right edges.
                ' Example: extents (8,3)-(12,7) with line (0,5)-(20,5) give cut points (8,5) and
                ' (12,5). The line becomes (0,5)-(8,5) and the copy (12,5)-(20,5).
                LinePt2 = New Point3d(MaxPt.X, MinPt.Y + (MaxPt.Y - MinPt.Y) / 2, 0)
                LinePt1 = New Point3d(MinPt.X, MinPt.Y + (MaxPt.Y - MinPt.Y) / 2, 0)

                ' The split is made only when the line runs through the middle of the port, within
                ' 0.001. A line that passes the port off-centre is left whole.
                If Math.Abs(acLine.StartPoint.Y - LinePt1.Y) < 0.001 Then


                    LineBroken = True

                    ' Direction decides which original end each piece keeps. For a right-to-left
                    ' line, the original keeps its end and now starts at the left edge, and the
                    ' copy keeps the start and ends at the right edge.
                    If acLine.StartPoint.X < acLine.EndPoint.X Then

                        acLine.EndPoint = LinePt1
                        AcLine2.StartPoint = LinePt2

                    Else
                        AcLine2.EndPoint = LinePt2
                        acLine.StartPoint = LinePt1
                    End If

                End If
            Else 'For vertical line
                ' For vertical lines, LinePt2 is on the port's bottom edge and LinePt1 on its top
                ' edge, both at the port's middle X. The cut points are also flattened to Z = 0.
                Dim LinePt2 As New Point3d, LinePt1 As New Point3d
                LinePt2 = New Point3d(MinPt.X + (MaxPt.X - MinPt.X) / 2, MinPt.Y, 0)
                LinePt1 = New Point3d(MinPt.X + (MaxPt.X - MinPt.X) / 2, MaxPt.Y, 0)

                ' Like the horizontal case, only the line's start X is compared with the port's
                ' middle X.
                If Math.Abs(acLine.StartPoint.X - LinePt1.X) < 0.001 Then
                    LineBroken = True
                    If acLine.StartPoint.Y < acLine.EndPoint.Y Then
                        acLine.EndPoint = LinePt2
                        AcLine2.StartPoint = LinePt1
                    Else
                        AcLine2.EndPoint = LinePt1
                        acLine.StartPoint = LinePt2
                    End If

                End If

            End If

            ' The copy is added to model space, whatever space the original line is in.
            If LineBroken Then
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acDocumnet.Database.BlockTableId, OpenMode.ForWrite)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                acBlkTblRec.AppendEntity(AcLine2)
                acTrans.AddNewlyCreatedDBObject(AcLine2, True)
            Else
                ' An unused copy was never added to the database, so it is disposed here instead
                ' of being left to the transaction.
                AcLine2.Dispose()
            End If

        End If

    End Sub


    ''' <summary>
    ''' Only the join half of UpdateEnvelopeAtPort, using the instance's document. It merges the two
    ''' parallel pieces through the old extents, keeps the first and erases the second, using the
    ''' same endpoint rules.
    ''' </summary>
    Private Sub JoinEnvelopeAtPort(acTrans As Transaction, BeforeGextents As Extents3d)
        'use after changing the port as the argu


        Dim lineColl As ObjectIdCollection = GetEnvelopeLinePassingThrough(acDoc, acTrans, BeforeGextents)

        If lineColl.Count = 2 Then
            Dim acLine_0 As Line = acTrans.GetObject(lineColl.Item(0), OpenMode.ForWrite)
            Dim acLine_1 As Line = acTrans.GetObject(lineColl.Item(1), OpenMode.ForWrite)
            If acLine_0.StartPoint.GetVectorTo(acLine_0.EndPoint).IsParallelTo(acLine_1.StartPoint.GetVectorTo(acLine_1.EndPoint)) Then
                'check the 2 lines drawn on the same line

                If acLine_0.StartPoint.DistanceTo(acLine_1.StartPoint) > acLine_0.EndPoint.DistanceTo(acLine_1.StartPoint) Then 'join from line1.EP
                    If acLine_0.StartPoint.DistanceTo(acLine_1.StartPoint) < acLine_0.StartPoint.DistanceTo(acLine_1.EndPoint) Then 'check reverse join
                        acLine_0.EndPoint = acLine_1.EndPoint
                    Else
                        acLine_0.EndPoint = acLine_1.StartPoint
                    End If
                Else
                    If acLine_0.StartPoint.DistanceTo(acLine_1.StartPoint) < acLine_0.StartPoint.DistanceTo(acLine_1.EndPoint) Then 'check reverse join
                        acLine_0.StartPoint = acLine_1.EndPoint
                    Else
                        acLine_0.StartPoint = acLine_1.StartPoint
                    End If
                End If
                acLine_1.Erase()

            End If
        End If

    End Sub
   
    ''' <summary>
    ''' When a caller passes Nothing, the user is asked to pick symbols; a given collection is
    ''' deleted without any prompt.
    ''' </summary>
    Public Sub DeleteSymbol(SymbolsObjIDs As ObjectIdCollection)
        If SymbolsObjIDs Is Nothing Then
            If SelectSymbols(acDoc, SymbolsObjIDs, True) Then
                DeleteSelectedSymbols(SymbolsObjIDs)
            End If
        Else
            DeleteSelectedSymbols(SymbolsObjIDs)
        End If
    End Sub

    ''' <summary>
    ''' Deletes one or multiple AutoCAD objects.
    ''' </summary>
    ''' <remarks></remarks>
    <CommandMethod("DeleteSymbol")> _
    Public Sub DeleteSymbol()
        ' Starts as Nothing and is handed to SelectSymbols to be filled. Deletion runs only if
        ' that selection returns True.
        Dim SymbolsObjIDs As ObjectIdCollection = Nothing
        If SelectSymbols(acDoc, SymbolsObjIDs, True) Then
            DeleteSelectedSymbols(SymbolsObjIDs)
        End If
    End Sub
    ''' <summary>
    ''' Deletes each symbol along with the data tied to it, all inside one transaction and under a
    ''' document lock. The lock makes the method usable outside a command context.
    ''' </summary>
    Private Sub DeleteSelectedSymbols(SymbolsObjIDs As ObjectIdCollection)
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        ' Both the lock and the transaction are released in Finally. A transaction disposed
        ' without a commit is aborted, so an exception type not caught here also undoes all
        ' changes.
        Dim acLockDocCurrent As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try


            ' Every id is opened as a BlockReference; any other object type fails the cast.
            If SymbolsObjIDs.Count > 0 Then
                For Each sObjectId As ObjectId In SymbolsObjIDs

                    Dim oBlockRef As BlockReference = acTrans.GetObject(sObjectId, OpenMode.ForRead)
                    Dim oSymbolProperty As New SymbolProperty(acDoc)


                    ' ConnectionsManager is given the whole collection on each pass, not only the
                    ' current symbol. Jumping references skip this step.
                    If Not oSymbolProperty.IsHyDrawJumpingReference(oBlockRef) Then
                        ConnectionsManager.DeleteConnectionsToSymbols(acDoc, acTrans, SymbolsObjIDs)
                    End If

                    oSymbolProperty.DeleteAllBalloons(acTrans, oBlockRef)

                    DeleteSymbolTerminators(acDoc, acTrans, oBlockRef.ObjectId.Handle)
                    HelperClass.RemoveDesignNote(acTrans, oBlockRef)
                    ' The port flag and the envelope id are read before Erase, while the reference
                    ' is still a live object that SymbolProperty can inspect.
                    Dim bIsPortSymbol As Boolean = oSymbolProperty.IsPortSymbol(oBlockRef)
                    Dim oEnvID As ObjectId = oSymbolProperty.GetEnvelopeFromPort(oBlockRef)
                    oSymbolProperty = Nothing
                    ' GetObject opened it ForRead, and Erase needs write access.
                    oBlockRef.UpgradeOpen()
                    oBlockRef.Erase()
                    If bIsPortSymbol Then  'regenerate envelopes
                        If Not oEnvID.IsNull Then
                            RegenerateEnvelope(oEnvID)
                        End If
                    End If

                    ' Uses the id of the now-erased reference, so that
                    ' GapFillingAfterDeleteFromStack can close the space it left.
                    GapFillingAfterDeleteFromStack(sObjectId, acTrans)

                Next
            End If
            ' Commits only after every symbol has been processed; an AutoCAD exception on any one
            ' of them rolls back all the earlier deletions as well.
            acTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
            acDoc.Editor.WriteMessage(vbLf & "No symbols were deleted: " & ex.Message)
        Finally
            acLockDocCurrent.Dispose()
            acTrans.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' Erases every model-space entity whose terminator xdata names this symbol. The handle is
    ''' compared in its decimal form, for example a handle with value 42 matches "42". Only model
    ''' space is scanned, and AutoCAD exceptions end the scan silently, leaving any erasures already
    ''' made inside the caller's transaction.
    ''' </summary>
    Public Shared Sub DeleteSymbolDesignNotes(acDocument As Document, acTrans As Transaction, SymbolHandle As Handle)
        Dim acTbl As BlockTable
        Try
            'Start Transactions and GetObject for reading

            acTbl = acTrans.GetObject(acDocument.Database.BlockTableId, OpenMode.ForRead)
            Dim acModelSpace As BlockTableRecord
            acModelSpace = acTrans.GetObject(acTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)

            ' Iterate trough the elements of the BlockTableRecord with an Enumerator
            For Each oID As ObjectId In acModelSpace

                Dim acOBject As Entity = acTrans.GetObject(oID, OpenMode.ForRead)
                ' Entities without terminator xdata return Nothing and are skipped.
                Dim rb = acOBject.GetXDataForApplication(TerminatorXdataAppName)
                If Not rb Is Nothing Then

                    If GetTerminatorSymbolID(rb) = SymbolHandle.Value.ToString Then
                        acOBject.UpgradeOpen()

                        acOBject.Erase()

                    End If
                End If

            Next
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Sub

    ''' <summary>
    ''' Tags a line as an envelope piece and records its position. The regapp is registered on first
    ''' use, because xdata cannot be attached under an unregistered application name. The line's
    ''' existing xdata is replaced.
    ''' </summary>
    Private Sub AddXdataToEnvelope(acTrans As Transaction, acLine As Line, Position As String)
        Try

            'get or set Regapp table
            Dim acRegAppTbl As RegAppTable = acTrans.GetObject(acDoc.Database.RegAppTableId, OpenMode.ForWrite)

            ' Create the new regapp table record.
            ' Is the Regapp name existing or not
            If acRegAppTbl.Has(EnvelopeXdataAppName) = False Then
                Dim acRegAppTblRec As New RegAppTableRecord
                ' Append to regapp table and trans
                acRegAppTblRec.Name = EnvelopeXdataAppName
                acRegAppTbl.Add(acRegAppTblRec)
                acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
            End If

            ' convert xml to string
            Dim xmlDoc As New XDocument
            ' The element name is used exactly as spelled, and readers must match it.
            ' GetEnvelopeLinePositionFromXdata looks only for the inner "Position" element.
            Dim xmlRoot As New XElement("EnvelopeIineInfo")
            Dim xmlElement As New XElement("Position", Position)
            xmlRoot.Add(xmlElement)
            xmlDoc.Add(xmlRoot)
            Dim strXdata As String
            strXdata = xmlDoc.ToString

            ' write new xdata
            Dim XdataBuffer As New ResultBuffer
            XdataBuffer.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, EnvelopeXdataAppName))

            ' Written as ASCII to match ByteArrayToStr; any non-ASCII character in Position is
            ' stored as '?'.
            Dim ASCIIEncoding As System.Text.ASCIIEncoding = New ASCIIEncoding()
            XdataBuffer.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, ASCIIEncoding.GetBytes(strXdata)))

            ' Assigning XData replaces any earlier envelope xdata on the line; an AutoCAD
            ' exception anywhere in the method leaves the line untagged, and no error is reported.
            acLine.XData = XdataBuffer
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Tags a polyline envelope, registering the regapp if needed. The XML has an "AppVersion" of
    ''' "R1" and an empty element named by strDisplayText, with no Position, so
    ''' GetEnvelopeLinePosition finds no position on polylines.
    ''' </summary>
    Friend Sub AddXdataToEnvelope(acDocument As Document, acTrans As Transaction, acPLine As Polyline)
        Try

            'get or set Regapp table
            Dim acRegAppTbl As RegAppTable = acTrans.GetObject(acDocument.Database.RegAppTableId, OpenMode.ForWrite)

            ' Create the new regapp table record.
            ' Is the Regapp name existing or not
            If acRegAppTbl.Has(EnvelopeXdataAppName) = False Then
                Dim acRegAppTblRec As New RegAppTableRecord
                ' Append to regapp table and trans
                acRegAppTblRec.Name = EnvelopeXdataAppName
                acRegAppTbl.Add(acRegAppTblRec)
                acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
            End If

            ' convert xml to string
            Dim xmlDoc As New XDocument
            Dim xmlRoot As New XElement(strRootElement)

            Dim xmlElement As XElement
            xmlElement = New XElement("AppVersion", "R1")
            xmlRoot.Add(xmlElement)
            xmlElement = Nothing

            xmlElement = New XElement(strDisplayText)
            xmlRoot.Add(xmlElement)
            xmlElement = Nothing

            xmlDoc.Add(xmlRoot)

            Dim strXdata As String
            strXdata = xmlDoc.ToString

            ' write new xdata
            Dim XdataBuffer As New ResultBuffer
            XdataBuffer.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, EnvelopeXdataAppName))

            ' This overload writes UTF-8, while ByteArrayToStr reads ASCII, so only ASCII text
            ' round-trips the same way.
            Dim UTF8Encoding As System.Text.UTF8Encoding = New UTF8Encoding()
            XdataBuffer.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, UTF8Encoding.GetBytes(strXdata)))

            acPLine.XData = XdataBuffer
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Only the presence of envelope xdata is checked, not its content; any exception is reported
    ''' as False.
    ''' </summary>
    Private Shared Function isEnvelopeLine(acTrans As Transaction, acEntity As Entity) As Boolean
        Try

            Dim xDataResBuffer = acEntity.GetXDataForApplication(EnvelopeXdataAppName)
            If Not xDataResBuffer Is Nothing Then
                Return True
            Else
                Return False
            End If
        Catch ex As System.Exception
            Return False
        End Try
    End Function

    Public Function GetEnvelopeLinePosition(acTrans As Transaction, acEntity As Entity) As String
        ' "TOP" is returned only when reading the xdata throws an AutoCAD exception. An entity
        ' with no envelope xdata gets an empty string from the helper.
        Dim strPostion As String = "TOP"

        Try
            Dim xDataResBuffer = acEntity.GetXDataForApplication(EnvelopeXdataAppName)
            strPostion = GetEnvelopeLinePositionFromXdata(xDataResBuffer)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
        Return strPostion

    End Function

    ''' <summary>
    ''' Decodes the first binary chunk as ASCII, parses it as XML and returns its first "Position"
    ''' value. It returns an empty string for a null buffer or when no chunk exists. Each item's
    ''' catch covers only AutoCAD runtime exceptions, so XML parse errors pass up to the caller.
    ''' </summary>
    Private Function GetEnvelopeLinePositionFromXdata(xDataResBuffer As ResultBuffer) As String

        If xDataResBuffer Is Nothing Then Return String.Empty
        For Each rb As TypedValue In xDataResBuffer
            Try
                If rb.TypeCode = DxfCode.ExtendedDataBinaryChunk Then
                    ' convert back from byte
                    Dim TextString As String = ByteArrayToStr(CType(rb.Value, System.Byte()))
                    Dim xmlDoc1 As XDocument = XDocument.Parse(TextString)

                    ' Returns from inside the loop, so any binary chunks after the first are never
                    ' read.
                    Return xmlDoc1.Descendants("Position")(0).Value

                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try
        Next

        Return String.Empty
    End Function

    ''' <summary>
    ''' ASCII decoding maps each byte above 127 to '?'.
    ''' </summary>
    Public Shared Function ByteArrayToStr(dBytes As Byte()) As String
        Dim asciiEncoding As ASCIIEncoding = New ASCIIEncoding()
        Return asciiEncoding.GetString(dBytes)
    End Function

    ''' <summary>
    ''' Returns the named layer's id, creating the layer with default properties if it is missing.
    ''' The table is opened ForRead and upgraded only when a record has to be added.
    ''' </summary>
    Private Function GetLayer(acDoc As Document, acTrans As Transaction, LayerName As String) As ObjectId
        Dim acLayerTbl As LayerTable
        acLayerTbl = acTrans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)

        ' Check the layer name exists
        If acLayerTbl.Has(LayerName) = False Then

            ' The new record is owned by the transaction once added, so it is committed or rolled
            ' back with the caller's work.
            Dim acLayerTblRec As New LayerTableRecord
            ' Assign the layer properties
            acLayerTblRec.Name = LayerName
            ' Upgrade the Layer Table for write
            acLayerTbl.UpgradeOpen()
            ' Append the new Layer table record and add to the trans
            Dim acNewLayerId As ObjectId = acLayerTbl.Add(acLayerTblRec)
            acTrans.AddNewlyCreatedDBObject(acLayerTblRec, True)
            Return acNewLayerId
        Else
            Return acLayerTbl.Item(LayerName)
        End If
    End Function
    ''' <summary>
    ''' Non-command entry point for code that already has the symbol id; no prompt is shown.
    ''' </summary>
    Public Sub InsertPort(SymbolObjID As ObjectId)
        InsertPortToSymbol(SymbolObjID)
    End Sub


    ''' <summary>
    ''' Prompts for one symbol using a resource-string message and adds a port only when the
    ''' selection succeeds.
    ''' </summary>
    <CommandMethod("SymbolPort")>
    Public Sub InsertPort()
        Dim SymbolObjID As ObjectId
        If SelectASymbol(acDoc, SymbolObjID, GetResManagerObject().GetString("SelectSymbolToInsertPort"), True, False) Then
            InsertPortToSymbol(SymbolObjID)
        End If
    End Sub

    ''' <summary>
    ''' Add the added componet to the system
    ''' </summary>
    ''' <param name="oEntity">It should be Block Reference</param>
    ''' <remarks></remarks>
    Private Function AddComponent(oEntity As Entity) As HyDrawSystem.Component

        ' The new component is stored in the mvarComponent field as well as returned. It is filled
        ' from the entity's symbol data before being added to the system's component list.
        mvarComponent = New Component()
        Me.oSymbolProperty.ReadData(oEntity, mvarComponent)
        Me.oHydrwSystem.Components.Add(mvarComponent)
        Return mvarComponent

    End Function


  
End Class
