' Rotates the selected schematic symbols by a quarter turn in the active drawing, and holds
' geometry helpers used around that rotation. RotateLeft and RotateRight take the pick-first
' selection or prompt for one, then pass the ids to RotateSymbols with +90 or -90 degrees.
' RotateSymbols does all its edits in one transaction under a document lock. It rotates each block
' reference on its own, or rotates a stacked group member by member. The other helpers find port
' sub-blocks inside a symbol's definition as world points, shift points by a port offset,
' counter-rotate orifice attributes about the insertion point, and find a nested design-note
' block.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Imports RenneRo

Partial Public Class CCommand

    'Checks for the Rotate Left
    <CommandMethod("RotateLeft", CommandFlags.UsePickSet)> Public Sub RotateLeft()
        ' The active document is kept in the acDoc field, so the selection helpers and the new
        ' CCommand both act on the document that issued the command.
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ent As New ResManager
        Dim oCCommand As New HyDrawCAD_CommonFunction.CCommand(acDoc)
        ' Starts from the pick-first set that the UsePickSet flag keeps available. A null result
        ' ends the command with nothing rotated.
        Dim SymbolsObjID As ObjectIdCollection = SelectSymbolsPortConnectionLinesWithActiveSelection(acDoc, True, True, False, False, False, ent.GetString("SelectSymbols"))
        If Not SymbolsObjID Is Nothing Then
            If SymbolsObjID.Count > 0 Then
                ' A left turn passes +90 degrees. RotateRight is identical except that it passes
                ' -90.
                oCCommand.RotateSymbols(SymbolsObjID, 90)
            Else
                ' A collection that is empty but not null means nothing was preselected. The user
                ' is prompted, and the same collection is rotated only when SelectSymbols returns
                ' True.
                If SelectSymbols(acDoc, SymbolsObjID, False) Then
                    oCCommand.RotateSymbols(SymbolsObjID, 90)
                End If
            End If
        End If
        ent = Nothing
    End Sub

    'Checks for the Rotate Right
    <CommandMethod("RotateRight", CommandFlags.UsePickSet)> Public Sub RotateRight()
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ent As New ResManager
        Dim oCCommand As New HyDrawCAD_CommonFunction.CCommand(acDoc)
        Dim SymbolsObjID As ObjectIdCollection = SelectSymbolsPortConnectionLinesWithActiveSelection(acDoc, True, True, False, False, False, ent.GetString("SelectSymbols"))
        If Not SymbolsObjID Is Nothing Then
            If SymbolsObjID.Count > 0 Then
                oCCommand.RotateSymbols(SymbolsObjID, -90)
            Else
                If SelectSymbols(acDoc, SymbolsObjID, False) Then
                    oCCommand.RotateSymbols(SymbolsObjID, -90)
                End If
            End If
        End If
        ent = Nothing
    End Sub

    ''' <summary>
    ''' All symbols share one transaction, so either every rotation is committed or none is.
    ''' RotationAngle is in degrees and is handed unchanged to RotateSingleSymbol.
    ''' </summary>
    Public Sub RotateSymbols(ByVal SymbolsObjID As ObjectIdCollection, ByVal RotationAngle As Double)
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            ' The lock is taken because the command may be run from a context where the document
            ' is not already locked for writing.
            Using docLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
                Try
                    ' The drawing settings are read once per call and shared by every
                    ' RotateSingleSymbol call below.
                    Dim _UnitDrawing As HyDrawCAD2021_Utility.Settings = HyDrawCAD2021_Utility.CUtility.ReadData(acDoc)
                    ' Holds the ids of stack members already rotated, so that a stack is turned
                    ' only once even when several of its members were selected.
                    Dim OrifaceBlockID As New ObjectIdCollection
                    Dim oEntity As Entity
                    Dim StackCount As Integer
                    For Each SymbolID As ObjectId In SymbolsObjID
                        ' Every id is opened for write, but entities that are not block references
                        ' are passed over without change.
                        oEntity = acTrans.GetObject(SymbolID, OpenMode.ForWrite)
                        If TypeOf oEntity Is BlockReference Then
                            If IsStacked(oEntity.ObjectId) Then
                                Dim LineObjID As New ObjectIdCollection
                                ' For example, if stacked symbols A, B and C are all selected, A's
                                ' pass rotates all three and records them. When B and C come up,
                                ' they are skipped here.
                                If Not OrifaceBlockID.Contains(SymbolID) Then
                                    If IsStackedSymbols(SymbolID, LineObjID, StackCount) Then
                                        For Each ILineObjID As ObjectId In LineObjID
                                            oEntity = acTrans.GetObject(ILineObjID, OpenMode.ForWrite)
                                            ' The True flag tells RotateSingleSymbol that the
                                            ' entity is part of a stack. Unstacked symbols below
                                            ' pass False.
                                            RotateSingleSymbol(acTrans, oEntity, _UnitDrawing, RotationAngle, True)
                                            OrifaceBlockID.Add(ILineObjID)
                                        Next
                                    End If
                                End If
                            Else
                                RotateSingleSymbol(acTrans, oEntity, _UnitDrawing, RotationAngle, False)
                            End If
                        End If
                    Next
                    ' The commit runs only after every symbol has been handled.
                    acTrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' Only AutoCAD runtime errors are caught here. The transaction is aborted and
                    ' the error rethrown, so the caller sees the failure. Any other exception ends
                    ' the Using block, and the uncommitted transaction is disposed without commit.
                    acTrans.Abort()
                    Throw
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Turns the attributes of an orifice block about its insertion point, keeps each text at its
    ''' current angle, and then moves the linked balloons by the distance the ITEM# attribute
    ''' travelled.
    ''' </summary>
    Private Sub NewOrificeRotate(ByVal oRfBlk As BlockReference, ByVal otrans As Transaction, ByVal RotationAngle As Double)
        Dim OldItemPosition As Point3d
        Dim NewItemPosition As Point3d
        oRfBlk.UpgradeOpen()
        If oRfBlk IsNot Nothing Then
            ' The ITEM# position is captured before any attribute moves, so the balloon shift can
            ' be measured from it afterwards.
            OldItemPosition = Me.ItemIDBefPos(oRfBlk, otrans)
            Dim oAttCol As AttributeCollection = oRfBlk.AttributeCollection
            Dim ohAtt As Entity
            Dim oDic As New Dictionary(Of String, Point3d)
            For Each objID As ObjectId In oAttCol
                ohAtt = otrans.GetObject(objID, OpenMode.ForRead)
                If TypeOf ohAtt Is AttributeReference Then
                    Dim oAttRef As AttributeReference = ohAtt
                    Dim eAttRef As Extents3d = New Extents3d()
                    ' If the extents cannot be computed, eAttRef stays as an empty Extents3d, and
                    ' that value is what GetLocationAfterReset receives.
                    Try
                        eAttRef = oAttRef.GeometricExtents
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    End Try
                    oAttRef.UpgradeOpen()
                    Dim oExt As Extents3d = Nothing
                    oExt = oRfBlk.GeometryExtentsBestFit()
                    Dim oMaxPt As Point3d = oExt.MaxPoint
                    oExt = oRfBlk.GeometryExtentsBestFit()
                    Dim oMinPt As Point3d = oExt.MinPoint
                    ' Converts degrees to radians. For example, -90 gives -π/2 ≈ -1.5708.
                    Dim RotationRadians As Double = (Math.PI / 180) * RotationAngle
                    ' TransformBy below adds RotationRadians to the text rotation, so subtracting
                    ' it first keeps the angle unchanged. For example, at -90 a rotation of 0
                    ' becomes π/2 here and returns to 0 after the transform.
                    oAttRef.Rotation = oAttRef.Rotation - RotationRadians
                    ' The position is corrected from the change between the extents before and
                    ' after the angle change, so the text does not jump when its rotation is
                    ' reset.
                    oAttRef.Position = GetLocationAfterReset(oAttRef.Position, eAttRef, oAttRef.GeometricExtents)
                    ' The rotation is about the block's insertion point.
                    Dim oMatrix As Matrix3d = Matrix3d.Rotation(RotationRadians, New Vector3d(0, 0, 1), oRfBlk.Position)
                    oAttRef.TransformBy(oMatrix)
                    ' If no attribute is tagged ITEM#, NewItemPosition keeps the default Point3d,
                    ' which is the origin.
                    If oAttRef.Tag = "ITEM#" Then
                        NewItemPosition = oAttRef.Position
                    End If
                    oAttRef.DowngradeOpen()
                End If
            Next

            Dim oEntSymbol As Entity = otrans.GetObject(oRfBlk.ObjectId, OpenMode.ForRead)
            ' The displacement is the vector from the old ITEM# position to the new one, so the
            ' balloons travel exactly as far as the item label did.
            Dim oMat As Matrix3d = Matrix3d.Displacement(OldItemPosition.GetVectorTo(NewItemPosition))

            Dim oSP As New HyDrawCAD_InsertSymbol.SymbolProperty(acDoc)
            oSP.RelocateBalloons(oEntSymbol, oMat, otrans, False)
            oSP = Nothing
        End If
        oRfBlk.DowngradeOpen()
    End Sub

    ''' <summary>
    ''' Gives the absolute distance between two points along the axis that matches the port side: Y
    ''' for TOP and BOTTOM, X for LEFT and RIGHT. For example, CPoint.Y = 10 and
    ''' OldPortpositionForOrifice.Y = 7.5 give 2.5 for TOP or BOTTOM. Any other alignment returns 0.
    ''' </summary>
    Private Function GetTolerance(ByVal OldPortpositionForOrifice As Point3d, ByVal CPoint As Point3d, ByVal PortAlignment As String) As Double
        Dim Tolerance As Double
        If PortAlignment.ToUpperInvariant = "TOP" Then
            Tolerance = Math.Abs(CPoint.Y - OldPortpositionForOrifice.Y)
        ElseIf PortAlignment.ToUpperInvariant = "BOTTOM" Then
            Tolerance = Math.Abs(OldPortpositionForOrifice.Y - CPoint.Y)
        ElseIf PortAlignment.ToUpperInvariant = "LEFT" Then
            Tolerance = Math.Abs(OldPortpositionForOrifice.X - CPoint.X)
        ElseIf PortAlignment.ToUpperInvariant = "RIGHT" Then
            Tolerance = Math.Abs(CPoint.X - OldPortpositionForOrifice.X)
        Else
        End If
        Return Tolerance
    End Function

    ''' <summary>
    ''' Shifts Opt by oDist along the axis across the old port side. The direction of the shift
    ''' flips between the 90-degree case and every other angle. For example, Opt (5,5,0), TOP, 90
    ''' and oDist 2 give (3,5,0), while -90 gives (7,5,0). An alignment it does not recognise
    ''' returns the default Point3d.
    ''' </summary>
    Private Function GetUpdatedTolerance(ByVal Opt As Point3d, ByVal OldPortAlignment As String, ByVal RotationAngle As Double, ByVal oDist As Double) As Point3d
        Dim UpdatedPoint As Point3d
        ' Only an exact 90 takes this branch. Every other value, including -90, uses the mirrored
        ' offsets below.
        If RotationAngle = 90.0 Then
            If OldPortAlignment.ToUpperInvariant = "TOP" Then
                Dim NewOne As New Point3d(Opt.X - oDist, Opt.Y, Opt.Z)
                UpdatedPoint = NewOne
            ElseIf OldPortAlignment.ToUpperInvariant = "BOTTOM" Then
                Dim NewOne As New Point3d(Opt.X + oDist, Opt.Y, Opt.Z)
                UpdatedPoint = NewOne
            ElseIf OldPortAlignment.ToUpperInvariant = "LEFT" Then
                Dim NewOne As New Point3d(Opt.X, Opt.Y - oDist, Opt.Z)
                UpdatedPoint = NewOne
            ElseIf OldPortAlignment.ToUpperInvariant = "RIGHT" Then
                Dim NewOne As New Point3d(Opt.X, Opt.Y + oDist, Opt.Z)
                UpdatedPoint = NewOne
            Else
            End If
        Else
            If OldPortAlignment.ToUpperInvariant = "TOP" Then
                Dim NewOne As New Point3d(Opt.X + oDist, Opt.Y, Opt.Z)
                UpdatedPoint = NewOne
            ElseIf OldPortAlignment.ToUpperInvariant = "BOTTOM" Then
                Dim NewOne As New Point3d(Opt.X - oDist, Opt.Y, Opt.Z)
                UpdatedPoint = NewOne
            ElseIf OldPortAlignment.ToUpperInvariant = "LEFT" Then
                Dim NewOne As New Point3d(Opt.X, Opt.Y + oDist, Opt.Z)
                UpdatedPoint = NewOne
            ElseIf OldPortAlignment.ToUpperInvariant = "RIGHT" Then
                Dim NewOne As New Point3d(Opt.X, Opt.Y - oDist, Opt.Z)
                UpdatedPoint = NewOne
            Else
            End If
        End If
        Return UpdatedPoint
    End Function

    ''' <summary>
    ''' Searches the symbol's block definition for port sub-blocks and returns, in world
    ''' coordinates, the one nearest the orifice. Through Alignment it reports which side of that
    ''' port the orifice lies on.
    ''' </summary>
    Private Function GetPortPosition(ByVal trans As Transaction, ByVal blkref As BlockReference, ByVal Orfblkref As BlockReference,
                                     ByRef Alignment As String) As Point3d
        Dim PortPosition As Point3d
        Dim OriginalOrificePosition As Point3d = Orfblkref.Position
        Dim blockTableRecord1 As BlockTableRecord = trans.GetObject(blkref.BlockTableRecord, OpenMode.ForRead)
        Dim btrEnum As BlockTableRecordEnumerator = blockTableRecord1.GetEnumerator()
        Dim Closest As Double = 0

        While btrEnum.MoveNext()
            Dim ent As DBObject = trans.GetObject(btrEnum.Current, OpenMode.ForRead)
            If TypeOf ent Is BlockReference Then
                Dim blkRef1 As BlockReference = ent
                Dim blkrefName As String = ""
                'Checks whether the block is dynamic
                If blkRef1.IsDynamicBlock Then
                    Dim dynTblRecord As BlockTableRecord =
                                trans.GetObject(blkRef1.DynamicBlockTableRecord,
                                OpenMode.ForRead)
                    blkrefName = dynTblRecord.Name
                Else
                    blkrefName = blkRef1.Name
                End If
                ' The name is uppercased before the comparison, so a match needs
                ' SymbolPortBlockName to be held in upper case.
                If blkrefName.ToUpperInvariant = SymbolPortBlockName Then
                    Dim PortTemp As Point3d = blkRef1.Position
                    ' The port position is stored in block-definition space. The parent's
                    ' BlockTransform moves it into the drawing's coordinates before any distance
                    ' is measured.
                    Dim PortLeader As Point3d = PortTemp.TransformBy(blkref.BlockTransform)
                    ' Closest at 0 marks that no port has been found yet, so the first port found
                    ' is always taken as the starting candidate.
                    If Closest = 0 Then
                        Closest = PortLeader.DistanceTo(Orfblkref.Position)
                        PortPosition = PortLeader
                    End If
                    If PortLeader.DistanceTo(Orfblkref.Position) < Closest Then
                        PortPosition = PortLeader
                        Closest = PortLeader.DistanceTo(Orfblkref.Position)
                    End If
                End If
            End If
        End While
        ' A horizontal gap under 0.1 counts as vertical alignment. For example, orifice (10,20)
        ' and port (10.05,15) give a gap of 0.05, and the port lies below, so the result is TOP.
        ' If no port is found, the comparison is made against the origin.
        If Math.Abs(OriginalOrificePosition.X - PortPosition.X) < 0.1 Then
            If PortPosition.Y < OriginalOrificePosition.Y Then
                Alignment = "TOP"
                GetPortPosition = PortPosition
                Exit Function
            Else
                Alignment = "BOTTOM"
                GetPortPosition = PortPosition
                Exit Function
            End If
        Else
            If PortPosition.X < OriginalOrificePosition.X Then
                Alignment = "RIGHT"
                GetPortPosition = PortPosition
                Exit Function
            Else
                Alignment = "LEFT"
                GetPortPosition = PortPosition
                Exit Function
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns one port of the symbol in world coordinates. For port symbols, the INT-typed port is
    ''' used unless the port-direction step below picks one of the first two ports. For other
    ''' symbols, the port whose shape name is "1" is used.
    ''' </summary>
    Private Function GetOnlyPortPosition(ByVal trans As Transaction, ByVal blkref As BlockReference) As Point3d
        Dim PNT1, PNT2 As Point3d
        Dim CatchAnyPort As Boolean = oSymbolProperty.IsPortSymbol(blkref)
        Dim blockTableRecord1 As BlockTableRecord = trans.GetObject(blkref.BlockTableRecord, OpenMode.ForRead)
        Dim btrEnum As BlockTableRecordEnumerator = blockTableRecord1.GetEnumerator()
        Dim AttRef As AttributeReference
        Dim oPortPositions As New Dictionary(Of ObjectId, Point3d)
        Dim oPortPosition As Point3d = Point3d.Origin

        While btrEnum.MoveNext()
            Dim ent As DBObject = trans.GetObject(btrEnum.Current, OpenMode.ForRead)
            If TypeOf ent Is BlockReference Then
                Dim blkRef1 As BlockReference = ent
                Dim blkrefName As String = ""
                'Checks whether the block is dynamic
                If blkRef1.IsDynamicBlock Then
                    Dim dynTblRecord As BlockTableRecord =
                                trans.GetObject(blkRef1.DynamicBlockTableRecord,
                                OpenMode.ForRead)
                    blkrefName = dynTblRecord.Name
                Else
                    blkrefName = blkRef1.Name
                End If
                If blkrefName.ToUpperInvariant = SymbolPortBlockName Then
                    Dim oAttCol As AttributeCollection = blkRef1.AttributeCollection
                    For count As Integer = 0 To oAttCol.Count - 1
                        AttRef = trans.GetObject(oAttCol.Item(count), OpenMode.ForRead)
                        ' Each port block should carry at most one PORT_TYPE attribute. A second
                        ' one would hit Dictionary.Add with the same key, and that call throws.
                        If CatchAnyPort Then
                            If AttRef.Tag.ToUpperInvariant() = "PORT_TYPE" Then
                                If AttRef.TextString.ToUpperInvariant = "INT" Then
                                    Dim PortTemp As Point3d = blkRef1.Position
                                    oPortPosition = PortTemp.TransformBy(blkref.BlockTransform)
                                End If
                                oPortPositions.Add(blkRef1.ObjectId, blkRef1.Position.TransformBy(blkref.BlockTransform))
                            End If
                        Else
                            If AttRef.Tag.ToUpperInvariant() = SymbolPortNameTag Then
                                Dim PortName As String = String.Empty
                                Dim PortNumber As String = String.Empty
                                GetPortNameOfShape(trans, AttRef, PortNumber, PortName)
                                ' Exit While stops the whole search as soon as port "1" is found,
                                ' so later ports are never read.
                                If PortName = "1" Then
                                    Dim PortTemp As Point3d = blkRef1.Position
                                    oPortPosition = PortTemp.TransformBy(blkref.BlockTransform)
                                    Exit While
                                End If
                            End If
                        End If
                    Next

                End If
            End If
        End While
        If CatchAnyPort Then
            If oPortPositions.Count = 1 Then
                ' Only the first two recorded ports are used. With one port, PNT2 stays at the
                ' origin. With more than two, the rest are ignored.
                PNT1 = oPortPositions.Values(0)
            ElseIf oPortPositions.Count = 2 Then
                PNT1 = oPortPositions.Values(0)
                PNT2 = oPortPositions.Values(1)
            End If
            Dim PortDirection As Integer = 0
            ' A direction stored as the first real value in the EnvelopeData XData overrides the
            ' geometric guess. CInt rounds it, and a value other than 0, 1, 2 or 4 leaves the INT
            ' port as the result.
            Dim oRBEnvelope As ResultBuffer = blkref.GetXDataForApplication("EnvelopeData")
            If oRBEnvelope IsNot Nothing Then
                For Each oTypedValue As TypedValue In oRBEnvelope
                    If oTypedValue.TypeCode = DxfCode.ExtendedDataReal Then
                        PortDirection = CInt(oTypedValue.Value)
                        Exit For
                    End If
                Next
            Else
                ' When the XData is missing, the direction code is chosen so that the choice below
                ' returns PNT1 whenever the two points differ. For example, PNT1 (0,5) and PNT2
                ' (0,-5) give direction 1, and the higher point, PNT1, is chosen.
                If Math.Abs(PNT1.X - PNT2.X) < 0.1 Then
                    If PNT1.Y < PNT2.Y Then
                        PortDirection = 0
                    Else
                        PortDirection = 1
                    End If
                Else
                    If PNT1.X < PNT2.X Then
                        PortDirection = 4
                    Else
                        PortDirection = 2
                    End If
                End If
            End If
            ' Direction 0 takes the lower point, 1 the higher, 2 the one further right and 4 the
            ' one further left.
            If PortDirection = 0 Then
                If PNT1.Y > PNT2.Y Then
                    oPortPosition = PNT2
                Else
                    oPortPosition = PNT1
                End If
            ElseIf PortDirection = 1 Then
                If PNT1.Y > PNT2.Y Then
                    oPortPosition = PNT1
                Else
                    oPortPosition = PNT2
                End If
            ElseIf PortDirection = 2 Then
                If PNT1.X > PNT2.X Then
                    oPortPosition = PNT1
                Else
                    oPortPosition = PNT2
                End If
            ElseIf PortDirection = 4 Then
                If PNT1.X > PNT2.X Then
                    oPortPosition = PNT2
                Else
                    oPortPosition = PNT1
                End If
            End If
        End If
        Return oPortPosition
    End Function

    Private Function GetConnectedLineWithAllignment(ByVal acTrans As Transaction, ByVal OrificDlock As BlockReference, ByVal blkRef As BlockReference, ByRef Alignment As String) As Point3d

    End Function

    ''' <summary>
    ''' Looks one level into the block's definition for a nested reference whose name contains
    ''' HyDrawDesignNotes and which carries XData for that application. The first match is returned
    ''' through DesignNoteRef, already open for write, and the function returns True. Otherwise it
    ''' returns False.
    ''' </summary>
    Public Shared Function GetDesignNote(ByVal acTrans As Transaction, ByVal blkEntity As Entity, ByRef DesignNoteRef As Entity) As Boolean
        Try
            ' The cast requires blkEntity to be a BlockReference. Any failure other than an
            ' AutoCAD runtime error is not caught here and reaches the caller.
            Dim blkRef0 As BlockReference = blkEntity

            ' Open the Block table record
            Dim blockTableRecord1 As BlockTableRecord = acTrans.GetObject(
                               blkRef0.BlockTableRecord,
                               OpenMode.ForRead)

            ' Check each entity in the block table record
            Dim btrEnum As BlockTableRecordEnumerator = blockTableRecord1.GetEnumerator

            While btrEnum.MoveNext()
                ' Nested entities are opened for read; only the matching design note is opened
                ' for write, so the transaction must allow writing to the block definition.
                Dim nestEnt As Entity = acTrans.GetObject(btrEnum.Current, OpenMode.ForRead)
                If TypeOf nestEnt Is BlockReference Then
                    Dim NestBlockRef As BlockReference
                    NestBlockRef = nestEnt
                    ' The name test alone is not enough. A block is accepted only if it also has
                    ' the HyDrawDesignNotes XData checked next.
                    If NestBlockRef.Name.Contains("HyDrawDesignNotes") Then
                        Dim oRBHyDrawDimension As ResultBuffer
                        oRBHyDrawDimension = NestBlockRef.GetXDataForApplication("HyDrawDesignNotes")
                        If oRBHyDrawDimension IsNot Nothing Then
                            NestBlockRef.UpgradeOpen()
                            DesignNoteRef = NestBlockRef
                            GetDesignNote = True
                            Exit Function
                        End If
                    End If
                End If
            End While
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Finally
        End Try
    End Function

End Class
