' Builds net lists for the active AutoCAD drawing: each net groups connection polylines linked to
' one another plus the symbol ports at their ends. CreateNetList computes fresh NET-n groups after
' validating ports and item IDs. It also marks unconnected ports and free line ends with error-dot
' blocks and merges nets joined through slip-in cartridge ports. ReadNetList instead rebuilds nets
' from HyDrawNetInfo extended data saved earlier and flags nets that no longer match the geometry.
' The methods share state through fields (document, symbols, connections, nets, bounding boxes),
' so each path's setup calls must run before its checks.
#Region " Imports "
Imports System.Xml
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD2021_Utility.CUtility
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD_Connections
#End Region

Public Class CNetList

    ''' <summary>
    ''' Shared across every instance: ShowNetList and ReadNetList point it at the active document,
    ''' and every transaction and lock in this class goes through it.
    ''' </summary>
    Public Shared acDoc As Document
    Dim acCurDb As Database
    ''' <summary>
    ''' Nets built by the current run; CreateNetList and ReadNetList each replace it with a new
    ''' collection, and the save and pressure methods work on whatever the last run left here.
    ''' </summary>
    Dim mvarNetLists As NetLists
    ''' <summary>
    ''' Block references taken from the selection by PopulateShapes, with erased items and jumping
    ''' references left out; every symbol check iterates this collection.
    ''' </summary>
    Dim varSymbols As Collection
    ''' <summary>
    ''' AlignmentBoxData for each ordinary symbol, filled by StoreBoundingBoxdata and used by the
    ''' edge tests and the slip-in pairing.
    ''' </summary>
    Dim SymbolBoundingBoxColl As Collection
    ''' <summary>
    ''' Subset of the box data whose component group names a slip-in insert or cover, rebuilt by
    ''' PopulateSlipinAlignBoxData.
    ''' </summary>
    Dim SpliInCartridgeBoundingBoxData As Collection
    ''' <summary>
    ''' Number of the net being filled; ScanConnectorAndAssignNet raises it once per unvisited group
    ''' of lines, so nets are named NET-1, NET-2 and so on.
    ''' </summary>
    Dim count As Integer
    ''' <summary>
    ''' Registered application name under which net data is stored: XML split into binary chunks on
    ''' symbols, and a plain net name string on connection polylines.
    ''' </summary>
    Const AppName As String = "HyDrawNetInfo"
    ''' <summary>
    ''' Symbol property helper bound to the current document; every ItemID and component type lookup
    ''' in this class goes through it.
    ''' </summary>
    Dim oSymbolproperty As HyDrawCAD_InsertSymbol.SymbolProperty
    Dim oEditor As Editor
    Dim PointisEqTol As Tolerance
    Const SelWinWidth As Double = 0.0025
    ''' <summary>
    ''' Distance within which a port counts as sitting on a terminator point in
    ''' CheckSymbolPortConnection.
    ''' </summary>
    Const ZeroLengthTol As Double = 0.001
    Dim ConRad As Double
    ''' <summary>
    ''' Connection graph for the selection, read fresh by ReadNetList and CreateNetList; lookups by
    ''' ObjectId through Item drive every graph walk.
    ''' </summary>
    Dim oConnections As Connections
    ''' <summary>
    ''' Connections already visited by ScanConnector, keyed by handle value; it stops the walk from
    ''' entering a line twice through loops.
    ''' </summary>
    Dim oProcessedConn As Collection
    ''' <summary>
    ''' World-space terminator references found by a filtered SelectAll; filled on first need in
    ''' IsSymbolPortConnected and kept for the life of the instance.
    ''' </summary>
    Dim TerminatorsID As ObjectIdCollection
    ''' <summary>
    ''' Error codes carried by CreateNetException so callers can tell which validation stopped the
    ''' build.
    ''' </summary>
    Public Enum NetListErrorID
        MissingItemID = 1
        ComponentPortNotConnected
        UnconnectedConnector
        VisioApplicationNotSet
    End Enum
    ''' <summary>
    ''' Supplies localized message text and the culture used for case-insensitive net name
    ''' comparisons.
    ''' </summary>
    Dim oResManager As New RenneRo.ResManager
    Dim ProcessedSymForIntNameCheck As ObjectIdCollection
    ''' <summary>
    ''' Shared flag that stops a second NetList dialog while one is open; it is set only after the
    ''' dialog has actually been displayed.
    ''' </summary>
    Public Shared isinitialize As Boolean = False
#Region "ShowNetList"
    <CommandMethod("NetList")> _
    Public Sub ShowNetList()
        ' Refuses to run while the flag is set, naming the document that holds the open dialog.
        If isinitialize = True Then
            MsgBox("NetList is open in " & acDoc.Name & " please close that first. ", MsgBoxStyle.OkOnly, oResManager.GetString("NetList"))
            Exit Sub
        End If
        ' The dialog works on the active document, so the shared fields are pointed at it before
        ' the license check.
        acDoc = Core.Application.DocumentManager.MdiActiveDocument
        acCurDb = acDoc.Database
        oEditor = acDoc.Editor
        Dim LicChk As New RenneRen.CLicenseCheck
        Dim strMsg As String = String.Empty
        ' A failed license check ends the command with nothing shown.
        If LicChk.CheckLicenseOnCommandRun(strMsg) = False Then Exit Sub
        LicChk = Nothing
        FShowNetList.SetResourceManager(oResManager)
        Dim fShow As New FShowNetList
        ' The dialog is shown modeless only when PrepareNetInfo reports success; otherwise the
        ' flag stays clear so the command can be run again.
        Dim ret As Boolean = fShow.PrepareNetInfo()
        If ret = True Then
            Application.ShowModelessDialog(fShow)
            isinitialize = True
        End If
        fShow = Nothing
    End Sub
#End Region
#Region "IsSymbolConnected"
    ''' <summary>
    ''' Reports whether any connection touches the symbol, either through a To/From link list or as
    ''' the symbol attached at a start or end; it searches the connection set read by the last
    ''' ReadNetList or CreateNetList.
    ''' </summary>
    Public Function IsSymbolConnected(ByVal ObjId As ObjectId) As Boolean
        For Each oConn As HyDrawCAD_Connections.Connection In oConnections.Connections
            If oConn.ToConnectsId.Contains(ObjId) Then Return True
            If oConn.FromConnectsId.Contains(ObjId) Then Return True
            If oConn.isEndContsToSymbol = True Then
                If oConn.EndConnectedToSymbolID = ObjId Then Return True
            End If
            If oConn.isStartContsToSymbol = True Then
                If oConn.StartConnectedToSymbolID = ObjId Then Return True
            End If
        Next
        Return False
    End Function
#End Region
#Region "IsSymbolPortConnected"
    ''' <summary>
    ''' Decides whether one port of a symbol is in use: first by a connection end naming this exact
    ''' symbol and port, then by any HyDrawTerminator block whose geometry meets a small circle at
    ''' the port. Port references live inside the symbol's block definition, so a port ID is shared
    ''' by every insert of that block and must be paired with the symbol ID.
    ''' </summary>
    Public Function IsSymbolPortConnected(ByVal SymbolBlk As BlockReference, ByVal PortBlockRef As BlockReference) As Boolean
        Dim ret As Boolean = False
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
        Dim Diskpt3dcol As New Point3dCollection
        Dim Cir As Circle = Nothing
        Try

            Dim symboInsidePos As Point3d

            ' The port position is in block-definition coordinates; the symbol's BlockTransform
            ' maps it to world space, where connections and terminators lie.
            symboInsidePos = PortBlockRef.Position.TransformBy(SymbolBlk.BlockTransform)
            ' A 0.01 radius circle acts as a probe: any terminator crossing it counts as attached
            ' to the port. It is never added to the database and is disposed in Finally.
            Cir = New Circle(symboInsidePos, Vector3d.ZAxis, 0.01)

            Dim oCon As Connection
            For Each oCon In oConnections.Connections
                ' Both IDs must match, because the same port reference belongs to all inserts of
                ' one block definition.
                If oCon.EndConnectedToPortID.Equals(PortBlockRef.ObjectId) And oCon.EndConnectedToSymbolID.Equals(SymbolBlk.ObjectId) Then
                    ret = True
                    Exit For
                ElseIf oCon.StartConnectedToPortID.Equals(PortBlockRef.ObjectId) And oCon.StartConnectedToSymbolID.Equals(SymbolBlk.ObjectId) Then
                    ret = True
                    Exit For
                End If
            Next
            If ret = False Then
                ' Terminators are collected once per instance with a drawing-wide selection
                ' filtered on their registered application name; later calls reuse the cached IDs,
                ' so terminators added afterwards are not seen by this instance.
                If TerminatorsID Is Nothing Then
                    TerminatorsID = New ObjectIdCollection
                    Dim oTypedValues(0) As TypedValue
                    oTypedValues.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "HyDrawTerminator"), 0)
                    Dim acSSPrompt1 As PromptSelectionResult = acDoc.Editor.SelectAll(New SelectionFilter(oTypedValues))

                    Dim acSSet1 As SelectionSet = acSSPrompt1.Value

                    ' SelectAll yields no selection set when nothing matches, which leaves the
                    ' cache empty.
                    If acSSet1 IsNot Nothing Then
                        Dim oIDs() As ObjectId = acSSet1.GetObjectIds
                        Dim ids As ObjectId
                        For Each ids In oIDs
                            TerminatorsID.Add(ids)
                        Next
                    End If
                End If
                Dim oId As ObjectId
                For Each oId In TerminatorsID
                    Dim oTerm As BlockReference = acTrans.GetObject(oId, OpenMode.ForRead)
                    ' Intersection points accumulate in one collection across terminators, but the
                    ' loop leaves on the first hit, so a point always belongs to the terminator
                    ' being tested.
                    oTerm.IntersectWith(Cir, Intersect.OnBothOperands, Diskpt3dcol, IntPtr.Zero, IntPtr.Zero)
                    If Diskpt3dcol.Count > 0 Then ret = True : Exit For
                Next

            End If
            acTrans.Commit()
        Catch ex As System.Exception
            acTrans.Abort()
        Finally
            If Cir IsNot Nothing Then Cir.Dispose()
            acTrans.Dispose()
        End Try
        Return ret
    End Function
#End Region
#Region "ReadNetList"
    ''' <summary>
    ''' Rebuilds nets from data saved in the drawing rather than recomputing them: saved symbol XML
    ''' and line net names become the nets, then consistency checks set ErrorInNet where saved data
    ''' disagrees with the current connections. Returns an empty collection when the selection holds
    ''' no block references and throws when it holds symbols but no connection lines.
    ''' </summary>
    Public Function ReadNetList(ByVal objectIdColl As ObjectIdCollection) As NetLists
        acDoc = Core.Application.DocumentManager.MdiActiveDocument
        Dim objsetting As New Settings
        objsetting = ReadData(Core.Application.DocumentManager.MdiActiveDocument)

        ' ConRad depends on the unit stored in the drawing settings: 0.254 for metric, 0.01
        ' otherwise.
        If objsetting.DrawingUnit = Settings.EnumUnitType.kMetric Then
            ConRad = 0.254
        Else
            ConRad = 0.01
        End If
        objsetting = Nothing
        mvarNetLists = New NetLists
        oConnections = New Connections(acDoc)

        ' Connections must be read before ReadDrawing and the later steps, which look lines up in
        ' this set.
        oConnections.ReadConnections(objectIdColl)

        ReadDrawing(objectIdColl)

        ' With no symbols there is nothing to check, so the empty collection is returned before
        ' the no-connection test.
        If varSymbols.Count = 0 Then Return mvarNetLists

        If oConnections.Connections.Count = 0 Then
            Throw New CreateNetException(oResManager.GetString("NoHyDrawConnectionSelected"), NetListErrorID.UnconnectedConnector)
        End If

        ' Order matters: saved nets must exist before slip-in display IDs are set and before
        ' CheckForBrockenNetError walks each named net.
        ReadNetInfoFromDrawing()
        ProcessForSlipInCartridgeCoverAndInsert()
        CheckForBrockenNetError(mvarNetLists)
        If mvarNetLists.Count > 0 Then
            Dim oNetName As String = String.Empty
            ' An empty result means some connection line has no saved net name; the user is told
            ' to recreate the net list, and the net of a linked line, when one was found, is
            ' flagged.
            Dim strRet As String = CheckForallConnections(oNetName)
            If strRet = "" Then
                MsgBox(oResManager.GetString("NetInformationHasChangedForOneOrMoreConnectionLinesClickOnRecreateButtonInTheCreateNetListWindowToRegenerateTheNetList"), MsgBoxStyle.OkOnly, oResManager.GetString("NetList"))
                If oNetName IsNot String.Empty Then
                    mvarNetLists.Item(oNetName).ErrorInNet = True
                End If
            End If
        End If
        Return mvarNetLists
    End Function
    ''' <summary>
    ''' Scans every connection line for a saved net name. At the first line without one it sets
    ''' oNetName to the saved name of a line linked to it and returns an empty string; if all lines
    ''' have names it returns the last name read. ReadNetList only calls this with at least one
    ''' connection, since it throws earlier otherwise.
    ''' </summary>
    Public Function CheckForallConnections(ByRef oNetName As String) As String
        Dim strNet As String = String.Empty
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

        Try
            Dim Ply As Polyline
            For Each oCon As Connection In oConnections.Connections
                Ply = acTrans.GetObject(oCon.ObjectId, OpenMode.ForRead)
                strNet = ReadNetInfoData(Ply)
                If strNet = "" Then
                    Dim Reslt As New ObjectIdCollection

                    ' GetConnectedLines adds the starting line first into the empty collection, so
                    ' Reslt(0) is this line and Reslt(1), when present, is the first linked line
                    ' reached; its saved name identifies the net to flag.
                    GetConnectedLines(oCon, Reslt)
                    If Reslt.Count > 0 Then
                        If oCon.ObjectId.Equals(Reslt(0)) Then
                            If Reslt.Count > 1 And Not (Reslt(0) = ObjectId.Null) Then
                                oNetName = GetConnectorNetName(acTrans, Reslt(1))
                            End If
                        Else
                            oNetName = GetConnectorNetName(acTrans, Reslt(0))
                        End If
                    End If
                    ' Returning inside Try skips Commit; Finally still disposes the transaction,
                    ' and disposing an uncommitted transaction aborts it.
                    Return String.Empty
                End If
            Next

            acTrans.Commit()
        Catch ex As System.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
        Return strNet
    End Function
#End Region
#Region "CreateNetList"
    ''' <summary>
    ''' Builds nets from scratch in a required order: load connections and symbols, run the
    ''' validations that throw CreateNetException before any net exists, store boxes for the edge
    ''' tests, walk the graph into numbered nets, carry over saved names, place error dots, then
    ''' merge nets sharing slip-in cartridge ports and set display IDs. Returns an empty collection
    ''' when the selection holds no block references.
    ''' </summary>
    Public Function CreateNetList(ByVal objectIdColl As ObjectIdCollection) As NetLists
        ' Resetting the counter and the visited set makes the walk number nets from NET-1 on each
        ' run.
        count = 0
        oProcessedConn = New Collection
        mvarNetLists = New NetLists
        SymbolBoundingBoxColl = New Collection

        ' acDoc is shared, so an earlier ShowNetList may already have set it; it is only filled in
        ' here when missing.
        If acDoc Is Nothing Or oEditor Is Nothing Then
            acDoc = Core.Application.DocumentManager.MdiActiveDocument
            oEditor = acDoc.Editor
        End If
        oSymbolproperty = New HyDrawCAD_InsertSymbol.SymbolProperty(acDoc)
        Dim objsetting As New Settings
        objsetting = ReadData(acDoc)

        oConnections = New Connections(acDoc)
        oConnections.ReadConnections(objectIdColl)
        If objsetting.DrawingUnit = Settings.EnumUnitType.kMetric Then
            ConRad = 0.254
        Else
            ConRad = 0.01
        End If
        objsetting = Nothing
        ' Old error dots are erased before the new checks, so only this run's problems are marked.
        DeleteErrorDots()
        PopulateShapes(objectIdColl)

        If varSymbols.Count = 0 Then Return mvarNetLists

        If oConnections.Connections.Count = 0 Then
            Throw New CreateNetException(oResManager.GetString("NoHyDrawConnectionSelected"), NetListErrorID.UnconnectedConnector)
        End If

        ' Throws when one port is attached to more than one connection end; no nets are built in
        ' that case.
        CheckFormultipleConnectioninOnePort()

        StoreBoundingBoxdata()

        PopulateSlipinAlignBoxData()

        ' Throws on missing or repeated item IDs, since nets identify ports by ItemID and port
        ' name.
        CheckForItemID()

        ' Each unvisited group of linked connection lines becomes one NET-n holding its lines and
        ' the symbol ports at its ends.
        ScanConnectorAndAssignNet()

        ' Runs after the walk has set OldName on each net from names saved on lines or symbols.
        mvarNetLists.UpdateNetNameWithOldName()

        Try

            ' The port checks only place error dots; any exception they raise is ignored so the
            ' net list is still returned.
            CheckSymbolsConnection()

        Catch

        End Try
        ' Marks the free ends of connection lines with error dots.
        CheckForUnconnectedConnectionLines()

        ' Must run after all nets exist, because it compares port keys across every net.
        CombineNetListFor2BPort()

        ProcessForSlipInCartridgeCoverAndInsert()
        Return mvarNetLists
    End Function
    ''' <summary>
    ''' Merges nets that share a slip-in cartridge insert or cover port. Nets are visited from last
    ''' to first; each port element's key (its NetListString entry cut at any '(') is looked up in
    ''' dictPortNets, which records keys seen in later nets. On a hit, the net's elements move into
    ''' the latest net listing that key and the current net is removed. Example: NET-3 lists insert
    ''' port V1-A and records it; NET-2 also lists V1-A, so its elements join NET-3 and NET-2 is
    ''' removed.
    ''' </summary>
    Private Sub CombineNetListFor2BPort()

        Dim dictPortNets As New Dictionary(Of String, Integer)
        Dim IsnetComb As Boolean = False
        ' Net count before merging; the closing check recurses only when this pass removed at
        ' least one net.
        Dim startNetCount As Integer = mvarNetLists.Count
        ' Walking backwards keeps the indices of nets not yet visited valid when the current net
        ' is removed.
        For Lstcount = mvarNetLists.Count To 1 Step -1

            Dim oNetList As New NetList
            Dim PortList() As String
            Dim NetPortList() As String
            oNetList = mvarNetLists.Item(Lstcount - 1)

            Dim i As Short = -1
            Dim j As Integer = -1
            Dim stritems As String
            Dim temp As String
            Dim tmpStr As Char = ","
            ' The i-th element with a port name is paired with the i-th comma-separated entry of
            ' NetListString.
            PortList = oNetList.NetListString.Split(tmpStr)
            For Each oNetElement As NetElement In oNetList
                ' Elements without a port name are skipped without advancing i, so i indexes only
                ' port entries.
                If oNetElement.PortName = "" Then Continue For

                i += 1
                stritems = PortList(i).Trim
                RemoveBrackets(stritems)
                If dictPortNets.ContainsKey(stritems) Then

                    Dim lstnets As New Collection
                    For Each oNet As NetList In mvarNetLists
                        lstnets.Add(oNet)
                    Next
                    Dim isExist As Boolean = False
                    ' Searches the nets from the last one for the first whose NetListString
                    ' contains the key; j becomes that net's zero-based index.
                    For counter = lstnets.Count To 1 Step -1
                        Dim strArr As String()
                        strArr = lstnets.Item(counter).NetListString.Split(tmpStr)
                        For Each tempstr As String In strArr
                            temp = tempstr.Trim
                            RemoveBrackets(temp)
                            If stritems.Trim = temp Then
                                j = counter - 1
                                isExist = True
                                Exit For
                            End If
                        Next
                        If isExist = True Then Exit For
                    Next
                    ' Moves every element of the current net into net j, walking backwards through
                    ' the current net.
                    For cnt = oNetList.Count - 1 To 0 Step -1
                        Dim oNet As NetElement = oNetList.Item(cnt)
                        Dim NewneStr As String = oNet.DisplayID & "-" & oNet.PortName
                        ' A blank DisplayID and PortName give '-'; such elements go to the front
                        ' of net j.
                        If NewneStr.Trim.Equals("-") Then
                            mvarNetLists.Item(j).AddElementAt(0, oNet)
                        Else
                            ' The shared port is already in net j; other ports are appended only
                            ' when net j does not list them yet, and their keys are recorded so
                            ' later nets can merge on them too.
                            If Not NewneStr.Trim.Equals(stritems) Then
                                Dim tmpnetList As New NetList
                                tmpnetList = mvarNetLists.Item(j)
                                NetPortList = tmpnetList.NetListString.Split(tmpStr)
                                Dim itemexist As Boolean = False
                                For cnt1 = 0 To NetPortList.Length - 1
                                    If NewneStr.Trim = NetPortList(cnt1).Trim Then
                                        itemexist = True
                                    End If
                                Next
                                If Not itemexist Then
                                    mvarNetLists.Item(j).AddElement(oNet)
                                End If
                                If dictPortNets.ContainsKey(NewneStr.Trim) = False Then
                                    dictPortNets.Add(NewneStr.Trim, Lstcount - 1)
                                End If
                            End If
                        End If
                    Next
                    ' When the search found the current net itself nothing has moved elsewhere, so
                    ' the net is kept.
                    If j <> Lstcount - 1 Then
                        mvarNetLists.RemoveAt(Lstcount - 1)
                    End If
                    ' A net is merged at most once per pass; its remaining ports are not examined.
                    Exit For

                Else
                    If dictPortNets.ContainsKey(stritems) = False Then
                        ' Only insert and cover ports seed the dictionary, so nets are merged only
                        ' through a port belonging to a slip-in insert or cover.
                        If oNetElement.ComponentTypeGroup.Trim.Equals("SlipinCartridgeInsert") Or IsSlipInCoverSymbol(oNetElement.ComponentTypeGroup.Trim) Then
                            dictPortNets.Add(stritems.Trim, Lstcount - 1)
                        End If
                    End If
                End If
            Next
        Next
        ' Second check: if two nets whose first element is a slip-in insert still list the same
        ' port key, another pass runs.
        Dim lst As New List(Of String)
        For LastCount As Integer = mvarNetLists.Count To 1 Step -1

            If mvarNetLists.Item(LastCount - 1).Item(0).ComponentTypeGroup.Trim = "SlipinCartridgeInsert" Then
                Dim oNetList As New NetList
                oNetList = mvarNetLists.Item(LastCount - 1)

                Dim PortList() As String
                Dim index As Short = -1
                Dim j As Integer = -1
                Dim stitems As String
                PortList = oNetList.NetListString.Split(","c)
                For Each oNetElement As NetElement In oNetList
                    If oNetElement.PortName = "" Then Continue For

                    index = index + 1
                    stitems = PortList(index).Trim
                    RemoveBrackets(stitems)
                    If lst.Contains(stitems) = True Then
                        ' The recursion needs a drop in net count, so a pass that merged nothing
                        ' ends it.
                        If mvarNetLists.Count < startNetCount Then CombineNetListFor2BPort()
                        Exit Sub
                    End If
                    lst.Add(stitems)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Cuts the string at its first '(' so 'V1-A(P)' becomes 'V1-A'; a string without '(' is left
    ''' unchanged.
    ''' </summary>
    Private Sub RemoveBrackets(ByRef tempstr As String)
        Dim ScanSize As Integer
        Dim sPort As String = String.Empty
        ScanSize = 0
        Dim chratones As Char = "("
        If tempstr.Length > 0 Then
            For nCt = 0 To tempstr.Length - 1
                Dim chrIn As Char = tempstr.Chars(nCt)
                If chratones = chrIn Then
                    tempstr = tempstr.Substring(0, nCt)
                    Exit Sub
                End If
            Next
        End If
    End Sub
