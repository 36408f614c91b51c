' Finds AutoCAD entities that carry HyDraw data and returns their ObjectIds to the caller. The
' first method loops a nested-entity prompt until the user picks a symbol port or cancels, and
' uses the private GetPortObjId helpers to find a port block inside a symbol's block definition.
' The other methods fetch drawing-wide sets: port symbols and connection polylines (by DXF type
' plus "VESTHyDraw" xdata), entities inside an envelope polygon, and model-space terminators or
' symbols classified through SymbolProperty. Each read runs in its own transaction, and an AutoCAD
' exception aborts it and returns whatever has been collected.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports RenneRo
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_Connections

Partial Public Class CCommand

    ''' <summary>
    ''' Returns True and fills SymbolId and PortBlockObjID once a valid port is picked, or False
    ''' when the prompt ends with any status other than OK. SymbolId may already be overwritten even
    ''' when False is returned after earlier invalid picks.
    ''' </summary>
    Public Shared Function SelectSymbolPort(acDoc As Document,
                                                   ByRef SymbolId As ObjectId,
                                                   ByRef PortBlockObjID As ObjectId,
                                                   Prompt As String,
                                                   Optional AnyOfExternalPort As Boolean = True) As Boolean
        ' select symbol port
        ' input: acDoc - active document
        '           Prompt - selection prompt
        ' output: 
        '           SymbolId - component object
        '           PortBlockObjID - symbol port block object to receive
        ' return value: port is selected or not

        MiscMethods.acedPostCommandPrompt()

        ' isESC records that the prompt ended without a pick, and isOK records that the loop may
        ' stop; together they drive the loop and the return value.
        Dim isESC As Boolean = False
        Dim isOK As Boolean = False

        Dim PP As PromptNestedEntityOptions = New PromptNestedEntityOptions(Prompt)

        ' An invalid pick writes a message and leaves both flags False, so the user is prompted
        ' again until a port is accepted or the prompt is dismissed.
        Do Until isOK OrElse isESC
            PP.AllowNone = False

            Dim PR As PromptNestedEntityResult
            PR = acDoc.Editor.GetNestedEntity(PP)

            If PR.Status = PromptStatus.OK Then
                Dim LanguageManager As New ResManager
                Using Trans As Transaction = acDoc.Database.TransactionManager.StartTransaction
                    Try
                        Dim Conts() As ObjectId
                        ' GetContainers lists the block references that enclose the picked entity,
                        ' innermost first and outermost last; an empty array means the pick was a
                        ' top-level entity, not part of a symbol.
                        Conts = PR.GetContainers

                        If Conts.Count > 0 Then
                            ' The outermost container is taken as the symbol the user clicked on
                            ' in the drawing.
                            SymbolId = Conts(Conts.Length - 1)
                            Dim Port As DBObject = Trans.GetObject(PR.ObjectId, OpenMode.ForRead)
                            Dim blkRef As BlockReference = Nothing
                            ' A picked attribute belongs to the block reference that owns it, so
                            ' that owner is the candidate port; otherwise the innermost container
                            ' holding the picked entity is used.
                            If TypeOf (Port) Is AttributeReference Then
                                blkRef = Trans.GetObject(Port.OwnerId, OpenMode.ForRead)
                            Else
                                blkRef = Trans.GetObject(Conts(0), OpenMode.ForRead)
                            End If
                            Dim blkName As String = ""
                            Dim ExtPort As DBObject = Trans.GetObject(SymbolId, OpenMode.ForRead)


                            ' if selected entity is the symbol port block???
                            If Not blkRef Is Nothing Then
                                ' A dynamic block reference may point to an anonymous block, so
                                ' its name is read from the dynamic block definition to match the
                                ' port block name.
                                If blkRef.IsDynamicBlock Then
                                    Dim dblk As BlockTableRecord

                                    dblk = Trans.GetObject(blkRef.DynamicBlockTableRecord,
                                                            OpenMode.ForRead)
                                    blkName = dblk.Name
                                Else
                                    blkName = blkRef.Name
                                End If

                                ' yes...
                                If blkName.ToUpperInvariant() = SymbolPortBlockName Then
                                    ' if select port block, then return it
                                    isOK = True
                                    ' A direct hit on a port block returns that block reference
                                    ' itself, whatever the value of AnyOfExternalPort.
                                    PortBlockObjID = blkRef.ObjectId
                                Else
                                    ' if AnyOfExternalPort is TRUE it means that any of port is acceptable
                                    If AnyOfExternalPort Then
                                        ' When AnyOfExternalPort is False and the block is not the
                                        ' port block, nothing is reported, and the loop simply
                                        ' prompts again.
                                        Dim jig As New SymbolProperty(acDoc)
                                        ' Accepting a port symbol returns the first port block
                                        ' found inside that symbol's definition, not the clicked
                                        ' block reference.
                                        If jig.IsPortSymbol(blkRef) Then
                                            ' if any symbol port is acceptable then...
                                            ' return port of other symbol
                                            PortBlockObjID = GetPortObjId(Trans, blkRef)
                                            isOK = True
                                        Else
                                            ' If not it means selected object is not symbol port
                                            ' then...
                                            acDoc.Editor.WriteMessage(LanguageManager.GetString("InvalidSelection"))
                                        End If
                                    End If
                                End If
                            Else
                                ' if selected object is not external port of a symbol
                                ' then...
                                acDoc.Editor.WriteMessage(LanguageManager.GetString("InvalidSelection"))
                            End If

                        Else
                            ' if selected object doesn't have parent entity, that is it is not a component 
                            acDoc.Editor.WriteMessage(LanguageManager.GetString("InvalidSelection"))
                        End If

                        ' The transaction only reads objects, so it is committed on every path
                        ' that raises no AutoCAD exception.
                        Trans.Commit()

                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        ' After an AutoCAD exception the flags are unchanged, so the loop prompts
                        ' again; other exception types leave the method.
                        Trans.Abort()
                    End Try
                End Using
                LanguageManager = Nothing
            Else
                ' if PromtResult = False it means that its status is cancel 
                ' because nested port selection doesn't support window selection
                ' then...
                isESC = True
                ' isOK is also set here only to end the loop; the return value depends on isESC
                ' alone.
                isOK = True
            End If

            acDoc.Editor.WriteMessage(vbNewLine)
        Loop

        MiscMethods.acedPostCommandPrompt()

        ' True only when the loop ended through an accepted port.
        Return (isESC = False)

    End Function

    ''' <summary>
    ''' Walks the symbol's block definition and returns the first nested block reference whose name,
    ''' upper-cased, equals SymbolPortBlockName; if none matches, the default ObjectId (Null) is
    ''' returned.
    ''' </summary>
    Private Shared Function GetPortObjId(ByVal acTrans As Transaction, blkRef As BlockReference) As ObjectId
        ' return port of a symbol
        ' input: blkRef - block reference which is symbol
        ' output: ObjId - port object ID to get

        Dim ObjId As ObjectId

        ' The id comes from the block definition, so it names an entity shared by every reference
        ' of that block rather than one in the drawing.
        Dim acBlkTblRcd As BlockTableRecord = acTrans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead)
        Dim Benum As BlockTableRecordEnumerator = acBlkTblRcd.GetEnumerator
        Dim blkName As String = ""

        ' we will return first port block is found and returns to caller
        Do While Benum.MoveNext()
            Dim acObj As DBObject = acTrans.GetObject(Benum.Current, OpenMode.ForRead)
            If TypeOf (acObj) Is BlockReference Then
                Dim acBlkRef As BlockReference = acObj
                If acBlkRef.IsDynamicBlock Then
                    Dim dblk As BlockTableRecord
                    dblk = acTrans.GetObject(acBlkRef.DynamicBlockTableRecord, OpenMode.ForRead)
                    blkName = dblk.Name
                Else
                    blkName = acBlkRef.Name
                End If

                If blkName.ToUpperInvariant() = SymbolPortBlockName Then
                    ObjId = acObj.ObjectId
                    Exit Do
                End If
            End If
        Loop

        Return ObjId
    End Function

    ''' <summary>
    ''' Like the overload above, but it returns the matching port block only when its handle also
    ''' matches PortHandle.
    ''' </summary>
    Private Shared Function GetPortObjId(ByVal acTrans As Transaction, blkRef As BlockReference, PortHandle As String) As ObjectId
        ' return port of a symbol by searching the port define in a netlist
        ' input: blkRef - block reference which is symbol
        '           PortHandle - netlist 
        ' output: ObjId - port object ID to get

        Dim ObjId As ObjectId

        Dim acBlkTblRcd As BlockTableRecord = acTrans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead)
        Dim Benum As BlockTableRecordEnumerator = acBlkTblRcd.GetEnumerator
        Dim blkName As String = ""

        ' we will return first port block is found and returns to caller
        Do While Benum.MoveNext()
            Dim acObj As DBObject = acTrans.GetObject(Benum.Current, OpenMode.ForRead)
            If TypeOf (acObj) Is BlockReference Then
                Dim acBlkRef As BlockReference = acObj
                If acBlkRef.IsDynamicBlock Then
                    Dim dblk As BlockTableRecord
                    dblk = acTrans.GetObject(acBlkRef.DynamicBlockTableRecord, OpenMode.ForRead)
                    blkName = dblk.Name
                Else
                    blkName = acBlkRef.Name
                End If

                If blkName.ToUpperInvariant() = SymbolPortBlockName Then
                    Dim blkHandle As Handle
                    blkHandle = acObj.Handle
                    Dim handleValue As Long = blkHandle.Value
                    ' The handle value is compared as decimal text: a handle whose value is hex
                    ' 1A3 gives Long 419 and text "419", so PortHandle must be written in decimal,
                    ' not in hex.
                    If handleValue.ToString = PortHandle Then
                        ObjId = acObj.ObjectId
                        Exit Do
                    End If
                End If
            End If
        Loop

        Return ObjId
    End Function

    ''' <summary>
    ''' Returns the ids of all block references that carry "VESTHyDraw" xdata and pass IsPortSymbol;
    ''' the collection is empty when nothing matches or the read fails.
    ''' </summary>
    Public Shared Function SelectAllPorts(acDoc As Document) As ObjectIdCollection
        Dim PortList As New ObjectIdCollection()

        ' Select all port symbols
        Dim acTypValAr(1) As TypedValue
        ' The filter keeps only INSERT entities (block references) that carry xdata registered
        ' under the "VESTHyDraw" application name; both conditions must hold.
        acTypValAr.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 0)
        acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDraw"), 1)
        Dim acSelFtr As New SelectionFilter(acTypValAr)

        Dim acSSPrompt As PromptSelectionResult = acDoc.Editor.SelectAll(acSelFtr)
        ' Value is read before the status check; it is read again after the status is confirmed
        ' OK.
        Dim SelectionSet As SelectionSet = acSSPrompt.Value

        If acSSPrompt.Status = PromptStatus.OK Then
            Dim jig As New SymbolProperty(acDoc)

            SelectionSet = acSSPrompt.Value
            If Not SelectionSet Is Nothing Then


                Dim SSObjs() As ObjectId = SelectionSet.GetObjectIds()

                If SSObjs.Count > 0 Then
                    Using acTrans As OpenCloseTransaction = acDoc.Database.TransactionManager.StartOpenCloseTransaction()
                        Try

                            For Each objID As ObjectId In SSObjs
                                ' The filter already limits the set to INSERT entities, and the
                                ' type test guards the cast before IsPortSymbol is called.
                                Dim acEnt As DBObject = acTrans.GetObject(objID, OpenMode.ForRead)
                                If TypeOf (acEnt) Is BlockReference Then
                                    Dim blkRef As BlockReference = acEnt
                                    If jig.IsPortSymbol(blkRef) Then
                                        ' add to port list
                                        PortList.Add(acEnt.ObjectId)
                                    End If
                                End If
                                acEnt.Dispose()
                            Next

                            acTrans.Commit()

                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            ' An AutoCAD exception partway through the loop keeps the ports added
                            ' so far in the returned list.
                            acTrans.Abort()
                        End Try
                    End Using
                End If

            End If

            jig = Nothing
        End If

        Return PortList
    End Function

    ''' <summary>
    ''' Lets the user pick any entities with no filtering and returns their ids. A cancelled prompt
    ''' returns Nothing, and other non-OK statuses return an empty collection, so callers must
    ''' handle both.
    ''' </summary>
    Public Shared Function SelectSymbolsForeFAST(ByVal acDoc As Document) As ObjectIdCollection
        ' select all components
        ' input: acDoc - active document
        ' return value: select symbols

        Dim ComponentList As New ObjectIdCollection

        Dim Res As PromptSelectionResult
        Dim LanguageManager As New ResManager
        Dim selOption As New PromptSelectionOptions

        selOption.MessageForAdding = LanguageManager.GetString("SelectSymbolsAndConnections")
        Res = acDoc.Editor.GetSelection(selOption)

        If Res.Status = PromptStatus.OK Then
            Dim SelectionSet As SelectionSet = Res.Value
            Dim ObjId As ObjectId()

            ObjId = SelectionSet.GetObjectIds()
            For Each SelectedID As ObjectId In ObjId
                ComponentList.Add(SelectedID)
            Next

            ' An OK status with no ids only prints a message; the empty collection is still
            ' returned.
            If ComponentList.Count = 0 Then
                acDoc.Editor.WriteMessage(LanguageManager.GetString("InvalidSelection") & vbNewLine)
            End If
        ElseIf Res.Status = PromptStatus.Cancel Then
            Return Nothing
        End If
        LanguageManager = Nothing

        Return ComponentList
    End Function

    ''' <summary>
    ''' Hands the symbol id to Connections.GetConnectedConnections and returns its dictionary keyed
    ''' by connection ObjectId.
    ''' </summary>
    Public Shared Function GetConnectedLines(ByVal acDocument As Document,
                                              SymbolObjID As ObjectId) As Dictionary(Of ObjectId, String)
        ' select all connected lines related to symbol
        ' input: SymbolObjID - component object ID
        ' return value: connected lines related to component

        Dim Connections As New Connections(acDocument)
        Dim ListOfConnection As New Dictionary(Of ObjectId, String)
        ' The dictionary created above is replaced by the one returned here.
        ListOfConnection = Connections.GetConnectedConnections(SymbolObjID)
        Connections = Nothing

        Return ListOfConnection
    End Function

    ''' <summary>
    ''' Passes only the polyline's ObjectId to ModifyConnection.ChangeToRightAngleConnection.
    ''' </summary>
    Public Shared Sub ChangeToRightAngleConnections(ByVal acDocument As Document, acPoly As Polyline)
        Dim ModifyConn As New ModifyConnection
        ModifyConn.ChangeToRightAngleConnection(acPoly.ObjectId)
        ModifyConn = Nothing
    End Sub

    ''' <summary>
    ''' An instance method, unlike its neighbours, that calls ReadConnections for its effect on the
    ''' document and returns nothing.
    ''' </summary>
    Public Sub UpdateConnection(ByVal acDocument As Document)
        Dim Connections As New Connections(acDocument)
        Connections.ReadConnections()
        Connections = Nothing
    End Sub

    ''' <summary>
    ''' Returns every lightweight polyline in the drawing that carries "VESTHyDraw" xdata, or an
    ''' empty collection when none match.
    ''' </summary>
    Public Shared Function SelectAllHyDrawConnectionLines(ByVal acDocument As Document) As ObjectIdCollection
        ' select all hydraw connection line
        ' input:    acDocument - current active document
        ' output:   select all connections

        Dim LineList As New ObjectIdCollection

        Dim acTypValAr(1) As TypedValue
        ' LWPOLYLINE is the DXF type of the Polyline class, so these ids can be opened as
        ' Polyline.
        acTypValAr.SetValue(New TypedValue(DxfCode.Start, "LWPOLYLINE"), 0)
        acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDraw"), 1)

        'Assign the filter criteria to a SelectionFilter object
        Dim acSelFtr As New SelectionFilter(acTypValAr)
        Dim Res As PromptSelectionResult
        Dim SS As SelectionSet

        'Request for objects to be selected in the drawing area
        Res = acDocument.Editor.SelectAll(acSelFtr)
        SS = Res.Value
        If Res.Status = PromptStatus.OK Then
            SS = Res.Value
            If Not SS Is Nothing Then
                Dim SSObjs() As ObjectId = SS.GetObjectIds()
                For Each objID As ObjectId In SSObjs
                    LineList.Add(objID)
                Next
            End If
        End If

        Return LineList
    End Function

    ''' <summary>
    ''' Returns HyDraw connection polylines that lie inside or cross the polygon formed by the
    ''' envelope's first four vertices.
    ''' </summary>
    Public Function SelectAllHyDrawConnectionLinesForEnv(ByVal acDocument As Document, ByVal Env As Polyline) As ObjectIdCollection
        Dim LineList As New ObjectIdCollection

        Dim acTypValAr(1) As TypedValue
        acTypValAr.SetValue(New TypedValue(DxfCode.Start, "LWPOLYLINE"), 0)
        acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDraw"), 1)

        Dim ResBuffer As System.IntPtr = Nothing
        Dim acEntPtr As System.IntPtr = Nothing

        'Assign the filter criteria to a SelectionFilter object
        Dim acSelFtr As New SelectionFilter(acTypValAr)
        Dim Res As PromptSelectionResult
        Dim SS As SelectionSet

        Dim PointA As Autodesk.AutoCAD.Geometry.Point3d
        Dim PointB As Autodesk.AutoCAD.Geometry.Point3d
        Dim PointC As Autodesk.AutoCAD.Geometry.Point3d
        Dim PointD As Autodesk.AutoCAD.Geometry.Point3d
        Dim Points As Autodesk.AutoCAD.Geometry.Point3dCollection

        ' Env needs at least four vertices, or GetPoint2dAt throws; any later vertices are
        ' ignored, and Z is set to 0. For example, a rectangle at (0,0),(10,0),(10,5),(0,5) gives
        ' that same 10-by-5 selection polygon.
        PointA = New Autodesk.AutoCAD.Geometry.Point3d(Env.GetPoint2dAt(0).X, Env.GetPoint2dAt(0).Y, 0)
        PointB = New Autodesk.AutoCAD.Geometry.Point3d(Env.GetPoint2dAt(1).X, Env.GetPoint2dAt(1).Y, 0)
        PointC = New Autodesk.AutoCAD.Geometry.Point3d(Env.GetPoint2dAt(2).X, Env.GetPoint2dAt(2).Y, 0)
        PointD = New Autodesk.AutoCAD.Geometry.Point3d(Env.GetPoint2dAt(3).X, Env.GetPoint2dAt(3).Y, 0)

        Points = New Autodesk.AutoCAD.Geometry.Point3dCollection
        Points.Add(PointA)
        Points.Add(PointB)
        Points.Add(PointC)
        Points.Add(PointD)

        ' A crossing selection also takes lines that only partly overlap the polygon, not just
        ' those fully inside it.
        Res = acDocument.Editor.SelectCrossingPolygon(Points, acSelFtr)
        SS = Res.Value

        If Res.Status = PromptStatus.OK Then
            SS = Res.Value

            If Not SS Is Nothing Then
                Dim SSObjs As ObjectId() = SS.GetObjectIds()
                If SSObjs.Count > 0 Then
                    Using acTrans As Transaction = acDocument.Database.TransactionManager.StartTransaction()
                        Try
                            For Each objID As ObjectId In SSObjs
                                LineList.Add(objID)
                            Next
                            acTrans.Commit()
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            acTrans.Abort()
                        End Try
                    End Using
                End If
            End If
        End If

        Return LineList
    End Function

    ''' <summary>
    ''' Scans only the model-space record, tests each block reference with IsHyDrawTerminator, and
    ''' returns the ids that pass.
    ''' </summary>
    Public Shared Function SelectAllTerminators(ByVal acDoc As Document) As ObjectIdCollection
        ' select all terminator
        ' input: acDoc - active document
        ' return value: select symbols

        Dim TerminatorList As New ObjectIdCollection()

        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
            Try
                Dim HyDrawSymbol As New SymbolProperty(acDoc)
                Dim acCurDb As Database = acDoc.Database
                Dim AcBlkTbl As BlockTable = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRcd As BlockTableRecord = acTrans.GetObject(AcBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                Dim Benum As BlockTableRecordEnumerator = acBlkTblRcd.GetEnumerator()

                ' Every model-space entity is opened for read; only block references go on to the
                ' terminator test.
                While Benum.MoveNext()
                    Dim acObj As DBObject = acTrans.GetObject(Benum.Current, OpenMode.ForRead)
                    If TypeOf (acObj) Is BlockReference Then
                        Dim IsValid As Boolean = HyDrawSymbol.IsHyDrawTerminator(acObj)
                        If IsValid Then
                            TerminatorList.Add(acObj.ObjectId)
                        End If
                    End If
                End While

                HyDrawSymbol = Nothing
                acTrans.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' On an AutoCAD exception the terminators found so far are still returned.
                acTrans.Abort()
            End Try
        End Using

        Return TerminatorList
    End Function


    ''' <summary>
    ''' Scans model space and sorts entities by type and SymbolProperty tests, keeping each category
    ''' only when its flag is True. For example, with IncludePorts False, a block reference that
    ''' passes IsValidSymbol and IsPortSymbol is skipped, while a valid non-port block reference is
    ''' added as a component.
    ''' </summary>
    Public Shared Function SelectAllSymbols(ByVal acDoc As Document,
                                            Optional IncludeComponent As Boolean = True,
                                            Optional IncludePorts As Boolean = True,
                                            Optional IncludeEnvelope As Boolean = True,
                                            Optional IncludeHyDrawConnection As Boolean = True) As ObjectIdCollection
        ' select all required symbols
        ' input: acDoc - active document
        ' return value: select symbols

        Dim SymbolList As New ObjectIdCollection()

        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
            Try
                Dim HyDrawSymbol As New SymbolProperty(acDoc)
                Dim acCurDb As Database = acDoc.Database
                Dim AcBlkTbl As BlockTable = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRcd As BlockTableRecord = acTrans.GetObject(AcBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                Dim Benum As BlockTableRecordEnumerator = acBlkTblRcd.GetEnumerator()

                While Benum.MoveNext()
                    Dim acObj As DBObject = acTrans.GetObject(Benum.Current, OpenMode.ForRead)
                    If TypeOf (acObj) Is BlockReference Then
                        ' IsValidSymbol must pass first; IsPortSymbol then decides whether the
                        ' reference counts as a port or a component.
                        Dim IsValid As Boolean = HyDrawSymbol.IsValidSymbol(acObj)
                        If IsValid Then
                            Dim PortSymbol As Boolean = HyDrawSymbol.IsPortSymbol(acObj)
                            If PortSymbol Then
                                ' if include ports then
                                If IncludePorts Then
                                    SymbolList.Add(acObj.ObjectId)
                                End If
                            Else
                                ' if include component then
                                If IncludeComponent Then
                                    SymbolList.Add(acObj.ObjectId)
                                End If
                            End If

                        End If
                    ElseIf TypeOf (acObj) Is Polyline Then

                        ' The connector test and the envelope test are made independently, so a
                        ' polyline is judged by each flag on its own.
                        Dim IsValid As Boolean
                        If IncludeHyDrawConnection Then
                            IsValid = HyDrawSymbol.IsHyDrawConnector(acObj)
                            If IsValid Then
                                SymbolList.Add(acObj.ObjectId)
                            End If
                        End If

                        If IncludeEnvelope AndAlso HyDrawSymbol.IsEnvelope(acObj) Then
                            SymbolList.Add(acObj.ObjectId)
                        End If

                    ElseIf TypeOf (acObj) Is Arc Then

                        ' Arcs get no HyDraw test: every model-space arc is added whenever
                        ' IncludeHyDrawConnection is True.
                        If IncludeHyDrawConnection Then
                            SymbolList.Add(acObj.ObjectId)
                        End If

                    End If
                End While

                HyDrawSymbol = Nothing
                acTrans.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' An AutoCAD exception aborts the read, and the ids gathered up to that point are
                ' returned.
                acTrans.Abort()
            End Try
        End Using

        Return SymbolList
    End Function

End Class
