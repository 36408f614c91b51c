' Builds the form's component list and component-accessory list from the selected drawing symbols,
' then puts both in output order. It first filters the selection. Inside one database transaction
' it reads each symbol into the 1-based arrays ArrComponents and ArrComponentAccessories, and it
' records subsystem blocks in SubSystemObjIDs, passing their children to AddChildComponent. It
' then reorders the arrays in stages: envelopes first, then by X and Y position, then adjacency by
' parent name via GetParentName and SortFirstParentThenChild, then optional grouping by component
' type, and finally grouping by model code. The counters totalSymbol and CompAccryCount, reset
' here, hold the highest filled index of each array.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD_CommonFunction.LiscenseOpt
Imports HyDrawSystem
Imports HyDrawCAD_InsertSymbol.FInsertSymbol
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_ObjectsManager.ComManager
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_CommonFunction.Win32Api
Imports HyDrawCAD_CommonFunction
Partial Public Class FGenerateItem
    Inherits System.Windows.Forms.Form

#Region " Private Member "

#End Region

    ''' <summary>
    ''' SymbolObjIds must already hold the selection, and this method removes entries from it.
    ''' Afterwards callers read ArrComponents(1..totalSymbol) and
    ''' ArrComponentAccessories(1..CompAccryCount); index 0 is never written here.
    ''' </summary>
    Private Sub ReadComponentAndAccessoryData()
        ' A fresh collection each run, so subsystems from an earlier selection do not carry over.
        ' Only subsystem blocks whose type is not NONE are added below.
        SubSystemObjIDs = New ObjectIdCollection

        If ChkHoses.Checked = False Then
            ' Walks backwards so that RemoveAt never shifts an entry still to be visited. For
            ' example, with 3 ids, removing index 2 leaves indexes 0 and 1 where they were.
            For x As Integer = SymbolObjIds.Count - 1 To 0 Step -1
                If oSymbolProperty.IsHose(SymbolObjIds.Item(x)) Then
                    SymbolObjIds.RemoveAt(x)
                End If
            Next
        End If

        Dim strErrMsg As String = String.Empty
        ' The method returns before the counters are reset, so with an empty selection the arrays
        ' and counters keep whatever an earlier run left in them.
        If SymbolObjIds.Count = 0 Then
            Exit Sub
        End If

        ' Each counter is incremented before its ReDim Preserve, so the first entry lands at index
        ' 1 and the counter always equals the last filled index.
        totalSymbol = 0
        CompAccryCount = 0

        ' Any failure during collection aborts and is rethrown, so nothing is sorted or numbered
        ' and the caller reports it.
        Dim oTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

        ' Tells the shared accessory block after the If whether the current symbol was taken as an
        ' envelope. Envelopes read their accessories inline instead, using the envelope centre as
        ' the pin.
        Dim IsEnvelope As Boolean = False
        Try
            ' With components unchecked nothing is read, both counters stay 0, and every sorting
            ' loop below runs zero times.
            If chkComponents.Checked = True Then
                For Each blkId As ObjectId In SymbolObjIds
                    Dim oEnt As Entity = oTrans.GetObject(blkId, OpenMode.ForRead)
                    Dim oBlkRef As BlockReference

                    If oSymbolProperty.IsValidSymbol(oEnt) Then

                        If oSymbolProperty.IsEnvelope(oEnt) Then
                            IsEnvelope = True
                            ' An envelope is treated as a Polyline; any other entity type here
                            ' throws, and the rethrow below ends the whole read.
                            Dim objEnvelope As Polyline = oEnt
                            totalSymbol += 1
                            ReDim Preserve ArrComponents(totalSymbol)
                            ArrComponents(totalSymbol).ModelCode = oSymbolProperty.GetPropertyStoredInXRecord(objEnvelope, "ModelCode")
                            If ArrComponents(totalSymbol).ModelCode Is Nothing Then
                                ArrComponents(totalSymbol).ModelCode = String.Empty
                            End If

                            Dim maxX As Point3d = objEnvelope.GeometricExtents.MaxPoint
                            Dim minX As Point3d = objEnvelope.GeometricExtents.MinPoint
                            ' The pin is the centre of the extents box with Z dropped. For
                            ' example, extents (0,0)-(10,4) give pin (5,2). This X and Y drive the
                            ' positional sorts below.
                            Dim pinPos As New Point3d(minX.X + ((maxX.X - minX.X) / 2), minX.Y + ((maxX.Y - minX.Y) / 2), 0)
                            ArrComponents(totalSymbol).SymbolObjID = objEnvelope.ObjectId
                            ArrComponents(totalSymbol).PinX = pinPos.X
                            ArrComponents(totalSymbol).PinY = pinPos.Y

                            ArrComponents(totalSymbol).ComponentType = oSymbolProperty.GetComponentType(oEnt)
                            ArrComponents(totalSymbol).ComponentTypeGroup = "Envelope"

                            ArrComponents(totalSymbol).IsEnvelope = True
                            ArrComponents(totalSymbol).IsSubSystem = False


                            Dim oAcc As New Accessories
                            oAcc = oSymbolProperty.ReadAccessory(objEnvelope)

                            ' Each envelope accessory takes the envelope's object id and pin, so
                            ' GetParentName and the X sort treat it like its envelope.
                            If oAcc.Count > 0 Then
                                For jj As Int16 = 0 To oAcc.Count - 1
                                    CompAccryCount += 1
                                    ReDim Preserve ArrComponentAccessories(CompAccryCount)
                                    ArrComponentAccessories(CompAccryCount).ModelCode = oAcc(jj).ModelData("ModelCode").Value
                                    ArrComponentAccessories(CompAccryCount).SymbolObjID = objEnvelope.ObjectId
                                    ArrComponentAccessories(CompAccryCount).PinX = pinPos.X
                                    ArrComponentAccessories(CompAccryCount).PinY = pinPos.Y
                                    ArrComponentAccessories(CompAccryCount).AccessoryID = oAcc(jj).NameID
                                    ArrComponentAccessories(CompAccryCount).ComponentType = oAcc(jj).ComponentType
                                    ArrComponentAccessories(CompAccryCount).ComponentTypeGroup = "Envelope"
                                    ArrComponentAccessories(CompAccryCount).IsEnvelope = True
                                    ArrComponentAccessories(CompAccryCount).ComponentCode = oAcc(jj).ComponentCode
                                    ArrComponents(totalSymbol).IsSubSystem = False
                                Next
                            End If

                            oAcc = Nothing
                        Else
                            ' The counter is raised before the type checks. Every path that
                            ' decides not to record the block (type NONE, a port symbol or a
                            ' connector) takes it back, so no empty slot is left.
                            totalSymbol += 1
                            oBlkRef = oEnt
                            Dim strComponentType As String = oSymbolProperty.GetComponentType(oBlkRef)
                            IsEnvelope = False
                            ' A valid subsystem is recorded like an ordinary block unless its type
                            ' is NONE, and its id also goes into SubSystemObjIDs.
                            If oSymbolProperty.IsValidSubSystem(oEnt) Then
                                If strComponentType.ToUpperInvariant().Trim <> "NONE" Then
                                    SubSystemObjIDs.Add(oBlkRef.ObjectId)
                                    ReDim Preserve ArrComponents(totalSymbol)
                                    ArrComponents(totalSymbol).ModelCode = oSymbolProperty.GetPropertyStoredInXRecord(oBlkRef, "ModelCode")
                                    If ArrComponents(totalSymbol).ModelCode Is Nothing Then
                                        ArrComponents(totalSymbol).ModelCode = String.Empty
                                    End If
                                    ArrComponents(totalSymbol).SymbolObjID = oBlkRef.ObjectId
                                    ArrComponents(totalSymbol).PinX = oBlkRef.Position.X
                                    ArrComponents(totalSymbol).PinY = oBlkRef.Position.Y
                                    ArrComponents(totalSymbol).ComponentType = strComponentType
                                    ArrComponents(totalSymbol).ComponentTypeGroup = oSymbolProperty.GetComponentTypeGroup(oBlkRef)
                                    ArrComponents(totalSymbol).IsEnvelope = False
                                    ArrComponents(totalSymbol).IsSubSystem = False
                                Else
                                    totalSymbol -= 1
                                End If
                                ' IsSubsystem is form state, not a property of this block. When it
                                ' is set, the subsystem's children are read through
                                ' AddChildComponent inside the same transaction, even for a
                                ' NONE-type subsystem. Otherwise a flag notes that a subsystem was
                                ' picked without its children.
                                If IsSubsystem = True Then
                                    AddChildComponent(oTrans, oEnt)
                                Else
                                    SubsystemWithNoChildSelected = True
                                End If

                            Else
                                If strComponentType.ToUpperInvariant().Trim <> "NONE" Then
                                    ' Port symbols and connectors are never listed as components,
                                    ' though the block below still reads their accessories.
                                    If oSymbolProperty.IsPortSymbol(oEnt) = False And oSymbolProperty.IsHyDrawConnector(oEnt) = False Then
                                        ReDim Preserve ArrComponents(totalSymbol)
                                        ArrComponents(totalSymbol).ModelCode = oSymbolProperty.GetPropertyStoredInXRecord(oBlkRef, "ModelCode")
                                        If ArrComponents(totalSymbol).ModelCode Is Nothing Then
                                            ArrComponents(totalSymbol).ModelCode = String.Empty
                                        End If

                                        ArrComponents(totalSymbol).SymbolObjID = oBlkRef.ObjectId
                                        ArrComponents(totalSymbol).PinX = oBlkRef.Position.X
                                        ArrComponents(totalSymbol).PinY = oBlkRef.Position.Y
                                        ArrComponents(totalSymbol).ComponentType = strComponentType
                                        ArrComponents(totalSymbol).ComponentTypeGroup = oSymbolProperty.GetComponentTypeGroup(oBlkRef)
                                        ArrComponents(totalSymbol).IsEnvelope = False
                                        ArrComponents(totalSymbol).IsSubSystem = False
                                    Else
                                        totalSymbol -= 1
                                    End If
                                Else
                                    totalSymbol -= 1
                                End If

                            End If
                        End If
                        ' Runs for every non-envelope block, including blocks just skipped for
                        ' type NONE or as ports or connectors. Such blocks can therefore still
                        ' contribute accessories, with the block insertion point as their pin.
                        If Not IsEnvelope Then
                            Dim oAcc As New Accessories
                            oAcc = oSymbolProperty.ReadAccessory(oBlkRef)

                            If oAcc.Count > 0 Then
                                For jj As Int16 = 0 To oAcc.Count - 1
                                    CompAccryCount += 1
                                    ReDim Preserve ArrComponentAccessories(CompAccryCount)
                                    ArrComponentAccessories(CompAccryCount).ModelCode = oAcc(jj).ModelData("ModelCode").Value
                                    ArrComponentAccessories(CompAccryCount).SymbolObjID = oBlkRef.ObjectId
                                    ArrComponentAccessories(CompAccryCount).PinX = oBlkRef.Position.X
                                    ArrComponentAccessories(CompAccryCount).PinY = oBlkRef.Position.Y
                                    ArrComponentAccessories(CompAccryCount).AccessoryID = oAcc(jj).NameID
                                    ArrComponentAccessories(CompAccryCount).ComponentType = oAcc(jj).ComponentType
                                    ' The group is taken from the owning block, not from the
                                    ' accessory, so all accessories of one block share a group.
                                    ArrComponentAccessories(CompAccryCount).ComponentTypeGroup = oSymbolProperty.GetComponentTypeGroup(oBlkRef)
                                    ArrComponentAccessories(CompAccryCount).IsEnvelope = False
                                    ArrComponentAccessories(CompAccryCount).IsSubSystem = False
                                    ArrComponentAccessories(CompAccryCount).ComponentCode = oAcc(jj).ComponentCode
                                Next
                            End If

                            oAcc = Nothing
                        End If
                    End If
                Next

            End If
            oTrans.Commit()

        Catch ex As System.Exception
            oTrans.Abort()
            Throw
        Finally
            oTrans.Dispose()
        End Try

        Dim i As Int16
        Dim j As Int16
        Dim iCount As Int16

        iCount = totalSymbol
        j = 0
        i = 0

        ' Only element 1 of arr is used, as scratch space for swaps.
        Dim arr(1) As ModelInfo
        ' Exchange sort: position i swaps with each later j when i is not an envelope and j is, or
        ' when i is not an envelope and lies further right. Envelopes therefore end up first, and
        ' the rest run in ascending X. For example, [A x5, envelope B, C x2] becomes [B, A, C] at
        ' i=1 and then [B, C, A].
        For i = 1 To iCount
            For j = i + 1 To iCount
                If ((ArrComponents(i).IsEnvelope = False) And (ArrComponents(j).IsEnvelope = True)) Or ((ArrComponents(i).IsEnvelope = False) And (ArrComponents(i).PinX > ArrComponents(j).PinX)) Then
                    arr(1) = ArrComponents(i)
                    ArrComponents(i) = ArrComponents(j)
                    ArrComponents(j) = arr(1)
                End If
            Next
        Next
        ' Swaps only when X is equal, so the X order stays intact and entries sharing an X run in
        ' ascending Y. The envelope test only matches where an envelope still follows a
        ' non-envelope, which the previous pass already fixed.
        For i = 1 To iCount
            For j = i + 1 To iCount
                If ((ArrComponents(i).IsEnvelope = False) And (ArrComponents(j).IsEnvelope = True)) Or ((ArrComponents(i).IsEnvelope = False) And (ArrComponents(i).PinX = ArrComponents(j).PinX)) Then
                    If ArrComponents(i).PinY > ArrComponents(j).PinY Then
                        arr(1) = ArrComponents(i)
                        ArrComponents(i) = ArrComponents(j)
                        ArrComponents(j) = arr(1)
                    End If
                End If
            Next
        Next
        ' Among envelopes, a subsystem entry swaps with any later non-subsystem entry, so
        ' non-subsystem envelopes come first.
        For i = 1 To iCount
            For j = i + 1 To iCount
                If (ArrComponents(i).IsEnvelope = True) And (ArrComponents(j).IsEnvelope = True) Then
                    If (ArrComponents(i).IsSubSystem = True) And (ArrComponents(j).IsSubSystem = False) Then
                        arr(1) = ArrComponents(i)
                        ArrComponents(i) = ArrComponents(j)
                        ArrComponents(j) = arr(1)
                    End If
                End If
            Next
        Next

        ' This transaction serves GetParentName and SortFirstParentThenChild. Unlike the
        ' collection phase, an exception here is aborted and not rethrown, so the later grouping
        ' passes run on the array as it stood.
        oTrans = acDoc.Database.TransactionManager.StartTransaction()
        Try
            For i = 1 To iCount
                Dim PrevInsParentName As String = GetParentName(oTrans, ArrComponents(i).SymbolObjID, ArrComponents(i).IsSubSystem)
                Dim NextInsParentName As String
                For j = i + 1 To iCount
                    NextInsParentName = GetParentName(oTrans, ArrComponents(j).SymbolObjID, ArrComponents(j).IsSubSystem)
                    ' The first later entry with the same parent name and a smaller X is pulled to
                    ' i+1, and the entries between shift right. For example, with i=1 and j=4,
                    ' entries 2 and 3 move to 3 and 4, and entry 4 moves to 2.
                    If (PrevInsParentName = NextInsParentName) And (ArrComponents(i).PinX > ArrComponents(j).PinX) Then
                        tempArrayshape = ArrComponents(j)
                        For k As Int16 = j - 1 To i + 1 Step -1
                            ArrComponents(k + 1) = ArrComponents(k)
                        Next
                        ArrComponents(i + 1) = tempArrayshape
                        Exit For
                    End If
                Next
            Next

            ' The array returned by SortFirstParentThenChild replaces ArrComponents outright and
            ' is expected to keep entries 1..iCount.
            ArrComponents = SortFirstParentThenChild(oTrans, iCount)

            oTrans.Commit()
        Catch ex As Exception
            oTrans.Abort()
        Finally
            oTrans.Dispose()
        End Try

        'Sort By Component Code
        If oHyDwSetting.GroupByComponentCode Then
            ' For each i, the first later entry with the same type and subsystem flag is pulled to
            ' i+1. As i advances, equal types form contiguous runs in order of first appearance.
            ' For example, types A,B,A,C,A become A,A,B,C,A and then A,A,A,B,C. Entries with a
            ' blank type at i are not grouped.
            For i = 1 To iCount
                For j = i + 1 To iCount
                    If Not ArrComponents(i).ComponentType.Trim = String.Empty Then
                        If (ArrComponents(i).ComponentType = ArrComponents(j).ComponentType) And (ArrComponents(i).IsSubSystem = ArrComponents(j).IsSubSystem) Then
                            tempArrayshape = ArrComponents(j)
                            For k As Int16 = j - 1 To i + 1 Step -1
                                ArrComponents(k + 1) = ArrComponents(k)
                            Next
                            ArrComponents(i + 1) = tempArrayshape
                            Exit For
                        End If
                    End If
                Next
            Next
        End If
        'Sort By ModelCode
        For i = 1 To iCount
            For j = i + 1 To iCount
                ' This grouping runs unconditionally and last, so equal model codes end up
                ' adjacent even if that breaks the type or position order set above. Blank or
                ' missing codes at i are left where they are.
                If (Not ArrComponents(i).ModelCode Is Nothing AndAlso Not ArrComponents(i).ModelCode.Trim = String.Empty) Then
                    If (ArrComponents(i).ModelCode = ArrComponents(j).ModelCode) And (ArrComponents(i).IsSubSystem = ArrComponents(j).IsSubSystem) Then
                        tempArrayshape = ArrComponents(j)
                        For k As Int16 = j - 1 To i + 1 Step -1
                            ArrComponents(k + 1) = ArrComponents(k)
                        Next
                        ArrComponents(i + 1) = tempArrayshape
                        Exit For
                    End If
                End If
            Next
        Next

        'Sort Component Accessories
        Dim arr1(1) As ModelInfo
        j = 0
        i = 0
        ' iCount is reused for the accessories. From here the same index variables walk
        ' ArrComponentAccessories.
        iCount = CompAccryCount
        For i = 1 To iCount
            For j = i + 1 To iCount
                ' A plain ascending-X exchange sort; accessories ignore the envelope flag and Y.
                If ArrComponentAccessories(i).PinX > ArrComponentAccessories(j).PinX Then
                    arr1(1) = ArrComponentAccessories(i)
                    ArrComponentAccessories(i) = ArrComponentAccessories(j)
                    ArrComponentAccessories(j) = arr1(1)
                End If
            Next
        Next

        ' As with the components, failures while reading parent names are aborted and not
        ' rethrown, and the remaining passes continue.
        oTrans = acDoc.Database.TransactionManager.StartTransaction()
        Try
            For i = 1 To iCount
                Dim PrevInsParentName As String = GetParentName(oTrans, ArrComponentAccessories(i).SymbolObjID, ArrComponentAccessories(i).IsSubSystem)
                Dim NextInsParentName As String
                For j = i + 1 To iCount
                    NextInsParentName = GetParentName(oTrans, ArrComponentAccessories(j).SymbolObjID, ArrComponentAccessories(j).IsSubSystem)
                    ' There is no X condition here: the next accessory with the same parent is
                    ' always pulled to i+1, which keeps the X order inside each parent group from
                    ' the sort above.
                    If (PrevInsParentName = NextInsParentName) Then
                        tempArrayshape = ArrComponentAccessories(j)
                        For k As Int16 = j - 1 To i + 1 Step -1
                            ArrComponentAccessories(k + 1) = ArrComponentAccessories(k)
                        Next
                        ArrComponentAccessories(i + 1) = tempArrayshape
                        Exit For
                    End If
                Next
            Next
            oTrans.Commit()
        Catch ex As Exception
            oTrans.Abort()
        Finally
            oTrans.Dispose()
        End Try

        'Sort Component Accessories by component Type
        If oHyDwSetting.GroupByComponentCode Then
            ' The same type grouping as for the components, applied to accessories only when the
            ' setting is on.
            For i = 1 To iCount
                For j = i + 1 To iCount
                    If Not ArrComponentAccessories(i).ComponentType.Trim = String.Empty Then
                        If (ArrComponentAccessories(i).ComponentType = ArrComponentAccessories(j).ComponentType) And (ArrComponentAccessories(i).IsSubSystem = ArrComponentAccessories(j).IsSubSystem) Then
                            tempArrayshape = ArrComponentAccessories(j)
                            For k As Int16 = j - 1 To i + 1 Step -1
                                ArrComponentAccessories(k + 1) = ArrComponentAccessories(k)
                            Next
                            ArrComponentAccessories(i + 1) = tempArrayshape
                            Exit For
                        End If
                    End If
                Next
            Next
        End If

        'Sort Component Accessories by Model Code
        For i = 1 To iCount
            ' Final pass: equal model codes with the same subsystem flag become adjacent, taking
            ' precedence over every earlier accessory ordering.
            For j = i + 1 To iCount
                If Not ArrComponentAccessories(i).ModelCode.Trim = String.Empty Then
                    If (ArrComponentAccessories(i).ModelCode = ArrComponentAccessories(j).ModelCode) And (ArrComponentAccessories(i).IsSubSystem = ArrComponentAccessories(j).IsSubSystem) Then
                        tempArrayshape = ArrComponentAccessories(j)
                        For k As Int16 = j - 1 To i + 1 Step -1
                            ArrComponentAccessories(k + 1) = ArrComponentAccessories(k)
                        Next
                        ArrComponentAccessories(i + 1) = tempArrayshape
                        Exit For
                    End If
                End If
            Next
        Next

    End Sub

End Class