#End Region
#Region "Check Symbols Connection"
    ''' <summary>
    ''' Ordinary symbols have each port checked; port symbols go to CheckExternalPortConnection,
    ''' which tolerates one free port before placing dots.
    ''' </summary>
    Private Sub CheckSymbolsConnection()

        For i As Integer = 1 To varSymbols.Count
            If oSymbolproperty.IsPortSymbol(varSymbols(i)) = False Then
                CheckSymbolPortConnection(varSymbols(i))
            Else
                CheckExternalPortConnection(varSymbols(i))
            End If
        Next

    End Sub
#End Region
#Region "CheckFormultipleConnectioninOnePort"
    ''' <summary>
    ''' Collects a symbolHandle&amp;portHandle key for each connection end attached to a symbol. A
    ''' key seen twice means two connection ends share one port, and the build stops with a message
    ''' listing those ports. Example: two lines ending on port P of symbol S both yield S&amp;P, so
    ''' S's ItemID and P's port name are reported.
    ''' </summary>
    Private Sub CheckFormultipleConnectioninOnePort()
        Dim AllConnectionsCol As New Collection

        Dim DuplicateConnectionsCol As New Collection

        Dim DuplicateString As String

        For Each Conn As HyDrawCAD_Connections.Connection In oConnections.Connections

            Dim str As String

            If Conn.isStartContsToSymbol Then
                ' Handle values are numbers, so the key holds decimal handles; GetSymbolPortName
                ' later turns each half back into an entity.
                str = Conn.StartConnectedToSymbolID.Handle.Value & "&" & Conn.StartConnectedToPortID.Handle.Value
                If Not AllConnectionsCol.Contains(str) Then
                    AllConnectionsCol.Add(str, str)
                Else
                    If Not DuplicateConnectionsCol.Contains(str) Then
                        DuplicateConnectionsCol.Add(str, str)
                    End If
                End If
            End If
            If Conn.isEndContsToSymbol Then
                str = Conn.EndConnectedToSymbolID.Handle.Value & "&" & Conn.EndConnectedToPortID.Handle.Value
                If Not AllConnectionsCol.Contains(str) Then
                    AllConnectionsCol.Add(str, str)
                Else
                    If Not DuplicateConnectionsCol.Contains(str) Then
                        DuplicateConnectionsCol.Add(str, str)
                    End If
                End If
            End If
        Next


        If DuplicateConnectionsCol.Count > 0 Then
            DuplicateString = GetSymbolPortName(DuplicateConnectionsCol)
            If DuplicateConnectionsCol.Count = 1 Then
                Throw New CreateNetException(oResManager.GetString("MultipleConnectionsFoundForTheFollowingPortsInTheDrawing") & vbCrLf & DuplicateString, NetListErrorID.UnconnectedConnector)
            ElseIf DuplicateConnectionsCol.Count > 1 Then
                Throw New CreateNetException(oResManager.GetString("MultipleConnectionsFoundForTheFollowingPortsInTheDrawing") & vbCrLf & DuplicateString, NetListErrorID.UnconnectedConnector)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Turns each symbol&amp;port key into 'ItemID-PortName', joining several with ' , '.
    ''' </summary>
    Private Function GetSymbolPortName(ByVal DuplicateConnectionsCol As Collection) As String
        Dim tempStr As String = String.Empty
        For lnCtr As Integer = 1 To DuplicateConnectionsCol.Count
            Dim strArr() As String = DuplicateConnectionsCol(lnCtr).ToString().Split("&")
            Dim strItmID As String = GetItmID(strArr(0))
            Dim strport As String = GetPortName(strArr(1))
            If lnCtr > 1 Then
                tempStr += " , " & strItmID & "-" & strport
            Else : tempStr = strItmID & "-" & strport
            End If
        Next

        Return tempStr
    End Function

    ''' <summary>
    ''' Resolves the port from its decimal handle text and reads its PORT_NAME; any failure gives an
    ''' empty string.
    ''' </summary>
    Private Function GetPortName(ByVal SymbloHandle As String) As String
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

        Try
            ' GetEntityFromHandle uses its own transaction; only the ObjectId is taken from the
            ' entity it returns.
            Dim oEntity As Entity = GetEntityFromHandle(SymbloHandle)
            Return GetPortName(acTrans, oEntity.ObjectId)
        Catch
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Resolves the symbol from its decimal handle text and returns its ItemID, or an empty string
    ''' on any failure.
    ''' </summary>
    Private Function GetItmID(ByVal SymbloHandle As String) As String
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

        Try
            Dim oEntity As Entity = GetEntityFromHandle(SymbloHandle)
            Return oSymbolproperty.GetItemID(oEntity.ObjectId)
        Catch
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
        Return String.Empty
    End Function
#End Region
#Region "CheckForItemID"
    ''' <summary>
    ''' Validates item IDs of symbols that are valid, are components and are included in the part
    ''' list. Missing IDs are counted and reported first; only when none are missing can a repeated
    ''' ID raise the error. Example: IDs V1, V1, P2, P2, M3 report V1 and P2 joined by the localized
    ''' And word. Returns True whenever it does not throw.
    ''' </summary>
    Private Function CheckForItemID() As Boolean
        Dim ItemIDCol As New Collection

        Dim DuplicateItemIdCol As New Collection

        Dim MissingCount As Integer = 0

        Dim ItemID As String

        For Each oEntity As Entity In varSymbols
            If oSymbolproperty.IsValidSymbol(oEntity) And Not oSymbolproperty.IsNoneComponentSymbol(oEntity) And oSymbolproperty.IsIncludedinPartList(oEntity) Then
                ItemID = oSymbolproperty.GetItemID(oEntity.ObjectId)
                If ItemID = String.Empty Then
                    If oSymbolproperty.IsIncludedinPartList(oEntity) Then
                        MissingCount = MissingCount + 1
                    End If
                Else
                    ' Added without a key so repeats are kept; the scan below counts how often
                    ' this ID has appeared so far.
                    ItemIDCol.Add(ItemID, Nothing)

                    Dim i As Integer = 0
                    ' The second match of an ID marks it duplicate; the keyed Contains keeps one
                    ' entry per ID in the duplicate list.
                    For Lncount As Integer = 1 To ItemIDCol.Count
                        If ItemIDCol.Item(Lncount) = ItemID Then
                            Try
                                i = i + 1
                                If i > 1 Then
                                    If Not DuplicateItemIdCol.Contains(ItemID) Then
                                        DuplicateItemIdCol.Add(ItemID, ItemID)
                                    End If
                                End If
                            Catch ex As System.Exception

                            End Try
                        End If
                    Next
                End If
            End If
        Next

        If MissingCount = 1 Then
            Throw New CreateNetException(oResManager.GetString("ItemIDIsMissingInOneSymbol"), NetListErrorID.MissingItemID)
        ElseIf MissingCount > 1 Then
            Throw New CreateNetException(oResManager.GetString("ItemIDIsMissingIn") & MissingCount & " " & oResManager.GetString("Symbols"), NetListErrorID.MissingItemID)
        End If

        If DuplicateItemIdCol.Count > 0 Then

            Dim strItmID As String = String.Empty

            ' Builds 'A, B and C' style text: the first item alone, the last joined with the
            ' localized And, the others with commas.
            For LnCount As Integer = 1 To DuplicateItemIdCol.Count
                If LnCount = 1 Then
                    strItmID = DuplicateItemIdCol.Item(LnCount)
                ElseIf LnCount = DuplicateItemIdCol.Count Then
                    strItmID = strItmID & " " & oResManager.GetString("And") & " " & DuplicateItemIdCol.Item(LnCount)
                Else
                    strItmID = strItmID & ", " & DuplicateItemIdCol.Item(LnCount)
                End If
            Next

            Throw New CreateNetException(oResManager.GetString("ItemID") & " " & strItmID & " " & oResManager.GetString("IsUsedForMultipleSymbols"), NetListErrorID.MissingItemID)

        End If


        Return True
    End Function
#End Region
#Region "Check For Connection Line Connected to the symbol or Connector"
    ''' <summary>
    ''' Places an error dot at each end of a connection line attached neither to another line nor to
    ''' a symbol; a line free at both ends gets two dots.
    ''' </summary>
    Private Sub CheckForUnconnectedConnectionLines()
        Dim UnconnectedCount As Integer

        Dim DisplayStr As String

        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

        Try

            Dim oPly As Polyline

            For Each oConn As HyDrawCAD_Connections.Connection In oConnections.Connections

                If Not oConn.isStartContsToConnection Then

                    If Not oConn.isStartContsToSymbol Then

                        ' The polyline is opened only to read its end point coordinates.
                        oPly = acTrans.GetObject(oConn.ObjectId, OpenMode.ForRead)

                        InsertErrorDot(oPly.StartPoint)

                    End If

                End If


                If Not oConn.isEndContsToConnection Then

                    If Not oConn.isEndContsToSymbol Then

                        oPly = acTrans.GetObject(oConn.ObjectId, OpenMode.ForRead)

                        InsertErrorDot(oPly.EndPoint)

                    End If
                End If
            Next

            acTrans.Commit()

        Catch ex As System.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try

        If UnconnectedCount = 1 Then
            Throw New CreateNetException(oResManager.GetString("ThereIsOneUnconnectedConnectionLine"), NetListErrorID.UnconnectedConnector)
        ElseIf UnconnectedCount > 1 Then
            DisplayStr = oResManager.GetString("ThereAre") & " " & UnconnectedCount & " " & oResManager.GetString("UnconnectedConnectionLines")
            Throw New CreateNetException(DisplayStr, NetListErrorID.UnconnectedConnector)
        End If

    End Sub
#End Region
#Region "DeleteErrorDots"
    ''' <summary>
    ''' Erases every error dot in model space, a block reference tagged with HyDrawNetListErrorDot
    ''' xdata; no other entity changes. Writing from outside a command needs the document lock.
    ''' </summary>
    Private Sub DeleteErrorDots()
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

        Dim acDocLckObj As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        Try

            Dim acBlocTbl As BlockTable, acBlocTblRec As BlockTableRecord

            acBlocTbl = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
            acBlocTblRec = acTrans.GetObject(acBlocTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim acBlockRecEnum As BlockTableRecordEnumerator = acBlocTblRec.GetEnumerator()

            Do While acBlockRecEnum.MoveNext
                Dim eachObj As Entity = acTrans.GetObject(acBlockRecEnum.Current, OpenMode.ForRead)
                If TypeOf eachObj Is BlockReference AndAlso eachObj.GetXDataForApplication("HyDrawNetListErrorDot") IsNot Nothing Then
                    ' Objects are opened for read while scanning and upgraded only for the ones
                    ' that will be erased.
                    eachObj.UpgradeOpen()
                    eachObj.Erase()
                End If
                eachObj = Nothing
            Loop
            acTrans.Commit()
        Catch
            acTrans.Abort()
        Finally
            acDocLckObj.Dispose()

            acTrans.Dispose()
        End Try
        ' Refreshes the display after the erase.
        oEditor.UpdateScreen()
    End Sub
#End Region
#Region "Check For Connection line is Slip-in or Cover"
    ''' <summary>
    ''' Any group containing 'Insert' (case-sensitive) qualifies, which already covers
    ''' SlipinCartridgeInsert.
    ''' </summary>
    Private Function IsSlipInInsertSymbol(ByVal ComponentTypeGroup As String) As Boolean
        If ComponentTypeGroup = "SlipinCartridgeInsert" Or ComponentTypeGroup.Contains("Insert") Then
            Return True
        Else : Return False
        End If

    End Function
    ''' <summary>
    ''' Any group containing 'Cover' (case-sensitive) qualifies, which already covers
    ''' SlipinCartridgeCover.
    ''' </summary>
    Private Function IsSlipInCoverSymbol(ByVal ComponentTypeGroup As String) As Boolean
        If ComponentTypeGroup = "SlipinCartridgeCover" Or ComponentTypeGroup.Contains("Cover") Then
            Return True
        Else : Return False
        End If

    End Function
    ''' <summary>
    ''' Filters the stored boxes down to slip-in inserts and covers, the only shapes
    ''' SetSlipinCartridgeDisplayName pairs; it must run after StoreBoundingBoxdata.
    ''' </summary>
    Private Sub PopulateSlipinAlignBoxData()
        SpliInCartridgeBoundingBoxData = New Collection
        For Each oAlbox As AlignmentBoxData In SymbolBoundingBoxColl
            If IsSlipInInsertSymbol(oAlbox.ComponentGroup) Or IsSlipInCoverSymbol(oAlbox.ComponentGroup) Then
                SpliInCartridgeBoundingBoxData.Add(oAlbox)
            End If
        Next
    End Sub
#End Region
#Region "SkipSudolingCollision"
    ''' <summary>
    ''' Stores a box for every valid symbol that is not a port symbol, envelope or connector, so
    ''' those never count as neighbours in the edge tests.
    ''' </summary>
    Private Sub StoreBoundingBoxdata()
        For Each oEntity As Entity In varSymbols
            If oSymbolproperty.IsValidSymbol(oEntity) Then
                If Not oSymbolproperty.IsPortSymbol(oEntity) And Not oSymbolproperty.IsEnvelope(oEntity) And Not oSymbolproperty.IsHyDrawConnector(oEntity) Then
                    AddAligmentBoxData(oEntity)
                End If
            End If
        Next
    End Sub
    'Save shape data of all shapes (exce pre-defined shape in data structure for further processing.
    Private Sub AddAligmentBoxData(ByVal oEntity As BlockReference)
        Dim oAlignmentBoxdata As AlignmentBoxData, Angl As Double
        Angl = oEntity.Rotation
        If Not Angl = 0.0 Then Angl = Math.PI / Angl
        ' GeometryExtentsBestFit gives an axis-aligned box, so a rotated symbol is stored as its
        ' enclosing rectangle.
        Dim BBox As Extents3d = oEntity.GeometryExtentsBestFit
        Dim MaxPt As Point3d, MinPt As Point3d

        MaxPt = BBox.MaxPoint
        MinPt = BBox.MinPoint

        oAlignmentBoxdata.XMax = MaxPt.X
        oAlignmentBoxdata.XMin = MinPt.X
        oAlignmentBoxdata.YMax = MaxPt.Y
        oAlignmentBoxdata.YMin = MinPt.Y
        ' ShapeHandle uses hexadecimal handle text, the same format as NetElement.ComponentHandle,
        ' so boxes and net elements can be matched.
        oAlignmentBoxdata.ShapeHandle = oEntity.ObjectId.Handle.ToString
        oAlignmentBoxdata.ItemID = oSymbolproperty.GetItemID(oEntity.ObjectId)
        oAlignmentBoxdata.ComponentType = oSymbolproperty.GetComponentType(oEntity)
        oAlignmentBoxdata.ComponentGroup = oSymbolproperty.GetComponentTypeGroup(oEntity)
        ' An empty group falls back to the component type, so the slip-in name tests still have
        ' text to check.
        If oAlignmentBoxdata.ComponentGroup = String.Empty Then oAlignmentBoxdata.ComponentGroup = oAlignmentBoxdata.ComponentType
        'Add Aligmentbox data in collection for further processing (check for collision)
        SymbolBoundingBoxColl.Add(oAlignmentBoxdata)

        ' AlignmentBoxData is a structure, so the collection already holds its own copy; the reset
        ' only clears the local.
        oAlignmentBoxdata = Nothing
    End Sub
#End Region
#Region "Add Net in NetElements for Slip-In-Cartriage,Cover and Insert"
    ''' <summary>
    ''' Visits every element of every net and rewrites the display ID of each slip-in cartridge
    ''' element using the overlap pairing below.
    ''' </summary>
    Private Sub ProcessForSlipInCartridgeCoverAndInsert()
        For I As Integer = 0 To mvarNetLists.Count - 1

            Dim oNetList As NetList = mvarNetLists(I)
            For Each oNetElt As NetElement In oNetList
                If oNetElt.IsSlipInCartridgeSymbol Then SetSlipinCartridgeDisplayName(oNetElt, SpliInCartridgeBoundingBoxData)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Finds the element's own box, then the nearest partner among overlapping slip-in boxes: an
    ''' insert looks for a cover, a cover for an insert, nearness measured between lower-left
    ''' corners and only below 1000 units. Both sides end as 'Insert&amp;Cover', e.g. insert V1
    ''' overlapping cover C1 gives 'V1&amp;C1' on either element. An element without a partner keeps
    ''' its display ID unless it is an insert that overlaps another slip-in box.
    ''' </summary>
    Private Sub SetSlipinCartridgeDisplayName(ByRef NetElt As NetElement, ByVal SpliInCartridgeBoundingBoxData As Collection)

        Dim oCurrentInserBox As AlignmentBoxData = Nothing
        For Each oAlbox As AlignmentBoxData In SpliInCartridgeBoundingBoxData
            If oAlbox.ShapeHandle = NetElt.ComponentHandle Then
                oCurrentInserBox = oAlbox
                Exit For
            End If
        Next

        Dim ItmID As String = NetElt.DisplayID
        Dim rp As New Point2d(oCurrentInserBox.XMin, oCurrentInserBox.YMin)
        Dim vectorlength As Double = 1000.0
        Dim vector2d As Vector2d = New Vector2d
        Dim oCover As AlignmentBoxData = New AlignmentBoxData
        Dim oColl As Collection = New Collection
        Dim bIsoverlaps As Boolean = False
        For Each oBBox As AlignmentBoxData In SpliInCartridgeBoundingBoxData
            If Not oBBox.ShapeHandle = NetElt.ComponentHandle Then
                ' Overlap means the rectangle outlines intersect, as tested in
                ' AlignmentBoxOvelaps.
                If AlignmentBoxOvelaps(oCurrentInserBox, oBBox) Then
                    If IsSlipInInsertSymbol(oCurrentInserBox.ComponentGroup) Then
                        bIsoverlaps = True
                        If IsSlipInCoverSymbol(oBBox.ComponentGroup) Then
                            Dim bRP As New Point2d(oBBox.XMin, oBBox.YMin)
                            vector2d = rp.GetVectorTo(bRP)
                            If vector2d.Length < vectorlength Then
                                vectorlength = vector2d.Length
                                oCover = oBBox
                            End If

                        End If
                    ElseIf IsSlipInCoverSymbol(oCurrentInserBox.ComponentGroup) Then
                        If IsSlipInInsertSymbol(oBBox.ComponentGroup) Then
                            Dim bRP As New Point2d(oBBox.XMin, oBBox.YMin)
                            vector2d = rp.GetVectorTo(bRP)
                            If vector2d.Length < vectorlength Then
                                vectorlength = vector2d.Length
                                oCover = oBBox
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' For an insert the flag is set on any overlap, so its own ID leads; for a cover the found
        ' insert's ID leads, giving the same order either way.
        If bIsoverlaps = True Then

            NetElt.DisplayID = oCurrentInserBox.ItemID & "&" & oCover.ItemID

        Else
            If Not oCover.ItemID Is Nothing Then
                NetElt.DisplayID = oCover.ItemID & "&" & oCurrentInserBox.ItemID
            End If
        End If

    End Sub

    ''' <summary>
    ''' Tests two stored boxes by intersecting temporary closed rectangles. Only outline crossings
    ''' or contacts count, so a box lying wholly inside the other without touching its edges reports
    ''' no overlap. Example: boxes 0..10 by 0..5 and 8..12 by 2..4 meet at (10, 4) and overlap; 2..3
    ''' by 1..2 sits inside the first and does not.
    ''' </summary>
    Private Function AlignmentBoxOvelaps(ByVal AlBoxData1 As AlignmentBoxData, ByVal AlBoxData2 As AlignmentBoxData) As Boolean
        Dim RetVal As Boolean = False

        Dim pline As New Polyline

        pline.AddVertexAt(0, New Point2d(AlBoxData1.XMin, AlBoxData1.YMin), 0.0, 0.0, 0.0)
        pline.AddVertexAt(1, New Point2d(AlBoxData1.XMax, AlBoxData1.YMin), 0.0, 0.0, 0.0)
        pline.AddVertexAt(2, New Point2d(AlBoxData1.XMax, AlBoxData1.YMax), 0.0, 0.0, 0.0)
        pline.AddVertexAt(3, New Point2d(AlBoxData1.XMin, AlBoxData1.YMax), 0.0, 0.0, 0.0)
        pline.Closed = True

        Dim pline1 As New Polyline
        pline1.AddVertexAt(0, New Point2d(AlBoxData2.XMin, AlBoxData2.YMin), 0.0, 0.0, 0.0)
        pline1.AddVertexAt(1, New Point2d(AlBoxData2.XMax, AlBoxData2.YMin), 0.0, 0.0, 0.0)
        pline1.AddVertexAt(2, New Point2d(AlBoxData2.XMax, AlBoxData2.YMax), 0.0, 0.0, 0.0)
        pline1.AddVertexAt(3, New Point2d(AlBoxData2.XMin, AlBoxData2.YMax), 0.0, 0.0, 0.0)

        pline1.Closed = True
        Dim acPt3dCollection As New Point3dCollection
        Dim acDiskPtr As New IntPtr
        ' The polylines were never added to a database, so they are disposed here directly.
        pline.IntersectWith(pline1, Intersect.OnBothOperands, acPt3dCollection, acDiskPtr, acDiskPtr)
        If acPt3dCollection.Count > 0 Then RetVal = True
        pline.Dispose()
        pline1.Dispose()
        Return RetVal
    End Function


