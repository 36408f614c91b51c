' Checks a schematic drawing for port errors and also provides a 2D segment intersection helper.
' CheckUnconnectedSymbolPort first runs CheckSymbolPortConnection on each non-envelope block in
' BlkRefCollection. It then walks SymbolPortHandle, whose keys join a port block's handle and its
' symbol's handle with "&". For each port, GetPortName either returns the port name or reports a
' terminator found through IsPortIsTeminated, and each unconnected port is written to
' PortsErrorDict or ComponentErrorDict. CheckFormultipleConnectioninOnePort groups connection ends
' by symbol and port and marks ErrorDict for ports that more than one end reaches.
' visitedPortsColl and the lazily filled TerminatorsID list are state shared with the rest of the
' class.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports HyDrawCAD_Connections
Imports HyDrawCAD_InsertSymbol
Imports RenneRo

Partial Public Class SchematicCheck
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True and appends one point with z set to 0 to oPointColl when segments A1-A2 and
    ''' B1-B2 meet in the XY plane; the z values of the inputs are ignored. The collection is not
    ''' cleared, so points from earlier calls stay in it. The crossing of the two infinite lines is
    ''' computed first and then accepted only if it lies near an endpoint or inside the segments'
    ''' spans.
    ''' </summary>
    Function IntersectWith_seg1(ByVal A1 As Point3d, ByVal A2 As Point3d, ByVal B1 As Point3d, ByVal B2 As Point3d, ByRef oPointColl As Point3dCollection) As Boolean
        ' maxX and maxY end as the smaller of the two segments' maxima, and minX and minY as the
        ' larger of their minima, so together they bound the overlap of the two bounding boxes.
        Dim xx1, xx2, yy1, yy2, maxX, minX, maxY, minY, x, y, nenner, ergebnis_x, ergebnis_y As Double
        If A1.X > A2.X Then : xx1 = A1.X : Else : xx1 = A2.X : End If
        If B1.X > B2.X Then : xx2 = B1.X : Else : xx2 = B2.X : End If
        If xx1 < xx2 Then : maxX = xx1 : Else : maxX = xx2 : End If
        If A1.X < A2.X Then : xx1 = A1.X : Else : xx1 = A2.X : End If
        If B1.X < B2.X Then : xx2 = B1.X : Else : xx2 = B2.X : End If
        If xx1 > xx2 Then : minX = xx1 : Else : minX = xx2 : End If
        If A1.Y > A2.Y Then : yy1 = A1.Y : Else : yy1 = A2.Y : End If
        If B1.Y > B2.Y Then : yy2 = B1.Y : Else : yy2 = B2.Y : End If
        If yy1 < yy2 Then : maxY = yy1 : Else : maxY = yy2 : End If
        If A1.Y < A2.Y Then : yy1 = A1.Y : Else : yy1 = A2.Y : End If
        If B1.Y < B2.Y Then : yy2 = B1.Y : Else : yy2 = B2.Y : End If
        If yy1 > yy2 Then : minY = yy1 : Else : minY = yy2 : End If
        ' Boxes that do not overlap after rounding to 4 decimals fall straight through to False;
        ' touching boxes (maxX equal to minX) pass. Example: A (0,0)-(1,0) and B (2,0)-(3,1) give
        ' maxX 1 and minX 2, so no crossing is computed.
        If Not Math.Round(maxX, 4) < Math.Round(minX, 4) Then
            If Not Math.Round(maxY, 4) < Math.Round(minY, 4) Then
                ' Line-line intersection by determinants, where nenner is the cross product of the
                ' two direction vectors. Parallel or collinear segments give nenner 0, so x or y
                ' becomes NaN or infinity; no test below accepts such values, and the call ends
                ' with False.
                ergebnis_x = (A1.X * A2.Y - A1.Y * A2.X) * (B1.X - B2.X) - (B1.X * B2.Y - B2.X * B1.Y) * (A1.X - A2.X)
                ergebnis_y = (A1.X * A2.Y - A1.Y * A2.X) * (B1.Y - B2.Y) - (B1.X * B2.Y - B2.X * B1.Y) * (A1.Y - A2.Y)
                nenner = (A1.X - A2.X) * (B1.Y - B2.Y) - (B1.X - B2.X) * (A1.Y - A2.Y)
                x = ergebnis_x / nenner
                y = ergebnis_y / nenner
                ' A point within 0.01 of an endpoint in each axis counts as a crossing and returns
                ' before the range tests.
                If Math.Abs(x - A1.X) <= 0.01 Then
                    If Math.Abs(y - A1.Y) <= 0.01 Then
                        oPointColl.Add(New Point3d(x, y, 0))
                        Return True
                    End If
                End If
                If Math.Abs(x - A2.X) <= 0.01 Then
                    If Math.Abs(y - A2.Y) <= 0.01 Then
                        oPointColl.Add(New Point3d(x, y, 0))
                        Return True
                    End If
                End If
                If Math.Abs(x - B1.X) <= 0.01 Then
                    If Math.Abs(y - B1.Y) <= 0.01 Then
                        oPointColl.Add(New Point3d(x, y, 0))
                        Return True
                    End If
                End If
                If Math.Abs(x - B2.X) <= 0.01 Then
                    If Math.Abs(y - B2.Y) <= 0.01 Then
                        oPointColl.Add(New Point3d(x, y, 0))
                        Return True
                    End If
                End If
                ' The eight blocks below cover every endpoint ordering: A running either way in x,
                ' and B running either way in x and in y. Each block needs x inside A's x span and
                ' the point inside B's box, compared after rounding to 2 decimals. Example: A
                ' (0,0)-(10,10) and B (0,10)-(10,0) give nenner -200, x = -1000 / -200 = 5 and y =
                ' 5, which the second block accepts.
                ' The point must also lie inside A's y span, which matters when A is vertical.
                If Math.Round(y, 2) < Math.Round(Math.Min(A1.Y, A2.Y), 2) OrElse Math.Round(y, 2) > Math.Round(Math.Max(A1.Y, A2.Y), 2) Then
                    Return False
                End If
                ' A runs left to right; B runs left to right and bottom to top. Example: A
                ' (0,0)-(10,0) and B (5,-5)-(5,5) give nenner 100, x = 500 / 100 = 5 and y = 0,
                ' which this block accepts.
                If Math.Round(A1.X, 2) <= Math.Round(x, 2) Then
                    If Math.Round(x, 2) <= Math.Round(A2.X, 2) Then
                        If Math.Round(B1.X, 2) <= Math.Round(x, 2) Then
                            If Math.Round(B1.Y, 2) <= Math.Round(y, 2) Then
                                If Math.Round(x, 2) <= Math.Round(B2.X, 2) Then
                                    If Math.Round(y, 2) <= Math.Round(B2.Y, 2) Then
                                        oPointColl.Add(New Point3d(x, y, 0))
                                        Return True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' A runs left to right; B runs left to right and top to bottom.
                If Math.Round(A1.X, 2) <= Math.Round(x, 2) Then
                    If Math.Round(x, 2) <= Math.Round(A2.X, 2) Then
                        If Math.Round(B1.X, 2) <= Math.Round(x, 2) Then
                            If Math.Round(x, 2) <= Math.Round(B2.X, 2) Then
                                If Math.Round(B2.Y, 2) <= Math.Round(y, 2) Then
                                    If Math.Round(y, 2) <= Math.Round(B1.Y, 2) Then
                                        oPointColl.Add(New Point3d(x, y, 0))
                                        Return True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' A runs left to right; B runs right to left and bottom to top.
                If Math.Round(A1.X, 2) <= Math.Round(x, 2) Then
                    If Math.Round(x, 2) <= Math.Round(A2.X, 2) Then
                        If Math.Round(B2.X, 2) <= Math.Round(x, 2) Then
                            If Math.Round(y, 2) <= Math.Round(B2.Y, 2) Then
                                If Math.Round(x, 2) <= Math.Round(B1.X, 2) Then
                                    If Math.Round(B1.Y, 2) <= Math.Round(y, 2) Then
                                        oPointColl.Add(New Point3d(x, y, 0))
                                        Return True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' A runs left to right; B runs right to left and top to bottom.
                If Math.Round(A1.X, 2) <= Math.Round(x, 2) Then
                    If Math.Round(x, 2) <= Math.Round(A2.X, 2) Then
                        If Math.Round(B2.X, 2) <= Math.Round(x, 2) Then
                            If Math.Round(B2.Y, 2) <= Math.Round(y, 2) Then
                                If Math.Round(x, 2) <= Math.Round(B1.X, 2) Then
                                    If Math.Round(y, 2) <= Math.Round(B1.Y, 2) Then
                                        oPointColl.Add(New Point3d(x, y, 0))
                                        Return True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' A runs right to left; B runs left to right and top to bottom.
                If Math.Round(A2.X, 2) <= Math.Round(x, 2) Then
                    If Math.Round(x, 2) <= Math.Round(A1.X, 2) Then
                        If Math.Round(B1.X, 2) <= Math.Round(x, 2) Then
                            If Math.Round(x, 2) <= Math.Round(B2.X, 2) Then
                                If Math.Round(B2.Y, 2) <= Math.Round(y, 2) Then
                                    If Math.Round(y, 2) <= Math.Round(B1.Y, 2) Then
                                        oPointColl.Add(New Point3d(x, y, 0))
                                        Return True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' A runs right to left; B runs left to right and bottom to top.
                If Math.Round(A2.X, 2) <= Math.Round(x, 2) Then
                    If Math.Round(x, 2) <= Math.Round(A1.X, 2) Then
                        If Math.Round(B1.X, 2) <= Math.Round(x, 2) Then
                            If Math.Round(x, 2) <= Math.Round(B2.X, 2) Then
                                If Math.Round(B1.Y, 2) <= Math.Round(y, 2) Then
                                    If Math.Round(y, 2) <= Math.Round(B2.Y, 2) Then
                                        oPointColl.Add(New Point3d(x, y, 0))
                                        Return True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' A runs right to left; B runs right to left and top to bottom.
                If Math.Round(A2.X, 2) <= Math.Round(x, 2) Then
                    If Math.Round(x, 2) <= Math.Round(A1.X, 2) Then
                        If Math.Round(B2.X, 2) <= Math.Round(x, 2) Then
                            If Math.Round(x, 2) <= Math.Round(B1.X, 2) Then
                                If Math.Round(B2.Y, 2) <= Math.Round(y, 2) Then
                                    If Math.Round(y, 2) <= Math.Round(B1.Y, 2) Then
                                        oPointColl.Add(New Point3d(x, y, 0))
                                        Return True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' A runs right to left; B runs right to left and bottom to top.
                If Math.Round(A2.X, 2) <= Math.Round(x, 2) Then
                    If Math.Round(x, 2) <= Math.Round(A1.X, 2) Then
                        If Math.Round(B2.X, 2) <= Math.Round(x, 2) Then
                            If Math.Round(x, 2) <= Math.Round(B1.X, 2) Then
                                If Math.Round(B1.Y, 2) <= Math.Round(y, 2) Then
                                    If Math.Round(y, 2) <= Math.Round(B2.Y, 2) Then
                                        oPointColl.Add(New Point3d(x, y, 0))
                                        Return True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' Reached when the boxes do not overlap or when no endpoint test or range block accepts
        ' the point.
        Return False
    End Function

    ''' <summary>
    ''' Collects unconnected-port errors for the whole drawing. visitedPortsColl is cleared first so
    ''' that BothPortsUnconnected counts only ports met in this run.
    ''' </summary>
    Private Sub CheckUnconnectedSymbolPort(ByVal oConnections As HyDrawCAD_Connections.Connections)
        visitedPortsColl.Clear()
        For Each oEnt As Entity In BlkRefCollection 'To avoid component checking for Envelope
            If Not oSymbolproperty.IsEnvelope(oEnt) Then
                CheckSymbolPortConnection(oEnt, oConnections)
            End If
        Next
        Dim oDocumentLock As DocumentLock = oDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False) 'Reqd else DocumentLockModeException WAS UNHANDLED
        Using acTrans As Transaction = oDoc.Database.TransactionManager.StartOpenCloseTransaction()
            ' Each entry maps the key "portHandle&symbolHandle" to the symbol's ObjectId. The key
            ' text must match the form GetPortName builds, or no port name is found for it.
            For count As Integer = 0 To SymbolPortHandle.Count - 1
                Dim oBlockRefID As ObjectId = SymbolPortHandle.Values(count)
                Dim sPortName As String = SymbolPortHandle.Keys(count)
                Dim sObjIDSplit() As String = sPortName.Split("&")
                ' The part before "&" is the port block's handle; that block is opened so it can
                ' be passed to the connection test.
                Dim sPortNameObjectID As String = sObjIDSplit(0)
                Dim PortNameObjectID As ObjectId = GetObjectIDFromHandle(sPortNameObjectID)
                Dim IsTerminated As Boolean = False
                Dim oBlockRef As BlockReference = acTrans.GetObject(oBlockRefID, OpenMode.ForRead)
                Dim oPortNamedetectBlockRef As BlockReference = acTrans.GetObject(PortNameObjectID, OpenMode.ForRead)
                ' IsTerminated is passed ByVal, so GetPortName cannot set it for the caller. The
                ' flag is taken from the result's type instead: the result is True when a
                ' terminator sits on the port, the PORT_NAME text for a port block, or Nothing
                ' otherwise.
                Dim oPortNameResult As Object = GetPortName(acTrans, oBlockRefID, SymbolPortHandle.Keys(count), IsTerminated)
                IsTerminated = TypeOf oPortNameResult Is Boolean
                ' A Nothing result leaves the port name blank in the messages below.
                Dim sPortName1 As String = oPortNameResult

                Dim vRet As Boolean = IsSymbolPortConnected(oBlockRef, oPortNamedetectBlockRef, oConnections)
                ' A port that is neither connected nor terminated is an error. Port symbols are
                ' recorded in PortsErrorDict and other symbols in ComponentErrorDict, both keyed
                ' by the symbol's handle value. Later messages for the same symbol are appended to
                ' the first one.
                If Not vRet AndAlso Not IsTerminated Then
                    If oSymbolproperty.IsPortSymbol(oBlockRefID) Then
                        ' The first open port of a port symbol only marks the symbol as visited;
                        ' errors are written from the second open port onward. Example: a port
                        ' symbol with two open ports gets one "UnconnectedPort" entry, and a third
                        ' open port appends a second one after ", ".
                        If BothPortsUnconnected(CStr(oBlockRefID.Handle.Value)) Then
                            If Not PortsErrorDict.ContainsKey(oBlockRefID.Handle.Value) Then
                                PortsErrorDict.Add(oBlockRefID.Handle.Value, oResManager.GetString("UnconnectedPort"))
                            Else
                                Dim strError As String = PortsErrorDict.Item(oBlockRefID.Handle.Value)
                                PortsErrorDict.Item(oBlockRefID.Handle.Value) = strError & ", " & oResManager.GetString("UnconnectedPort")
                            End If
                        End If
                    Else
                        If Not ComponentErrorDict.ContainsKey(oBlockRefID.Handle.Value) Then
                            ComponentErrorDict.Add(oBlockRefID.Handle.Value, sPortName1 & " " & oResManager.GetString("IsNotConnected"))
                        Else
                            Dim strError As String = ComponentErrorDict.Item(oBlockRefID.Handle.Value)
                            ComponentErrorDict.Item(oBlockRefID.Handle.Value) = strError & "," & sPortName1 & " " & oResManager.GetString("IsNotConnected")
                        End If
                    End If
                End If
            Next
            ' The transaction only reads objects; committing ends it before the document lock is
            ' released below.
            acTrans.Commit()
        End Using
        oDocumentLock.Dispose()

    End Sub

    ''' <summary>
    ''' The first time a key is seen, it is recorded and False is returned; every later call returns
    ''' True until visitedPortsColl is cleared, so the caller acts from the second occurrence on.
    ''' </summary>
    Private Function BothPortsUnconnected(ByVal sKey As String) As Boolean
        If visitedPortsColl.Contains(sKey) Then
            Return True
        Else
            visitedPortsColl.Add(sKey, sKey)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Searches the symbol's block definition for the nested block reference whose
    ''' "portHandle&amp;symbolHandle" key equals PortNameObjectID. Returns True if a terminator lies
    ''' at that port's drawing position, the PORT_NAME attribute text if the nested block is the
    ''' symbol port block, and Nothing if no nested block matches or no such attribute exists.
    ''' </summary>
    Private Function GetPortName(ByVal acTrans As Transaction, ByVal objid As ObjectId, ByVal PortNameObjectID As String, ByVal IsTerminated As Boolean)
        Dim oBlockRef As BlockReference = acTrans.GetObject(objid, OpenMode.ForRead)
        Dim bt As BlockTableRecord = acTrans.GetObject(oBlockRef.BlockTableRecord, OpenMode.ForRead)
        For Each entId As ObjectId In bt
            Dim dbobj As DBObject = acTrans.GetObject(entId, OpenMode.ForRead)
            If TypeOf dbobj Is BlockReference Then
                Dim oBlkReference As BlockReference = dbobj
                ' Handle values are joined as decimal text, so the key being compared must have
                ' been built the same way.
                If oBlkReference.ObjectId.Handle.Value.ToString & "&" & objid.Handle.Value.ToString = PortNameObjectID Then
                    ' Position is in the block definition's space; applying the outer reference's
                    ' BlockTransform gives the port's point in the drawing, which is where
                    ' terminators are searched.
                    Dim cpoint As Point3d = oBlkReference.Position.TransformBy(oBlockRef.BlockTransform)
                    If IsPortIsTeminated(acTrans, cpoint) Then
                        IsTerminated = True
                        Return True
                    End If
                    ' The block name is upper-cased before comparison, so SymbolPortBlockName must
                    ' be held in upper case to match.
                    If oBlkReference.Name.ToUpper() = SymbolPortBlockName Then
                        Dim oAttCollct As AttributeCollection = oBlkReference.AttributeCollection
                        For counter As Integer = 0 To oAttCollct.Count - 1
                            Dim oAttrRef As AttributeReference = acTrans.GetObject(oAttCollct(counter), OpenMode.ForRead)
                            If oAttrRef.Tag = "PORT_NAME" Then
                                Return oAttrRef.TextString
                            End If
                        Next
                    End If
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns True when any terminator block crosses a circle of radius 0.01 around cPoint.
    ''' </summary>
    Private Function IsPortIsTeminated(ByVal acTrans As Transaction, ByVal cPoint As Point3d) As Boolean
        ' TerminatorsID is filled once, from every entity whose extended data is registered as
        ' "HyDrawTerminator". Later calls reuse the list, so terminators added afterwards are
        ' missed until it is set back to Nothing. An empty selection still leaves an empty list
        ' that is not Nothing, so the search is not repeated.
        If TerminatorsID Is Nothing Then
            TerminatorsID = New ObjectIdCollection
            Dim oFilterValuePair(0) As TypedValue
            oFilterValuePair.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.ExtendedDataRegAppName, "HyDrawTerminator"), 0)
            Dim oFilter As SelectionFilter = New SelectionFilter(oFilterValuePair)
            Dim PromptSsetRes As PromptSelectionResult = oDoc.Editor.SelectAll(oFilter)
            Dim oSset As SelectionSet = PromptSsetRes.Value
            If Not oSset Is Nothing Then
                Dim aobjIds() As ObjectId = oSset.GetObjectIds()
                For Each objId As ObjectId In aobjIds
                    TerminatorsID.Add(objId)
                Next
            End If

        End If
        ' The circle is a probe and is not added to the database; IntersectWith returns points
        ' only where a terminator's geometry crosses it. The circle is disposed on both exits.
        Dim cir As New Circle(cPoint, Vector3d.ZAxis, 0.01)
        Dim oPtrCollct As New Point3dCollection
        Dim gsmarker As IntPtr = New IntPtr()
        ' Each stored id is opened as a BlockReference, so only block references may carry that
        ' extended data.
        For Each objid As ObjectId In TerminatorsID

            Dim oBlkRef As BlockReference = acTrans.GetObject(objid, OpenMode.ForRead)
            oBlkRef.IntersectWith(cir, Intersect.OnBothOperands, oPtrCollct, gsmarker, gsmarker)
            ' oPtrCollct is reused across the loop, but the first non-empty result returns at
            ' once, so it never holds points from an earlier terminator.
            If oPtrCollct.Count > 0 Then
                cir.Dispose()
                Return True
            End If
        Next
        cir.Dispose()
        Return False
    End Function
    ''' <summary>
    ''' Flags connections that share one symbol port with another connection end. Each connected end
    ''' gives the key "symbolHandle&amp;portHandle". The first end seen for a key is kept in
    ''' Connectors and the second in ErrorDictn; any further end on the same port is not stored.
    ''' </summary>
    Private Sub CheckFormultipleConnectioninOnePort(ByVal oConnections As HyDrawCAD_Connections.Connections)
        Dim Connectors As New Dictionary(Of String, String)
        Dim ErrorDictn As New Dictionary(Of String, String)
        Dim KeyPorts As String
        For Each oConnection As Connection In oConnections.Connections
            If oConnection.isStartContsToSymbol Then
                ' Example: connections 100 and 101 both start at port 60 of symbol 50. Both give
                ' the key "50&60", so Connectors keeps 100 and ErrorDictn gets 101.
                KeyPorts = oConnection.StartConnectedToSymbolID.Handle.Value & "&" & oConnection.StartConnectedToPortID.Handle.Value
                If Not Connectors.ContainsKey(KeyPorts) Then
                    Connectors.Add(KeyPorts, oConnection.ObjectId.Handle.Value)

                Else
                    If Not ErrorDictn.ContainsKey(KeyPorts) Then
                        ErrorDictn.Add(KeyPorts, oConnection.ObjectId.Handle.Value)
                    End If
                End If
            End If
            ' Ends are keyed the same way as starts, so a connection whose two ends sit on the
            ' same port produces a duplicate with itself.
            If oConnection.isEndContsToSymbol Then
                KeyPorts = oConnection.EndConnectedToSymbolID.Handle.Value & "&" & oConnection.EndConnectedToPortID.Handle.Value
                If Not Connectors.ContainsKey(KeyPorts) Then
                    Connectors.Add(KeyPorts, oConnection.ObjectId.Handle.Value)
                Else
                    If Not ErrorDictn.ContainsKey(KeyPorts) Then
                        ErrorDictn.Add(KeyPorts, oConnection.ObjectId.Handle.Value)
                    End If
                End If
            End If
        Next
        ' Both the second connection and the first one on the port get the message in ErrorDict,
        ' keyed by connection handle. The Contains check stops the message from being appended to
        ' a connection that already carries it. In the example above, both 100 and 101 get
        ' MultipleConnectionFromSinglePort.
        If ErrorDictn.Count > 0 Then
            Dim Oconnector1 As String
            Dim sErrorEachPort As String = String.Empty
            For Each oItem As KeyValuePair(Of String, String) In ErrorDictn
                sErrorEachPort = String.Empty
                If Not ErrorDict.ContainsKey(oItem.Value) Then
                    ErrorDict.Add(oItem.Value, oResManager.GetString("MultipleConnectionFromSinglePort"))
                Else
                    sErrorEachPort = ErrorDict.Item(oItem.Value)
                    If Not sErrorEachPort.Contains(oResManager.GetString("MultipleConnectionFromSinglePort")) Then
                        Dim strError As String = ErrorDict.Item(oItem.Value)
                        ErrorDict.Item(oItem.Value) = strError & "," & oResManager.GetString("MultipleConnectionFromSinglePort")
                    End If
                End If
                ' When both ends of one connection share a port, Oconnector1 is that same
                ' connection, and the Contains check keeps its message from being added twice.
                Oconnector1 = Connectors.Item(oItem.Key)
                If Not ErrorDict.ContainsKey(Oconnector1) Then
                    ErrorDict.Add(Oconnector1, oResManager.GetString("MultipleConnectionFromSinglePort"))
                Else
                    sErrorEachPort = ErrorDict.Item(Oconnector1)
                    If Not sErrorEachPort.Contains(oResManager.GetString("MultipleConnectionFromSinglePort")) Then
                        Dim strError As String = ErrorDict.Item(Oconnector1)
                        ErrorDict.Item(Oconnector1) = strError & "," & oResManager.GetString("MultipleConnectionFromSinglePort")
                    End If
                End If
            Next
        End If
    End Sub

End Class
