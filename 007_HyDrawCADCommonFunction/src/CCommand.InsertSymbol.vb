' Keeps a stack of AutoCAD block references in order, moves its members and keeps the handle lists
' in their xdata in step. SortStackedSymAccToPos orders the members by the top corner of each
' bounding box, along the axis chosen by the stack side and the rotation count stored under
' FlipAndRotate, and records the stack's outer corners. AddSymbolToStackXData and
' RemoveSymbolFromStackXData rewrite the StackXData list on the members.
' GapFillingAfterDeleteFromStack finds a member's index and stack side, and asks
' PortGapFillingInStack for the gap next to it. It then shifts every later member back by that
' member's size less the gap, and finally drops the member's handle from the lists. Objects are
' opened through the transaction the caller passes in.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_ObjectsManager

Partial Public Class CCommand
    ''' <summary>
    ''' Reorders SymbolIDs in place (ByRef) by each member's bounding-box max corner, then sets
    ''' StackMaxPoint from the first member in the new order and StackMinPoint from the last.
    ''' </summary>
    Private Shared Sub SortStackedSymAccToPos(acTrans As Transaction, ByRef SymbolIDs As ObjectIdCollection, StackSide As Integer)
        ' Any exception is swallowed. With an empty collection, or a failure before the
        ' reassignment near the end, SymbolIDs and both stack points keep their previous values.
        Try
            Dim SymbolIDsColl As New ObjectIdCollection
            Dim OptionDefined As Integer = 0
            Dim bCheckIfFoundDirection As Boolean = False
            Dim acExistingSymbol As BlockReference = acTrans.GetObject(SymbolIDs(0), OpenMode.ForRead)
            ' Only the first member's rotation count is read, and it is applied to every member.
            Dim resultBufferGroup As ResultBuffer = acExistingSymbol.GetXDataForApplication("FlipAndRotate")
            If Not resultBufferGroup Is Nothing Then
                For Each tvData As TypedValue In resultBufferGroup
                    ' 1070 is the DXF group code for a 16-bit integer in xdata. The first such
                    ' entry is taken as the rotation count.
                    If tvData.TypeCode.ToString.Equals("1070") Then
                        OptionDefined = tvData.Value
                        Exit For
                    End If
                Next
            End If
            ' Keyed by coordinate, so two members with the same max coordinate make Add throw. The
            ' empty Catch then leaves SymbolIDs unsorted.
            Dim SortedList As New Dictionary(Of Double, ObjectId)
            For Each SymID As ObjectId In SymbolIDs
                Dim acSymOnLoop As BlockReference
                acSymOnLoop = acTrans.GetObject(SymID, OpenMode.ForRead)
                Dim SymExtent As Extents3d
                SymExtent = acSymOnLoop.GeometryExtentsBestFit()
                Dim acSymMaxPoint As Point3d
                acSymMaxPoint = SymExtent.MaxPoint
                If OptionDefined > 0 Then
                    ' An odd rotation count swaps the axis. Sides 1 and 2 sort by Y when the count
                    ' is even and by X when it is odd, and sides 3 and 4 do the reverse. For
                    ' example, side 1 with a count of 3 sorts by max X. A side outside 1 to 4 adds
                    ' no key, and that member drops out of the result.
                    If (StackSide = 1 And OptionDefined Mod 2 = 0) Or (StackSide = 2 And OptionDefined Mod 2 = 0) Or (StackSide = 3 And OptionDefined Mod 2 = 1) Or (StackSide = 4 And OptionDefined Mod 2 = 1) Then
                        'check by ymax
                        Dim acSymMaxPointY As Double = 0
                        acSymMaxPointY = acSymMaxPoint.Y
                        SortedList.Add(acSymMaxPointY, SymID)
                    ElseIf (StackSide = 1 And OptionDefined Mod 2 = 1) Or (StackSide = 2 And OptionDefined Mod 2 = 1) Or (StackSide = 3 And OptionDefined Mod 2 = 0) Or (StackSide = 4 And OptionDefined Mod 2 = 0) Then
                        'check by xmax
                        Dim acSymMaxPointX As Double = 0
                        acSymMaxPointX = acSymMaxPoint.X
                        SortedList.Add(acSymMaxPointX, SymID)
                    End If
                Else
                    ' With no rotation recorded, sides 1 and 2 always sort by max Y and sides 3
                    ' and 4 by max X.
                    If StackSide = 1 Or StackSide = 2 Then
                        Dim acSymMaxPointY As Double = 0
                        acSymMaxPointY = acSymMaxPoint.Y
                        SortedList.Add(acSymMaxPointY, SymID)
                    ElseIf StackSide = 3 Or StackSide = 4 Then
                        Dim acSymMaxPointX As Double = 0
                        acSymMaxPointX = acSymMaxPoint.X
                        SortedList.Add(acSymMaxPointX, SymID)
                    End If
                End If
            Next
            ' Keys are sorted ascending. Sides 1 and 3 are then read from the largest key down,
            ' and sides 2 and 4 from the smallest up. For example, side 1 with max Y values 10, 30
            ' and 20 gives the order 30, 20, 10.
            Dim SymMaxPtList As List(Of Double) = SortedList.Keys.ToList
            SymMaxPtList.Sort()
            If StackSide = 1 Or StackSide = 3 Then
                For m As Integer = SymMaxPtList.Count - 1 To 0 Step -1
                    SymbolIDsColl.Add(SortedList.Item(SymMaxPtList(m)))
                Next
            ElseIf StackSide = 2 Or StackSide = 4 Then
                For Each SymMaxPt As Double In SymMaxPtList
                    SymbolIDsColl.Add(SortedList.Item(SymMaxPt))
                Next
            End If
            ' Clears the collection the caller passed, then points the ByRef parameter at the
            ' newly built one.
            SymbolIDs.Clear()
            SymbolIDs = SymbolIDsColl
            'set symbol max and min point values
            Dim acSymFirstTmp As BlockReference
            ' With the example order 30, 20, 10, StackMaxPoint is the max corner of the member
            ' topped at 30 and StackMinPoint is the min corner of the member topped at 10.
            acSymFirstTmp = acTrans.GetObject(SymbolIDs(0), OpenMode.ForRead)
            Dim SymExtentTmp As Extents3d
            SymExtentTmp = acSymFirstTmp.GeometryExtentsBestFit()
            StackMaxPoint = SymExtentTmp.MaxPoint
            acSymFirstTmp.Dispose()
            Dim acSymLastTmp As BlockReference
            acSymLastTmp = acTrans.GetObject(SymbolIDs(SymbolIDs.Count - 1), OpenMode.ForRead)
            SymExtentTmp = acSymLastTmp.GeometryExtentsBestFit()
            StackMinPoint = SymExtentTmp.MinPoint
            acSymLastTmp.Dispose()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds one filtered list from the removed symbol's own StackXData and writes that list to
    ''' every ID in SymbolIDs. This includes the removed symbol when the collection holds it.
    ''' </summary>
    Public Sub RemoveSymbolFromStackXData(symbolId As ObjectId, acTrans As Transaction, SymbolIDs As ObjectIdCollection)
        Dim SymbolDatarb As New ResultBuffer
        Dim SymBlkRef As BlockReference = acTrans.GetObject(symbolId, OpenMode.ForRead)
        Dim SymbolXdata As ResultBuffer = SymBlkRef.GetXDataForApplication(StackXData)
        ' A symbol with no StackXData returns Nothing here, and the loop then throws.
        For Each tvData As TypedValue In SymbolXdata
            ' Keeps every entry whose text differs from the removed handle's numeric value. The
            ' entry holding the application name stays, so the result is still a valid xdata
            ' buffer.
            If Not tvData.Value.ToString.Equals(symbolId.Handle.Value.ToString) Then
                SymbolDatarb.Add(New TypedValue(tvData.TypeCode, tvData.Value))
            End If
        Next
        For Each SymID As ObjectId In SymbolIDs
            Dim acSym As Entity = acTrans.GetObject(SymID, OpenMode.ForRead)
            acSym.UpgradeOpen()
            ' Writing a buffer that holds only the application name clears that application's
            ' xdata. The filtered list is then written in its place.
            acSym.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, StackXData))
            acSym.XData = SymbolDatarb
        Next
    End Sub
    ''' <summary>
    ''' Appends the new handle and gives every member, and the added symbol, the same list, built
    ''' from the first member's StackXData.
    ''' </summary>
    Public Sub AddSymbolToStackXData(SymbolIDs As ObjectIdCollection, SymbolIdToAdd As ObjectId, acTrans As Transaction)
        Dim acNewSdnPN As ResultBuffer = Nothing
        For Each SymID As ObjectId In SymbolIDs
            Dim acSymbolScr As BlockReference
            acSymbolScr = acTrans.GetObject(SymID, OpenMode.ForRead)
            ' A member without StackXData returns Nothing, and the Add below then throws.
            Dim SymbolDatarb As ResultBuffer = acSymbolScr.GetXDataForApplication(StackXData)
            SymbolDatarb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, SymbolIdToAdd.Handle.Value))
            ' Only the first member's buffer, with the handle appended, is kept. Later members get
            ' that buffer, and their own appended buffers are discarded. For example, a first
            ' member listing A and B gives every member, and the new symbol C, the list A, B, C.
            If acNewSdnPN Is Nothing Then
                acNewSdnPN = SymbolDatarb
            End If
            acSymbolScr.UpgradeOpen()
            acSymbolScr.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, StackXData))
            acSymbolScr.XData = acNewSdnPN
        Next
        'set added symbol xdata
        Dim acAddedSymbol As BlockReference
        ' With an empty SymbolIDs, acNewSdnPN is still Nothing when it is assigned here.
        acAddedSymbol = acTrans.GetObject(SymbolIdToAdd, OpenMode.ForWrite)
        acAddedSymbol.XData = acNewSdnPN
    End Sub
    ''' <summary>
    ''' Closes the hole a removed stack member leaves. Later members move toward it by its height or
    ''' width, less the gap measured by PortGapFillingInStack. Its handle is then removed from the
    ''' members' StackXData.
    ''' </summary>
    Public Sub GapFillingAfterDeleteFromStack(symbolId As ObjectId, acTrans As Transaction)
        ' Any failure is passed on to the caller. Moves already made stay in acTrans, and committing or
        ' aborting it is left to the caller.
        Try
            Dim ExtraDisplacementY As Double = 0
            Dim ExtraDisplacementX As Double = 0
            Dim ExistingSymbolIndex As Integer = 0
            Dim SymbolIDsColl As New ObjectIdCollection
            Dim SideStack As Integer
            ' IsStackedSymbols fills the member collection and the side. A symbol it does not
            ' report as stacked is left untouched.
            If IsStackedSymbols(symbolId, SymbolIDsColl, SideStack) Then
                If SymbolIDsColl.Count > 0 Then
                    ' If symbolId is not found, ExistingSymbolIndex stays 0 and the first member
                    ' is treated as the removed one.
                    For i As Integer = 0 To SymbolIDsColl.Count - 1
                        Dim SymID As ObjectId = SymbolIDsColl(i)
                        If SymID.Equals(symbolId) Then
                            ExistingSymbolIndex = i
                            Exit For
                        End If
                    Next
                End If
                Dim NewIndexAfterDeleted As Integer = 0

                Dim acSym As BlockReference
                ' With an empty collection acSym stays Nothing. The next read throws and the error
                ' reaches the caller with nothing moved.
                If SymbolIDsColl.Count > 0 Then
                    acSym = acTrans.GetObject(SymbolIDsColl.Item(0), OpenMode.ForRead)
                End If
                Dim CountRotation As Integer = 0
                ' The rotation count comes from the first member, as in SortStackedSymAccToPos, so
                ' both pick the axis in the same way.
                Dim resultBufferGroup As ResultBuffer = acSym.GetXDataForApplication("FlipAndRotate")
                If Not resultBufferGroup Is Nothing Then
                    For Each tvData As TypedValue In resultBufferGroup
                        If tvData.TypeCode.ToString.Equals("1070") Then
                            CountRotation = tvData.Value
                            Exit For
                        End If
                    Next
                End If
                ' All four extents values below come from this one symbol. Its height is MaxY
                ' minus MinY and its width is MaxX minus MinX.
                Dim acDeletedSym As BlockReference = acTrans.GetObject(SymbolIDsColl(ExistingSymbolIndex), OpenMode.ForRead)
                Dim ExtentActive As Extents3d
                ExtentActive = acDeletedSym.GeometryExtentsBestFit()
                Dim acSymNewMax As Point3d
                acSymNewMax = ExtentActive.MaxPoint
                Dim ActiveSymNewMaxY As Double = acSymNewMax.Y
                ExtentActive = acDeletedSym.GeometryExtentsBestFit()
                acSymNewMax = ExtentActive.MaxPoint
                Dim ActiveSymNewMaxX As Double = acSymNewMax.X
                ExtentActive = acDeletedSym.GeometryExtentsBestFit()
                Dim acSymMin As Point3d
                acSymMin = ExtentActive.MinPoint
                Dim ActiveSymNewMinY As Double = acSymMin.Y
                ExtentActive = acDeletedSym.GeometryExtentsBestFit()
                acSymMin = ExtentActive.MinPoint
                Dim ActiveSymNewMinX As Double = acSymMin.X

                Dim ExtentPreMin As Extents3d
                ExtentPreMin = acDeletedSym.GeometryExtentsBestFit()
                Dim acSymCurrentNewMax As Point3d
                ' This holds the deleted symbol's MaxPoint, which is passed on as GNextMax.
                acSymCurrentNewMax = ExtentPreMin.MaxPoint

                ' Sets ExtraDisplacementY or ExtraDisplacementX to the gap between this symbol's
                ' max corner and its neighbour. Both stay 0 if there is no neighbour.
                PortGapFillingInStack(SideStack, CountRotation, SymbolIDsColl, ExistingSymbolIndex, acTrans, acSymCurrentNewMax, ExtraDisplacementY, ExtraDisplacementX)

                ' Only members after the removed index move. Those before it keep their place.
                For k As Integer = ExistingSymbolIndex + 1 To SymbolIDsColl.Count - 1
                    Dim MoveMatrix As Matrix3d
                    MoveMatrix = New Matrix3d()
                    ' The axis and sign follow the same side and rotation parity rules as the
                    ' sort. Sides 1 and 3 (after any swap) move in the positive direction, and
                    ' sides 2 and 4 in the negative.
                    If CountRotation > 0 Then
                        If (SideStack = 1 And CountRotation Mod 2 = 0) Or (SideStack = 3 And CountRotation Mod 2 = 1) Then
                            ' Row-major 4x4 matrix, with the X shift at element 3 and the Y shift
                            ' at element 7. For example, a removed symbol spanning Y 20 to 30 with
                            ' a gap of 1 shifts each later member by 10 − 1 = 9 in Y.
                            Dim matoffset() As Double = {1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, ActiveSymNewMaxY - ActiveSymNewMinY - ExtraDisplacementY, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0}
                            MoveMatrix = New Matrix3d(matoffset)
                        ElseIf (SideStack = 2 And CountRotation Mod 2 = 0) Or (SideStack = 4 And CountRotation Mod 2 = 1) Then
                            Dim matoffset() As Double = {1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, ActiveSymNewMinY - ActiveSymNewMaxY + ExtraDisplacementY, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0}
                            MoveMatrix = New Matrix3d(matoffset)
                        ElseIf (SideStack = 1 And CountRotation Mod 2 = 1) Or (SideStack = 3 And CountRotation Mod 2 = 0) Then
                            Dim matoffset() As Double = {1.0, 0.0, 0.0, ActiveSymNewMaxX - ActiveSymNewMinX - ExtraDisplacementX, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0}
                            MoveMatrix = New Matrix3d(matoffset)
                        ElseIf (SideStack = 2 And CountRotation Mod 2 = 1) Or (SideStack = 4 And CountRotation Mod 2 = 0) Then
                            Dim matoffset() As Double = {1.0, 0.0, 0.0, ActiveSymNewMinX - ActiveSymNewMaxX + ExtraDisplacementX, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0}
                            MoveMatrix = New Matrix3d(matoffset)
                        End If
                    Else
                        ' A side outside 1 to 4 matches no branch, and MoveMatrix keeps its
                        ' initial value.
                        If SideStack = 1 Then
                            Dim matoffset() As Double = {1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, ActiveSymNewMaxY - ActiveSymNewMinY - ExtraDisplacementY, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0}
                            MoveMatrix = New Matrix3d(matoffset)
                        ElseIf SideStack = 2 Then
                            Dim matoffset() As Double = {1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, ActiveSymNewMinY - ActiveSymNewMaxY + ExtraDisplacementY, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0}
                            MoveMatrix = New Matrix3d(matoffset)
                        ElseIf SideStack = 3 Then
                            Dim matoffset() As Double = {1.0, 0.0, 0.0, ActiveSymNewMaxX - ActiveSymNewMinX - ExtraDisplacementX, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0}
                            MoveMatrix = New Matrix3d(matoffset)
                        ElseIf SideStack = 4 Then
                            Dim matoffset() As Double = {1.0, 0.0, 0.0, ActiveSymNewMinX - ActiveSymNewMaxX + ExtraDisplacementX, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0, 0.0, 0.0, 0.0, 0.0, 1.0}
                            MoveMatrix = New Matrix3d(matoffset)
                        End If
                    End If
                    ' Each later member moves by the same offset, because the offset depends only
                    ' on the removed symbol and the gap.
                    MoveSelectedSymbolPart(SymbolIDsColl(k), MoveMatrix, acTrans, False)
                Next
                ' Runs after the moves, with the full collection, so the removed symbol's list is
                ' rewritten on every member, itself included.
                RemoveSymbolFromStackXData(symbolId, acTrans, SymbolIDsColl)
            End If
        Catch ex As System.Exception
            Throw

        End Try

    End Sub
    ''' <summary>
    ''' Measures the gap between GNextMax and the min corner of the neighbouring member, on the axis
    ''' the side and rotation parity select. The result goes to the ByRef displacement for that
    ''' axis.
    ''' </summary>
    Private Sub PortGapFillingInStack(oOption As Integer, CountRotation As Integer, SymbolIDsColl As ObjectIdCollection, StartingObjID As Integer, acTrans As Transaction, GNextMax As Point3d, ByRef ExtraDisplacementY As Double, ByRef ExtraDisplacementX As Double)
        Dim acExistBar As BlockReference
        Dim PreMinPoint As Point3d = New Point3d()
        ' The same parity rule as the callers is used, so an odd rotation count turns up/down into
        ' left/right and the reverse.
        If CountRotation > 0 Then
            If (oOption = 1 And CountRotation Mod 2 = 0) Or (oOption = 3 And CountRotation Mod 2 = 1) Then 'up
                ' For up and left the neighbour is the previous member. The first member has none,
                ' so the displacement stays unchanged.
                If StartingObjID - 1 >= 0 Then
                    acExistBar = acTrans.GetObject(SymbolIDsColl.Item(StartingObjID - 1), OpenMode.ForRead)
                    Dim ExExtent As Extents3d
                    ExExtent = acExistBar.GeometryExtentsBestFit()
                    PreMinPoint = ExExtent.MinPoint
                    ' Math.Abs drops the sign, so an overlap and a gap of the same size give the
                    ' same value. For example, GNextMax.Y = 30 with a neighbour MinY of 28 or 32
                    ' both give 2. A zero difference leaves the caller's value as it was.
                    If Math.Abs(GNextMax.Y - PreMinPoint.Y) > 0 Then
                        ExtraDisplacementY = Math.Abs(GNextMax.Y - PreMinPoint.Y)
                    End If
                End If
            ElseIf (oOption = 2 And CountRotation Mod 2 = 0) Or (oOption = 4 And CountRotation Mod 2 = 1) Then ' down
                ' For down and right the neighbour is the next member. The last member has none.
                If StartingObjID + 1 <= SymbolIDsColl.Count - 1 Then
                    acExistBar = acTrans.GetObject(SymbolIDsColl.Item(StartingObjID + 1), OpenMode.ForRead)
                    Dim ExExtent As Extents3d
                    ExExtent = acExistBar.GeometryExtentsBestFit()
                    PreMinPoint = ExExtent.MinPoint
                    If Math.Abs(GNextMax.Y - PreMinPoint.Y) > 0 Then
                        ExtraDisplacementY = Math.Abs(GNextMax.Y - PreMinPoint.Y)
                    End If
                End If
            ElseIf (oOption = 1 And CountRotation Mod 2 = 1) Or (oOption = 3 And CountRotation Mod 2 = 0) Then 'left
                If StartingObjID - 1 >= 0 Then
                    acExistBar = acTrans.GetObject(SymbolIDsColl.Item(StartingObjID - 1), OpenMode.ForRead)
                    Dim ExExtent As Extents3d
                    ExExtent = acExistBar.GeometryExtentsBestFit()
                    PreMinPoint = ExExtent.MinPoint
                    If Math.Abs(GNextMax.X - PreMinPoint.X) > 0 Then
                        ExtraDisplacementX = Math.Abs(GNextMax.X - PreMinPoint.X)
                    End If
                End If
            ElseIf (oOption = 2 And CountRotation Mod 2 = 1) Or (oOption = 4 And CountRotation Mod 2 = 0) Then ' right
                If StartingObjID + 1 <= SymbolIDsColl.Count - 1 Then
                    acExistBar = acTrans.GetObject(SymbolIDsColl.Item(StartingObjID + 1), OpenMode.ForRead)
                    Dim ExExtent As Extents3d
                    ExExtent = acExistBar.GeometryExtentsBestFit()
                    PreMinPoint = ExExtent.MinPoint
                    If Math.Abs(GNextMax.X - PreMinPoint.X) > 0 Then
                        ExtraDisplacementX = Math.Abs(GNextMax.X - PreMinPoint.X)
                    End If
                End If
            End If
        Else
            ' With no rotation recorded, the side number alone picks the neighbour and the axis.
            If oOption = 1 Then 'up
                If StartingObjID - 1 >= 0 Then
                    acExistBar = acTrans.GetObject(SymbolIDsColl.Item(StartingObjID - 1), OpenMode.ForRead)
                    Dim ExExtent As Extents3d
                    ExExtent = acExistBar.GeometryExtentsBestFit()
                    PreMinPoint = ExExtent.MinPoint
                    If Math.Abs(GNextMax.Y - PreMinPoint.Y) > 0 Then
                        ExtraDisplacementY = Math.Abs(GNextMax.Y - PreMinPoint.Y)
                    End If
                End If
            ElseIf oOption = 2 Then ' down
                If StartingObjID + 1 <= SymbolIDsColl.Count - 1 Then
                    acExistBar = acTrans.GetObject(SymbolIDsColl.Item(StartingObjID + 1), OpenMode.ForRead)
                    Dim ExExtent As Extents3d
                    ExExtent = acExistBar.GeometryExtentsBestFit()
                    PreMinPoint = ExExtent.MinPoint
                    If Math.Abs(GNextMax.Y - PreMinPoint.Y) > 0 Then
                        ExtraDisplacementY = Math.Abs(GNextMax.Y - PreMinPoint.Y)
                    End If
                End If
            ElseIf oOption = 3 Then 'left
                If StartingObjID - 1 >= 0 Then
                    acExistBar = acTrans.GetObject(SymbolIDsColl.Item(StartingObjID - 1), OpenMode.ForRead)
                    Dim ExExtent As Extents3d
                    ExExtent = acExistBar.GeometryExtentsBestFit()
                    PreMinPoint = ExExtent.MinPoint
                    If Math.Abs(GNextMax.X - PreMinPoint.X) > 0 Then
                        ExtraDisplacementX = Math.Abs(GNextMax.X - PreMinPoint.X)
                    End If
                End If
            ElseIf oOption = 4 Then ' right
                If StartingObjID + 1 <= SymbolIDsColl.Count - 1 Then
                    acExistBar = acTrans.GetObject(SymbolIDsColl.Item(StartingObjID + 1), OpenMode.ForRead)
                    Dim ExExtent As Extents3d
                    ExExtent = acExistBar.GeometryExtentsBestFit()
                    PreMinPoint = ExExtent.MinPoint
                    If Math.Abs(GNextMax.X - PreMinPoint.X) > 0 Then
                        ExtraDisplacementX = Math.Abs(GNextMax.X - PreMinPoint.X)
                    End If
                End If
            End If
        End If

    End Sub
End Class