#End Region
#Region "GetEntityNetName"
    ''' <summary>
    ''' Looks in the symbol's saved net XML for an entry with the given net name whose PortName
    ''' matches, case-insensitively, the PORT_NAME attribute of the given port reference. Returns
    ''' False for a symbol without saved data or with XML that fails to parse.
    ''' </summary>
    Private Function GetEntityNetName(ByVal acTrans As Transaction, ByVal oEntityid As ObjectId, ByVal NetName As String, ByVal oPortid As ObjectId) As Boolean

        Dim oEntity As Entity = acTrans.GetObject(oEntityid, OpenMode.ForRead)
        Dim NetData As String = ReadNetInfoData(oEntity)

        Dim tmpNetName As String = String.Empty

        If NetData <> String.Empty Then
            Dim objXmlDoc As New XmlDocument
            Try
                objXmlDoc.LoadXml(NetData)
            Catch Ex As System.Exception
                Return False
            End Try

            If objXmlDoc.ChildNodes.Count > 0 Then
                ' The document's first child is the NetInfo root; each of its children is one
                ' saved port entry.
                For Each XNode As XmlNode In objXmlDoc.ChildNodes.Item(0).ChildNodes
                    Dim oNetElt As New NetElement
                    tmpNetName = XNode.Attributes.GetNamedItem("NetName").InnerText
                    If NetName = tmpNetName Then
                        Dim oBlockRef As BlockReference = acTrans.GetObject(oPortid, OpenMode.ForRead)
                        Dim oCollection As New Collection
                        Dim oAttCol As AttributeCollection = oBlockRef.AttributeCollection
                        For Each ids As ObjectId In oAttCol
                            Dim oAttRef As AttributeReference = acTrans.GetObject(ids, OpenMode.ForRead)
                            If oAttRef.Tag.ToUpperInvariant = "PORT_NAME" Then
                                If oAttRef.TextString.ToUpperInvariant = XNode.Attributes.GetNamedItem("PortName").InnerText.ToUpperInvariant Then
                                    Return True
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        End If
        Return False
    End Function
#End Region
#Region "Get Connector Net Name"
    ''' <summary>
    ''' Returns the net name saved on a connection line, or an empty string when it has none.
    ''' </summary>
    Private Function GetConnectorNetName(ByVal acTrans As Transaction, ByVal oConnid As ObjectId) As String
        Dim oConnector As Entity = acTrans.GetObject(oConnid, OpenMode.ForRead)
        GetConnectorNetName = ReadNetInfoData(oConnector)
        oConnector.Dispose()
    End Function
