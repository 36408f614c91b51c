' Registers two overrules for polylines that carry xdata under the envelope application name, and
' draws those envelopes with gaps where port blocks sit on them. Initialize attaches a draw
' overrule and a grip overrule, both filtered by that xdata name, and turns overruling on;
' Terminate removes them. For each envelope, WorldDraw collects the port block references whose
' EnvelopeData xdata names the envelope's handle. It then intersects every edge with each port's
' extents box and draws only the pieces outside the boxes. RegenerateEnvelopes marks envelopes,
' and subsystem blocks holding them, as graphically modified so this drawing runs again.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Application = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.Xml
Imports HyDrawCAD_InsertSymbol

''' <summary>
''' Because the class implements IExtensionApplication, AutoCAD calls Initialize when the assembly
''' is loaded and Terminate when the session ends.
''' </summary>
Public Class ClsEnvelope
    Implements IExtensionApplication

    ''' <summary>
    ''' Xdata application name that marks a polyline as an envelope. Both overrules filter on it,
    ''' RegenerateEnvelopes selects by it, and the same text is the extension-dictionary key read
    ''' for an envelope's xrecord in GetXRecordData.
    ''' </summary>
    Public Const ConXdataAppName As String = "VESTHyDrawEnv"

    Private oResManager As New RenneRo.ResManager

    Public Sub Initialize() Implements Autodesk.AutoCAD.Runtime.IExtensionApplication.Initialize
        If Not Application.DocumentManager.MdiActiveDocument Is Nothing Then
            acDocument = Application.DocumentManager.MdiActiveDocument
            ' The push and pop run back to back with nothing between them, so the document's
            ' modification status is left as it was.
            acDocument.PushDbmod()
            acDocument.PopDbmod()
        End If

        'Create Envelope Draw Overrule
        myEnvDrawOverrule = New EnvelopeDrawOverrule
        ' With the xdata filter, the draw overrule runs only for polylines that carry xdata for
        ' ConXdataAppName; every other polyline keeps its default graphics.
        myEnvDrawOverrule.SetXDataFilter(ConXdataAppName)
        Overrule.AddOverrule(RXObject.GetClass(GetType(Polyline)), myEnvDrawOverrule, False)

        'Create Envelope Grip Overrule
        myEnvGripOverrule = New EnvelopeGripOverrule
        myEnvGripOverrule.SetXDataFilter(ConXdataAppName)
        Overrule.AddOverrule(RXObject.GetClass(GetType(Polyline)), myEnvGripOverrule, False)
        ' Overruling is a global switch; until it is True, neither overrule added above takes
        ' effect.
        Overrule.Overruling = True
        ' Keeps acDocument pointing at whichever document becomes current; Terminate removes the
        ' same handler.
        AddHandler Application.DocumentManager.DocumentBecameCurrent, AddressOf DocsManager_BecameCurrent
    End Sub

    Public Sub Terminate() Implements Autodesk.AutoCAD.Runtime.IExtensionApplication.Terminate
        ' Removal runs in the reverse order of Initialize. Any exception ends the sequence
        ' silently, so steps after the failing one, including removing the event handler, do not
        ' run.
        Try
            'Remove Envelope Draw Overrule
            Overrule.RemoveOverrule(RXObject.GetClass(GetType(Polyline)), myEnvDrawOverrule)

            'Remove Envelope Grip Overrule
            Overrule.RemoveOverrule(RXObject.GetClass(GetType(Polyline)), myEnvGripOverrule)
            ' Setting this global switch to False turns off overruling for the whole session, not
            ' only for these two overrules.
            Overrule.Overruling = False
            myEnvDrawOverrule.Dispose()
            myEnvGripOverrule.Dispose()

            RemoveHandler Application.DocumentManager.DocumentBecameCurrent, AddressOf DocsManager_BecameCurrent
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Created in Initialize and kept so Terminate can remove and dispose the same instances.
    ''' </summary>
    Private myEnvDrawOverrule As EnvelopeDrawOverrule
    Private myEnvGripOverrule As EnvelopeGripOverrule

    ''' <summary>
    ''' Holds the document that most recently became current; written at Initialize and by
    ''' DocsManager_BecameCurrent.
    ''' </summary>
    Private acDocument As Document
    Private Sub DocsManager_BecameCurrent(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        ' A null document leaves the previously stored document in place.
        If e.Document Is Nothing Then
            Exit Sub
        End If
        acDocument = e.Document
    End Sub

    ''' <summary>
    ''' Forces every envelope in the active drawing to redraw through the draw overrule, for example
    ''' after ports have moved. All work happens in one open-close transaction; without an active
    ''' document nothing happens.
    ''' </summary>
    Public Shared Sub RegenerateEnvelopes()
        Dim oAcDoc As Document = Application.DocumentManager.MdiActiveDocument
        If oAcDoc Is Nothing Then Exit Sub
        Dim oTrans As Transaction = oAcDoc.Database.TransactionManager.StartOpenCloseTransaction

        Try
            ' The four filter items form an OR group, so SelectAll returns entities from the whole
            ' drawing with xdata registered under either "VESTHyDraw" or the envelope name.
            Dim SelAllFilter(3) As TypedValue
            SelAllFilter.SetValue(New TypedValue(DxfCode.Operator, "<or"), 0)
            SelAllFilter.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDraw"), 1)
            SelAllFilter.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, ClsEnvelope.ConXdataAppName), 2)
            SelAllFilter.SetValue(New TypedValue(DxfCode.Operator, "or>"), 3)
            Dim selfilter As New Autodesk.AutoCAD.EditorInput.SelectionFilter(SelAllFilter)
            Dim oSymbolProp As New SymbolProperty(oAcDoc)
            Dim SymbolResult As PromptSelectionResult = oAcDoc.Editor.SelectAll(selfilter)
            Dim SelectionSymbols As SelectionSet = SymbolResult.Value
            ' When nothing matches, the status is not OK and the loop is skipped, but the
            ' transaction still commits.
            If SymbolResult.Status = PromptStatus.OK Then
                SelectionSymbols = SymbolResult.Value
                If Not SelectionSymbols Is Nothing Then
                    Dim Symbols() As ObjectId = SelectionSymbols.GetObjectIds
                    For Each SymbolID As ObjectId In Symbols
                        Dim oEnt As Entity = oTrans.GetObject(SymbolID, OpenMode.ForRead)
                        ' RecordGraphicsModified needs write access, so the entity is upgraded
                        ' just for the call and downgraded again. The flagged entity is
                        ' regenerated, which calls WorldDraw again.
                        If oSymbolProp.IsEnvelope(oEnt) Then
                            oEnt.UpgradeOpen()
                            oEnt.RecordGraphicsModified(True)
                            oEnt.DowngradeOpen()
                        Else
                            ' An envelope inside a subsystem block is drawn through the block
                            ' reference, so the reference itself is flagged rather than the nested
                            ' polyline. It is flagged once for each envelope found in its
                            ' definition. If oEnt is not a BlockReference, the cast on the next
                            ' line throws and the Catch aborts the whole pass.
                            If oSymbolProp.IsValidSubSystem(oEnt) Then
                                Dim childB As BlockReference = oEnt
                                Dim oSymBTR As BlockTableRecord = oTrans.GetObject(childB.BlockTableRecord, OpenMode.ForRead)
                                For Each oChildenEnt As ObjectId In oSymBTR
                                    Dim oSubEnt As Entity = oTrans.GetObject(oChildenEnt, OpenMode.ForRead)
                                    If oSymbolProp.IsEnvelope(oSubEnt) Then
                                        oEnt.UpgradeOpen()
                                        oEnt.RecordGraphicsModified(True)
                                        oEnt.DowngradeOpen()
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
            End If
            ' Commit makes the graphics-modified flags take effect; on any exception the Catch
            ' aborts instead, dropping the flags set so far.
            oTrans.Commit()
        Catch
            oTrans.Abort()
        Finally
            oTrans.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Draw overrule for envelope polylines. WorldDraw either falls back to the default drawing or
    ''' replaces it with broken straight segments. The other members find the envelope's ports, read
    ''' component types from xdata or xrecords, and compute edge and box crossings.
    ''' </summary>
    Friend Class EnvelopeDrawOverrule
        Inherits Autodesk.AutoCAD.GraphicsInterface.DrawableOverrule

        ''' <summary>
        ''' Per-edge sort direction set inside WorldDraw: True sorts the edge's points by X, False
        ''' by Y.
        ''' </summary>
        Private PortOnHorzLine As Boolean = True

        ''' <summary>
        ''' Xdata application name read by IsHyDrawConnector. It is also used for ComponentType
        ''' lookups on non-envelopes, both as an xdata name and as an extension-dictionary key.
        ''' </summary>
        Public Const strXDataAppName As String = "VESTHyDraw"
        Public Const EnvXdataAppName As String = ConXdataAppName

        Private NonOverrulingCommands As String = "ADDNEWDISPPROPS"

        Public Sub Log(ByVal str As String)
        End Sub

        ''' <summary>
        ''' Only polylines with a database id and at least one attached port get custom graphics.
        ''' Every other case, including any exception, returns the default drawing from
        ''' MyBase.WorldDraw.
        ''' </summary>
        Public Overrides Function WorldDraw(ByVal drawable As Autodesk.AutoCAD.GraphicsInterface.Drawable, ByVal wd As Autodesk.AutoCAD.GraphicsInterface.WorldDraw) As Boolean

            If Application.DocumentManager.MdiActiveDocument Is Nothing Then
                Return MyBase.WorldDraw(drawable, wd)
            End If
            'Check Drawable Is Polyline
            If Not (TypeOf drawable Is Polyline) Then
                Return MyBase.WorldDraw(drawable, wd)
            End If
            Dim ObjID As ObjectId = drawable.Id
            ' A null id means the polyline is not in a database, so it has no ports to look up.
            If ObjID.IsNull Then
                Return MyBase.WorldDraw(drawable, wd)
            End If
            Try
                Log("CommonFunction World Draw Start")
                'Get Current document
                Dim Cline As Polyline = drawable
                ' The document is found from the polyline's own database, which need not be the
                ' active one.
                Dim oAcDoc As Document = Application.DocumentManager.GetDocument(Cline.Database)

                'Get envelope Matrix
                Dim mat As Matrix3d = wd.Geometry.ModelToWorldTransform

                Dim intPoints As New Point3dCollection
                Dim oSymbolProperty As New SymbolProperty(oAcDoc)
                Dim aeLongTransID As Autodesk.AutoCAD.DatabaseServices.ObjectId
                ' During a long transaction, the matching entity in the origin block is looked up
                ' first, and ports are searched against that entity's owner and handle. Otherwise
                ' the polyline's own SymbolID from ComponentHandleStr is passed as a second match
                ' key for the ports' EnvelopeData strings.
                aeLongTransID = Application.LongTransactionManager.CurrentLongTransactionFor(oAcDoc)

                Dim PortObjIDs As ObjectIdCollection
                If (aeLongTransID <> Autodesk.AutoCAD.DatabaseServices.ObjectId.Null) Then
                    Dim oEnvEntity As Entity = ReadChildDataUsingParentOrigin(Cline, oAcDoc)
                    PortObjIDs = SelectPortsAttachedWithEnvelope(oAcDoc, oEnvEntity, oSymbolProperty)
                Else
                    Dim sEnvelopeOriginalHandle As String = oEntOriginalHandle(Cline)
                    PortObjIDs = SelectPortsAttachedWithEnvelope(oAcDoc, Cline, oSymbolProperty, sEnvelopeOriginalHandle)
                End If

                ' With no ports, the polyline keeps its full default look, including linetype,
                ' widths and arcs; the custom path below draws only straight lines.
                If PortObjIDs.Count = 0 Then
                    Return MyBase.WorldDraw(drawable, wd)
                End If

                ' Each vertex starts one edge, and the last edge always runs back to vertex 0
                ' whether or not the polyline is closed; with 4 vertices the edges are 0-1, 1-2,
                ' 2-3 and 3-0. Bulges are not used, so arc segments are drawn as chords.
                For ii As Integer = 0 To Cline.NumberOfVertices - 1
                    Dim EnvelopeLine As Line
                    If Cline.NumberOfVertices > ii + 1 Then
                        EnvelopeLine = New Line(Cline.GetPoint3dAt(ii), Cline.GetPoint3dAt(ii + 1))
                    Else
                        EnvelopeLine = New Line(Cline.GetPoint3dAt(ii), Cline.GetPoint3dAt(0))
                    End If

                    ' Only the color index is set; it is set before each edge so all pieces of the
                    ' edge share the polyline's color.
                    wd.SubEntityTraits.Color = Cline.ColorIndex
                    Dim stPt As Point3d = EnvelopeLine.StartPoint
                    Dim Direction As Vector3d = stPt.GetVectorTo(EnvelopeLine.EndPoint)
                    Dim normal As Vector3d = Direction.GetNormal
                    Dim isVerticalOrHorizontal As Boolean = False
                    If Not normal.IsParallelTo(Vector3d.XAxis) And
                        Not normal.IsParallelTo(Vector3d.YAxis) Then
                        isVerticalOrHorizontal = True
                    End If
                    intPoints = New Point3dCollection
                    ' Crossings are computed in the polyline's own coordinates and transformed by
                    ' mat afterwards, together with the edge ends. mat differs from identity when
                    ' the envelope is drawn through a block reference.
                    GetPortEnvelopeIntersectionPt(oAcDoc, EnvelopeLine, intPoints, PortObjIDs)
                    Dim pt1 As Point3d = EnvelopeLine.StartPoint.TransformBy(mat)
                    Dim pt2 As Point3d = EnvelopeLine.EndPoint.TransformBy(mat)

                    ' The list becomes start, crossings, end. The padding in
                    ' GetPortEnvelopeIntersectionPt keeps the crossing count even, so the list has
                    ' an even length and pairs up below.
                    If intPoints.Count > 0 Then
                        Dim newIntPoints As New Point3dCollection
                        newIntPoints.Add(pt1)
                        For Each intPt As Point3d In intPoints
                            newIntPoints.Add(intPt.TransformBy(mat))
                        Next
                        newIntPoints.Add(pt2)

                        ' An edge whose ends differ in X by less than 0.01 counts as vertical and
                        ' is sorted by Y. So (0,0)-(0,10) sorts by Y, while (0,0)-(10,0.5) sorts
                        ' by X.
                        If (Math.Abs(pt1.X - pt2.X) < 0.01) Then
                            PortOnHorzLine = False
                        Else : PortOnHorzLine = True
                        End If
                        SortPoints(newIntPoints, PortOnHorzLine)
                        ' After sorting, points 0-1, 2-3 and so on are drawn, and the stretches
                        ' 1-2, 3-4 inside the port boxes are left out. For edge (0,0)-(10,0) and a
                        ' port box spanning X 4 to 6, the list 0, 4, 6, 10 draws 0-4 and 6-10. An
                        ' odd list would make jj + 1 run past the end, and the Catch would fall
                        ' back to the default drawing.
                        For jj As Integer = 0 To newIntPoints.Count - 1 Step 2
                            pt1 = newIntPoints(jj)
                            pt2 = newIntPoints(jj + 1)

                            ' In the block editor only zero-length pieces are skipped; elsewhere a
                            ' piece is also skipped when either end lies exactly on the world
                            ' origin.
                            If (Autodesk.AutoCAD.Internal.AcAeUtilities.IsInBlockEditor) Then
                                If (Not pt1.IsEqualTo(pt2)) Then
                                    wd.Geometry.WorldLine(pt1, pt2)
                                End If
                            Else
                                'intercepts are not equal, start or end points are not zero
                                If (Not pt1.IsEqualTo(pt2) And Not pt1.IsEqualTo(Point3d.Origin) And
                                    Not pt2.IsEqualTo(Point3d.Origin)) Then
                                    wd.Geometry.WorldLine(pt1, pt2)
                                End If
                            End If
                        Next
                    Else : wd.Geometry.WorldLine(pt1, pt2)
                    End If
                Next
                Log("CommonFunction World Draw ended")
            Catch
                Return MyBase.WorldDraw(drawable, wd)
            End Try

            ' MyBase.WorldDraw is not called on this path, so only the lines drawn here are shown.
            Return True

        End Function

        ''' <summary>
        ''' Reads the SymbolID from the entity's ComponentHandleStr xdata. Each binary chunk is
        ''' decoded as UTF-8 and parsed as XML on its own, unlike GetStrFromBuffer, which joins
        ''' chunks. The first SymbolID of the first chunk that yields one is returned. A chunk that
        ''' fails is skipped by the inner Catch, and an empty string results when nothing is found.
        ''' </summary>
        Private Function oEntOriginalHandle(ByVal oEnt As Entity)
            Try
                Dim oRB As ResultBuffer = oEnt.GetXDataForApplication("ComponentHandleStr")
                If Not oRB Is Nothing Then
                    For Each oTV As TypedValue In oRB
                        Try
                            If (oTV.TypeCode = DxfCode.BinaryChunk) Then
                                Dim oParamSetCompIDStr As String = ByteArrayToStr(oTV.Value)
                                Dim oParamSetCompXDOC As XDocument = XDocument.Parse(oParamSetCompIDStr)
                                Return oParamSetCompXDOC.Descendants("SymbolID").ElementAtOrDefault(0).Value

                            End If

                        Catch ex As System.Exception

                        End Try
                    Next
                End If


            Catch
            End Try
            Return String.Empty
        End Function

        ''' <summary>
        ''' During a long transaction, returns the first symbol or connector in the origin block
        ''' whose SymbolID equals that of SelectedEntity. It returns Nothing when there is no long
        ''' transaction or no match. WorldDraw hands the result to SelectPortsAttachedWithEnvelope
        ''' as the envelope.
        ''' </summary>
        Private Function ReadChildDataUsingParentOrigin(ByVal SelectedEntity As Entity, ByVal acDoc As Document) As Entity
            Dim ChildEnt As Entity = Nothing
            Dim aeLongTransID As Autodesk.AutoCAD.DatabaseServices.ObjectId
            aeLongTransID = Application.LongTransactionManager.CurrentLongTransactionFor(acDoc)

            ' The document is locked for the duration of the lookup, and the lock is released when
            ' the Using block ends.
            Using docLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
                Dim oAcTransaction As Transaction = acDoc.Database.TransactionManager.StartOpenCloseTransaction()

                Try

                    Dim objID As ObjectId
                    If (aeLongTransID <> Autodesk.AutoCAD.DatabaseServices.ObjectId.Null) Then

                        Dim trans As LongTransaction = aeLongTransID.GetObject(OpenMode.ForWrite, False)
                        objID = trans.OriginBlock

                        ' The origin block is the block definition being edited in the long
                        ' transaction; its entities are scanned in definition order.
                        Dim oOrininalBlk As BlockTableRecord = objID.GetObject(OpenMode.ForRead, False)
                        Dim myBTREnum As BlockTableRecordEnumerator = oOrininalBlk.GetEnumerator()
                        While myBTREnum.MoveNext()
                            Dim oBlk As Entity = oAcTransaction.GetObject(myBTREnum.Current, OpenMode.ForRead)
                            If ((IsValidSymbol(oBlk, acDoc)) Or IsHyDrawConnector(oBlk)) Then
                                Dim sOBlkOriginalHandle As String = oEntOriginalHandle(oBlk)
                                Dim sSelEntOriginalHandle As String = oEntOriginalHandle(SelectedEntity)
                                ' Both sides come from oEntOriginalHandle, so two entities without
                                ' a SymbolID compare equal as empty strings, and the first valid
                                ' candidate is taken.
                                If sOBlkOriginalHandle = sSelEntOriginalHandle Then
                                    ChildEnt = oBlk
                                    Exit While
                                End If
                            End If
                        End While

                    End If
                    oAcTransaction.Commit()

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' Only AutoCAD runtime exceptions are caught here; any other exception passes
                    ' out to the Catch in WorldDraw.
                    oAcTransaction.Abort()


                Finally
                    oAcTransaction.Dispose()
                End Try

            End Using

            Return ChildEnt
        End Function

        ''' <summary>
        ''' True for an envelope, or for any entity whose ComponentType from xdata is non-blank;
        ''' errors count as False.
        ''' </summary>
        Function IsValidSymbol(ByVal oEntity As Entity, ByVal acDoc As Document) As Boolean
            Try
                Dim CompType As String
                If IsEnvelope(oEntity) = True Then
                    Return True
                End If
                CompType = GetPropertyStoredInXData(oEntity, acDoc)

                If Not CompType.Trim = String.Empty Then
                    Return True
                End If

            Catch
            End Try
            Return False
        End Function

        ''' <summary>
        ''' True only for a polyline with xdata under strXDataAppName. The first check already
        ''' rejects everything else, so the inner type test always holds.
        ''' </summary>
        Public Function IsHyDrawConnector(ByVal oEntity As Entity) As Boolean
            If Not TypeOf oEntity Is Polyline Then Return False

            Try
                If TypeOf oEntity Is Polyline Then
                    Dim oRb As ResultBuffer = oEntity.GetXDataForApplication(strXDataAppName)
                    If oRb Is Nothing Then
                        Return False
                    Else
                        Return True
                    End If
                End If

                Return False
            Catch
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Walks model space and collects port block references whose EnvelopeData names ENV. A
        ''' subsystem reference is searched inside its definition only when that definition owns
        ''' ENV, so the nested ports and the nested envelope share the block's coordinates. Any
        ''' other block reference is tested itself, and only one level of nesting is searched. An
        ''' error ends the walk, and the ports found so far are returned.
        ''' </summary>
        Private Function SelectPortsAttachedWithEnvelope(ByVal acDoc As Document, ByVal ENV As Entity,
                                                    ByVal obj As SymbolProperty, Optional ByVal EnvOrigHAND As String = "") As ObjectIdCollection
            Dim ObjIdColl As New ObjectIdCollection
            Dim oAcTransaction As OpenCloseTransaction = acDoc.Database.TransactionManager.StartOpenCloseTransaction()
            Try
                Dim bt As BlockTable = oAcTransaction.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
                Dim ms As BlockTableRecord = oAcTransaction.GetObject(bt.Item(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                Dim btEnum As BlockTableRecordEnumerator = ms.GetEnumerator()
                Dim Entity As Entity
                While btEnum.MoveNext
                    Try
                        Entity = oAcTransaction.GetObject(btEnum.Current, OpenMode.ForRead)
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    End Try

                    If (Entity IsNot Nothing) Then
                        If (TypeOf Entity Is BlockReference) Then
                            If (obj.IsValidSubSystem(Entity) = True) Then
                                Dim childB As BlockReference = Entity
                                ' ENV.BlockId is the envelope's owner. For a model-space envelope
                                ' that is model space, which no block reference points to, so
                                ' nested ports are considered only for envelopes inside a
                                ' subsystem block.
                                If ENV.BlockId = childB.BlockTableRecord Then
                                    Dim oSymBTR As BlockTableRecord = oAcTransaction.GetObject(childB.BlockTableRecord, OpenMode.ForRead)
                                    For Each oEnt As ObjectId In oSymBTR
                                        ' The DXF class name is read from the id before opening,
                                        ' so only block references inside the definition are
                                        ' opened and tested.
                                        If (oEnt.ObjectClass.DxfName.ToUpperInvariant.Equals("INSERT")) Then
                                            Dim eSubChild As Entity = oAcTransaction.GetObject(oEnt, OpenMode.ForRead)
                                            GetPortInformation(acDoc, eSubChild, ENV.ObjectId.Handle, ObjIdColl, EnvOrigHAND)
                                        End If
                                    Next

                                End If
                            Else
                                GetPortInformation(acDoc, Entity, ENV.ObjectId.Handle, ObjIdColl, EnvOrigHAND)
                            End If
                        End If
                    End If
                End While

                obj = Nothing
                oAcTransaction.Commit()

            Catch
                oAcTransaction.Abort()

            Finally
                oAcTransaction.Dispose()

            End Try
            Return ObjIdColl
        End Function

        ''' <summary>
        ''' Adds oBlk to ObjIdColl when it is a port and one of the ASCII strings in its
        ''' EnvelopeData xdata names the envelope.
        ''' </summary>
        Private Sub GetPortInformation(ByVal acDoc As Document, ByVal oBlk As Entity, ByVal EnvHandle As Handle, ByRef ObjIdColl As ObjectIdCollection, ByVal EnvhandleInEnv As String)
            Dim dataAttrib As String = "EnvelopeData"

            ' Blocks that are not ports are ignored, whatever xdata they carry.
            If IsPortSymbol(oBlk, acDoc) = True Then
                Dim rxBuf As ResultBuffer = oBlk.GetXDataForApplication(dataAttrib)
                If Not rxBuf Is Nothing Then
                    For Each tv As TypedValue In rxBuf
                        If tv.TypeCode = DxfCode.ExtendedDataAsciiString Then
                            ' A port matches when its EnvelopeData string equals the envelope
                            ' handle as a decimal number, or equals the original handle string. A
                            ' handle of hex 2A has value 42, so a stored "42" matches. A string
                            ' that is not numeric is compared only as text, and the model-space
                            ' walk goes on.
                            If tv.Value.ToString = EnvhandleInEnv OrElse (IsNumeric(tv.Value.ToString) AndAlso CDbl(tv.Value.ToString) = EnvHandle.Value) Then
                                ObjIdColl.Add(oBlk.ObjectId)
                            End If
                        End If
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Compares ComponentType with "PORT" case-insensitively, so "Port" also matches; a missing
        ''' type gives an empty string and False.
        ''' </summary>
        Public Function IsPortSymbol(ByVal oEntity As Entity, ByVal acDoc As Document) As Boolean
            Try
                Dim CompType As String = GetPropertyStoredInXData(oEntity, acDoc)
                If CompType.ToUpperInvariant = "PORT" Then
                    Return True
                End If

            Catch ex As System.Exception

            End Try
            Return False
        End Function

        ''' <summary>
        ''' Appends every point where acLine crosses the extents box of a port in PortColl, then
        ''' pads the list to an even count. Nothing is added when PortColl is empty.
        ''' </summary>
        Private Sub GetPortEnvelopeIntersectionPt(ByVal acDoc As Document, ByVal acLine As Line,
                                                  ByRef AvailablePorts As Point3dCollection, ByRef PortColl As ObjectIdCollection)
            'check port block is inside envelope
            If PortColl Is Nothing OrElse PortColl.Count <= 0 Then Exit Sub
            Dim oAcTransaction As OpenCloseTransaction = acDoc.Database.TransactionManager.StartOpenCloseTransaction()

            Dim tempPortpointcol As New Point3dCollection

            Try
                For Each objid As ObjectId In PortColl
                    tempPortpointcol = New Point3dCollection
                    Dim oPortBlk As BlockReference = oAcTransaction.GetObject(objid, OpenMode.ForRead)
                    ' GeometryExtentsBestFit gives an axis-aligned box in the owner's coordinates.
                    ' For a rotated port the box encloses the whole outline, so the gap can be
                    ' wider than the port itself.
                    CheckIntersection(acLine, oPortBlk.GeometryExtentsBestFit().MaxPoint, oPortBlk.GeometryExtentsBestFit().MinPoint, tempPortpointcol)
                    oPortBlk.Dispose()
                    If (tempPortpointcol.Count > 0) Then
                        For Each pt As Point3d In tempPortpointcol
                            AvailablePorts.Add(pt)
                        Next
                    End If
                Next

                'It might be possible, Port is attached at one side
                'from other end, it does not touch Envelope
                'So select intersected point, which is closest to Envelope
                If AvailablePorts.Count Mod 2 > 0 Then
                    ' For edge (0,0)-(10,0) and one crossing at (8,0), the crossing is 8 from the
                    ' start and 2 from the end, so (10,0) is added. WorldDraw then draws 0-8 and
                    ' skips the zero-length 10-10, leaving a gap from 8 to 10. Only the first
                    ' crossing decides which end is added.
                    If AvailablePorts(0).DistanceTo(acLine.StartPoint) > AvailablePorts(0).DistanceTo(acLine.EndPoint) Then
                        AvailablePorts.Add(acLine.EndPoint)
                    Else : AvailablePorts.Add(acLine.StartPoint)
                    End If
                End If
                oAcTransaction.Commit()
            Catch
                oAcTransaction.Abort()
            Finally
                oAcTransaction.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Adds the points where acLine crosses the four sides of the box given by GminP and GmaxP.
        ''' A cheap extents test runs first, so a box far from the edge produces no work; errors
        ''' leave the list as it is.
        ''' </summary>
        Private Sub CheckIntersection(ByVal acLine As Line, ByVal GmaxP As Point3d, ByVal GminP As Point3d, ByRef AvailablePorts As Point3dCollection)

            Try
                If CanLineIntersectWith(GmaxP, GminP, acLine.GeometricExtents.MaxPoint, acLine.GeometricExtents.MinPoint) Then
                    ' The polyline is never added to a database. It only holds the closed
                    ' rectangle min, (max X, min Y), max, (min X, max Y), min, with Z dropped.
                    Dim ObjPolyLine As New Polyline
                    ObjPolyLine.AddVertexAt(0, New Point2d(GminP.X, GminP.Y), 0, 0, 0)
                    ObjPolyLine.AddVertexAt(1, New Point2d(GmaxP.X, GminP.Y), 0, 0, 0)
                    ObjPolyLine.AddVertexAt(2, New Point2d(GmaxP.X, GmaxP.Y), 0, 0, 0)
                    ObjPolyLine.AddVertexAt(3, New Point2d(GminP.X, GmaxP.Y), 0, 0, 0)
                    ObjPolyLine.AddVertexAt(4, New Point2d(GminP.X, GminP.Y), 0, 0, 0)
                    ' With 5 vertices the loop covers the four sides 0-1 through 3-4.
                    For Cnt As Integer = 0 To ObjPolyLine.NumberOfVertices - 2
                        Dim CurrPt As Point3d = ObjPolyLine.GetPoint3dAt(Cnt)
                        Dim NextPt As Point3d = ObjPolyLine.GetPoint3dAt(Cnt + 1)

                        IntersectWith_seg(acLine.StartPoint, acLine.EndPoint, CurrPt, NextPt, AvailablePorts)
                    Next

                End If

            Catch
            End Try

        End Sub

        ''' <summary>
        ''' Intersects two segments in the XY plane and returns True when they cross. The crossing
        ''' is added to oPointColl unless it is already there; Z is ignored, and the added point has
        ''' Z 0.
        ''' </summary>
        Private Function IntersectWith_seg(ByVal oPolyLine1StPt As Point3d, ByVal oPolyLine1EndPt As Point3d,
                                           ByVal oPolyLine2StPt As Point3d, ByVal oPolyLine2EndPt As Point3d, ByRef oPointColl As Point3dCollection) As Boolean
            Try
                Dim l1p1 As Double = oPolyLine1StPt.X, l1p2 As Double = oPolyLine1EndPt.X, l1p3 As Double = oPolyLine1StPt.Y _
                , l1p4 As Double = oPolyLine1EndPt.Y, l2p1 As Double = oPolyLine2StPt.X, l2p2 As Double = oPolyLine2EndPt.X, l2p3 As Double = oPolyLine2StPt.Y _
                , l2p4 As Double = oPolyLine2EndPt.Y

                Dim dAX As Double, dBX As Double, dAY As Double, dBY As Double, dAlphaA As Double, dAlphaB As Double
                Dim bIntesect As Boolean
                dAX = l1p2 - l1p1
                dAY = l1p4 - l1p3
                dBX = l2p2 - l2p1
                dBY = l2p4 - l2p3
                ' A zero cross product means the segments are parallel or one has zero length.
                ' Nothing is added, so an edge running along a box side gets no point from that
                ' side.
                If (dBX * dAY - dBY * dAX) = 0 Then
                    Return False
                End If

                ' dAlphaA is the crossing's parameter along the second segment (the box side), and
                ' dAlphaB is its parameter along the first (the edge). For edge (0,0)-(10,0) and
                ' side (4,-1)-(4,1), the denominator is -20, dAlphaA = -10 / -20 = 0.5 and dAlphaB
                ' = 8 / 20 = 0.4, giving (4,0).
                dAlphaA = (dAX * (l2p3 - l1p3) + dAY * (l1p1 - l2p1)) / (dBX * dAY - dBY * dAX)
                dAlphaB = (dBX * (l1p3 - l2p3) + dBY * (l2p1 - l1p1)) / (dBY * dAX - dBX * dAY)
                ' Both ranges include 0 and 1, so a segment that only touches an end of the other
                ' still counts.
                bIntesect = (dAlphaA >= 0 AndAlso dAlphaA <= 1 AndAlso dAlphaB >= 0 AndAlso dAlphaB <= 1)

                If bIntesect Then
                    Dim intpoint As New Point3d(l1p1 + dAlphaB * dAX, l1p3 + dAlphaB * dAY, 0)
                    ' A point already in the collection is not added again, which matters at a box
                    ' corner that two sides share.
                    If Not oPointColl.Contains(intpoint) Then oPointColl.Add(intpoint)
                    Return True
                End If

            Catch

            End Try
            Return False
        End Function

        ''' <summary>
        ''' Overlap test for two axis-aligned boxes, each given by max and min points, using only X
        ''' and Y. For each box it builds the min corner, the corner at max X and the corner at max
        ''' Y, which is all PointsIntersectsWith reads.
        ''' </summary>
        Private Function CanLineIntersectWith(ByVal GmaxP1 As Point3d, ByVal GminP1 As Point3d, ByVal GmaxP2 As Point3d, ByVal GminP2 As Point3d) As Boolean

            Dim poLowerBoundary1 As New Point3d(GminP1.X, GminP1.Y, 0)
            Dim poLowerBoundary2 As New Point3d(GmaxP1.X, GminP1.Y, 0)
            Dim poLowerBoundary3 As New Point3d(GminP1.X, GmaxP1.Y, 0)

            Dim poHigherBoudary1 As New Point3d(GminP2.X, GminP2.Y, 0)
            Dim poHigherBoudary2 As New Point3d(GmaxP2.X, GminP2.Y, 0)
            Dim poHigherBoudary3 As New Point3d(GminP2.X, GmaxP2.Y, 0)

            Return PointsIntersectsWith(poLowerBoundary1, poLowerBoundary2, poLowerBoundary3, poHigherBoudary1, poHigherBoudary2, poHigherBoudary3)
        End Function

        Private Function PointsIntersectsWith(ByVal Boundry1Pt As Point3d, ByVal Boundry1Pt1 As Point3d, ByVal Boundry1Pt2 As Point3d,
                                              ByVal Boundry2Pt As Point3d, ByVal Boundry2Pt1 As Point3d, ByVal Boundry2Pt2 As Point3d) As Boolean
            ' The boxes overlap when, in both X and Y, each box's minimum is below the other's
            ' maximum plus 0.05. X ranges 0 to 2 and 2.03 to 5 overlap, since 0 < 5.05 and 2.03 <
            ' 2.05; ranges 0 to 2 and 2.1 to 5 do not.
            Dim KErr As Double = 0.05
            If Boundry1Pt.X < Boundry2Pt1.X + KErr AndAlso Boundry2Pt.X < Boundry1Pt1.X + KErr AndAlso
                   Boundry1Pt.Y < Boundry2Pt2.Y + KErr AndAlso Boundry2Pt.Y < Boundry1Pt2.Y + KErr Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' True only for a polyline carrying xdata under ConXdataAppName, the same test the draw
        ''' overrule's xdata filter applies.
        ''' </summary>
        Private Function IsEnvelope(ByVal oEntity As Entity) As Boolean
            Try
                If TypeOf oEntity Is Polyline Then
                    Dim oRb As ResultBuffer = oEntity.GetXDataForApplication(ConXdataAppName)
                    If oRb Is Nothing Then
                        Return False
                    Else
                        Return True
                    End If
                End If

                Return False
            Catch ex As System.Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Returns the ComponentType value stored as XML, or an empty string when it is missing or
        ''' anything fails. An envelope keeps the XML in an xrecord of its extension dictionary;
        ''' other entities keep it in xdata under strXDataAppName. In both cases GetStrFromBuffer
        ''' joins the binary chunks before parsing.
        ''' </summary>
        Function GetPropertyStoredInXData(ByVal selEnt As Entity, ByVal acDoc As Document) As String
            Try
                Dim IsEnv As Boolean = False
                If IsEnvelope(selEnt) = True Then IsEnv = True
                Dim oResultBuffer As ResultBuffer
                If IsEnv = True Then
                    oResultBuffer = GetXRecordData(selEnt, acDoc)
                Else
                    oResultBuffer = selEnt.GetXDataForApplication(strXDataAppName)
                End If
                Dim sXDataString As String = GetStrFromBuffer(oResultBuffer)
                Dim oXMLDoc As XmlDocument = New XmlDocument
                Try
                    oXMLDoc.LoadXml(sXDataString)
                Catch ex As System.Exception
                    Return String.Empty
                End Try
                Dim oXmlNode As XmlNode
                ' For an envelope, property nodes sit one level deeper, under the first child of
                ' the document's first node; otherwise they are that first node's children. The
                ' first node whose InternalName is ComponentType supplies its Value attribute. A
                ' node lacking either attribute throws, and the outer Catch leads to an empty
                ' string.
                If oXMLDoc.ChildNodes.Item(0).ChildNodes.Count > 0 Then
                    If IsEnv = True Then
                        For Each oXmlNode In oXMLDoc.ChildNodes.Item(0).ChildNodes.Item(0)
                            If oXmlNode.Attributes.GetNamedItem("InternalName").InnerText = "ComponentType" Then
                                Return oXmlNode.Attributes.GetNamedItem("Value").InnerText
                            End If
                        Next
                    Else
                        For Each oXmlNode In oXMLDoc.ChildNodes.Item(0).ChildNodes
                            If oXmlNode.Attributes.GetNamedItem("InternalName").InnerText = "ComponentType" Then
                                Return oXmlNode.Attributes.GetNamedItem("Value").InnerText
                            End If
                        Next
                    End If
                End If
            Catch

            End Try
            Return String.Empty
        End Function

        ''' <summary>
        ''' Joins the bytes of every BinaryChunk value in buffer order and decodes them as UTF-8,
        ''' skipping other value types. Chunks of 3 and 2 bytes fill positions 0-2 and then 3-4. A
        ''' null buffer, or one without binary chunks, gives an empty string.
        ''' </summary>
        Function GetStrFromBuffer(ByVal myResBuffer As ResultBuffer) As String

            If myResBuffer Is Nothing Then Return String.Empty

            Dim dBytes() As Byte
            ' ctr only records whether a chunk has been seen: the first chunk starts at 0, and
            ' every later one starts at the current length.
            Dim ctr As Integer = 1
            Dim iStart, iEnd As Integer
            Dim arrTemp() As Byte
            Dim strTmp As String = String.Empty
            For Each oTyp As TypedValue In myResBuffer
                Try
                    If oTyp.TypeCode = DxfCode.BinaryChunk Then
                        arrTemp = oTyp.Value
                        If ctr = 1 Then
                            iStart = 0
                            ctr = 2
                        Else
                            iStart = dBytes.Length
                            ctr = ctr + 1
                        End If
                        iEnd = iStart + arrTemp.Length - 1
                        ' ReDim Preserve grows the array to end at iEnd and keeps the bytes
                        ' already copied.
                        ReDim Preserve dBytes(0 To iEnd)

                        arrTemp.CopyTo(dBytes, iStart)
                    End If
                Catch

                End Try
            Next

            ' dBytes stays Nothing when no chunk was found, and decoding is skipped.
            If Not IsNothing(dBytes) Then
                strTmp = ByteArrayToStr(dBytes)
            End If

            Return strTmp
        End Function

        ''' <summary>
        ''' Opens its own open-close transaction around the private overload, so callers need none.
        ''' It returns Nothing when the xrecord cannot be read.
        ''' </summary>
        Function GetXRecordData(ByVal oEntity As Entity, ByVal acDoc As Document) As ResultBuffer
            Dim oAcTransaction As OpenCloseTransaction = acDoc.Database.TransactionManager.StartOpenCloseTransaction()
            Dim retResultBuffer As ResultBuffer = Nothing
            Try
                retResultBuffer = GetXRecordData(oAcTransaction, oEntity)
                oAcTransaction.Commit()

            Catch ex As System.Exception
                oAcTransaction.Abort()
            Finally
                oAcTransaction.Dispose()
            End Try

            Return retResultBuffer
        End Function

        ''' <summary>
        ''' Reads the xrecord from the entity's extension dictionary, keyed by "VESTHyDrawEnv" for
        ''' envelopes and by strXDataAppName otherwise. It returns Nothing when there is no
        ''' extension dictionary, the key is missing, or reading fails.
        ''' </summary>
        Private Function GetXRecordData(ByVal Trans As OpenCloseTransaction, ByVal oEntity As Entity) As ResultBuffer
            Try
                Dim DictID As ObjectId = oEntity.ExtensionDictionary
                If DictID.IsNull Then Return Nothing

                Dim myDict As DBDictionary = Trans.GetObject(oEntity.ExtensionDictionary, OpenMode.ForRead)
                Dim xrecID As ObjectId
                Try
                    If IsEnvelope(oEntity) = True Then
                        xrecID = myDict.GetAt("VESTHyDrawEnv")
                    Else
                        xrecID = myDict.GetAt(strXDataAppName)
                    End If

                    Dim myRec As Xrecord = Trans.GetObject(xrecID, OpenMode.ForRead)
                    Return myRec.Data

                Catch ex As System.Exception
                    Return Nothing
                End Try

            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Decodes the bytes as UTF-8; callers guard against passing Nothing.
        ''' </summary>
        Public Function ByteArrayToStr(ByVal dBytes() As Byte) As String
            Dim StrVal As String
            Dim UTF As New System.Text.UTF8Encoding()
            StrVal = UTF.GetString(dBytes)
            Return StrVal
        End Function

        Private Function GetRGB(ByRef RGBVal As Integer, ByRef Num As Short) As Integer
            If Num > 0 And Num < 4 And RGBVal > -1 And RGBVal < 16777216 Then
                Return RGBVal \ 256 ^ (Num - 1) And 255
            Else
                GetRGB = GetRGB(CInt(RGBVal - 16777216), CShort(Num))
            End If
        End Function

        ''' <summary>
        ''' Called by Terminate after the overrule is removed, and passes the release on to the base
        ''' class.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal A_1 As Boolean)
            MyBase.Dispose(A_1)
        End Sub

        Private Function getContinuousLineTypeID(ByVal acDocument As Document) As ObjectId
            Using ocTrans As OpenCloseTransaction = acDocument.Database.TransactionManager.StartOpenCloseTransaction()
                Try
                    Dim oLinetypeTable As LinetypeTable = ocTrans.GetObject(acDocument.Database.LinetypeTableId, OpenMode.ForRead)
                    getContinuousLineTypeID = oLinetypeTable("Continuous")

                Catch es As Autodesk.AutoCAD.Runtime.Exception

                End Try
                ocTrans.Commit()

            End Using
        End Function

        ''' <summary>
        ''' Sorts the collection in place in ascending X or Y, ignoring the other coordinate. Each
        ''' position is compared with every later one and swapped when out of order; X values 10, 0,
        ''' 6, 4 end as 0, 4, 6, 10.
        ''' </summary>
        Private Sub SortPoints(ByRef IntPoints As Point3dCollection, ByVal SortByX As Boolean)
            For i As Integer = 0 To IntPoints.Count - 1
                For j As Integer = i + 1 To IntPoints.Count - 1
                    Dim swapPoint As Point3d
                    If SortByX Then
                        If IntPoints(i).X > IntPoints(j).X Then
                            swapPoint = IntPoints(i)
                            IntPoints(i) = IntPoints(j)
                            IntPoints(j) = swapPoint
                        End If
                    Else
                        If IntPoints(i).Y > IntPoints(j).Y Then
                            swapPoint = IntPoints(i)
                            IntPoints(i) = IntPoints(j)
                            IntPoints(j) = swapPoint
                        End If
                    End If
                Next
            Next

        End Sub

    End Class

    ''' <summary>
    ''' Grip overrule for envelope polylines. Every override calls the default behavior and swallows
    ''' AutoCAD runtime exceptions, so a failing grip operation raises no error. The newer
    ''' GetGripPoints overload also removes grips that sit on vertices.
    ''' </summary>
    Friend Class EnvelopeGripOverrule
        Inherits GripOverrule

        Private ConnectedLineHandles As Microsoft.VisualBasic.Collection
        Private Tempoffset As Vector3d
        Private TempLine As Polyline

        'Get Full page GripPoints
        Public Overloads Overrides Sub GetGripPoints(ByVal entity As Entity,
                                                     ByVal gripPoints As Point3dCollection,
                                                     ByVal snapModes As IntegerCollection,
                                                     ByVal geometryIds As IntegerCollection)
            Try

                MyBase.GetGripPoints(entity, gripPoints, snapModes, geometryIds)

            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try


        End Sub


        'This function is called when user select envelope and stretch it.
        Public Overrides Sub GetStretchPoints(ByVal entity As Entity,
                                              ByVal stretchPoints As Point3dCollection)
            Try
                MyBase.GetStretchPoints(entity, stretchPoints)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try

        End Sub

        Public Overloads Overrides Sub MoveGripPointsAt(ByVal entity As Entity,
                                    ByVal indices As IntegerCollection,
                                    ByVal offset As Autodesk.AutoCAD.Geometry.Vector3d)
            Try
                MyBase.MoveGripPointsAt(entity, indices, offset)

            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try

        End Sub

        Public Overrides Sub MoveStretchPointsAt(ByVal entity As Entity,
                                                  ByVal indices As IntegerCollection,
                                                  ByVal offset As Vector3d)

            Try
                MyBase.MoveStretchPointsAt(entity, indices, offset)

            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try

        End Sub

        Public Overrides Sub OnGripStatusChanged(ByVal entity As Entity,
                                           ByVal status As GripStatus)
            Try
                MyBase.OnGripStatusChanged(entity, status)

            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try

        End Sub

        ''' <summary>
        ''' After the default grips are gathered, each vertex removes at most one grip: the first
        ''' whose point equals that vertex within the default tolerance.
        ''' </summary>
        Public Overloads Overrides Sub GetGripPoints(ByVal entity As Autodesk.AutoCAD.DatabaseServices.Entity,
                         ByVal grips As Autodesk.AutoCAD.DatabaseServices.GripDataCollection,
                         ByVal curViewUnitSize As Double,
                         ByVal gripSize As Integer,
                         ByVal curViewDir As Autodesk.AutoCAD.Geometry.Vector3d,
                         ByVal bitFlags As Autodesk.AutoCAD.DatabaseServices.GetGripPointsFlags)

            Try
                MyBase.GetGripPoints(entity, grips, curViewUnitSize, gripSize, curViewDir, bitFlags)

                'remove duplicate grip point
                'there might be possible, some polylines were under envelope or over other polylines.
                Dim ConnectorLine As Polyline = entity
                ' The entity is always a Polyline here because the overrule is registered only for
                ' that class. Exit For leaves the inner loop right after Remove, so the shifted
                ' indices are never used.
                For index As Integer = 0 To ConnectorLine.NumberOfVertices - 1
                    For Cnt As Integer = 0 To grips.Count - 1
                        If grips(Cnt).GripPoint.IsEqualTo(ConnectorLine.GetPoint3dAt(index)) Then
                            grips.Remove(grips(Cnt))
                            Exit For
                        End If
                    Next
                Next


            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try

        End Sub

        Public Overrides Sub MoveGripPointsAt(ByVal entity As Autodesk.AutoCAD.DatabaseServices.Entity,
                        ByVal grips As Autodesk.AutoCAD.DatabaseServices.GripDataCollection,
                        ByVal offset As Autodesk.AutoCAD.Geometry.Vector3d,
                        ByVal bitFlags As Autodesk.AutoCAD.DatabaseServices.MoveGripPointsFlags)
            Try

                MyBase.MoveGripPointsAt(entity, grips, offset, bitFlags)

                Tempoffset = offset
                TempLine = entity

            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try

        End Sub
    End Class

End Class
