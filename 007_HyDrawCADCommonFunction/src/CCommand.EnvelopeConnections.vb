' Places port symbols where connection polylines cross the straight, axis-aligned edges of an
' envelope polyline, all inside one AutoCAD transaction per call. For each connection the envelope
' is walked edge by edge, and a crossed edge is labelled TOP, BOTTOM, LEFT or RIGHT from its
' direction. A port is then either inserted fresh or deep-cloned from the class-level template
' port, moved to the crossing and turned by GetCurrentRotation. Each port gets side-specific port
' types, attribute alignment, envelope data and a balloon before SplitEnvelopeAtPort is called
' with it and the connection; any connection ids it returns are run through the same routine
' recursively. The class fields TopPortObjID, PrevEnvelopeLine and CurrentEnvelopeLine carry state
' across connections and recursion levels, so while the first placed port exists it is the
' template and the orientation reference for later ones.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawSystem
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.EditorInput
Imports System.Xml
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk

Partial Public Class CCommand


    ''' <summary>
    ''' Checks every connection id in oConnColl against EnvelopeLine and, at each usable crossing,
    ''' places or clones a port and hands it to SplitEnvelopeAtPort. oConProp reads each
    ''' connection's stored properties, oHyDrwData maps the symbol name to an internal connection
    ''' name, and DrawingSettings supplies the port alignment and balloon type. The work runs in its
    ''' own transaction; on a recursive call that transaction is nested in the caller's, so its
    ''' changes reach the drawing only when the outermost call commits.
    ''' </summary>
    Private Function UpdateAllConectionInEnvelope(ByVal oConnColl As ObjectIdCollection, ByVal EnvelopeLine As Polyline, ByVal oConProp As HyDrawCAD_Connections.ConnectionProperties, ByVal oHyDrwData As HyDrawCAD_DataInterface.ConnectionLineData, ByVal DrawingSettings As HyDrawCAD2021_Utility.Settings) As List(Of Polyline)
        ' Temporary Line that is not in the database, rebuilt for each envelope edge so
        ' IntersectWith tests one straight edge at a time; being outside the database it must be
        ' disposed by hand, before each rebuild and in Finally.
        Dim EnvelopeLineEx As Line = Nothing
        Dim acTransaction As Autodesk.AutoCAD.DatabaseServices.Transaction
        Dim plConnection As Polyline
        ' Ids treated as finished: checked before a connection is processed, replaced on each edge
        ' by what SplitEnvelopeAtPort returns, and given the connection's own id once it is done.
        Dim oConnCompletedCollection As New ObjectIdCollection
        Dim intersectPointColl As Point3dCollection
        Dim intersectPoint As Point3d
        ' Zero graphic-system markers make IntersectWith use the whole entities rather than a
        ' picked subentity.
        Dim iGs As IntPtr = 0
        Dim iMs As IntPtr = 0
        ' Started from the database's transaction manager, so a recursive call opens a nested
        ' transaction whose commit folds into this one and whose changes are rolled back if this
        ' one aborts.
        acTransaction = acDoc.Database.TransactionManager.StartTransaction()
        Using acTransaction
            Dim oObjID_conn As ObjectId
            Dim strCurrentMatch As String = "Top"
            ' Shared across edges and connections; each axis-aligned branch sets it before
            ' SplitEnvelopeAtPort reads it.
            Dim bIsLineHorizontal As Boolean = False
            ' Holds the port placed for the current edge; declared outside the loops, so it keeps
            ' the previous port until a branch assigns a new one.
            Dim oBlRef As Autodesk.AutoCAD.DatabaseServices.BlockReference = Nothing
            Dim oObjID_temp As ObjectId
            Dim sConnectionLineInternalName As String
            Dim sSymbolType As String
            Try
                ' Connections are handled in collection order, so an early connection can create
                ' the template port that later connections clone.
                For Each oObjID_conn In oConnColl
                    ' The result is assigned to a Polyline variable, so an id of any other entity
                    ' type fails the conversion with an exception that is not an AutoCAD runtime
                    ' exception and is not caught below.
                    plConnection = acTransaction.GetObject(oObjID_conn, OpenMode.ForWrite)

                    ' The check runs against the collection as the last processed connection left
                    ' it: the ids its last split returned, which the recursive call has already
                    ' handled, plus that connection's own id.
                    If oConnCompletedCollection.Contains(plConnection.ObjectId) = False Then
                        Dim oConnProperty As New Connection
                        ' Fills oConnProperty from the data stored on the connection; the symbol
                        ' fields read next come from it.
                        oConProp.ReadData(plConnection, oConnProperty)
                        Dim sSymbolName As String = String.Empty

                        ' SymbolType takes precedence and PhysicalConnection is the fallback.
                        ' Either way, the chosen name is both the symbol type passed to
                        ' SplitEnvelopeAtPort and the key for the internal-name lookup.
                        If oConnProperty.Symbol.SymbolType IsNot Nothing Then

                            sSymbolName = oConnProperty.Symbol.SymbolType.Value

                        Else

                            sSymbolName = oConnProperty.Symbol.PhysicalConnection.Value

                        End If

                        sSymbolType = sSymbolName
                        ' Resolved once per connection and reused for every edge the connection
                        ' crosses.
                        sConnectionLineInternalName = oHyDrwData.GetConnectionInternalName(sSymbolName)

                        ' More than two vertices are walked as a ring of edges; exactly two form a
                        ' single open edge handled in the Else branch.
                        If EnvelopeLine.NumberOfVertices > 2 Then
                            ' Each index i stands for the edge that starts at vertex i, so n
                            ' vertices give n edges.
                            For i As Integer = 0 To EnvelopeLine.NumberOfVertices - 1
                                ' Releases the previous edge's temporary line before it is
                                ' replaced.
                                If EnvelopeLineEx IsNot Nothing Then EnvelopeLineEx.Dispose()
                                If EnvelopeLine.NumberOfVertices > i + 1 Then 'Implied Line when packet disconnect but envelope line is not closed'

                                    ' Only the chord between the two vertices is tested; any bulge
                                    ' (arc) on that polyline segment is ignored.
                                    EnvelopeLineEx = New Line(EnvelopeLine.GetPoint3dAt(i), EnvelopeLine.GetPoint3dAt(i + 1)) 'Converting Polyline to Line'
                                Else

                                    ' The last index wraps back to vertex 0, whether or not the
                                    ' polyline is flagged closed. For example, 4 vertices give
                                    ' edges 0→1, 1→2, 2→3 and, at i=3, 3→0.
                                    EnvelopeLineEx = New Line(EnvelopeLine.GetPoint3dAt(i), EnvelopeLine.GetPoint3dAt(0)) 'Converting Polyline to Line'

                                End If

                                ' A fresh id map and id collection for each edge, because
                                ' DeepCloneObjects reports the clone of the template port through
                                ' an empty mapping.
                                Dim acIdMap As New IdMapping
                                Dim SSet_Block As New ObjectIdCollection
                                ' Reset on every edge, so after the loop this holds only what
                                ' SplitEnvelopeAtPort returned for the last edge that reached it,
                                ' or an empty collection if the last edge placed no port.
                                oConnCompletedCollection = New ObjectIdCollection
                                intersectPointColl = New Point3dCollection

                                ' OnBothOperands keeps only points that lie on both the edge and
                                ' the connection without extending either, so a connection that
                                ' stops short of the edge yields no point.
                                EnvelopeLineEx.IntersectWith(plConnection, Autodesk.AutoCAD.DatabaseServices.Intersect.OnBothOperands, intersectPointColl, iGs, iMs)
                                ' Without a crossing, the Else at the end of this If moves
                                ' straight on to the next edge.
                                If intersectPointColl.Count > 0 Then
                                    ' Only the first crossing is used, so a connection that
                                    ' crosses the same edge twice gets one port on that edge.
                                    intersectPoint = intersectPointColl(0)
                                    ' Y values within 0.1 drawing units count as horizontal. For
                                    ' example, (0,50)→(200,50.05) passes, while (0,50)→(200,50.2)
                                    ' fails and falls through to the vertical test.
                                    If Math.Abs(EnvelopeLineEx.StartPoint.Y - EnvelopeLineEx.EndPoint.Y) <= 0.1 Then 'Top Line'
                                        bIsLineHorizontal = True

                                        ' Direction decides the side: a horizontal edge running
                                        ' left to right is labelled TOP, and right to left BOTTOM.
                                        ' These labels match the real sides when the vertices run
                                        ' clockwise; with the opposite winding, the upper edge
                                        ' runs right to left and is labelled BOTTOM.
                                        If EnvelopeLineEx.StartPoint.X < EnvelopeLineEx.EndPoint.X Then

                                            ' The class-level TopPortObjID is the template for
                                            ' every side, not only the top. When it is unset or
                                            ' erased, a port is inserted at the crossing and its
                                            ' id becomes the new template.
                                            If TopPortObjID.IsNull = True Or TopPortObjID.IsErased = True Then
                                                TopPortObjID = InsertPortOnEnvelope(intersectPoint) 'Insert port at intersection point if port is not there'
                                                ' A freshly inserted port is not moved afterwards,
                                                ' because InsertPortOnEnvelope already receives the
                                                ' crossing point; only clones are shifted from the
                                                ' template's centre.
                                                oBlRef = acTransaction.GetObject(TopPortObjID, OpenMode.ForRead)
                                                ' The top port is inserted unturned, so TOP is
                                                ' recorded as its orientation and later clones are
                                                ' rotated relative to it.
                                                PrevEnvelopeLine = "TOP"
                                                CurrentEnvelopeLine = "TOP"
                                            Else
                                                'Port is Already There'
                                                CurrentEnvelopeLine = "TOP"
                                                Dim oBlRef1 As BlockReference = acTransaction.GetObject(TopPortObjID, OpenMode.ForRead)
                                                ' The centre of the template's best-fit extents
                                                ' serves as its reference point. For example,
                                                ' extents (10,20)-(14,26) give (12,23,0); Z is
                                                ' forced to 0, so the move below also carries the
                                                ' clone to the crossing's Z.
                                                Dim ptMax1 As Point3d = oBlRef1.GeometryExtentsBestFit.MaxPoint
                                                Dim ptMin1 As Point3d = oBlRef1.GeometryExtentsBestFit.MinPoint
                                                Dim ptOldRefPt As Point3d = New Point3d((ptMin1.X + ((ptMax1.X - ptMin1.X) / 2)), (ptMin1.Y + ((ptMax1.Y - ptMin1.Y) / 2)), 0) 'Old Refpt'
                                                SSet_Block.Add(TopPortObjID)

                                                ' Deep-clones the template into the current space,
                                                ' not necessarily the envelope's owner space; the
                                                ' template itself stays where it is.
                                                acDoc.Database.DeepCloneObjects(SSet_Block, acDoc.Database.CurrentSpaceId, acIdMap, False)
                                                ' The mapping pairs each source id with its clone,
                                                ' and Value of the template's pair is the new port's
                                                ' id.
                                                Dim pPair As IdPair = acIdMap.Lookup(TopPortObjID)
                                                oObjID_temp = pPair.Value
                                                oBlRef = acTransaction.GetObject(oObjID_temp, OpenMode.ForRead)

                                                ' The clone was opened for read, so it must be
                                                ' upgraded before its definition is swapped and it
                                                ' is moved and rotated.
                                                oBlRef.UpgradeOpen()
                                                Dim block_tmpRd As BlockTableRecord = acTransaction.GetObject(oBlRef.BlockTableRecord, OpenMode.ForRead)
                                                ' GetBlockReferenceIds(True, False) lists direct
                                                ' references to the definition. The template port is
                                                ' itself one, so the clone is normally given a
                                                ' private copy of the definition here, and a change
                                                ' to one port's definition does not affect the
                                                ' others.
                                                If block_tmpRd.GetBlockReferenceIds(True, False).Count > 0 Then
                                                    'Block belongs to another block. So, create a copy of block before putting it into drawing.'
                                                    Dim acBlkTblRecToClone As BlockTableRecord = block_tmpRd
                                                    Dim objectMap As ObjectId
                                                    ' Wblock copies the definition into a separate
                                                    ' in-memory database, and Insert brings it back as a
                                                    ' new block table record whose id is returned.
                                                    Dim acBlkTblRecClone As Database = Me.acDoc.Database.Wblock(acBlkTblRecToClone.ObjectId)
                                                    objectMap = Me.acDoc.Database.Insert(String.Empty, acBlkTblRecClone, True)

                                                    ' Repointing the clone at the new record detaches it
                                                    ' from the shared definition.
                                                    oBlRef.BlockTableRecord = objectMap
                                                    block_tmpRd = acTransaction.GetObject(objectMap, OpenMode.ForWrite)
                                                    ' A new GUID string gives the copied definition a
                                                    ' name that does not collide with existing block
                                                    ' names.
                                                    block_tmpRd.Name = System.Guid.NewGuid.ToString
                                                    ' The in-memory database from Wblock is no longer
                                                    ' needed after Insert and is disposed.
                                                    acBlkTblRecClone.Dispose()
                                                End If

                                                'Transform the block'
                                                oBlRef.TransformBy(Matrix3d.Displacement(ptOldRefPt.GetVectorTo(intersectPoint)))

                                                'Apply rotation as previous envelope segment'
                                                Dim RotateAngle As Double
                                                ' Turns the clone from the template's recorded side
                                                ' to TOP. For example, a template first placed on
                                                ' LEFT gives -90 here, and a TOP template gives 0.
                                                RotateAngle = GetCurrentRotation(PrevEnvelopeLine, CurrentEnvelopeLine)

                                                ' The rotation comes after the move; the angle uses
                                                ' the same scale as the 180, 90 and -90 applied when
                                                ' a port is inserted fresh.
                                                RotateSymbol(acTransaction, oBlRef, RotateAngle)
                                            End If

                                            ' Set-up runs for both new and cloned ports. The side
                                            ' name and the code 0, given to both the alignment and
                                            ' the envelope-data calls, tie the port to this edge.
                                            If oBlRef IsNot Nothing Then
                                                'Assign port types to the ports'
                                                AssignPortTypesToEnvelopePorts(acTransaction, oBlRef, "TOP")
                                                'Adjust Text Alignment'
                                                SetAttibuteAlignment(acTransaction, oBlRef, 0)
                                                'Augment the Envelope information in the port'
                                                AddEnvInfoInPort(oBlRef, EnvelopeLine.ObjectId, 0, DrawingSettings.PortAlignment) 'Top line data'
                                                ' The balloon is drawn last, after the port's types,
                                                ' attributes and envelope data are in place.
                                                oSymbolProperty.DrawBalloon(acTransaction, oBlRef, DrawingSettings.BalloonType)
                                            End If

                                            'Split Envelope line at port postion'
                                            oConnCompletedCollection = SplitEnvelopeAtPort(oConProp, oBlRef, plConnection, bIsLineHorizontal, DrawingSettings, sSymbolType, sConnectionLineInternalName, CurrentEnvelopeLine, "TOP")

                                            ' SplitEnvelopeAtPort may return Nothing or an empty
                                            ' collection; only a non-empty result leads to
                                            ' recursion.
                                            If oConnCompletedCollection IsNot Nothing Then
                                                'Get all connections and split them using this port'
                                                If oConnCompletedCollection.Count > 0 Then
                                                    ' The returned connections are checked against the
                                                    ' whole envelope again under a nested transaction,
                                                    ' using the same template and orientation fields, so
                                                    ' ports placed there follow the same reference.
                                                    UpdateAllConectionInEnvelope(oConnCompletedCollection, EnvelopeLine, oConProp, oHyDrwData, DrawingSettings)
                                                End If
                                            End If
                                        ElseIf EnvelopeLineEx.StartPoint.X > EnvelopeLineEx.EndPoint.X Then

                                            ' The same template check as for TOP; a port first
                                            ' inserted on a right-to-left edge becomes the
                                            ' template already turned 180.
                                            If TopPortObjID.IsNull = True Or TopPortObjID.IsErased = True Then
                                                TopPortObjID = InsertPortOnEnvelope(intersectPoint) 'Insert port at intersection point if port is not there'
                                                oBlRef = acTransaction.GetObject(TopPortObjID, OpenMode.ForRead)
                                                RotateSymbol(acTransaction, oBlRef, 180) 'Rotate to make direction is inside'
                                                ' Recording BOTTOM after the 180 turn lets
                                                ' GetCurrentRotation turn later clones relative to
                                                ' that orientation, for example 180 back to a TOP
                                                ' edge.
                                                PrevEnvelopeLine = "BOTTOM"
                                                CurrentEnvelopeLine = "BOTTOM"
                                            Else
                                                'Port is Already There'
                                                CurrentEnvelopeLine = "BOTTOM"
                                                ' The clone path repeats the TOP case step for step;
                                                ' only the side name and the codes passed below
                                                ' differ.
                                                Dim oBlRef1 As BlockReference = acTransaction.GetObject(TopPortObjID, OpenMode.ForRead)
                                                Dim ptMax1 As Point3d = oBlRef1.GeometryExtentsBestFit.MaxPoint
                                                Dim ptMin1 As Point3d = oBlRef1.GeometryExtentsBestFit.MinPoint
                                                Dim ptOldRefPt As Point3d = New Point3d((ptMin1.X + ((ptMax1.X - ptMin1.X) / 2)), (ptMin1.Y + ((ptMax1.Y - ptMin1.Y) / 2)), 0) 'Old Refpt'
                                                SSet_Block.Add(TopPortObjID)

                                                ' As for TOP, the clone lands in whichever space is
                                                ' current when this runs.
                                                acDoc.Database.DeepCloneObjects(SSet_Block, acDoc.Database.CurrentSpaceId, acIdMap, False)
                                                Dim pPair As IdPair = acIdMap.Lookup(TopPortObjID)
                                                oObjID_temp = pPair.Value
                                                oBlRef = acTransaction.GetObject(oObjID_temp, OpenMode.ForRead)

                                                oBlRef.UpgradeOpen()
                                                Dim block_tmpRd As BlockTableRecord = acTransaction.GetObject(oBlRef.BlockTableRecord, OpenMode.ForRead)
                                                ' Same private-definition step as on the top edge.
                                                If block_tmpRd.GetBlockReferenceIds(True, False).Count > 0 Then
                                                    'Block belongs to another block. So, create a copy of block before putting it into drawing.'
                                                    Dim acBlkTblRecToClone As BlockTableRecord = block_tmpRd
                                                    Dim objectMap As ObjectId
                                                    Dim acBlkTblRecClone As Database = Me.acDoc.Database.Wblock(acBlkTblRecToClone.ObjectId)
                                                    objectMap = Me.acDoc.Database.Insert(String.Empty, acBlkTblRecClone, True)

                                                    oBlRef.BlockTableRecord = objectMap
                                                    block_tmpRd = acTransaction.GetObject(objectMap, OpenMode.ForWrite)
                                                    block_tmpRd.Name = System.Guid.NewGuid.ToString
                                                    acBlkTblRecClone.Dispose()
                                                End If

                                                'Transform the block'
                                                oBlRef.TransformBy(Matrix3d.Displacement(ptOldRefPt.GetVectorTo(intersectPoint)))

                                                'Apply rotation as previous envelope segment'
                                                Dim RotateAngle As Double
                                                ' For example, a template recorded as TOP gives 180
                                                ' here, while a template recorded as BOTTOM gives 0
                                                ' because it already has this orientation.
                                                RotateAngle = GetCurrentRotation(PrevEnvelopeLine, CurrentEnvelopeLine)

                                                RotateSymbol(acTransaction, oBlRef, RotateAngle)
                                            End If

                                            ' Code 1 goes to both the alignment and the
                                            ' envelope-data calls for the bottom edge.
                                            If oBlRef IsNot Nothing Then
                                                'Assign port types to the ports'
                                                AssignPortTypesToEnvelopePorts(acTransaction, oBlRef, "BOTTOM")
                                                'Adjust Text Alignment'
                                                SetAttibuteAlignment(acTransaction, oBlRef, 1)
                                                'Augment the Envelope information in the port'
                                                AddEnvInfoInPort(oBlRef, EnvelopeLine.ObjectId, 1, DrawingSettings.PortAlignment)
                                                oSymbolProperty.DrawBalloon(acTransaction, oBlRef, DrawingSettings.BalloonType)
                                            End If

                                            'Split Envelope line at port postion'
                                            oConnCompletedCollection = SplitEnvelopeAtPort(oConProp, oBlRef, plConnection, bIsLineHorizontal, DrawingSettings, sSymbolType, sConnectionLineInternalName, CurrentEnvelopeLine, "BOTTOM")

                                            If oConnCompletedCollection IsNot Nothing Then
                                                'Get all connections and split them using this port'
                                                If oConnCompletedCollection.Count > 0 Then
                                                    ' Recursion for the connections returned by the
                                                    ' bottom-edge split.
                                                    UpdateAllConectionInEnvelope(oConnCompletedCollection, EnvelopeLine, oConProp, oHyDrwData, DrawingSettings)
                                                End If
                                            End If
                                        Else
                                            ' A horizontal edge whose ends share the same X has
                                            ' zero length; it gets no port and the loop moves on.
                                            Continue For
                                        End If
                                    ElseIf (Math.Abs(EnvelopeLineEx.StartPoint.X - EnvelopeLineEx.EndPoint.X)) <= 0.1 Then 'Left Line'
                                        ' X values within 0.1 count as vertical. A degenerate edge
                                        ' that meets both tolerances has already been taken by the
                                        ' horizontal test above.
                                        bIsLineHorizontal = False
                                        ' Upward edges are labelled LEFT and downward edges RIGHT,
                                        ' the same clockwise convention used for TOP and BOTTOM.
                                        If EnvelopeLineEx.StartPoint.Y < EnvelopeLineEx.EndPoint.Y Then

                                            ' The same template check; the first port placed on an
                                            ' upward edge becomes the template.
                                            If TopPortObjID.IsNull = True Or TopPortObjID.IsErased = True Then
                                                TopPortObjID = InsertPortOnEnvelope(intersectPoint) 'Insert port at intersection point if port is not there'
                                                oBlRef = acTransaction.GetObject(TopPortObjID, OpenMode.ForRead)
                                                RotateSymbol(acTransaction, oBlRef, 90) 'Rotate to make direction is inside
                                                ' The template is recorded as LEFT after its 90
                                                ' turn, so later clones are rotated relative to that
                                                ' orientation.
                                                PrevEnvelopeLine = "LEFT"
                                                CurrentEnvelopeLine = "LEFT"
                                            Else
                                                'Port is Already There'
                                                CurrentEnvelopeLine = "LEFT"
                                                ' Clone path identical to the TOP case apart from
                                                ' the side name and codes.
                                                Dim oBlRef1 As BlockReference = acTransaction.GetObject(TopPortObjID, OpenMode.ForRead)
                                                Dim ptMax1 As Point3d = oBlRef1.GeometryExtentsBestFit.MaxPoint
                                                Dim ptMin1 As Point3d = oBlRef1.GeometryExtentsBestFit.MinPoint
                                                Dim ptOldRefPt As Point3d = New Point3d((ptMin1.X + ((ptMax1.X - ptMin1.X) / 2)), (ptMin1.Y + ((ptMax1.Y - ptMin1.Y) / 2)), 0) 'Old Refpt'
                                                SSet_Block.Add(TopPortObjID)

                                                acDoc.Database.DeepCloneObjects(SSet_Block, acDoc.Database.CurrentSpaceId, acIdMap, False)
                                                Dim pPair As IdPair = acIdMap.Lookup(TopPortObjID)
                                                oObjID_temp = pPair.Value
                                                oBlRef = acTransaction.GetObject(oObjID_temp, OpenMode.ForRead)

                                                oBlRef.UpgradeOpen()
                                                Dim block_tmpRd As BlockTableRecord = acTransaction.GetObject(oBlRef.BlockTableRecord, OpenMode.ForRead)
                                                If block_tmpRd.GetBlockReferenceIds(True, False).Count > 0 Then
                                                    'Block belongs to another block. So, create a copy of block before putting it into drawing.'
                                                    Dim acBlkTblRecToClone As BlockTableRecord = block_tmpRd
                                                    Dim objectMap As ObjectId
                                                    Dim acBlkTblRecClone As Database = Me.acDoc.Database.Wblock(acBlkTblRecToClone.ObjectId)
                                                    objectMap = Me.acDoc.Database.Insert(String.Empty, acBlkTblRecClone, True)

                                                    oBlRef.BlockTableRecord = objectMap
                                                    block_tmpRd = acTransaction.GetObject(objectMap, OpenMode.ForWrite)
                                                    block_tmpRd.Name = System.Guid.NewGuid.ToString
                                                    acBlkTblRecClone.Dispose()
                                                End If

                                                'Transform the block'
                                                oBlRef.TransformBy(Matrix3d.Displacement(ptOldRefPt.GetVectorTo(intersectPoint)))

                                                'Apply rotation as previous envelope segment'
                                                Dim RotateAngle As Double
                                                ' For example, a template recorded as TOP gives 90,
                                                ' the same turn a fresh LEFT port receives; a LEFT
                                                ' template gives 0.
                                                RotateAngle = GetCurrentRotation(PrevEnvelopeLine, CurrentEnvelopeLine)

                                                RotateSymbol(acTransaction, oBlRef, RotateAngle)
                                            End If

                                            ' Code 2 pairs with the left edge in both calls.
                                            If oBlRef IsNot Nothing Then
                                                'Assign port types to the ports'
                                                AssignPortTypesToEnvelopePorts(acTransaction, oBlRef, "LEFT")
                                                'Adjust Text Alignment'
                                                SetAttibuteAlignment(acTransaction, oBlRef, 2)
                                                'Augment the Envelope information in the port'
                                                AddEnvInfoInPort(oBlRef, EnvelopeLine.ObjectId, 2, DrawingSettings.PortAlignment)
                                                oSymbolProperty.DrawBalloon(acTransaction, oBlRef, DrawingSettings.BalloonType)
                                            End If

                                            'Split Envelope line at port postion'
                                            oConnCompletedCollection = SplitEnvelopeAtPort(oConProp, oBlRef, plConnection, bIsLineHorizontal, DrawingSettings, sSymbolType, sConnectionLineInternalName, CurrentEnvelopeLine, "LEFT")

                                            If oConnCompletedCollection IsNot Nothing Then
                                                'Get all connections and split them using this port'
                                                If oConnCompletedCollection.Count > 0 Then
                                                    ' Recursion for the connections returned by the
                                                    ' left-edge split.
                                                    UpdateAllConectionInEnvelope(oConnCompletedCollection, EnvelopeLine, oConProp, oHyDrwData, DrawingSettings)
                                                End If
                                            End If
                                        ElseIf EnvelopeLineEx.StartPoint.Y > EnvelopeLineEx.EndPoint.Y Then

                                            ' The same template check; the first port placed on a
                                            ' downward edge becomes the template after a -90 turn.
                                            If TopPortObjID.IsNull = True Or TopPortObjID.IsErased = True Then
                                                TopPortObjID = InsertPortOnEnvelope(intersectPoint) 'Insert port at intersection point if port is not there'
                                                oBlRef = acTransaction.GetObject(TopPortObjID, OpenMode.ForRead)
                                                RotateSymbol(acTransaction, oBlRef, -90) 'Rotate to make direction is inside
                                                ' The RIGHT orientation is recorded so later clones
                                                ' are measured from the -90 turn.
                                                PrevEnvelopeLine = "RIGHT"
                                                CurrentEnvelopeLine = "RIGHT"
                                            Else
                                                'Port is Already There'
                                                CurrentEnvelopeLine = "RIGHT"
                                                ' Clone path identical to the TOP case apart from
                                                ' the side name and codes.
                                                Dim oBlRef1 As BlockReference = acTransaction.GetObject(TopPortObjID, OpenMode.ForRead)
                                                Dim ptMax1 As Point3d = oBlRef1.GeometryExtentsBestFit.MaxPoint
                                                Dim ptMin1 As Point3d = oBlRef1.GeometryExtentsBestFit.MinPoint
                                                Dim ptOldRefPt As Point3d = New Point3d((ptMin1.X + ((ptMax1.X - ptMin1.X) / 2)), (ptMin1.Y + ((ptMax1.Y - ptMin1.Y) / 2)), 0) 'Old Refpt'
                                                SSet_Block.Add(TopPortObjID)

                                                acDoc.Database.DeepCloneObjects(SSet_Block, acDoc.Database.CurrentSpaceId, acIdMap, False)
                                                Dim pPair As IdPair = acIdMap.Lookup(TopPortObjID)
                                                oObjID_temp = pPair.Value
                                                oBlRef = acTransaction.GetObject(oObjID_temp, OpenMode.ForRead)

                                                oBlRef.UpgradeOpen()
                                                Dim block_tmpRd As BlockTableRecord = acTransaction.GetObject(oBlRef.BlockTableRecord, OpenMode.ForRead)
                                                If block_tmpRd.GetBlockReferenceIds(True, False).Count > 0 Then
                                                    'Block belongs to another block. So, create a copy of block before putting it into drawing.'
                                                    Dim acBlkTblRecToClone As BlockTableRecord = block_tmpRd
                                                    Dim objectMap As ObjectId
                                                    Dim acBlkTblRecClone As Database = Me.acDoc.Database.Wblock(acBlkTblRecToClone.ObjectId)
                                                    objectMap = Me.acDoc.Database.Insert(String.Empty, acBlkTblRecClone, True)

                                                    oBlRef.BlockTableRecord = objectMap
                                                    block_tmpRd = acTransaction.GetObject(objectMap, OpenMode.ForWrite)
                                                    block_tmpRd.Name = System.Guid.NewGuid.ToString
                                                    acBlkTblRecClone.Dispose()
                                                End If

                                                'Transform the block'
                                                oBlRef.TransformBy(Matrix3d.Displacement(ptOldRefPt.GetVectorTo(intersectPoint)))

                                                'Apply rotation as previous envelope segment'
                                                Dim RotateAngle As Double
                                                ' For example, a template recorded as LEFT gives 180
                                                ' here, and one recorded as TOP gives -90.
                                                RotateAngle = GetCurrentRotation(PrevEnvelopeLine, CurrentEnvelopeLine)

                                                RotateSymbol(acTransaction, oBlRef, RotateAngle)
                                            End If

                                            ' Code 4 pairs with the right edge and is passed
                                            ' unchanged to both the alignment and the
                                            ' envelope-data calls.
                                            If oBlRef IsNot Nothing Then

                                                'Assign port types to the ports'
                                                AssignPortTypesToEnvelopePorts(acTransaction, oBlRef, "RIGHT")
                                                'Adjust Text Alignment'
                                                SetAttibuteAlignment(acTransaction, oBlRef, 4)
                                                'Augment the Envelope information in the port'
                                                AddEnvInfoInPort(oBlRef, EnvelopeLine.ObjectId, 4, DrawingSettings.PortAlignment)
                                                oSymbolProperty.DrawBalloon(acTransaction, oBlRef, DrawingSettings.BalloonType)
                                            End If

                                            'Split Envelope line at port postion'
                                            oConnCompletedCollection = SplitEnvelopeAtPort(oConProp, oBlRef, plConnection, bIsLineHorizontal, DrawingSettings, sSymbolType, sConnectionLineInternalName, CurrentEnvelopeLine, "RIGHT")

                                            ' As for the other sides, only a non-empty returned
                                            ' collection is processed again.
                                            If oConnCompletedCollection IsNot Nothing Then
                                                'Get all connections and split them using this port'
                                                If oConnCompletedCollection.Count > 0 Then
                                                    UpdateAllConectionInEnvelope(oConnCompletedCollection, EnvelopeLine, oConProp, oHyDrwData, DrawingSettings)
                                                End If
                                            End If
                                        Else
                                            ' A vertical edge whose ends share the same Y has zero
                                            ' length and is skipped.
                                            Continue For
                                        End If
                                    Else
                                        ' Edges that are neither horizontal nor vertical within
                                        ' 0.1, such as (0,0)→(100,100), get no port even when the
                                        ' connection crosses them.
                                        Continue For
                                    End If
                                Else
                                    ' No crossing on this edge, so the next edge is tried.
                                    Continue For
                                End If
                            Next
                        Else
                            'IF Envelope line is Not Closed this logic is working based on Packetdisconnected. In maincmd.vb internal name points along with data is passes (.xml, .dat)
                            'Converting Polyline to Line'
                            If EnvelopeLineEx IsNot Nothing Then EnvelopeLineEx.Dispose()
                            ' A two-vertex envelope is one edge from vertex 0 to vertex 1 with no
                            ' closing edge; fewer than two vertices would make GetPoint3dAt(1)
                            ' raise an exception.
                            EnvelopeLineEx = New Line(EnvelopeLine.GetPoint3dAt(0), EnvelopeLine.GetPoint3dAt(1))

                            Dim acIdMap As New IdMapping
                            Dim SSet_Block As New ObjectIdCollection
                            ' The same per-edge reset as in the loop, so an edge that places no
                            ' port leaves this collection empty.
                            oConnCompletedCollection = New ObjectIdCollection
                            intersectPointColl = New Point3dCollection

                            ' Same intersection test as for a ring envelope: only points on both
                            ' the edge and the connection count.
                            EnvelopeLineEx.IntersectWith(plConnection, Autodesk.AutoCAD.DatabaseServices.Intersect.OnBothOperands, intersectPointColl, iGs, iMs)
                            ' There is no Continue For here. No crossing, a diagonal edge or a
                            ' zero-length edge simply places nothing, and the connection is still
                            ' marked done below.
                            If intersectPointColl.Count > 0 Then
                                intersectPoint = intersectPointColl(0)
                                ' The same 0.1 tolerance decides horizontal versus vertical for
                                ' the single edge.
                                If Math.Abs(EnvelopeLineEx.StartPoint.Y - EnvelopeLineEx.EndPoint.Y) <= 0.1 Then 'Top Line'
                                    bIsLineHorizontal = True

                                    ' Left-to-right is TOP and right-to-left is BOTTOM, as in the
                                    ' ring case.
                                    If EnvelopeLineEx.StartPoint.X < EnvelopeLineEx.EndPoint.X Then

                                        ' The class-level template is shared with the ring case,
                                        ' so a port placed by either path can be cloned by the
                                        ' other.
                                        If TopPortObjID.IsNull = True Or TopPortObjID.IsErased = True Then
                                            TopPortObjID = InsertPortOnEnvelope(intersectPoint) 'Insert port at intersection point if port is not there'
                                            oBlRef = acTransaction.GetObject(TopPortObjID, OpenMode.ForRead)
                                            PrevEnvelopeLine = "TOP"
                                            CurrentEnvelopeLine = "TOP"
                                        Else
                                            'Port is Already There'
                                            CurrentEnvelopeLine = "TOP"
                                            ' Clone path identical to the ring case's TOP branch.
                                            Dim oBlRef1 As BlockReference = acTransaction.GetObject(TopPortObjID, OpenMode.ForRead)
                                            Dim ptMax1 As Point3d = oBlRef1.GeometryExtentsBestFit.MaxPoint
                                            Dim ptMin1 As Point3d = oBlRef1.GeometryExtentsBestFit.MinPoint
                                            Dim ptOldRefPt As Point3d = New Point3d((ptMin1.X + ((ptMax1.X - ptMin1.X) / 2)), (ptMin1.Y + ((ptMax1.Y - ptMin1.Y) / 2)), 0) 'Old Refpt'
                                            SSet_Block.Add(TopPortObjID)

                                            acDoc.Database.DeepCloneObjects(SSet_Block, acDoc.Database.CurrentSpaceId, acIdMap, False)
                                            Dim pPair As IdPair = acIdMap.Lookup(TopPortObjID)
                                            oObjID_temp = pPair.Value
                                            oBlRef = acTransaction.GetObject(oObjID_temp, OpenMode.ForRead)

                                            oBlRef.UpgradeOpen()
                                            Dim block_tmpRd As BlockTableRecord = acTransaction.GetObject(oBlRef.BlockTableRecord, OpenMode.ForRead)
                                            If block_tmpRd.GetBlockReferenceIds(True, False).Count > 0 Then
                                                'Block belongs to another block. So, create a copy of block before putting it into drawing.'
                                                Dim acBlkTblRecToClone As BlockTableRecord = block_tmpRd
                                                Dim objectMap As ObjectId
                                                ' Same private-definition copy: Wblock out, Insert
                                                ' back, then a GUID name.
                                                Dim acBlkTblRecClone As Database = Me.acDoc.Database.Wblock(acBlkTblRecToClone.ObjectId)
                                                objectMap = Me.acDoc.Database.Insert(String.Empty, acBlkTblRecClone, True)

                                                oBlRef.BlockTableRecord = objectMap
                                                block_tmpRd = acTransaction.GetObject(objectMap, OpenMode.ForWrite)
                                                block_tmpRd.Name = System.Guid.NewGuid.ToString
                                                acBlkTblRecClone.Dispose()
                                            End If

                                            'Transform the block'
                                            oBlRef.TransformBy(Matrix3d.Displacement(ptOldRefPt.GetVectorTo(intersectPoint)))

                                            'Apply rotation as previous envelope segment'
                                            Dim RotateAngle As Double
                                            ' Rotation relative to whatever side the template was
                                            ' first recorded on, for example 180 if it was BOTTOM.
                                            RotateAngle = GetCurrentRotation(PrevEnvelopeLine, CurrentEnvelopeLine)

                                            RotateSymbol(acTransaction, oBlRef, RotateAngle)
                                        End If

                                        ' Code 0 and TOP, matching the ring case.
                                        If oBlRef IsNot Nothing Then
                                            'Assign port types to the ports'
                                            AssignPortTypesToEnvelopePorts(acTransaction, oBlRef, "TOP")
                                            'Adjust Text Alignment'
                                            SetAttibuteAlignment(acTransaction, oBlRef, 0)
                                            'Augment the Envelope information in the port'
                                            AddEnvInfoInPort(oBlRef, EnvelopeLine.ObjectId, 0, DrawingSettings.PortAlignment) 'Top line data'
                                            oSymbolProperty.DrawBalloon(acTransaction, oBlRef, DrawingSettings.BalloonType)
                                        End If

                                        'Split Envelope line at port postion'
                                        oConnCompletedCollection = SplitEnvelopeAtPort(oConProp, oBlRef, plConnection, bIsLineHorizontal, DrawingSettings, sSymbolType, sConnectionLineInternalName, CurrentEnvelopeLine, "TOP")

                                        ' Recursion hands the returned connections back against
                                        ' the same two-vertex envelope.
                                        If oConnCompletedCollection IsNot Nothing Then
                                            'Get all connections and split them using this port'
                                            If oConnCompletedCollection.Count > 0 Then
                                                UpdateAllConectionInEnvelope(oConnCompletedCollection, EnvelopeLine, oConProp, oHyDrwData, DrawingSettings)
                                            End If
                                        End If
                                    ElseIf EnvelopeLineEx.StartPoint.X > EnvelopeLineEx.EndPoint.X Then

                                        ' A first port on a right-to-left single edge becomes the
                                        ' template after a 180 turn.
                                        If TopPortObjID.IsNull = True Or TopPortObjID.IsErased = True Then
                                            TopPortObjID = InsertPortOnEnvelope(intersectPoint) 'Insert port at intersection point if port is not there'
                                            oBlRef = acTransaction.GetObject(TopPortObjID, OpenMode.ForRead)
                                            RotateSymbol(acTransaction, oBlRef, 180) 'Rotate to make direction is inside'
                                            PrevEnvelopeLine = "BOTTOM"
                                            CurrentEnvelopeLine = "BOTTOM"
                                        Else
                                            'Port is Already There'
                                            CurrentEnvelopeLine = "BOTTOM"
                                            ' Clone path identical to the TOP case.
                                            Dim oBlRef1 As BlockReference = acTransaction.GetObject(TopPortObjID, OpenMode.ForRead)
                                            Dim ptMax1 As Point3d = oBlRef1.GeometryExtentsBestFit.MaxPoint
                                            Dim ptMin1 As Point3d = oBlRef1.GeometryExtentsBestFit.MinPoint
                                            Dim ptOldRefPt As Point3d = New Point3d((ptMin1.X + ((ptMax1.X - ptMin1.X) / 2)), (ptMin1.Y + ((ptMax1.Y - ptMin1.Y) / 2)), 0) 'Old Refpt'
                                            SSet_Block.Add(TopPortObjID)

                                            acDoc.Database.DeepCloneObjects(SSet_Block, acDoc.Database.CurrentSpaceId, acIdMap, False)
                                            Dim pPair As IdPair = acIdMap.Lookup(TopPortObjID)
                                            oObjID_temp = pPair.Value
                                            oBlRef = acTransaction.GetObject(oObjID_temp, OpenMode.ForRead)

                                            oBlRef.UpgradeOpen()
                                            Dim block_tmpRd As BlockTableRecord = acTransaction.GetObject(oBlRef.BlockTableRecord, OpenMode.ForRead)
                                            If block_tmpRd.GetBlockReferenceIds(True, False).Count > 0 Then
                                                'Block belongs to another block. So, create a copy of block before putting it into drawing.'
                                                Dim acBlkTblRecToClone As BlockTableRecord = block_tmpRd
                                                Dim objectMap As ObjectId
                                                Dim acBlkTblRecClone As Database = Me.acDoc.Database.Wblock(acBlkTblRecToClone.ObjectId)
                                                objectMap = Me.acDoc.Database.Insert(String.Empty, acBlkTblRecClone, True)

                                                oBlRef.BlockTableRecord = objectMap
                                                block_tmpRd = acTransaction.GetObject(objectMap, OpenMode.ForWrite)
                                                block_tmpRd.Name = System.Guid.NewGuid.ToString
                                                acBlkTblRecClone.Dispose()
                                            End If

                                            'Transform the block'
                                            oBlRef.TransformBy(Matrix3d.Displacement(ptOldRefPt.GetVectorTo(intersectPoint)))

                                            'Apply rotation as previous envelope segment'
                                            Dim RotateAngle As Double
                                            ' For example, a template recorded as RIGHT gives -90
                                            ' here.
                                            RotateAngle = GetCurrentRotation(PrevEnvelopeLine, CurrentEnvelopeLine)

                                            RotateSymbol(acTransaction, oBlRef, RotateAngle)
                                        End If

                                        ' Code 1 for the bottom edge, as in the ring case.
                                        If oBlRef IsNot Nothing Then
                                            'Assign port types to the ports'
                                            AssignPortTypesToEnvelopePorts(acTransaction, oBlRef, "BOTTOM")
                                            'Adjust Text Alignment'
                                            SetAttibuteAlignment(acTransaction, oBlRef, 1)
                                            'Augment the Envelope information in the port'
                                            AddEnvInfoInPort(oBlRef, EnvelopeLine.ObjectId, 1, DrawingSettings.PortAlignment)
                                            oSymbolProperty.DrawBalloon(acTransaction, oBlRef, DrawingSettings.BalloonType)
                                        End If

                                        'Split Envelope line at port postion'
                                        oConnCompletedCollection = SplitEnvelopeAtPort(oConProp, oBlRef, plConnection, bIsLineHorizontal, DrawingSettings, sSymbolType, sConnectionLineInternalName, CurrentEnvelopeLine, "BOTTOM")

                                        If oConnCompletedCollection IsNot Nothing Then
                                            'Get all connections and split them using this port'
                                            If oConnCompletedCollection.Count > 0 Then
                                                ' Recursion for the connections returned by the
                                                ' bottom-edge split.
                                                UpdateAllConectionInEnvelope(oConnCompletedCollection, EnvelopeLine, oConProp, oHyDrwData, DrawingSettings)
                                            End If
                                        End If

                                    End If
                                ElseIf (Math.Abs(EnvelopeLineEx.StartPoint.X - EnvelopeLineEx.EndPoint.X)) <= 0.1 Then 'Left Line'
                                    ' Vertical single edge; the flag tells SplitEnvelopeAtPort the
                                    ' edge is not horizontal.
                                    bIsLineHorizontal = False
                                    If EnvelopeLineEx.StartPoint.Y < EnvelopeLineEx.EndPoint.Y Then

                                        ' A first port on an upward single edge becomes the
                                        ' template after a 90 turn.
                                        If TopPortObjID.IsNull = True Or TopPortObjID.IsErased = True Then
                                            TopPortObjID = InsertPortOnEnvelope(intersectPoint) 'Insert port at intersection point if port is not there'
                                            oBlRef = acTransaction.GetObject(TopPortObjID, OpenMode.ForRead)
                                            RotateSymbol(acTransaction, oBlRef, 90) 'Rotate to make direction is inside
                                            PrevEnvelopeLine = "LEFT"
                                            CurrentEnvelopeLine = "LEFT"
                                        Else
                                            'Port is Already There'
                                            CurrentEnvelopeLine = "LEFT"
                                            Dim oBlRef1 As BlockReference = acTransaction.GetObject(TopPortObjID, OpenMode.ForRead)
                                            Dim ptMax1 As Point3d = oBlRef1.GeometryExtentsBestFit.MaxPoint
                                            Dim ptMin1 As Point3d = oBlRef1.GeometryExtentsBestFit.MinPoint
                                            Dim ptOldRefPt As Point3d = New Point3d((ptMin1.X + ((ptMax1.X - ptMin1.X) / 2)), (ptMin1.Y + ((ptMax1.Y - ptMin1.Y) / 2)), 0) 'Old Refpt'
                                            SSet_Block.Add(TopPortObjID)

                                            acDoc.Database.DeepCloneObjects(SSet_Block, acDoc.Database.CurrentSpaceId, acIdMap, False)
                                            Dim pPair As IdPair = acIdMap.Lookup(TopPortObjID)
                                            oObjID_temp = pPair.Value
                                            ' The clone is opened for read and upgraded just
                                            ' below, as in every other branch.
                                            oBlRef = acTransaction.GetObject(oObjID_temp, OpenMode.ForRead)

                                            oBlRef.UpgradeOpen()
                                            Dim block_tmpRd As BlockTableRecord = acTransaction.GetObject(oBlRef.BlockTableRecord, OpenMode.ForRead)
                                            If block_tmpRd.GetBlockReferenceIds(True, False).Count > 0 Then
                                                'Block belongs to another block. So, create a copy of block before putting it into drawing.'
                                                Dim acBlkTblRecToClone As BlockTableRecord = block_tmpRd
                                                Dim objectMap As ObjectId
                                                Dim acBlkTblRecClone As Database = Me.acDoc.Database.Wblock(acBlkTblRecToClone.ObjectId)
                                                objectMap = Me.acDoc.Database.Insert(String.Empty, acBlkTblRecClone, True)

                                                oBlRef.BlockTableRecord = objectMap
                                                block_tmpRd = acTransaction.GetObject(objectMap, OpenMode.ForWrite)
                                                block_tmpRd.Name = System.Guid.NewGuid.ToString
                                                acBlkTblRecClone.Dispose()
                                            End If

                                            'Transform the block'
                                            oBlRef.TransformBy(Matrix3d.Displacement(ptOldRefPt.GetVectorTo(intersectPoint)))

                                            'Apply rotation as previous envelope segment'
                                            Dim RotateAngle As Double
                                            ' For example, a template recorded as BOTTOM gives -90
                                            ' here.
                                            RotateAngle = GetCurrentRotation(PrevEnvelopeLine, CurrentEnvelopeLine)

                                            RotateSymbol(acTransaction, oBlRef, RotateAngle)
                                        End If

                                        ' Code 2 for the left edge.
                                        If oBlRef IsNot Nothing Then
                                            'Assign port types to the ports'
                                            AssignPortTypesToEnvelopePorts(acTransaction, oBlRef, "LEFT")
                                            'Adjust Text Alignment'
                                            SetAttibuteAlignment(acTransaction, oBlRef, 2)
                                            'Augment the Envelope information in the port'
                                            AddEnvInfoInPort(oBlRef, EnvelopeLine.ObjectId, 2, DrawingSettings.PortAlignment)
                                            oSymbolProperty.DrawBalloon(acTransaction, oBlRef, DrawingSettings.BalloonType)
                                        End If

                                        'Split Envelope line at port postion'
                                        oConnCompletedCollection = SplitEnvelopeAtPort(oConProp, oBlRef, plConnection, bIsLineHorizontal, DrawingSettings, sSymbolType, sConnectionLineInternalName, CurrentEnvelopeLine, "LEFT")

                                        If oConnCompletedCollection IsNot Nothing Then
                                            'Get all connections and split them using this port'
                                            If oConnCompletedCollection.Count > 0 Then
                                                ' Recursion for the connections returned by the
                                                ' left-edge split.
                                                UpdateAllConectionInEnvelope(oConnCompletedCollection, EnvelopeLine, oConProp, oHyDrwData, DrawingSettings)
                                            End If
                                        End If
                                    ElseIf EnvelopeLineEx.StartPoint.Y > EnvelopeLineEx.EndPoint.Y Then

                                        ' A first port on a downward single edge becomes the
                                        ' template after a -90 turn.
                                        If TopPortObjID.IsNull = True Or TopPortObjID.IsErased = True Then
                                            TopPortObjID = InsertPortOnEnvelope(intersectPoint) 'Insert port at intersection point if port is not there'
                                            oBlRef = acTransaction.GetObject(TopPortObjID, OpenMode.ForRead)
                                            RotateSymbol(acTransaction, oBlRef, -90) 'Rotate to make direction is inside'
                                            PrevEnvelopeLine = "RIGHT"
                                            CurrentEnvelopeLine = "RIGHT"
                                        Else
                                            'Port is Already There'
                                            CurrentEnvelopeLine = "RIGHT"
                                            Dim oBlRef1 As BlockReference = acTransaction.GetObject(TopPortObjID, OpenMode.ForRead)
                                            Dim ptMax1 As Point3d = oBlRef1.GeometryExtentsBestFit.MaxPoint
                                            Dim ptMin1 As Point3d = oBlRef1.GeometryExtentsBestFit.MinPoint
                                            Dim ptOldRefPt As Point3d = New Point3d((ptMin1.X + ((ptMax1.X - ptMin1.X) / 2)), (ptMin1.Y + ((ptMax1.Y - ptMin1.Y) / 2)), 0) 'Old Refpt'
                                            SSet_Block.Add(TopPortObjID)

                                            acDoc.Database.DeepCloneObjects(SSet_Block, acDoc.Database.CurrentSpaceId, acIdMap, False)
                                            Dim pPair As IdPair = acIdMap.Lookup(TopPortObjID)
                                            oObjID_temp = pPair.Value
                                            ' The clone id again comes from the IdMapping pair of
                                            ' the template.
                                            oBlRef = acTransaction.GetObject(oObjID_temp, OpenMode.ForRead)

                                            oBlRef.UpgradeOpen()
                                            Dim block_tmpRd As BlockTableRecord = acTransaction.GetObject(oBlRef.BlockTableRecord, OpenMode.ForRead)
                                            If block_tmpRd.GetBlockReferenceIds(True, False).Count > 0 Then
                                                'Block belongs to another block. So, create a copy of block before putting it into drawing.'
                                                Dim acBlkTblRecToClone As BlockTableRecord = block_tmpRd
                                                Dim objectMap As ObjectId
                                                Dim acBlkTblRecClone As Database = Me.acDoc.Database.Wblock(acBlkTblRecToClone.ObjectId)
                                                objectMap = Me.acDoc.Database.Insert(String.Empty, acBlkTblRecClone, True)

                                                oBlRef.BlockTableRecord = objectMap
                                                block_tmpRd = acTransaction.GetObject(objectMap, OpenMode.ForWrite)
                                                block_tmpRd.Name = System.Guid.NewGuid.ToString
                                                acBlkTblRecClone.Dispose()
                                            End If

                                            'Transform the block'
                                            oBlRef.TransformBy(Matrix3d.Displacement(ptOldRefPt.GetVectorTo(intersectPoint)))

                                            'Apply rotation as previous envelope segment'
                                            Dim RotateAngle As Double
                                            ' For example, a template recorded as TOP gives -90,
                                            ' matching a fresh RIGHT port.
                                            RotateAngle = GetCurrentRotation(PrevEnvelopeLine, CurrentEnvelopeLine)

                                            RotateSymbol(acTransaction, oBlRef, RotateAngle)
                                        End If

                                        ' Code 4 for the right edge.
                                        If oBlRef IsNot Nothing Then
                                            'Assign port types to the ports'
                                            AssignPortTypesToEnvelopePorts(acTransaction, oBlRef, "RIGHT")
                                            'Adjust Text Alignment'
                                            SetAttibuteAlignment(acTransaction, oBlRef, 4)
                                            'Augment the Envelope information in the port'
                                            AddEnvInfoInPort(oBlRef, EnvelopeLine.ObjectId, 4, DrawingSettings.PortAlignment)
                                            oSymbolProperty.DrawBalloon(acTransaction, oBlRef, DrawingSettings.BalloonType)
                                        End If

                                        'Split Envelope line at port postion'
                                        oConnCompletedCollection = SplitEnvelopeAtPort(oConProp, oBlRef, plConnection, bIsLineHorizontal, DrawingSettings, sSymbolType, sConnectionLineInternalName, CurrentEnvelopeLine, "RIGHT")

                                        If oConnCompletedCollection IsNot Nothing Then
                                            'Get all connections and split them using this port'
                                            If oConnCompletedCollection.Count > 0 Then
                                                ' Recursion for the connections returned by the
                                                ' right-edge split.
                                                UpdateAllConectionInEnvelope(oConnCompletedCollection, EnvelopeLine, oConProp, oHyDrwData, DrawingSettings)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        ' Marks the original connection once all its segments and any recursive
                        ' splits are done. The id goes into whichever collection the last segment
                        ' left in place, or into a new one when it left none.
                        If oConnCompletedCollection Is Nothing Then oConnCompletedCollection = New ObjectIdCollection
                        oConnCompletedCollection.Add(plConnection.ObjectId)
                    End If
                Next

                ' One commit covers every port inserted or cloned, every definition copied and
                ' every split in this call, together with any nested recursive transactions.
                acTransaction.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' Only AutoCAD runtime exceptions are caught. They abort the whole call's work,
                ' and the caller sees a normal return. Any other exception propagates, and
                ' disposing the uncommitted transaction at End Using rolls its work back.
                acTransaction.Abort()
            Finally
                ' Releases the last temporary edge line on every exit path, including after an
                ' abort.
                If EnvelopeLineEx IsNot Nothing Then EnvelopeLineEx.Dispose()
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Returns the turn that takes a port from the PrevEnvLine orientation to the CurrentEnvLine
    ''' orientation. Giving the sides the turns used at fresh insertion (TOP 0, LEFT 90, BOTTOM 180,
    ''' RIGHT -90), each result is current minus previous, brought into -90..180. For example,
    ''' BOTTOM to RIGHT is -90-180 = -270, returned as 90.
    ''' </summary>
    Private Function GetCurrentRotation(ByVal PrevEnvLine As String, ByVal CurrentEnvLine As String) As Double
        Select Case PrevEnvLine
            Case "TOP"
                ' From TOP, each result is simply the target side's own insertion turn, because
                ' TOP is the zero reference.
                Select Case CurrentEnvLine
                    Case "TOP"
                        Return 0
                    Case "RIGHT"
                        Return -90
                    Case "BOTTOM"
                        Return 180
                    Case "LEFT"
                        Return 90
                End Select
            Case "RIGHT"
                ' From RIGHT (-90), 90 is added to each target's turn: TOP 0+90 = 90, and LEFT
                ' 90+90 = 180.
                Select Case CurrentEnvLine
                    Case "TOP"
                        Return 90
                    Case "RIGHT"
                        Return 0
                    Case "BOTTOM"
                        Return -90
                    Case "LEFT"
                        Return 180
                End Select
            Case "BOTTOM"
                ' From BOTTOM (180), 180 is subtracted and the result is wrapped. For example,
                ' LEFT is 90-180 = -90, and RIGHT is -270, wrapped to 90.
                Select Case CurrentEnvLine
                    Case "TOP"
                        Return 180
                    Case "RIGHT"
                        Return 90
                    Case "BOTTOM"
                        Return 0
                    Case "LEFT"
                        Return -90
                End Select
            Case "LEFT"
                ' From LEFT (90), 90 is subtracted: TOP gives -90, and RIGHT gives -180, returned
                ' as 180.
                Select Case CurrentEnvLine
                    Case "TOP"
                        Return -90
                    Case "RIGHT"
                        Return 180
                    Case "BOTTOM"
                        Return 90
                    Case "LEFT"
                        Return 0
                End Select
        End Select
        ' A side name outside the four handled ones, in either argument, falls through to 0 and
        ' leaves the clone unturned.
        Return 0
    End Function
End Class