#End Region
#Region "ScanConnectorAndAssignNet"
    ''' <summary>
    ''' Starts a depth-first walk from each connection not yet visited; each start raises the
    ''' counter, so every connected group of lines fills its own NET-n.
    ''' </summary>
    Private Sub ScanConnectorAndAssignNet()
        For Each oConn As HyDrawCAD_Connections.Connection In oConnections.Connections
            If Not oProcessedConn.Contains(oConn.ObjectId.Handle.Value) Then
                count = count + 1
                ScanConnector(oConn)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Visits one line: marks it visited, follows its start and end links and its To/From lists
    ''' into neighbouring lines, adds symbol ports at ends attached to symbols through AddNet, and
    ''' finally adds the line itself as a connector element. Each recursive call opens its own
    ''' nested transaction.
    ''' </summary>
    Private Sub ScanConnector(ByVal oConn As HyDrawCAD_Connections.Connection)
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

        Try

            Dim oConnID As ObjectId

            ' Marking before recursing stops loops: a line reached again through another path
            ' returns at once.
            If Not oProcessedConn.Contains(oConn.ObjectId.Handle.Value) Then
                oProcessedConn.Add(oConn.ObjectId, oConn.ObjectId.Handle.Value)
            Else
                Exit Sub
            End If

            ' The name saved on this line becomes the net's OldName when the net has none yet.
            Dim strNet As String = GetConnectorNetName(acTrans, oConn.ObjectId)

            ' An end joined to another line continues the walk; an end on a symbol contributes
            ' that port. Start and end are handled independently.
            If oConn.isStartContsToConnection Then

                oConnID = oConn.StartConnectedToConnectionID

                ScanConnector(oConnections.Item(oConnID))

            ElseIf oConn.isStartContsToSymbol Then

                AddNet(acTrans, oConn, True)

            End If


            If oConn.isEndContsToConnection Then

                oConnID = oConn.EndConnectedToConnectionID

                ScanConnector(oConnections.Item(oConnID))

            ElseIf oConn.isEndContsToSymbol Then

                AddNet(acTrans, oConn, False)

            End If

            Dim ToConsCol As ObjectIdCollection, FromConsColl As ObjectIdCollection

            ToConsCol = oConn.ToConnectsId

            FromConsColl = oConn.FromConnectsId

            If ToConsCol.Count > 0 Then
                For LnCount As Integer = 0 To ToConsCol.Count - 1
                    ScanConnector(oConnections.Item(ToConsCol(LnCount)))
                Next
            End If

            If FromConsColl.Count > 0 Then
                For LnCount As Integer = 0 To FromConsColl.Count - 1
                    ScanConnector(oConnections.Item(FromConsColl(LnCount)))
                Next
            End If

            Dim oNetElt As New NetElement

            oNetElt.ItemID = ""

            oNetElt.PortID = 0

            oNetElt.PortName = ""
            oNetElt.PortInternalName = ""
            oNetElt.ObjectID = oConn.ObjectId

            oNetElt.ComponentHandle = oConn.ObjectId.Handle.ToString

            oNetElt.IsConnectorElement = True

            ' The first element added to NET-n creates the net, so the net carries the saved name
            ' seen at that moment.
            If Not mvarNetLists.Item("NET-" & count) Is Nothing Then

                mvarNetLists.Item("NET-" & count).AddElement(oNetElt)
                If mvarNetLists.Item("NET-" & count).OldName = String.Empty Then mvarNetLists.Item("NET-" & count).OldName = strNet
            Else

                ' A new net keeps this line's saved name as its OldName.
                mvarNetLists.AddNewNet("NET-" & count, strNet).AddElement(oNetElt)

            End If

            acTrans.Commit()

        Catch
            acTrans.Abort()

        Finally
            acTrans.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Drops an error-dot block at a world point. The definition is taken from the drawing when
    ''' present, otherwise loaded from ErrorDot.dwg beside the add-in assembly and renamed; without
    ''' that file only a message is written. Dots are scaled by 1/25.4 rounded to six places
    ''' (0.03937) in imperial drawings and by 1 otherwise, then tagged by AddXdataToErrorDot so
    ''' DeleteErrorDots can find them.
    ''' </summary>
    Public Sub InsertErrorDot(ByVal oPoint As Point3d)

        Dim BlockRefname As String = "HyDrawNetListErrorDot"
        Dim oUtility As New CUtility()
        Dim BlkFilepath As String = My.Application.Info.DirectoryPath & "\ErrorDot.dwg"

        If Not System.IO.File.Exists(BlkFilepath) Then
            acDoc.Editor.WriteMessage(oResManager.GetString("ErrorFlagDrawingNotExist") & vbLf)
            Exit Sub
        End If

        Dim acTrans As Transaction
        acTrans = acDoc.Database.TransactionManager.StartTransaction()

        ' The lock allows writing to model space when this runs outside a command; it is released
        ' in Finally.
        Dim acDocLckObj As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        Dim objsetting As Settings
        objsetting = ReadData(acDoc)
        Dim scaleValue As Double
        If objsetting.DrawingUnit = Settings.EnumUnitType.kImperial Then
            scaleValue = Math.Round(1.0 / 25.4, 6)
        Else
            scaleValue = 1.0
        End If

        Try

            Dim acBlocTbl As BlockTable, acBlocTblRec As BlockTableRecord

            acBlocTbl = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
            acBlocTblRec = acTrans.GetObject(acBlocTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acBlocTblRecError As BlockTableRecord
            Dim acBlocOID As ObjectId

            ' The definition is loaded once per drawing; later dots reuse it by name.
            If acBlocTbl.Has(BlockRefname) Then

                acBlocTblRecError = acTrans.GetObject(acBlocTbl.Item(BlockRefname), OpenMode.ForRead)

                acBlocOID = acBlocTblRecError.Id

            Else

                ' The side database starts empty; Insert copies the read drawing into this
                ' database as a block definition and returns its ID, which is then given the fixed
                ' name.
                Using ErrorDatabase As New Database(False, True)

                    ' Read the DWG into a side database

                    ErrorDatabase.ReadDwgFile(BlkFilepath, IO.FileShare.Read, True, "")

                    ' Add the new block to the blocks table

                    acBlocOID = acDoc.Database.Insert(String.Empty, ErrorDatabase, True)

                End Using
                acBlocTblRecError = acTrans.GetObject(acBlocOID, OpenMode.ForWrite)

                acBlocTblRecError.Name = BlockRefname

                acBlocTblRecError.Dispose()
            End If

            ' The dot's insertion point is the given world point.
            Dim acBlockRef As BlockReference = New BlockReference(oPoint, acBlocOID)

            acBlockRef.ScaleFactors = New Scale3d(scaleValue)

            acBlocTblRec.AppendEntity(acBlockRef)

            acTrans.AddNewlyCreatedDBObject(acBlockRef, True)

            AddXdataToErrorDot(acTrans, acBlockRef)

            acTrans.Commit()

        Catch
            acTrans.Abort()

        Finally

            acDocLckObj.Dispose()

            acTrans.Dispose()

        End Try
    End Sub
    ''' <summary>
    ''' Drops an error dot on a symbol's port: the port's definition position is mapped through the
    ''' symbol's BlockTransform to world space, and the dot takes the symbol's scale factors, so it
    ''' sizes with the symbol rather than by drawing units.
    ''' </summary>
    Public Sub InsertErrorDot(ByVal SymbolObjID As ObjectId, ByVal PortBlockObjID As ObjectId)
        Dim BlockRefname As String = "HyDrawNetListErrorDot"

        Dim oUtility As New CUtility()
        Dim BlkFilepath As String = My.Application.Info.DirectoryPath & "\ErrorDot.dwg"

        If Not System.IO.File.Exists(BlkFilepath) Then
            acDoc.Editor.WriteMessage(oResManager.GetString("ErrorFlagDrawingNotExist") & vbLf)
            Exit Sub
        End If

        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

        Dim acDocLckObj As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        Try

            Dim acBlocTblRecError As BlockTableRecord
            Dim acBlocOID As ObjectId

            Dim acBlocTbl As BlockTable, acBlocTblRec As BlockTableRecord

            acBlocTbl = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
            acBlocTblRec = acTrans.GetObject(acBlocTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            If acBlocTbl.Has(BlockRefname) Then

                Dim acBlocTblRecEx As BlockTableRecord = acTrans.GetObject(acBlocTbl.Item(BlockRefname), OpenMode.ForRead)

                acBlocOID = acBlocTblRecEx.Id

            Else

                Using ErrorDatabase As New Database(False, True)

                    ' Read the DWG into a side database

                    ErrorDatabase.ReadDwgFile(BlkFilepath, IO.FileShare.Read, True, "")

                    ' Add the new block to the blocks table

                    acBlocOID = acDoc.Database.Insert(String.Empty, ErrorDatabase, True)

                End Using
                acBlocTblRecError = acTrans.GetObject(acBlocOID, OpenMode.ForWrite)

                acBlocTblRecError.Name = BlockRefname

                acBlocTblRecError.Dispose()

            End If

            Dim SymbolBlk As BlockReference = acTrans.GetObject(SymbolObjID, OpenMode.ForRead)

            Dim PortBlockRef As BlockReference = acTrans.GetObject(PortBlockObjID, OpenMode.ForRead)

            ' Same mapping as in IsSymbolPortConnected, so the dot lands where the port appears in
            ' the drawing.
            Dim acBlockRef As BlockReference = New BlockReference(PortBlockRef.Position.TransformBy(SymbolBlk.BlockTransform), acBlocOID)

            acBlockRef.ScaleFactors = SymbolBlk.ScaleFactors

            acBlocTblRec.AppendEntity(acBlockRef)
            acTrans.AddNewlyCreatedDBObject(acBlockRef, True)

            AddXdataToErrorDot(acTrans, acBlockRef)

            acTrans.Commit()

        Catch
            acTrans.Abort()
        Finally
            acDocLckObj.Dispose()
            acTrans.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Registers the error-dot application when needed and writes its tag as xdata on the dot;
    ''' registration has to come first, since AutoCAD rejects xdata for unregistered applications.
    ''' Failures are ignored, leaving an untagged dot.
    ''' </summary>
    Private Sub AddXdataToErrorDot(ByVal acTrans As Transaction, ByVal ErrorDotBlkRef As BlockReference)

        Try

            Dim acRegAppTbl As RegAppTable

            acRegAppTbl = acTrans.GetObject(acDoc.Database.RegAppTableId, OpenMode.ForWrite)

            If acRegAppTbl.Has("HyDrawNetListErrorDot") = False Then

                Dim acRegAppTblRec As New RegAppTableRecord

                acRegAppTblRec.Name = "HyDrawNetListErrorDot"

                acRegAppTbl.Add(acRegAppTblRec)
                acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)

            End If

            Dim resBuf As New ResultBuffer

            resBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "HyDrawNetListErrorDot"))
            resBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "HyDrawNetListErrorDot"))

            ErrorDotBlkRef.XData = resBuf

        Catch

        End Try

    End Sub
    ''' <summary>
    ''' Adds the symbol port at one end of a line (the start when IsStartConnToSymbol is True) to
    ''' the current NET-n. The port's identity is the handle value of the port reference in the
    ''' block definition, paired with the symbol's ItemID for duplicate checks. OldName comes from
    ''' the line's saved name or, failing that, from the symbol's saved entry for this port name.
    ''' </summary>
    Private Sub AddNet(ByVal actrans As Transaction, ByVal oConn As HyDrawCAD_Connections.Connection, ByVal IsStartConnToSymbol As Boolean)
        Dim strItemId As String, oConnSymbolID As ObjectId, oConnPort As ObjectId
        If IsStartConnToSymbol Then
            oConnSymbolID = oConn.StartConnectedToSymbolID
            oConnPort = oConn.StartConnectedToPortID
        Else
            oConnSymbolID = oConn.EndConnectedToSymbolID
            oConnPort = oConn.EndConnectedToPortID
        End If
        strItemId = oSymbolproperty.GetItemID(oConnSymbolID)

        ' A symbol without ItemID is left out, although the line itself still joins the net.
        If strItemId.Trim = "" Then Exit Sub

        Dim strPortName As String = GetPortName(actrans, oConnPort)

        Dim PortInternalName As String = GetPortInternalName(actrans, oConnPort)

        Dim strNet As String = GetConnectorNetName(actrans, oConn.ObjectId)

        Dim NetElement As New NetElement
        NetElement.ItemID = strItemId

        NetElement.PortID = oConnPort.Handle.Value
        NetElement.PortName = strPortName
        NetElement.PortInternalName = PortInternalName
        NetElement.ObjectID = oConnSymbolID

        NetElement.ComponentHandle = oConnSymbolID.Handle.ToString
        NetElement.ComponentType = oSymbolproperty.GetComponentType(actrans, oConnSymbolID)
        NetElement.ComponentTypeGroup = oSymbolproperty.GetComponentTypeGroup(actrans, oConnSymbolID)

        ' An empty group falls back to the component type, as in the box data.
        If NetElement.ComponentTypeGroup = String.Empty Then NetElement.ComponentTypeGroup = NetElement.ComponentType

        If Not mvarNetLists.Item("NET-" & count) Is Nothing Then

            ' The same port of the same item reached over another line is added only once.
            If Not isItemExistInNet(mvarNetLists.Item("NET-" & count), NetElement) Then

                mvarNetLists.Item("NET-" & count).AddElement(NetElement)

                ''Update OldName of the NetList
                If mvarNetLists.Item("NET-" & count).OldName = String.Empty Then
                    If strNet = String.Empty Then
                        strNet = GetPortNetNameFromShape(actrans, oConnSymbolID, strPortName)
                    End If
                    mvarNetLists.Item("NET-" & count).OldName = strNet

                End If
            End If

        Else
            If strNet = String.Empty Then
                strNet = GetPortNetNameFromShape(actrans, oConnSymbolID, strPortName)
            End If
            mvarNetLists.AddNewNet("NET-" & count, strNet).AddElement(NetElement)

        End If

    End Sub
    ''' <summary>
    ''' Reads a PORT_NAME attribute, trimmed, from any attribute collection; the tag match is
    ''' case-sensitive.
    ''' </summary>
    Private Function GetPortName(ByVal oAttCol As AttributeCollection, ByVal acTrans As Transaction) As String

        For Each id As ObjectId In oAttCol

            Dim oattref As AttributeReference = acTrans.GetObject(id, OpenMode.ForRead)

            If oattref.Tag = "PORT_NAME" Then

                Return oattref.TextString.Trim

            End If

        Next

        Return String.Empty

    End Function
#End Region
#Region "SaveNetInfoInDrawing"
    ''' <summary>
    ''' Writes the current nets back: every symbol gets its port and net XML as HyDrawNetInfo binary
    ''' chunks, replacing what it had, and every connection line that is a connector element of a
    ''' net gets that net's name as a plain string. A symbol with no elements in any net gets an
    ''' empty NetInfo root, which clears its earlier data.
    ''' </summary>
    Public Sub SaveNetInfoInDrawing()
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Dim acDocLckObj As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Dim SymbolBlk As BlockReference
            Dim ResBuf As ResultBuffer
            For i As Integer = 1 To varSymbols.Count
                SymbolBlk = acTrans.GetObject(CType(varSymbols.Item(i), Entity).ObjectId, OpenMode.ForRead)
                ResBuf = GetBufferFromString(SaveNetInfoInSymbol(SymbolBlk), AppName)
                ' Registration runs in its own locked transaction before the XData assignment that
                ' needs it.
                AddXDataApp(AppName)
                SymbolBlk.UpgradeOpen()
                SymbolBlk.XData = ResBuf
            Next
            For Each oNetlist As NetList In mvarNetLists
                For Each oNetElt As NetElement In oNetlist
                    For Each oConn As Connection In oConnections.Connections
                        ' Lines are matched to elements by hexadecimal handle text; the inner loop
                        ' stops at the first match.
                        Dim oLine As Polyline = acTrans.GetObject(oConn.ObjectId, OpenMode.ForRead)

                        If oLine.ObjectId.Handle.ToString = oNetElt.ComponentHandle Then


                            Dim ResultBuf As New ResultBuffer
                            ResultBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppName))
                            ResultBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, oNetlist.NetName))

                            AddXDataApp(AppName)
                            oLine.UpgradeOpen()
                            oLine.XData = ResultBuf

                            ' Passes the updated line to the HyDraw objects manager.
                            Call HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(oLine.ObjectId)

                            Exit For
                        End If
                    Next
                Next
            Next
            acTrans.Commit()
        Catch ex As System.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
            acDocLckObj.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Concatenates every binary chunk of the buffer in order and decodes the bytes as ASCII; other
    ''' value types, such as the application name, are skipped. Example: chunks of 127 and 46 bytes
    ''' grow dBytes to 127 and then 173 bytes.
    ''' </summary>
    Private Function GetStrFromBuffer(ByVal myResBuffer As ResultBuffer) As String
        If myResBuffer Is Nothing Then Return String.Empty
        Dim dBytes() As Byte
        Dim ChunkCount As Integer = 1, len As Integer, len1 As Integer
        Dim str As String = String.Empty
        For Each val As TypedValue In myResBuffer
            Try
                If val.TypeCode = DxfCode.ExtendedDataBinaryChunk Then
                    Dim bytes1() As Byte = val.Value
                    If ChunkCount = 1 Then
                        len = 0
                        ChunkCount = 2
                    Else
                        ' Later chunks are appended after the bytes gathered so far; ReDim
                        ' Preserve grows the array by the chunk length.
                        len = dBytes.Length
                        ChunkCount += 1
                    End If
                    len1 = len + bytes1.Length - 1
                    ReDim Preserve dBytes(len1)
                    bytes1.CopyTo(dBytes, len)
                End If
            Catch

            End Try

        Next
        If (Not IsNothing(dBytes)) Then
            str = ByteArrayToStr(dBytes)
        End If
        Return str
    End Function

    ''' <summary>
    ''' Splits the ASCII bytes of Str into xdata binary chunks of at most 127 bytes after the
    ''' application name. The loop bound (Length-1)/127 is a floating division rounded to an
    ''' integer, giving enough passes; surplus passes add nothing. Example: 300 bytes give bound 2
    ''' and chunks of 127, 127 and 46; 254 bytes also give bound 2 and chunks of 127 and 127.
    ''' ASCIIEncoding turns non-ASCII characters into '?'.
    ''' </summary>
    Private Function GetBufferFromString(ByVal Str As String, ByVal AppName As String) As ResultBuffer
        Dim bytes As Byte()
        Dim myBuffer As New ResultBuffer
        myBuffer.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppName))
        Dim asc As New System.Text.ASCIIEncoding
        Dim chunck() As Byte = New Byte(126) {}
        Dim pointer As Integer = 0
        bytes = asc.GetBytes(Str)
        For idx As Integer = 0 To ((bytes.Length - 1) / 127)
            ' A full chunk is copied while more than 127 bytes remain after pointer; otherwise the
            ' tail is copied into an array of exactly its length.
            If (pointer < bytes.Length - 127) Then
                Array.Copy(bytes, pointer, chunck, 0, 127)
                myBuffer.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, chunck))
                pointer = pointer + 127
            ElseIf (pointer < bytes.Length) Then
                Dim RemaingBytes As Integer = bytes.Length - pointer
                chunck = New Byte(RemaingBytes - 1) {}
                Array.Copy(bytes, pointer, chunck, 0, RemaingBytes)
                myBuffer.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, chunck))
                pointer = pointer + 127
            End If
        Next

        Return myBuffer
    End Function

    ''' <summary>
    ''' Builds a NetInfo XML string with one port entry per net element belonging to this symbol,
    ''' matched by hexadecimal handle and current ItemID. The ID written is the port reference's
    ''' handle value, which ReadNetinfoInShape reads back into PortID.
    ''' </summary>
    Private Function SaveNetInfoInSymbol(ByVal oBlockRef As BlockReference) As String
        Dim NetInfoStr As String
        NetInfoStr = "<NetInfo>"
        For Each oNet As NetList In mvarNetLists
            For Each oNetElement As NetElement In oNet


                If oNetElement.ComponentHandle = oBlockRef.ObjectId.Handle.ToString And
                    (oNetElement.ItemID = oSymbolproperty.GetItemID(oBlockRef.ObjectId)) Then

                    NetInfoStr += "<port"
                    NetInfoStr += " ID = " & """" & oNetElement.PortID & """"
                    ' SecurityElement.Escape turns quotes, ampersands and angle brackets into
                    ' entities, so the attribute values keep the XML parseable by ReadNetInfoData.
                    NetInfoStr += " PortName = " & """" & System.Security.SecurityElement.Escape(oNetElement.PortName) & """"
                    NetInfoStr += " PortInternalName = " & """" & System.Security.SecurityElement.Escape(oNetElement.PortInternalName) & """"
                    NetInfoStr += " NetName = " & """" & System.Security.SecurityElement.Escape(oNet.NetName) & """"
                    NetInfoStr += " NetPressure = " & """" & System.Security.SecurityElement.Escape(oNet.NetPressure) & """"
                    NetInfoStr += " NetUnit = " & """" & System.Security.SecurityElement.Escape(oNet.NetUnit) & """"
                    NetInfoStr += "/>"

                End If
            Next
        Next
        NetInfoStr = NetInfoStr + "</NetInfo>"
        Return NetInfoStr
    End Function
    ''' <summary>
    ''' Connector elements are ignored; a port element duplicates another when shape name, port ID
    ''' and ItemID all match.
    ''' </summary>
    Private Function isItemExistInNet(ByVal Net As NetList, ByVal Element As NetElement) As Boolean
        For c As Integer = 0 To Net.ElementCount - 1
            Dim oNetElt As NetElement = Net.Item(c)
            If oNetElt.IsConnectorElement = False Then
                If oNetElt.ShapeName = Element.ShapeName Then
                    If oNetElt.PortID = Element.PortID And _
                    oNetElt.ItemID = Element.ItemID Then
                        Return True
                    End If
                End If
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns the first collected symbol with this ItemID, or Nothing.
    ''' </summary>
    Private Function GetBlockRefFromItemID(ByVal ItemID As String) As BlockReference
        For Each Blkref As BlockReference In varSymbols
            Dim oItm As String = oSymbolproperty.GetItemID(Blkref.ObjectId)
            If ItemID = oItm Then Return Blkref
        Next
        Return Nothing
    End Function
#End Region
#Region "Other Required function"
    ''' <summary>
    ''' Registers an xdata application name when missing; it runs in its own locked transaction and
    ''' commits separately from any caller's transaction.
    ''' </summary>
    Private Sub AddXDataApp(ByVal AppName As String)
        Dim acDocLckObj As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim acTrans As Transaction = acDoc.TransactionManager.StartTransaction()
        Try

            Dim acRegAppTbl As RegAppTable

            acRegAppTbl = acDoc.Database.RegAppTableId.GetObject(OpenMode.ForWrite)

            If acRegAppTbl.Has(AppName) = False Then

                Dim acRegAppTblRec As New RegAppTableRecord

                acRegAppTblRec.Name = AppName

                acRegAppTbl.Add(acRegAppTblRec)

                acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)

            End If

            acTrans.Commit()

        Catch ex As System.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()

            acDocLckObj.Dispose()

        End Try
    End Sub

    ''' <summary>
    ''' Extracts byte Num (1 lowest, up to 3) of a 24-bit colour value by integer division and a
    ''' mask. Example: 1193046 with Num 2 gives 1193046 \ 256 = 4660, and 4660 And 255 = 52. A value
    ''' at or above 16777216 is reduced by 16777216 on each recursion.
    ''' </summary>
    Private Function GetRGB(ByRef RGBVal As Integer, ByRef Num As Short) As Integer
        If Num > 0 And Num < 4 And RGBVal > -1 And RGBVal < 16777216 Then
            Return RGBVal \ (256 ^ (Num - 1)) And 255
        Else : Return GetRGB(RGBVal - 16777216, Num)
        End If
    End Function
    ''' <summary>
    ''' Setup for the read path: symbol helper, symbol list and box data, without the validations
    ''' CreateNetList runs. ReadNetList calls it after reading connections.
    ''' </summary>
    Public Sub ReadDrawing(ByVal objectIdColl As ObjectIdCollection)
        oSymbolproperty = New HyDrawCAD_InsertSymbol.SymbolProperty(acDoc)
        PopulateShapes(objectIdColl)
        SymbolBoundingBoxColl = New Collection
        StoreBoundingBoxdata()
        PopulateSlipinAlignBoxData()
    End Sub
    ''' <summary>
    ''' Axis-aligned box of one symbol plus the identifiers used to match and pair it.
    ''' </summary>
    Private Structure AlignmentBoxData
        Public XMax As Double
        Public YMax As Double
        Public XMin As Double
        Public YMin As Double
        Public ShapeHandle As String
        Public ComponentType As String
        Public ComponentGroup As String
        Public ItemID As String

    End Structure


    ''' <summary>
    ''' Keeps every block reference in the selection that is not erased and not a jumping reference;
    ''' other entity types, connection polylines included, are dropped. varSymbols is replaced on
    ''' each call.
    ''' </summary>
    Private Sub PopulateShapes(ByVal objectIdColl As ObjectIdCollection)
        varSymbols = New Collection
        Dim oEntity As Entity
        Dim tr As Transaction = acDoc.Database.TransactionManager.StartTransaction()

        Try
            For Each id As ObjectId In objectIdColl
                ' Erasure is checked on the ID so erased objects are never opened.
                If Not id.IsErased And Not id.IsEffectivelyErased Then
                    oEntity = tr.GetObject(id, OpenMode.ForRead)

                    If TypeOf oEntity Is BlockReference Then

                        If Not oSymbolproperty.IsHyDrawJumpingReference(oEntity) Then
                            varSymbols.Add(oEntity)
                        End If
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

#End Region

#Region "Read HyDrawNet info from drawing"
    ''' <summary>
    ''' Recreates nets from saved data: each symbol's port entries become port elements of the nets
    ''' they name, then each connection line with a saved name becomes a connector element of that
    ''' net, created when missing.
    ''' </summary>
    Private Sub ReadNetInfoFromDrawing()

        For Each oInsert As Entity In varSymbols
            ReadNetinfoInShape(oInsert)
        Next
        Dim bIsNetinfo As String

        Dim acTrans As Transaction = acDoc.TransactionManager.StartTransaction()

        Try

            Dim oCon As HyDrawCAD_Connections.Connection
            For Each oCon In oConnections.Connections
                Dim oPly As Polyline = acTrans.GetObject(oCon.ObjectId, OpenMode.ForRead)
                bIsNetinfo = ReadNetInfoData(oPly)
                ' A line whose linked lines or attached ports record a different net flags the net
                ' named on the line itself.
                If Not (IsConnectedItemsInSameNet(oPly)) Then
                    If Not mvarNetLists(bIsNetinfo) Is Nothing Then mvarNetLists(bIsNetinfo).ErrorInNet = True
                End If
                If Not bIsNetinfo = "" Then
                    Dim oNetElt As New NetElement
                    oNetElt.ItemID = ""
                    oNetElt.PortID = 0
                    oNetElt.PortName = ""
                    oNetElt.PortInternalName = ""
                    oNetElt.ObjectID = oPly.ObjectId
                    oNetElt.ComponentHandle = oPly.ObjectId.Handle.ToString
                    oNetElt.IsConnectorElement = True
                    If Not mvarNetLists(bIsNetinfo) Is Nothing Then
                        mvarNetLists(bIsNetinfo).AddElement(oNetElt)
                    Else
                        ' A net known only from lines is created with its saved name as both name
                        ' and old name.
                        mvarNetLists.AddNewNet(bIsNetinfo, bIsNetinfo).AddElement(oNetElt)

                    End If
                End If

            Next
            acTrans.Commit()
        Catch
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Checks that a named line agrees with its surroundings: an isolated line needs each attached
    ''' symbol to record the same net on that port, and every line in its To/From lists must carry
    ''' exactly the same saved name. Unnamed lines give False. If a lookup throws, the transaction
    ''' is aborted and True is returned.
    ''' </summary>
    Private Function IsConnectedItemsInSameNet(ByVal oLine As Polyline) As Boolean
        Dim strConNet As String = ReadNetInfoData(oLine)
        If strConNet = String.Empty Then Return False
        Dim strNet As String = String.Empty
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try
            Dim oCon As HyDrawCAD_Connections.Connection
            oCon = oConnections.Item(oLine.ObjectId)
            Dim ConnectedToaLineConn As ObjectIdCollection, ConnectedFromaLineConn As ObjectIdCollection
            ConnectedToaLineConn = oCon.ToConnectsId
            ConnectedFromaLineConn = oCon.FromConnectsId
            ' The symbol check applies only to a line with no linked lines; a linked line is
            ' judged by its neighbours alone.
            If (ConnectedFromaLineConn.Count = 0 And ConnectedToaLineConn.Count = 0) Then
                If Not oCon.StartConnectedToSymbolID.IsNull Then
                    If Not GetEntityNetName(acTrans, oCon.StartConnectedToSymbolID, strConNet, oCon.StartConnectedToPortID) Then Return False
                End If
                If Not oCon.EndConnectedToSymbolID.IsNull Then
                    If Not GetEntityNetName(acTrans, oCon.EndConnectedToSymbolID, strConNet, oCon.EndConnectedToPortID) Then Return False
                End If

            End If
            For Each oID As ObjectId In ConnectedToaLineConn
                strNet = GetConnectorNetName(acTrans, oConnections.Item(oID).ObjectId)
                If Not strNet = strConNet Then
                    Return False
                End If
            Next
            For Each oID As ObjectId In ConnectedFromaLineConn
                strNet = GetConnectorNetName(acTrans, oConnections.Item(oID).ObjectId)
                If Not strNet = strConNet Then
                    Return False
                End If
            Next

        Catch ex As System.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns the net holding the element of this symbol, matched by block name and hexadecimal
    ''' handle, with the given port ID; an empty string when none.
    ''' </summary>
    Private Function GetSymbolPortNetNameFromPopulatedNetLists(ByVal oEntity As BlockReference, ByVal PortID As String) As String

        For Each oNet As NetList In mvarNetLists
            For Each oNetel As NetElement In oNet
                If oNetel.ShapeName = oEntity.Name And oNetel.ComponentHandle = oEntity.Handle.ToString Then
                    If oNetel.PortID = PortID Then
                        Return oNet.NetName
                    End If
                End If
            Next
        Next
        Return String.Empty
    End Function

    ''' <summary>
    ''' Resolves a handle given as decimal text: the implicit String-to-Long conversion feeds the
    ''' Handle constructor, which suits the keys built from Handle.Value in
    ''' CheckFormultipleConnectioninOnePort. Returns Nothing when the object cannot be opened.
    ''' </summary>
    Private Function GetEntityFromHandle(ByVal EntityHandleValue As String) As Entity
        Dim Reserve As Integer

        Dim acDB As Database = acDoc.Database

        Dim ObjectID As ObjectId = acDB.GetObjectId(False, New Handle(EntityHandleValue), Reserve)

        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

        Try

            Dim oEntity As Entity = acTrans.GetObject(ObjectID, OpenMode.ForRead)

            acTrans.Commit()

            Return oEntity

        Catch

            acTrans.Abort()

        Finally

            acTrans.Dispose()

        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns the saved net name of the entry whose PortName equals PortName exactly
    ''' (case-sensitive), skipping entries with a blank net; an empty string when the symbol has no
    ''' parseable saved data or no match.
    ''' </summary>
    Private Function GetPortNetNameFromShape(ByVal acTrans As Transaction, ByVal oEntityId As ObjectId, ByVal PortName As String) As String

        Dim oEntity As Entity = acTrans.GetObject(oEntityId, OpenMode.ForRead)

        Dim NetData As String = ReadNetInfoData(oEntity)

        If NetData <> String.Empty Then

            Dim objXmlDoc As New XmlDocument

            Try

                objXmlDoc.LoadXml(NetData)

            Catch Ex As System.Exception

                Return String.Empty

            End Try

            If objXmlDoc.ChildNodes.Count > 0 Then

                For Each XNode As XmlNode In objXmlDoc.ChildNodes.Item(0).ChildNodes


                    Dim strNet As String = XNode.Attributes.GetNamedItem("NetName").InnerText
                    If strNet.Trim <> String.Empty Then
                        Dim oPort As String = XNode.Attributes.GetNamedItem("PortName").InnerText

                        If PortName = oPort Then
                            Return strNet
                        End If

                    End If
                Next
            End If

            objXmlDoc = Nothing

        End If

        Return String.Empty

    End Function
    ''' <summary>
    ''' Turns one symbol's saved port entries into net elements, creating nets by their saved names;
    ''' entries with a blank NetName are ignored. A net whose saved port is no longer connected gets
    ''' ErrorInNet set.
    ''' </summary>
    Private Sub ReadNetinfoInShape(ByVal oEntity As Entity)
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try

            Dim NetData As String = ReadNetInfoData(oEntity)
            If NetData <> String.Empty Then
                Dim objXmlDoc As New XmlDocument
                Try
                    objXmlDoc.LoadXml(NetData)
                Catch Ex As System.Exception
                    Exit Sub
                End Try

                If objXmlDoc.ChildNodes.Count > 0 Then
                    For Each XNode As XmlNode In objXmlDoc.ChildNodes.Item(0).ChildNodes

                        Dim oNetElt As New NetElement

                        Dim strNet As String = XNode.Attributes.GetNamedItem("NetName").InnerText

                        If Not strNet.Trim = String.Empty Then


                            oNetElt.PortID = XNode.Attributes.GetNamedItem("ID").InnerText
                            oNetElt.PortName = XNode.Attributes.GetNamedItem("PortName").InnerText
                            Try
                                ' For an entry without PortInternalName, GetNamedItem returns
                                ' Nothing, the access throws, and PortName is used instead.
                                oNetElt.PortInternalName = XNode.Attributes.GetNamedItem("PortInternalName").InnerText
                            Catch
                                oNetElt.PortInternalName = XNode.Attributes.GetNamedItem("PortName").InnerText
                            End Try
                            If TypeOf oEntity Is BlockReference Then
                                Dim oBlockRef As BlockReference = oEntity
                                oNetElt.ShapeName = oBlockRef.Name
                            Else
                                oNetElt.ShapeName = oEntity.BlockName
                            End If
                            oNetElt.ObjectID = oEntity.ObjectId
                            oNetElt.ComponentHandle = oEntity.ObjectId.Handle.ToString
                            Dim strItemId As String = oSymbolproperty.GetItemID(oEntity, acTrans)
                            If Not strItemId.Trim = String.Empty Then
                                oNetElt.ItemID = strItemId
                            Else
                                ' A symbol without ItemID gets the localized placeholder so the
                                ' element still shows in the net.
                                oNetElt.ItemID = oResManager.GetString("ItemidMissing")
                            End If
                            oNetElt.ComponentType = oSymbolproperty.GetComponentType(oEntity)
                            oNetElt.ComponentTypeGroup = oSymbolproperty.GetComponentTypeGroup(oEntity)

                            If Not mvarNetLists.Item(strNet) Is Nothing Then

                                mvarNetLists.Item(strNet).AddElement(oNetElt)
                                ' Pressure and unit are copied from each entry that has them, so
                                ' the last such entry read for a net wins.
                                If Not XNode.Attributes.GetNamedItem("NetPressure") Is Nothing Then mvarNetLists.Item(strNet).NetPressure = XNode.Attributes.GetNamedItem("NetPressure").InnerText
                                If Not XNode.Attributes.GetNamedItem("NetUnit") Is Nothing Then mvarNetLists.Item(strNet).NetUnit = XNode.Attributes.GetNamedItem("NetUnit").InnerText

                            Else

                                mvarNetLists.AddNewNet(strNet, strNet).AddElement(oNetElt)
                                If Not XNode.Attributes.GetNamedItem("NetPressure") Is Nothing Then mvarNetLists.Item(strNet).NetPressure = XNode.Attributes.GetNamedItem("NetPressure").InnerText
                                If Not XNode.Attributes.GetNamedItem("NetUnit") Is Nothing Then mvarNetLists.Item(strNet).NetUnit = XNode.Attributes.GetNamedItem("NetUnit").InnerText

                            End If
                            ' PortID holds the port reference's handle value as text, as written
                            ' by SaveNetInfoInSymbol.
                            If Not IsSymbolPortConnected(oEntity, oNetElt.PortID) Then
                                mvarNetLists.Item(strNet).ErrorInNet = True
                            End If


                        End If

                    Next

                End If
                objXmlDoc = Nothing
            End If
            acTrans.Commit()
        Catch ex As System.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Finds the port reference inside the symbol's block definition whose decimal handle value
    ''' equals PortHandle, among blocks named PORT or PortOutside, then defers to the overload that
    ''' checks connections and terminators. Returns False when no port matches or on any exception.
    ''' </summary>
    Private Function IsSymbolPortConnected(ByVal oEntity As BlockReference, ByVal PortHandle As String) As Boolean
        Dim ret As Boolean = False

        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

        Try

            Dim acBlocTblRec As BlockTableRecord = acTrans.GetObject(oEntity.BlockTableRecord, OpenMode.ForRead)

            Dim blkName As String

            For Each ids As ObjectId In acBlocTblRec

                Dim oEnt As Entity = acTrans.GetObject(ids, OpenMode.ForRead)

                If TypeOf oEnt Is BlockReference Then

                    Dim oblk As BlockReference = oEnt

                    blkName = ""

                    ' A dynamic block reference's own name is that of its anonymous definition, so
                    ' the dynamic base record is read to get the real block name.
                    If oblk.IsDynamicBlock Then

                        Dim acBlkDyner As BlockTableRecord = acTrans.GetObject(oblk.DynamicBlockTableRecord, OpenMode.ForRead)

                        blkName = acBlkDyner.Name

                    Else

                        blkName = oblk.Name

                    End If

                    'Port
                    If blkName.ToUpperInvariant = "PORT" Or oblk.Name.ToUpperInvariant = "PortOutside".ToUpperInvariant Then

                        Dim oAttcol As AttributeCollection = oblk.AttributeCollection

                        ' Handles are compared as decimal text because the saved PortID is
                        ' Handle.Value written as text.
                        If oblk.Handle.Value.ToString = PortHandle Then

                            ret = IsSymbolPortConnected(oEntity, oblk)

                        End If

                    End If

                End If

            Next

            acTrans.Commit()

        Catch

            Return False

        Finally
            acTrans.Dispose()

        End Try

        Return ret

    End Function
#End Region
#Region "CheckforUnconnectedNetList"
    ''' <summary>
    ''' Collects, per symbol whose saved ports are now unconnected, the text produced by
    ''' CheckforUnconnectedNet.
    ''' </summary>
    Public Function CheckforUnconnectedNetList() As Collection
        Dim StrID As String = String.Empty
        Dim UnConnectedCol As New Collection
        For Each oEntity As Entity In varSymbols
            StrID = String.Empty
            If Not CheckforUnconnectedNet(oEntity, StrID) Then
                UnConnectedCol.Add(StrID)
            End If
        Next
        Return UnConnectedCol

    End Function

    ''' <summary>
    ''' Builds StrID for one symbol and returns False when it is non-empty. Ordinary symbols list
    ''' each saved port now unconnected as 'ItemID - PortName', comma-separated; a port symbol is
    ''' reported by ItemID alone when IsExternalPortPortConnected fails. Only entries with a
    ''' non-blank saved net are checked.
    ''' </summary>
    Private Function CheckforUnconnectedNet(ByVal oEntity As Entity, ByRef StrID As String) As Boolean
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try

            Dim NetData As String = ReadNetInfoData(oEntity)
            If NetData <> String.Empty Then
                Dim objXmlDoc As New XmlDocument
                Try
                    objXmlDoc.LoadXml(NetData)
                Catch ex As System.Exception
                    Exit Function
                End Try

                If objXmlDoc.ChildNodes.Count > 0 Then
                    For Each XNode As XmlNode In objXmlDoc.ChildNodes.Item(0).ChildNodes

                        Dim oNetElt As New NetElement

                        Dim strNet As String = XNode.Attributes.GetNamedItem("NetName").InnerText

                        If Not strNet.Trim = String.Empty Then


                            oNetElt.PortID = XNode.Attributes.GetNamedItem("ID").InnerText

                            Dim strItemId As String = oSymbolproperty.GetItemID(oEntity, acTrans)
                            If Not oSymbolproperty.IsPortSymbol(oEntity) Then
                                If Not IsSymbolPortConnected(oEntity, oNetElt.PortID) Then

                                    Dim PortName As String = XNode.Attributes.GetNamedItem("PortName").InnerText
                                    If StrID <> "" Then
                                        StrID += "," & strItemId & " - " & PortName
                                    Else
                                        StrID = strItemId & " - " & PortName
                                    End If
                                End If
                            Else
                                If Not IsExternalPortPortConnected(oEntity) Then
                                    StrID = strItemId
                                    Return False
                                End If
                            End If


                        End If

                    Next

                End If

                objXmlDoc = Nothing
            End If

            acTrans.Commit()
        Catch
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
        If Not StrID = "" Then
            Return False
        Else : Return True
        End If

    End Function

    ''' <summary>
    ''' Accepts a port symbol with at most one free port, a free port being neither connected nor
    ''' lying on another symbol's box edge; a second free port returns False. An exception ends the
    ''' scan and True is returned.
    ''' </summary>
    Private Function IsExternalPortPortConnected(ByVal blkRef As BlockReference) As Boolean
        Dim ret As Boolean = False
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try

            Dim acBlocTblRec As BlockTableRecord = acTrans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead)
            Dim acBlockRecEnum As BlockTableRecordEnumerator = acBlocTblRec.GetEnumerator()

            Dim blkName As String
            Dim PortPresent As Boolean = False
            Do While acBlockRecEnum.MoveNext
                Dim eachObj As DBObject = acTrans.GetObject(acBlockRecEnum.Current, OpenMode.ForRead)
                If TypeOf eachObj Is BlockReference Then
                    Dim oblk As BlockReference = eachObj

                    blkName = ""

                    If oblk.IsDynamicBlock Then

                        Dim acBlkDyner As BlockTableRecord = acTrans.GetObject(oblk.DynamicBlockTableRecord, OpenMode.ForRead)

                        blkName = acBlkDyner.Name

                    Else

                        blkName = oblk.Name

                    End If

                    'Port
                    If blkName.ToUpperInvariant = "PORT" Then
                        Dim oPosition As Point3d = oblk.Position
                        Dim Pt As Point3d = oPosition.TransformBy(blkRef.BlockTransform)
                        If Not IsSymbolPortConnected(blkRef, oblk) Then

                            If Not IsPointOnShapeBoundingBox(blkRef, Pt.X, Pt.Y) Then

                                If Not PortPresent Then
                                    PortPresent = True
                                Else
                                    Return False
                                End If


                            End If
                        End If
                    End If
                End If

            Loop

            acTrans.Commit()
        Catch
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Reads ASCII strings from the HyDrawNetInfo xdata by position: the second goes to
    ''' EndConnectionID and the third to StConnectionID, the first is skipped. Both parameters stay
    ''' unchanged when the data is missing.
    ''' </summary>
    Private Sub ReadLineConnectionID(ByVal oEntity As Entity, ByRef StConnectionID As String, ByRef EndConnectionID As String)
        Dim ResBuff As ResultBuffer = oEntity.GetXDataForApplication(AppName)
        If Not ResBuff Is Nothing Then
            Dim index As Integer = 0
            For Each val As TypedValue In ResBuff
                Try
                    If val.TypeCode = DxfCode.ExtendedDataAsciiString Then
                        If index = 1 Then
                            EndConnectionID = val.Value
                        ElseIf index = 2 Then
                            StConnectionID = val.Value
                        End If
                        index = index + 1
                    End If
                Catch ex As System.Exception

                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns saved net data: for a polyline, the first ASCII string of its HyDrawNetInfo xdata;
    ''' for any other entity, the binary chunks rebuilt into text and parsed as XML, returned
    ''' re-serialized, or an empty string when parsing fails. Entities without this xdata give an
    ''' empty string.
    ''' </summary>
    Private Function ReadNetInfoData(ByVal oEntity As Entity) As String
        Dim ResBuff As ResultBuffer = oEntity.GetXDataForApplication(AppName)
        ''Polyline
        If ResBuff Is Nothing Then Return String.Empty
        If TypeOf oEntity Is Polyline Then
            For Each val As TypedValue In ResBuff
                Try
                    If val.TypeCode = DxfCode.ExtendedDataAsciiString Then
                        ReadNetInfoData = val.Value
                        GoTo TheEnd
                    End If
                Catch ex As System.Exception
                End Try
            Next
        Else
            Dim bStrdata As String = GetStrFromBuffer(ResBuff)
            Dim oStrdata As XDocument
            Try
                ' Parsing both checks that the text is well-formed XML and normalizes its
                ' formatting before callers load it into XmlDocument.
                oStrdata = XDocument.Parse(bStrdata)
                ReadNetInfoData = oStrdata.ToString
            Catch ex As System.Exception
                GoTo SkipEnd
            End Try
            Exit Function
SkipEnd:
        End If
        ReadNetInfoData = String.Empty
TheEnd:
    End Function

    ''' <summary>
    ''' Checks each net not already flagged: nets with a slip-in cartridge element use the dual-port
    ''' variant, others the plain walk. Either sets ErrorInNet when some line carrying the net's
    ''' name cannot be reached from the chosen starting lines.
    ''' </summary>
    Private Sub CheckForBrockenNetError(ByRef Nets As NetLists)
        Dim IsSlipInCartInvolve As Boolean = False

        For Each oNetList As NetList In Nets
            If Not oNetList.ErrorInNet Then
                IsSlipInCartInvolve = False
                For Each oNetElt As NetElement In oNetList
                    If oNetElt.IsSlipInCartridgeSymbol Then
                        IsSlipInCartInvolve = True
                        Exit For
                    End If
                Next
                If IsSlipInCartInvolve Then
                    If IsNetBrokenBPortSym(oNetList.NetName) Then oNetList.ErrorInNet = True
                Else
                    If IsNetBroken(oNetList.NetName) Then oNetList.ErrorInNet = True
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Takes the first line saved with this net name (case-insensitive), gathers every line
    ''' reachable from it through line links, and returns True when a line saved with the same name
    ''' is not among them, or when no line carries the name. Example: L1 and L2 both saved as NET-1
    ''' but not linked give True.
    ''' </summary>
    Private Function IsNetBroken(ByVal NetName As String) As Boolean
        Dim oNetConnector As Connection
        Dim oConnLine As ObjectIdCollection = New ObjectIdCollection()
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        oNetConnector = GetNetConnector(NetName, acTrans)
        Try
            If Not oNetConnector Is Nothing Then

                GetConnectedLines(oNetConnector, oConnLine)
                Dim oConn As Connection
                For Each oConn In Me.oConnections.Connections
                    Dim oConnPly As Polyline
                    oConnPly = acTrans.GetObject(oConn.ObjectId, OpenMode.ForRead)
                    If ReadNetInfoData(oConnPly).ToLower(oResManager.GetEnCurrentCulture()) = NetName.ToLower(oResManager.GetEnCurrentCulture()) Then
                        If Not IsConectLineExist(oConnLine, oConnPly) Then
                            Return True
                        End If
                    End If
                Next
                Return False
            Else
                Return True

            End If
        Catch ex As System.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns every line saved with this net name that ends on a dual port, one whose attribute
    ''' has DualPortName xdata; when none does, a one-element array holding the first line of that
    ''' name, which may be Nothing.
    ''' </summary>
    Private Function GetNetConnectorBPortSym(ByVal NetName As String, ByVal acTrans As Transaction) As Connection()
        Dim GNConn() As Connection

        Dim j As Integer = 0
        For Each oConn As HyDrawCAD_Connections.Connection In oConnections.Connections
            Dim oEntity As Entity = acTrans.GetObject(oConn.ObjectId, OpenMode.ForRead)
            If ReadNetInfoData(oEntity).ToLower(oResManager.GetEnCurrentCulture()) = NetName.ToLower(oResManager.GetEnCurrentCulture()) Then
                If isSecBport(oConn.EndConnectedToPortID, acTrans) Or isSecBport(oConn.StartConnectedToPortID, acTrans) Then

                    ReDim Preserve GNConn(j)
                    GNConn(j) = oConn
                    j = j + 1
                End If
            End If
        Next
        If j = 0 Then
            ReDim GNConn(j)
            GNConn(j) = GetNetConnector(NetName, acTrans)
        End If
        Return GNConn
    End Function
    ''' <summary>
    ''' Like IsNetBroken, but the reachable set is the union from all dual-port lines of the net, so
    ''' a net split across a dual port is not flagged when each part has a line ending on such a
    ''' port.
    ''' </summary>
    Private Function IsNetBrokenBPortSym(ByVal NetName As String) As Boolean
        Dim oNetConnector() As Connection
        Dim oConnLine As ObjectIdCollection = New ObjectIdCollection()
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        oNetConnector = GetNetConnectorBPortSym(NetName, acTrans)
        Try
            If Not oNetConnector Is Nothing Then

                GetConnectedLines(oNetConnector, oConnLine)
                Dim oConn As Connection
                For Each oConn In Me.oConnections.Connections
                    Dim oConnPly As Polyline
                    oConnPly = acTrans.GetObject(oConn.ObjectId, OpenMode.ForRead)
                    If ReadNetInfoData(oConnPly).ToLower(oResManager.GetEnCurrentCulture()) = NetName.ToLower(oResManager.GetEnCurrentCulture()) Then
                        If Not IsConectLineExist(oConnLine, oConnPly) Then
                            Return True
                        End If
                    End If
                Next
                Return False
            Else
                Return True

            End If
        Catch ex As System.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' True when any attribute of the port reference carries DualPortName xdata; null or erased IDs
    ''' give False.
    ''' </summary>
    Private Function isSecBport(ByVal PortObjdID As ObjectId, ByVal acTrans As Transaction) As Boolean
        If PortObjdID.IsNull Then Return False
        If PortObjdID.IsErased Then Return False
        Dim oPortBlk As BlockReference = acTrans.GetObject(PortObjdID, OpenMode.ForRead)
        Dim oAttCol As AttributeCollection
        oAttCol = oPortBlk.AttributeCollection
        For Each oAttRefId As ObjectId In oAttCol
            Dim oAttRef As AttributeReference = acTrans.GetObject(oAttRefId, OpenMode.ForRead)
            Dim x As ResultBuffer = oAttRef.GetXDataForApplication("DualPortName")
            If x IsNot Nothing Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Seeds the walk from several lines: each is added, then its neighbours are walked by the
    ''' single-line overload.
    ''' </summary>
    Private Sub GetConnectedLines(ByVal oconn() As HyDrawCAD_Connections.Connection, ByRef ConnectedLinesColl As ObjectIdCollection)
        Dim Connectedto As ObjectIdCollection, ConnectedfromExist As ObjectIdCollection
        For Each oCon As Connection In oconn
            If Not ConnectedLinesColl.Contains(oCon.ObjectId) Then
                ConnectedLinesColl.Add(oCon.ObjectId)
            End If
            Connectedto = oCon.ToConnectsId
            ConnectedfromExist = oCon.FromConnectsId

            If Connectedto.Count > 0 Then
                For Each oid As ObjectId In Connectedto
                    GetConnectedLines(oConnections.Item(oid), ConnectedLinesColl)
                Next
            End If
            If ConnectedfromExist.Count > 0 Then
                For Each oid As ObjectId In ConnectedfromExist
                    GetConnectedLines(oConnections.Item(oid), ConnectedLinesColl)
                Next
            End If
            If oCon.isStartContsToConnection Then
                GetConnectedLines(oConnections.Item(oCon.StartConnectedToConnectionID), ConnectedLinesColl)
            End If

            If oCon.isEndContsToConnection Then
                GetConnectedLines(oConnections.Item(oCon.EndConnectedToConnectionID), ConnectedLinesColl)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Depth-first collection of every line reachable through To/From lists and start and end
    ''' links. A line already in the collection ends the branch, which stops the recursion on loops;
    ''' when the collection starts empty, the starting line is its first item.
    ''' </summary>
    Private Sub GetConnectedLines(ByVal Oline As HyDrawCAD_Connections.Connection, ByRef ConnectedLinesColl As ObjectIdCollection)
        Dim Connectedto As ObjectIdCollection, ConnectedfromExist As ObjectIdCollection
        If Not ConnectedLinesColl.Contains(Oline.ObjectId) Then
            ConnectedLinesColl.Add(Oline.ObjectId)
        Else
            Exit Sub
        End If

        Connectedto = Oline.ToConnectsId
        ConnectedfromExist = Oline.FromConnectsId
        If Connectedto.Count > 0 Then
            For Each oid As ObjectId In Connectedto
                GetConnectedLines(oConnections.Item(oid), ConnectedLinesColl)
            Next
        End If
        If ConnectedfromExist.Count > 0 Then
            For Each oid As ObjectId In ConnectedfromExist
                GetConnectedLines(oConnections.Item(oid), ConnectedLinesColl)
            Next
        End If

        If Oline.isStartContsToConnection Then
            GetConnectedLines(oConnections.Item(Oline.StartConnectedToConnectionID), ConnectedLinesColl)
        End If

        If Oline.isEndContsToConnection Then
            GetConnectedLines(oConnections.Item(Oline.EndConnectedToConnectionID), ConnectedLinesColl)
        End If
    End Sub

    ''' <summary>
    ''' Linear search of the collected IDs.
    ''' </summary>
    Private Function IsConectLineExist(ByVal ConnectedLines As ObjectIdCollection, ByVal ConnectLine As Polyline) As Boolean

        If Not ConnectLine Is Nothing Then
            Dim Obid As ObjectId
            For Each Obid In ConnectedLines
                If Obid = ConnectLine.ObjectId Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the first line saved with this net name, compared case-insensitively in the culture
    ''' the resource manager supplies; Nothing when no line matches.
    ''' </summary>
    Private Function GetNetConnector(ByVal NetName As String, ByVal acTrans As Transaction) As Connection
        Dim oConnector As Entity
        For Each oConn As HyDrawCAD_Connections.Connection In oConnections.Connections
            oConnector = acTrans.GetObject(oConn.ObjectId, OpenMode.ForRead)
            If ReadNetInfoData(oConnector).ToLower(oResManager.GetEnCurrentCulture()) = NetName.ToLower(oResManager.GetEnCurrentCulture()) Then
                Return oConn
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Decodes with ASCII, the encoding GetBufferFromString writes.
    ''' </summary>
    Private Function ByteArrayToStr(ByVal dBytes() As Byte) As String
        Dim asc As New System.Text.ASCIIEncoding
        Return asc.GetString(dBytes)
    End Function

#End Region
#Region "Check for UnConnectedPort"
    ''' <summary>
    ''' For a port symbol, places an error dot on each free port after the first, a free port being
    ''' one that is unconnected and not on another symbol's box edge.
    ''' </summary>
    Private Sub CheckExternalPortConnection(ByVal blkRef As BlockReference)

        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

        Try

            Dim acBlocTblRec As BlockTableRecord = acTrans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead)

            Dim acBlocRecEnum As BlockTableRecordEnumerator = acBlocTblRec.GetEnumerator()

            Dim blkName As String

            Dim PortPresent As Boolean = False

            Do While acBlocRecEnum.MoveNext

                Dim eachObj As DBObject = acTrans.GetObject(acBlocRecEnum.Current, OpenMode.ForRead)

                If TypeOf eachObj Is BlockReference Then

                    Dim oblk As BlockReference = eachObj

                    blkName = ""

                    If oblk.IsDynamicBlock Then

                        Dim acBlkDyner As BlockTableRecord = acTrans.GetObject(oblk.DynamicBlockTableRecord, OpenMode.ForRead)

                        blkName = acBlkDyner.Name

                    Else

                        blkName = oblk.Name

                    End If

                    'Port

                    If blkName.ToUpperInvariant = "PORT" Then

                        Dim oPosition As Point3d = oblk.Position

                        Dim Pt As Point3d = oPosition.TransformBy(blkRef.BlockTransform)

                        If Not IsSymbolPortConnected(blkRef, oblk) Then

                            If Not IsPointOnShapeBoundingBox(blkRef, Pt.X, Pt.Y) Then

                                If Not PortPresent Then

                                    PortPresent = True

                                Else

                                    InsertErrorDot(blkRef.ObjectId, oblk.ObjectId)

                                End If


                            End If
                        End If
                    End If

                End If

            Loop

            acTrans.Commit()
        Catch

            acTrans.Abort()

        Finally

            acTrans.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' For an ordinary symbol, places an error dot on each unconnected port, except ports within
    ''' ZeroLengthTol of an ISOPORTTERMINATOR reference in the same definition and ports lying on
    ''' another symbol's box edge.
    ''' </summary>
    Private Sub CheckSymbolPortConnection(ByVal blkRef As BlockReference)

        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

        Try

            Dim acBlocTblRec As BlockTableRecord = acTrans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead)

            Dim acBlocRecEnum As BlockTableRecordEnumerator = acBlocTblRec.GetEnumerator()

            Dim blkName As String

            Dim IsTerminator As Collection = IsSymbolHasTerminators(acTrans, blkRef)
            Dim IsPortOverTerminator As Boolean
            Do While acBlocRecEnum.MoveNext

                Dim eachObj As DBObject = acTrans.GetObject(acBlocRecEnum.Current, OpenMode.ForRead)

                If TypeOf eachObj Is BlockReference Then

                    Dim oblk As BlockReference = eachObj

                    blkName = ""

                    If oblk.IsDynamicBlock Then

                        Dim acBlkDyner As BlockTableRecord = acTrans.GetObject(oblk.DynamicBlockTableRecord, OpenMode.ForRead)

                        blkName = acBlkDyner.Name

                    Else

                        blkName = oblk.Name

                    End If

                    'Port
                    If blkName.ToUpperInvariant = "PORT" Then

                        Dim oPosition As Point3d = oblk.Position

                        Dim Pt As Point3d = oPosition.TransformBy(blkRef.BlockTransform)
                        IsPortOverTerminator = False
                        If IsTerminator.Count > 0 Then
                            For cnt As Integer = 1 To IsTerminator.Count
                                ' Example: a port at (5, 2) and a terminator at (5, 2.0005) are
                                ' 0.0005 apart, within 0.001, so the port is skipped.
                                If ((Pt - IsTerminator(cnt)).Length <= ZeroLengthTol) Then
                                    IsPortOverTerminator = True
                                    Exit For
                                End If
                            Next
                        End If
                        If Not IsPortOverTerminator Then
                            If Not IsSymbolPortConnected(blkRef, oblk) Then

                                If Not IsPointOnShapeBoundingBox(blkRef, Pt.X, Pt.Y) Then

                                    InsertErrorDot(blkRef.ObjectId, oblk.ObjectId)
                                End If
                            End If
                        End If
                    End If

                End If

            Loop

            acTrans.Commit()
        Catch ex As System.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Collects world positions of ISOPORTTERMINATOR references inside the symbol's definition; the
    ''' name test uses the reference's Name directly, without dynamic-block resolution. An error
    ''' keeps the points found so far.
    ''' </summary>
    Private Function IsSymbolHasTerminators(ByVal acTrans As Transaction, ByVal blkref As BlockReference) As Collection
        Dim pts As New Collection
        Try
            Dim PtObj As New Point3d
            Dim acBlocTblRec As BlockTableRecord = acTrans.GetObject(blkref.BlockTableRecord, OpenMode.ForRead)
            Dim acBlocRecEnum As BlockTableRecordEnumerator = acBlocTblRec.GetEnumerator()
            Do While acBlocRecEnum.MoveNext

                Dim eachObj As DBObject = acTrans.GetObject(acBlocRecEnum.Current, OpenMode.ForRead)
                If TypeOf eachObj Is BlockReference Then

                    Dim oblk As BlockReference = eachObj
                    If oblk.Name.ToUpperInvariant = "ISOPORTTERMINATOR" Then
                        Dim oTermpoint As Point3d = oblk.Position
                        PtObj = oTermpoint.TransformBy(blkref.BlockTransform)
                        pts.Add(PtObj)
                    End If
                End If
            Loop
        Catch ex As System.Exception

        End Try
        Return pts
    End Function

    ''' <summary>
    ''' True when (X, Y) lies on an edge of some other symbol's stored box, comparing values rounded
    ''' to three decimals with a 0.01 tolerance across the edge. Example: box 0..10 by 0..5 and
    ''' point (4, 5.004): X is within 0..10 and |5.004 - 5| = 0.004, so True; (4, 2) lies inside but
    ''' on no edge, so False.
    ''' </summary>
    Private Function IsPointOnShapeBoundingBox(ByVal blkRef As BlockReference, ByVal X As Double, ByVal Y As Double) As Boolean

        Dim oAlignBoxData As AlignmentBoxData = Nothing

        For Each oAlignBoxData In SymbolBoundingBoxColl

            ' The symbol's own box is skipped; only neighbouring symbols count.
            If Not oAlignBoxData.ShapeHandle = blkRef.Handle.ToString Then

                If ((Math.Round(X, 3) >= Math.Round(oAlignBoxData.XMin, 3)) And (Math.Round(X, 3) <= Math.Round(oAlignBoxData.XMax, 3))) Then
                    If (Math.Abs(Math.Round(Y, 3) - Math.Round(oAlignBoxData.YMin, 3))) < 0.01 Then
                        Return True
                    ElseIf (Math.Abs(Math.Round(Y, 3) - Math.Round(oAlignBoxData.YMax, 3))) < 0.01 Then
                        Return True
                    End If
                End If

                If ((Math.Round(Y, 3) >= Math.Round(oAlignBoxData.YMin, 3)) And (Math.Round(Y, 3) <= Math.Round(oAlignBoxData.YMax, 3))) Then

                    If (Math.Abs(Math.Round(X, 3) - Math.Round(oAlignBoxData.XMin, 3))) < 0.01 Then
                        Return True
                    ElseIf (Math.Abs(Math.Round(X, 3) - Math.Round(oAlignBoxData.XMax, 3))) < 0.01 Then
                        Return True
                    End If
                End If

            End If

        Next

        Return False

    End Function
#End Region

#Region "Log"

    Private Sub Log(ByVal str As String)

    End Sub
#End Region
    ''' <summary>
    ''' Reads PORT_NAME (exact tag, untrimmed) from a reference whose block, or dynamic base block,
    ''' is named PORT; other references give an empty string.
    ''' </summary>
    Private Function GetPortName(ByVal acTrans As Transaction, ByVal PortID As ObjectId) As String
        Dim oPortBlk As BlockReference = acTrans.GetObject(PortID, OpenMode.ForRead)
        Dim blkName As String = ""
        If oPortBlk.IsDynamicBlock Then
            Dim acBlkDyner As BlockTableRecord = acTrans.GetObject(oPortBlk.DynamicBlockTableRecord, OpenMode.ForRead)
            blkName = acBlkDyner.Name
        Else
            blkName = oPortBlk.Name
        End If
        If blkName.ToUpperInvariant = "PORT" Then
            Dim oAttCol As AttributeCollection = oPortBlk.AttributeCollection
            For Each oAttRefId As ObjectId In oAttCol
                Dim oAttRef As AttributeReference = acTrans.GetObject(oAttRefId, OpenMode.ForRead)
                If (oAttRef.Tag = "PORT_NAME") Then
                    Return oAttRef.TextString
                End If
            Next
        End If
        Return String.Empty
    End Function
    ''' <summary>
    ''' Returns the port's internal name: PORT_NAME, unless that attribute carries DualPortName
    ''' xdata whose fourth item parses to 3, in which case the second item is returned. Items are
    ''' read by position, item 0 being the application name. Example: xdata [DualPortName, A, B, 3]
    ''' gives A; with 2 in the last place PORT_NAME is returned.
    ''' </summary>
    Private Function GetPortInternalName(ByVal acTrans As Transaction, ByVal PortID As ObjectId) As String
        Dim oPortBlk As BlockReference = acTrans.GetObject(PortID, OpenMode.ForRead)
        Dim blkName As String = ""
        If oPortBlk.IsDynamicBlock Then
            Dim acBlkDyner As BlockTableRecord = acTrans.GetObject(oPortBlk.DynamicBlockTableRecord, OpenMode.ForRead)
            blkName = acBlkDyner.Name
        Else
            blkName = oPortBlk.Name
        End If

        Dim Cnt As Integer = 0
        Dim PortName As String = ""
        Dim DualScrPortName As String = "", DualDestPortName As String = ""

        Dim rt As ResultBuffer
        If blkName.ToUpperInvariant = "PORT" Then
            Dim oAttCol As AttributeCollection = oPortBlk.AttributeCollection
            For Each oAttRefId As ObjectId In oAttCol
                Dim oAttRef As AttributeReference = acTrans.GetObject(oAttRefId, OpenMode.ForRead)
                If (oAttRef.Tag = "PORT_NAME") Then
                    PortName = oAttRef.TextString

                    rt = oAttRef.GetXDataForApplication("DualPortName")

                    If Not rt Is Nothing Then
                        Dim cntr As Integer = 0
                        For Each Val As TypedValue In rt
                            If cntr = 1 Then
                                DualScrPortName = Val.Value.ToString
                            ElseIf cntr = 2 Then
                                DualDestPortName = Val.Value.ToString
                            ElseIf cntr = 3 Then
                                ' Integer.Parse throws on non-numeric text, and the exception
                                ' propagates to the caller.
                                Cnt = Integer.Parse(Val.Value.ToString)
                            End If
                            cntr = cntr + 1
                        Next
                    Else
                        Return PortName
                    End If
                    Exit For
                End If
            Next
        End If

        If Cnt = 3 Then
            Return DualScrPortName
        Else
            Return PortName
        End If
    End Function
    ''' <summary>
    ''' Pushes each net's pressure into the drawing. For component symbols, every PORT reference
    ''' whose PORT_NAME matches a net element gets PortOpParams xdata rewritten as its existing
    ''' first string plus the net pressure. Port symbols get their DesignPressure design property
    ''' set, and connection lines in the net get DesignPressure too. Each write happens only when
    ''' the net pressure does not exceed the rated pressure, which defaults to 1.0E+14 when none is
    ''' stored. Nets without pressure are skipped.
    ''' </summary>
    Public Sub AssignNetPressureToEntities()

        Dim acDocLckObj As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

        Try

            Dim ComponentProp As HyDrawSystem.Properties
            Dim PortParameter As String
            Dim RatedPressure As Double

            For Cnt = 1 To varSymbols.Count

                Dim oEntity As BlockReference = varSymbols.Item(Cnt)

                For Each oNet As NetList In mvarNetLists

                    If Not oNet.NetPressure Is Nothing Then

                        If Not oNet.NetPressure = String.Empty Then

                            For Each NetElt As NetElement In oNet

                                ' Elements are matched to the symbol by hexadecimal handle and
                                ' current ItemID, as in SaveNetInfoInSymbol.
                                If NetElt.ComponentHandle = oEntity.ObjectId.Handle.ToString And
                                                NetElt.ItemID = oSymbolproperty.GetItemID(oEntity.ObjectId) Then

                                    If Not NetElt.ComponentType = "Port" Then

                                        Dim PortBlkTblRecd As BlockTableRecord = acTrans.GetObject(oEntity.BlockTableRecord, OpenMode.ForRead)

                                        Dim BlkTblRecEnum As BlockTableRecordEnumerator = PortBlkTblRecd.GetEnumerator

                                        Do While BlkTblRecEnum.MoveNext

                                            Dim eachObj As DBObject = acTrans.GetObject(BlkTblRecEnum.Current, OpenMode.ForRead)

                                            If TypeOf eachObj Is BlockReference Then

                                                Dim oprtBlk As BlockReference = eachObj

                                                Dim blkName As String = ""

                                                If oprtBlk.IsDynamicBlock Then

                                                    Dim PortDynBlkTblRec As BlockTableRecord = acTrans.GetObject(oprtBlk.DynamicBlockTableRecord, OpenMode.ForRead)

                                                    blkName = PortDynBlkTblRec.Name

                                                Else

                                                    blkName = oprtBlk.Name

                                                End If

                                                If blkName.ToUpperInvariant = "Port".ToUpperInvariant Then

                                                    Dim Valcol As Collection = New Collection
                                                    Dim PortAttCol As AttributeCollection = oprtBlk.AttributeCollection

                                                    For Each objID As ObjectId In PortAttCol

                                                        Try

                                                            Dim PortAttRef As AttributeReference = acTrans.GetObject(objID, OpenMode.ForRead)

                                                            If PortAttRef.Tag.ToUpperInvariant = "PORT_NAME" Then

                                                                If PortAttRef.TextString = NetElt.PortName Then

                                                                    ComponentProp = oSymbolproperty.ReadModelProperties(oEntity)

                                                                    PortParameter = String.Empty

                                                                    RatedPressure = 1.0E+14

                                                                    Dim NetPressure As Double

                                                                    ' Only the first ASCII string of the existing
                                                                    ' PortOpParams data is kept; the rest is replaced by
                                                                    ' the net pressure.
                                                                    Dim rb As ResultBuffer = PortAttRef.GetXDataForApplication("PortOpParams")
                                                                    If Not rb Is Nothing Then
                                                                        Dim lnCtr As Integer = 0

                                                                        For Each val As TypedValue In rb

                                                                            If val.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                                                                If lnCtr = 0 Then
                                                                                    PortParameter = val.Value
                                                                                End If
                                                                                lnCtr += 1
                                                                            End If
                                                                        Next
                                                                    End If

                                                                    If Not oNet.NetPressure = String.Empty Then

                                                                        ' CType parses with the current culture; text that
                                                                        ' does not parse throws, and the surrounding Try
                                                                        ' skips this attribute.
                                                                        NetPressure = CType(oNet.NetPressure, Double)

                                                                    End If

                                                                    If Not ComponentProp Is Nothing Then

                                                                        If Not (ComponentProp("RatedPressure").Value = String.Empty) Then

                                                                            RatedPressure = CType(ComponentProp("RatedPressure").Value, Double)

                                                                        End If

                                                                    End If

                                                                    ' Example: net pressure 210 with rated 250 writes
                                                                    ' the value; with rated 200 the port keeps its old
                                                                    ' data.
                                                                    If NetPressure <= RatedPressure Then

                                                                        oprtBlk.UpgradeOpen()

                                                                        Dim NewBuffer As New ResultBuffer
                                                                        NewBuffer.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "PortOpParams"))
                                                                        NewBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, PortParameter))
                                                                        NewBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, oNet.NetPressure))
                                                                        ' AddXData registers PortOpParams and writes in a
                                                                        ' separate locked transaction.
                                                                        AddXData(PortAttRef.ObjectId, NewBuffer)

                                                                    End If

                                                                End If

                                                            End If

                                                        Catch

                                                        End Try

                                                    Next


                                                End If

                                            End If


                                        Loop
                                    Else
                                        If NetElt.ComponentType = "Port" Then
                                            Try

                                                ComponentProp = oSymbolproperty.ReadModelProperties(oEntity)

                                                Dim DesignValues As HyDrawSystem.Properties = oSymbolproperty.ReadDesignProperties(oEntity)

                                                RatedPressure = 1.0E+14

                                                Dim NetPressure As Double

                                                ' Net pressure is parsed only when design values
                                                ' exist; otherwise it stays 0 and passes the rating
                                                ' test.
                                                If Not DesignValues Is Nothing Then

                                                    If Not oNet.NetPressure = String.Empty Then

                                                        NetPressure = CType(oNet.NetPressure, Double)

                                                    End If

                                                End If

                                                If Not ComponentProp Is Nothing Then

                                                    If Not (ComponentProp("RatedPressure").Value = String.Empty) Then

                                                        RatedPressure = CType(ComponentProp("RatedPressure").Value, Double)

                                                    End If

                                                End If

                                                If NetPressure <= RatedPressure Then

                                                    If Not DesignValues Is Nothing Then

                                                        If Not DesignValues("DesignPressure") Is Nothing Then

                                                            DesignValues("DesignPressure").Value = oNet.NetPressure

                                                        End If

                                                    End If

                                                End If


                                                ' Design properties are saved back whether or not
                                                ' DesignPressure changed.
                                                oSymbolproperty.SaveDesignProperties(oEntity, DesignValues)

                                            Catch

                                            End Try
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If

                Next

            Next

            ' Second pass: connection lines that appear as elements of a net with pressure get the
            ' same rating test against their own model data.
            Dim oConnectionProperties As New HyDrawCAD_Connections.ConnectionProperties(acDoc)

            For Each oNet As NetList In mvarNetLists

                If Not oNet.NetPressure Is Nothing Then

                    If Not oNet.NetPressure = String.Empty Then

                        For Each NetElt As NetElement In oNet

                            For Each oConn As Connection In oConnections.Connections

                                Dim oLine As Polyline = acTrans.GetObject(oConn.ObjectId, OpenMode.ForRead)

                                If oLine.ObjectId.Handle.ToString = NetElt.ComponentHandle Then

                                    Try
                                        Dim ConnProperty As New HyDrawSystem.Connection
                                        oConnectionProperties.ReadData(oLine, ConnProperty)

                                        Dim ConnRatedPressure As Double = 1.0E+14

                                        Dim NetPressure As Double

                                        If Not ConnProperty Is Nothing Then

                                            If Not ConnProperty.ModelData Is Nothing And Not ConnProperty.ModelData("RatedPressure") Is Nothing Then


                                                If Not ConnProperty.ModelData("RatedPressure").Value = String.Empty Then

                                                    ConnRatedPressure = CType(ConnProperty.ModelData("RatedPressure").Value, Double)

                                                End If

                                            End If


                                            If Not ConnProperty.DesignData Is Nothing Then


                                                If Not oNet.NetPressure = String.Empty Then

                                                    NetPressure = CType(oNet.NetPressure, Double)

                                                End If

                                            End If

                                            If NetPressure <= ConnRatedPressure Then

                                                If Not ConnProperty.DesignData Is Nothing Then

                                                    If Not ConnProperty.DesignData("DesignPressure") Is Nothing Then

                                                        ConnProperty.DesignData("DesignPressure").Value = oNet.NetPressure

                                                        ' Writes the single changed design property onto the
                                                        ' line.
                                                        oSymbolproperty.UpadateDesignPropertyValue(oLine, ConnProperty.DesignData("DesignPressure"))

                                                    End If

                                                End If

                                            End If

                                        End If


                                    Catch

                                    End Try

                                End If

                                oLine.Dispose()

                            Next

                        Next

                    End If

                End If

            Next

            acTrans.Commit()

        Catch ex As System.Exception

            acTrans.Abort()
        Finally
            acTrans.Dispose()
            acDocLckObj.Dispose()
        End Try

    End Sub
    ' Add Xdata
    ' Parameters : ObjectId of Entity, ResultBuffer containing XData
    ' Returns    : None
    Public Sub AddXData(ByVal EntityID As ObjectId, ByVal BufferIn As ResultBuffer)

        ' XData under PortOpParams needs the application registered first; AddXDataApp does that
        ' in its own transaction.
        AddXDataApp()

        Dim acDocLckObj As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

        Try

            ' Assigning XData replaces the data stored under the buffer's application name and
            ' leaves other applications' data in place.
            Dim acEntity As Entity = acTrans.GetObject(EntityID, OpenMode.ForWrite)

            acEntity.XData = BufferIn

            acEntity.Dispose()

            acTrans.Commit()

        Catch

            acTrans.Abort()

        Finally

            acTrans.Dispose()
            acDocLckObj.Dispose()

        End Try

    End Sub
    ''' <summary>
    ''' Registers the PortOpParams application once; later calls find it and commit without change.
    ''' </summary>
    Public Sub AddXDataApp()

        Dim acDocLckObj As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

        Try

            Dim acRegAppTbl As RegAppTable

            acRegAppTbl = acDoc.Database.RegAppTableId.GetObject(OpenMode.ForWrite)

            If acRegAppTbl.Has("PortOpParams") = False Then

                Dim acRegAppTblRec As New RegAppTableRecord

                acRegAppTblRec.Name = "PortOpParams"

                acRegAppTbl.Add(acRegAppTblRec)

                acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)

            End If

            acTrans.Commit()

        Catch

            acTrans.Abort()

        Finally

            acTrans.Dispose()
            acDocLckObj.Dispose()

        End Try

    End Sub

End Class
