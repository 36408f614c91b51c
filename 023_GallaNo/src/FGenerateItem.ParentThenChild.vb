' Reorders the component list so that sub-components follow their parent block, finds a
' component's parent block name, and hands out accessory IDs once per distinct key. The methods
' read and rewrite the class-level arrays ArrComponents and ArrComponentAccessories, which are
' used from index 1. A sub-component's parent is the first block reference to the block definition
' that owns the sub-component's entity.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD2021_Utility

Partial Public Class FGenerateItem
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works on ArrComponents(1..n) and writes the new order back into that same array, which is
    ''' also the return value. Top-level entries keep their relative order, and each sub-component
    ''' is inserted after the parent that is found.
    ''' </summary>
    Private Function SortFirstParentThenChild(acTrans As Transaction,
                                              n As Integer) As ModelInfo()
        Dim oBlock As BlockTableRecord = Nothing
        Dim SubComponentOfBlkAry As BlockReference = Nothing
        Dim ColBlkRef As ObjectIdCollection = Nothing
        Dim DicComponents As New Dictionary(Of Integer, ModelInfo)
        Dim m As Integer = 0
        ' Sized n + 2 so the reads at it + 1 and the writes at s + 1 stay in bounds. Slots that
        ' are never filled have a null SymbolObjID and are dropped at the end.
        Dim TmpComponentAry(n + 2) As ModelInfo
        Dim ReplaceAry As ModelInfo() = New ModelInfo(1) {}
        ' First pass: packs every top-level entry into slots 1..m, so m counts the filled slots.
        For i As Integer = 1 To n
            If Not ArrComponents(i).IsSubSystem Then
                TmpComponentAry(m + 1) = ArrComponents(i)
                m = m + 1
            End If
        Next

        For j As Integer = 1 To n
            If ArrComponents(j).IsSubSystem Then
                SubComponentOfBlkAry = acTrans.GetObject(ArrComponents(j).SymbolObjID, OpenMode.ForRead)
                oBlock = acTrans.GetObject(SubComponentOfBlkAry.OwnerId, OpenMode.ForRead)
                ' Lists the direct references to the owning block definition. A sub-component
                ' whose block has none is never placed and does not reach the rebuilt list.
                ColBlkRef = oBlock.GetBlockReferenceIds(True, False)
                If ColBlkRef.Count > 0 Then
                    Dim oBlkRef As BlockReference = acTrans.GetObject(ColBlkRef(0), OpenMode.ForRead)
                    For k As Integer = 1 To n
                        If TmpComponentAry(k).SymbolObjID = oBlkRef.ObjectId Then
                            ' Both branches exit, so only it = k is examined. Example: A, B, C
                            ' fill slots 1..3 and S is a child of B (k = 2). B and C are both
                            ' top-level, so C shifts to slot 4, S takes slot 3, and the order
                            ' becomes A, B, S, C.
                            For it As Integer = k To n
                                ' Between two top-level entries, the sub-component goes straight
                                ' after the parent, and the entries after it shift right by one.
                                ' Otherwise it goes at m + 1.
                                If Not TmpComponentAry(it).IsSubSystem And Not TmpComponentAry(it + 1).IsSubSystem Then
                                    For s As Integer = m To it + 1 Step -1
                                        TmpComponentAry(s + 1) = TmpComponentAry(s)
                                    Next
                                    TmpComponentAry(it + 1) = ArrComponents(j)
                                    m += 1
                                    Exit For
                                Else
                                    TmpComponentAry(m + 1) = ArrComponents(j)
                                    m += 1
                                    Exit For
                                End If
                            Next
                            Exit For
                        End If
                    Next
                End If
            End If
        Next
        ' Compacts the non-empty slots back into ArrComponents from index 1. Slots after the last
        ' copied one keep their previous contents.
        m = 0
        For x As Integer = 1 To n
            If TmpComponentAry(x).SymbolObjID.IsNull Then Continue For
            m += 1
            ArrComponents(m) = TmpComponentAry(x)
        Next
        Return ArrComponents
    End Function
    ''' <summary>
    ''' Returns the parent reference's block name for a sub-component. Otherwise it returns the
    ''' entity's own block name, or an empty string for a polyline.
    ''' </summary>
    Private Function GetParentName(acTrans As Transaction,
                                   ObjID As ObjectId,
                                   IsSubSystem As Boolean
                                   ) As String
        Dim oEnt As Entity = acTrans.GetObject(ObjID, OpenMode.ForRead)
        If TypeOf oEnt Is Polyline Then
            Dim oPLine As Polyline = acTrans.GetObject(ObjID, OpenMode.ForRead)
            If IsSubSystem Then
                Dim ParentBlk As BlockTableRecord = acTrans.GetObject(oPLine.OwnerId, OpenMode.ForRead)
                Dim ColBlkRef As ObjectIdCollection
                ' Uses the first reference without checking the count, so the block must have at
                ' least one reference.
                ColBlkRef = ParentBlk.GetBlockReferenceIds(True, False)
                Dim SubComponentOfBlkAry As BlockReference = acTrans.GetObject(ColBlkRef(0), OpenMode.ForRead)
                GetParentName = SubComponentOfBlkAry.Name
                ParentBlk.Dispose()
                SubComponentOfBlkAry.Dispose()
            Else
                GetParentName = String.Empty
            End If
        Else
            Dim oBlkRef As BlockReference = acTrans.GetObject(ObjID, OpenMode.ForRead)
            If IsSubSystem Then
                Dim ParentBlk As BlockTableRecord = acTrans.GetObject(oBlkRef.OwnerId, OpenMode.ForRead)
                Dim ColBlkRef As ObjectIdCollection
                ColBlkRef = ParentBlk.GetBlockReferenceIds(True, False)
                Dim SubComponentOfBlkAry As BlockReference = acTrans.GetObject(ColBlkRef(0), OpenMode.ForRead)
                GetParentName = SubComponentOfBlkAry.Name
                ParentBlk.Dispose()
                SubComponentOfBlkAry.Dispose()
            Else
                GetParentName = oBlkRef.Name
            End If
        End If
        oEnt.Dispose()
    End Function
    ''' <summary>
    ''' Calls AssignAccessoryID once for each distinct key, starting at index 1. The key is CompID
    ''' under the sequential or ISO naming style and Prefix otherwise. Example: CompIDs "P1", "P1",
    ''' "P2" give calls for "P1" (i = 1) and "P2" (i = 3).
    ''' </summary>
    Private Sub AssignComponentAccessoryIDAsPerComp(ItemIdSeparator As String, IsAccerySubIDNumeric As Boolean)
        If IsNothing(ArrComponentAccessories) Then Exit Sub

        ' Records each key at the index where it first appears. Index 0 is never written.
        Dim LastUsedPrifix(ArrComponentAccessories.Length) As String
        If OnamingStyle = Settings.EnumNamingStyle.kOptionSequential Or OnamingStyle = Settings.EnumNamingStyle.kISOStyle Then
            For i As Integer = 1 To ArrComponentAccessories.Length - 1
                If IsPrefixUsed(ArrComponentAccessories(i).CompID, LastUsedPrifix) = False Then
                    AssignAccessoryID(ItemIdSeparator, IsAccerySubIDNumeric, ArrComponentAccessories(i).CompID)
                    LastUsedPrifix(i) = ArrComponentAccessories(i).CompID
                End If
            Next
        Else
            For i As Integer = 1 To ArrComponentAccessories.Length - 1
                If IsPrefixUsed(ArrComponentAccessories(i).Prefix, LastUsedPrifix) = False Then
                    AssignAccessoryID(ItemIdSeparator, IsAccerySubIDNumeric, ArrComponentAccessories(i).Prefix)
                    LastUsedPrifix(i) = ArrComponentAccessories(i).Prefix
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Uses an exact, case-sensitive comparison. Unfilled slots are Nothing, so a Nothing key
    ''' counts as already used and never gets an ID.
    ''' </summary>
    Private Function IsPrefixUsed(Prefix As String, LastUsedPrifix() As String) As Boolean
        Dim i As Integer = 0
        For i = 0 To LastUsedPrifix.Length - 1
            If String.Equals(Prefix, LastUsedPrifix(i)) Then Return True
        Next
        Return False
    End Function
End Class
