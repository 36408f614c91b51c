' Collects the selected drawing symbols into the form's component list and accessory list, then
' reorders both lists. One read transaction walks SymbolObjIds. It keeps envelopes, subsystem
' blocks and ordinary blocks whose component type is not NONE, and it appends the accessories of
' every valid symbol it visits. The component list is then sorted by position and reordered by
' parent name in a second transaction. After that it is grouped by component type, when the
' GroupByComponentCode setting is on, and by model code. The accessory list goes through the same
' kinds of steps in a third transaction; both lists are 1-based form fields bounded by totalSymbol
' and CompAccryCount.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawControls.Commands
Imports RenneRen
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_CommonFunction.ModCheckDocumentLock
Imports HyDrawCAD_CommonFunction.ModRetrieveItem
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_DataInterface.CommonFunctions
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_InsertSymbol.ModInsertSymbol
Imports HyDrawCAD_ObjectsManager.CommonFunctions
Imports HyDrawCAD_ObjectsManager.ModRetrieveItem
Imports HyDrawControls.HyDrawControls
Imports HyDrawSystem
Imports System.Runtime.InteropServices
Imports RenneRo
Partial Public Class FGenerateItem
    Inherits Form
#Region "Declaration Variable"
    ''' <summary>
    ''' Fills ArrComponents and ArrComponentAccessories from SymbolObjIds, using slots 1 to the
    ''' count and leaving slot 0 unfilled.
    ''' </summary>
    Public Sub ReadComponentAndAccessoryDataForMultipleCopy(oDoc As Document)
        ' With an empty selection nothing is reset, so the previous lists and counts stay as they
        ' were.
        If SymbolObjIds.Count = 0 Then Exit Sub
        ' Only the counters are reset, not the arrays. Each array is resized with ReDim Preserve
        ' only when an entry is kept, so these counts, not the array bounds, limit every loop
        ' below.
        totalSymbol = 0
        CompAccryCount = 0

        ' Created lazily and kept for later calls; it supplies every symbol test and property read
        ' in this method.
        If IsNothing(oSymbolProperty) Then oSymbolProperty = New SymbolProperty(oDoc)

        ' Entities are only opened for read here, so the commit just ends the transaction.
        Dim Tm As Transaction = oDoc.Database.TransactionManager.StartTransaction()
        Dim ent As Entity
        Dim oEnvelope As Polyline
        Dim SymObjID As ObjectId
        Dim IsEnvelope As Boolean = False
        Dim oBlockRef As BlockReference
        Dim ComponentType As String
        Try
            For Each SymObjID In SymbolObjIds
                ent = Tm.GetObject(SymObjID, OpenMode.ForRead)
                ' Entities that fail IsValidSymbol add nothing to either list.
                If oSymbolProperty.IsValidSymbol(ent) = True Then
                    '-----------------------
                    If oSymbolProperty.IsEnvelope(ent) = True Then
                        IsEnvelope = True
                        ' Implicit conversion: an entity reported as an envelope must be a
                        ' Polyline, or the cast throws and the Catch aborts and rethrows.
                        oEnvelope = ent
                        totalSymbol += 1

                        ' The array grows by one slot per kept symbol, so index totalSymbol is
                        ' always the entry being filled.
                        ReDim Preserve ArrComponents(totalSymbol)
                        ArrComponents(totalSymbol).ModelCode = oSymbolProperty.GetPropertyStoredInXRecord(oEnvelope, "ModelCode")
                        ' A missing model code is stored as an empty string so the grouping passes
                        ' below can call Trim on it.
                        If IsNothing(ArrComponents(totalSymbol).ModelCode) = True Then ArrComponents(totalSymbol).ModelCode = String.Empty
                        Dim MaxPoint As Point3d = oEnvelope.GeometricExtents.MaxPoint
                        Dim MinPoint As Point3d = oEnvelope.GeometricExtents.MinPoint
                        ' The envelope's pin is the midpoint of its bounding box with Z set to 0.
                        ' For example, extents (10,20) to (30,60) give a pin of (20,40).
                        Dim Center As New Point3d((MinPoint.X + (MaxPoint.X - MinPoint.X) / 2), (MinPoint.Y + (MaxPoint.Y - MinPoint.Y) / 2), 0)
                        '-----------------------
                        ArrComponents(totalSymbol).SymbolObjID = oEnvelope.ObjectId
                        ArrComponents(totalSymbol).PinX = Center.X
                        ArrComponents(totalSymbol).PinY = Center.Y
                        ArrComponents(totalSymbol).ComponentType = oSymbolProperty.GetComponentType(ent)
                        ArrComponents(totalSymbol).ComponentTypeGroup = "Envelope"
                        ArrComponents(totalSymbol).IsEnvelope = True
                        ArrComponents(totalSymbol).IsSubSystem = False 'used for Accessory only
                        '-----------------
                        Dim oAccs As New Accessories
                        ' Each accessory of the envelope becomes its own entry, carrying the
                        ' envelope's object id and centre pin so it sorts with its owner.
                        oAccs = oSymbolProperty.ReadAccessory(oEnvelope)
                        If oAccs.Count > 0 Then
                            For j As Short = 0 To oAccs.Count - 1
                                CompAccryCount += 1
                                ReDim Preserve ArrComponentAccessories(CompAccryCount)
                                ArrComponentAccessories(CompAccryCount).ModelCode = oAccs(j).ModelData("ModelCode").Value
                                ArrComponentAccessories(CompAccryCount).SymbolObjID = oEnvelope.ObjectId
                                ArrComponentAccessories(CompAccryCount).PinX = Center.X
                                ArrComponentAccessories(CompAccryCount).PinY = Center.Y
                                ArrComponentAccessories(CompAccryCount).AccessoryID = oAccs(j).NameID
                                ArrComponentAccessories(CompAccryCount).ComponentType = oSymbolProperty.GetComponentType(ent)
                                ArrComponentAccessories(CompAccryCount).ComponentTypeGroup = "Envelope"
                                ArrComponentAccessories(CompAccryCount).IsEnvelope = True
                                ArrComponentAccessories(CompAccryCount).ComponentCode = oAccs(j).ComponentCode
                                ArrComponents(totalSymbol).IsSubSystem = False 'used for Accessory only
                            Next
                        End If
                        '-----------------
                        oAccs = Nothing
                    Else
                        ' For non-envelopes the counter is raised before the checks and lowered
                        ' again in each rejecting branch, so totalSymbol ends up counting only
                        ' kept blocks and no slot is allocated for a rejected one.
                        totalSymbol += 1
                        ' Implicit conversion: every valid non-envelope symbol is treated as a
                        ' BlockReference.
                        oBlockRef = ent
                        ComponentType = oSymbolProperty.GetComponentType(oBlockRef)
                        IsEnvelope = False

                        '-----------------
                        If oSymbolProperty.IsValidSubSystem(ent) = True Then 'Collapse Subsystem box
                            ' Subsystem blocks are kept unless their type is NONE, compared
                            ' upper-cased and trimmed, so " none " is rejected too.
                            If ComponentType.ToUpperInvariant.Trim <> "NONE" Then
                                ReDim Preserve ArrComponents(totalSymbol)
                                ArrComponents(totalSymbol).ModelCode = oSymbolProperty.GetPropertyStoredInXRecord(oBlockRef, "ModelCode")
                                If IsNothing(ArrComponents(totalSymbol).ModelCode) = True Then ArrComponents(totalSymbol).ModelCode = String.Empty
                                ArrComponents(totalSymbol).SymbolObjID = oBlockRef.ObjectId
                                ' Block entries use the insertion point as their pin, while
                                ' envelopes use the box centre.
                                ArrComponents(totalSymbol).PinX = oBlockRef.Position.X
                                ArrComponents(totalSymbol).PinY = oBlockRef.Position.Y
                                ArrComponents(totalSymbol).ComponentType = ComponentType
                                ArrComponents(totalSymbol).ComponentTypeGroup = oSymbolProperty.GetComponentTypeGroup(oBlockRef)
                                ArrComponents(totalSymbol).IsEnvelope = False
                                ArrComponents(totalSymbol).IsSubSystem = False
                            Else
                                totalSymbol -= 1
                            End If
                        Else
                            If ComponentType.ToUpperInvariant.Trim <> "NONE" Then

                                ' Ports and connectors are kept out of the component list even
                                ' when they have a component type. And does not short-circuit, so
                                ' both tests always run.
                                If oSymbolProperty.IsPortSymbol(ent) = False And oSymbolProperty.IsHyDrawConnector(ent) = False Then
                                    ReDim Preserve ArrComponents(totalSymbol)
                                    ArrComponents(totalSymbol).ModelCode = oSymbolProperty.GetPropertyStoredInXRecord(oBlockRef, "ModelCode")
                                    If IsNothing(ArrComponents(totalSymbol).ModelCode) = True Then ArrComponents(totalSymbol).ModelCode = String.Empty
                                    ArrComponents(totalSymbol).SymbolObjID = oBlockRef.ObjectId
                                    ArrComponents(totalSymbol).PinX = oBlockRef.Position.X
                                    ArrComponents(totalSymbol).PinY = oBlockRef.Position.Y
                                    ArrComponents(totalSymbol).ComponentType = ComponentType
                                    ArrComponents(totalSymbol).ComponentTypeGroup = oSymbolProperty.GetComponentTypeGroup(oBlockRef)
                                    ArrComponents(totalSymbol).IsEnvelope = False
                                    ArrComponents(totalSymbol).IsSubSystem = False
                                Else
                                    totalSymbol -= 1
                                End If

                            Else
                                totalSymbol -= 1
                            End If
                        End If
                        '------------------
                    End If
                    '------------------
                    If IsEnvelope = False Then
                        Dim oAccs1 As New Accessories
                        oAccs1 = oSymbolProperty.ReadAccessory(oBlockRef)
                        If oAccs1.Count > 0 Then
                            For j As Short = 0 To oAccs1.Count - 1
                                CompAccryCount += 1
                                ReDim Preserve ArrComponentAccessories(CompAccryCount)
                                ' Each accessory takes its model code from its own model data, not
                                ' from the owning block.
                                ArrComponentAccessories(CompAccryCount).ModelCode = oAccs1(j).ModelData("ModelCode").Value
                                ArrComponentAccessories(CompAccryCount).SymbolObjID = oBlockRef.ObjectId
                                ArrComponentAccessories(CompAccryCount).PinX = oBlockRef.Position.X
                                ArrComponentAccessories(CompAccryCount).PinY = oBlockRef.Position.Y
                                ArrComponentAccessories(CompAccryCount).AccessoryID = oAccs1(j).NameID
                                ArrComponentAccessories(CompAccryCount).ComponentType = ComponentType
                                ArrComponentAccessories(CompAccryCount).ComponentTypeGroup = oSymbolProperty.GetComponentTypeGroup(oBlockRef)
                                ArrComponentAccessories(CompAccryCount).IsEnvelope = False
                                ArrComponentAccessories(CompAccryCount).IsSubSystem = False
                                ArrComponentAccessories(CompAccryCount).ComponentCode = oAccs1(j).ComponentCode
                            Next
                        End If
                        '------------------
                        oAccs1 = Nothing
                    End If
                    '------------------
                End If
            Next
            Tm.Commit()
        Catch ex As Exception
            ' Any exception aborts the transaction and is rethrown to the caller.
            Tm.Abort()
            Throw
        Finally
            ' The transaction is disposed whether the loop committed or aborted.
            Tm.Dispose()
        End Try
        '----- Sorting ArrComponents so that the envelope component always appear first on the list --------
        Dim g, i, TempTotalSymbol As Short
        TempTotalSymbol = totalSymbol
        g = 0
        i = 0
        ' Only CompTempArray(1) is used, as a one-item hold slot for swaps.
        Dim CompTempArray(1) As ModelInfo

        ' Exchange sort. Because And binds tighter than Or, entry i is swapped with a later entry
        ' g when i is not an envelope and either g is an envelope or g lies further left.
        ' Envelopes move to the front and stay there, since an envelope at i fails both tests; the
        ' rest follow by ascending PinX. Blocks at X 7 and X 2 plus an envelope end up as
        ' envelope, 2, 7.
        For i = 1 To TempTotalSymbol
            For g = i + 1 To TempTotalSymbol
                If ArrComponents(i).IsEnvelope = False And ArrComponents(g).IsEnvelope = True Or
                    ArrComponents(i).IsEnvelope = False And ArrComponents(i).PinX > ArrComponents(g).PinX Then
                    CompTempArray(1) = ArrComponents(i)
                    ArrComponents(i) = ArrComponents(g)
                    ArrComponents(g) = CompTempArray(1)
                End If
            Next
        Next
        '----- Sorting ArrComponents Y axis --------
        For i = 1 To TempTotalSymbol
            For g = i + 1 To TempTotalSymbol
                If ArrComponents(i).IsEnvelope = False And ArrComponents(g).IsEnvelope = True Or
                    ArrComponents(i).IsEnvelope = False And ArrComponents(i).PinX = ArrComponents(g).PinX Then
                    If ArrComponents(i).PinY > ArrComponents(g).PinY Then
                        CompTempArray(1) = ArrComponents(i)
                        ArrComponents(i) = ArrComponents(g)
                        ArrComponents(g) = CompTempArray(1)
                    End If
                End If
            Next
        Next

        '----- Sorting ArrComponents so that the child component appear right after the parent --------
        Tm = oDoc.Database.TransactionManager.StartTransaction()
        Try
            ' For each entry, the first later entry with the same parent name and a smaller PinX
            ' is lifted out, the entries between move down one slot, and it is placed right after
            ' i. A(P, x5), B(Q, x7), C(P, x2) becomes A, C, B. GetParentName runs for every pair,
            ' so the lookups grow with the square of the count.
            For i = 1 To TempTotalSymbol
                Dim parentname As String = GetParentName(Tm, ArrComponents(i).SymbolObjID, ArrComponents(i).IsSubSystem)
                For g = i + 1 To TempTotalSymbol
                    Dim CompName As String = GetParentName(Tm, ArrComponents(g).SymbolObjID, ArrComponents(g).IsSubSystem)
                    If parentname = CompName And ArrComponents(i).PinX > ArrComponents(g).PinX Then 'sorting the one with the same parent name
                        tempArrayshape = ArrComponents(g)
                        For p As Short = g - 1 To i + 1 Step -1
                            ArrComponents(p + 1) = ArrComponents(p)
                        Next p
                        ArrComponents(i + 1) = tempArrayshape
                        Exit For
                    End If
                Next
            Next
            ' The whole array is then replaced by what SortFirstParentThenChild returns for this
            ' transaction and count.
            ArrComponents = SortFirstParentThenChild(Tm, TempTotalSymbol)
            Tm.Commit()
        Catch ex As Exception
            ' Unlike the read phase, a failure here is not rethrown. The transaction is aborted
            ' and the method carries on with the array in whatever order it had reached.
            Tm.Abort()
        Finally
            Tm.Dispose()
        End Try

        ' This grouping runs only when the setting is on. Because it comes after the parent
        ' ordering, it can move entries away from their parents.
        If oHyDwSetting.GroupByComponentCode = True Then
            '----- Grouping components with the same component type --------
            For i = 1 To TempTotalSymbol
                For g = i + 1 To TempTotalSymbol
                    If ArrComponents(i).ComponentType.Trim <> String.Empty Then
                        If ArrComponents(i).ComponentType = ArrComponents(g).ComponentType And ArrComponents(i).IsSubSystem = ArrComponents(g).IsSubSystem Then
                            tempArrayshape = ArrComponents(g)
                            For p As Short = g - 1 To i + 1 Step -1
                                ArrComponents(p + 1) = ArrComponents(p)
                            Next p
                            ArrComponents(i + 1) = tempArrayshape
                            Exit For
                        End If
                    End If
                Next
            Next
            '-------------------
        End If

        '----- Grouping components with the same model code --------
        For i = 1 To TempTotalSymbol
            For g = i + 1 To TempTotalSymbol
                If ArrComponents(i).ModelCode.Trim <> String.Empty Then
                    If ArrComponents(i).ModelCode = ArrComponents(g).ModelCode And ArrComponents(i).IsSubSystem = ArrComponents(g).IsSubSystem Then
                        tempArrayshape = ArrComponents(g)
                        For p As Short = g - 1 To i + 1 Step -1
                            ArrComponents(p + 1) = ArrComponents(p)
                        Next p
                        ArrComponents(i + 1) = tempArrayshape
                        Exit For
                    End If
                End If
            Next
        Next
        '------------- Sorting Accessory ---------------
        Dim Dummy_ModelInfo() As ModelInfo = New ModelInfo(1) {}
        Dim i1, g1 As Short
        i1 = 0
        g1 = 0
        '----- Sorting PinX --------
        TempTotalSymbol = CompAccryCount
        ' Plain exchange sort by ascending PinX. Unlike the component passes, there is no envelope
        ' priority and no PinY tie-break.
        For i1 = 1 To TempTotalSymbol
            For g1 = i1 + 1 To TempTotalSymbol
                If ArrComponentAccessories(i1).PinX > ArrComponentAccessories(g1).PinX Then
                    Dummy_ModelInfo(1) = ArrComponentAccessories(i1)
                    ArrComponentAccessories(i1) = ArrComponentAccessories(g1)
                    ArrComponentAccessories(g1) = Dummy_ModelInfo(1)
                End If
            Next
        Next

        '----- Sorting so that the child component appear right after the parent --------
        Tm = oDoc.Database.TransactionManager.StartTransaction()
        Try
            For i1 = 1 To TempTotalSymbol
                Dim parentname As String = GetParentName(Tm, ArrComponentAccessories(i1).SymbolObjID, ArrComponentAccessories(i1).IsSubSystem)
                For g1 = i1 + 1 To TempTotalSymbol
                    Dim CompName As String = GetParentName(Tm, ArrComponentAccessories(g1).SymbolObjID, ArrComponentAccessories(g1).IsSubSystem)
                    If parentname = CompName Then
                        tempArrayshape = ArrComponentAccessories(g1)
                        For p As Short = g1 - 1 To i1 + 1 Step -1
                            ArrComponentAccessories(p + 1) = ArrComponentAccessories(p)
                        Next p
                        ArrComponentAccessories(i1 + 1) = tempArrayshape
                        Exit For
                    End If
                Next
            Next
            Tm.Commit()
        Catch ex As Exception
            ' As in the component phase, a failure is aborted without rethrowing, and the
            ' accessory list keeps its partly sorted order.
            Tm.Abort()
        Finally
            Tm.Dispose()
        End Try

        ' Accessories are grouped by component type under the same setting and with the same
        ' lift-and-insert step as the components.
        If oHyDwSetting.GroupByComponentCode = True Then
            '----- Grouping accessories with the same component type --------
            For i1 = 1 To TempTotalSymbol
                For g1 = i1 + 1 To TempTotalSymbol
                    If ArrComponentAccessories(i1).ComponentType.Trim <> String.Empty Then
                        If ArrComponentAccessories(i1).ComponentType = ArrComponentAccessories(g1).ComponentType And ArrComponentAccessories(i1).IsSubSystem = ArrComponentAccessories(g1).IsSubSystem Then
                            tempArrayshape = ArrComponentAccessories(g1)
                            For p As Short = g1 - 1 To i1 + 1 Step -1
                                ArrComponentAccessories(p + 1) = ArrComponentAccessories(p)
                            Next p
                            ArrComponentAccessories(i1 + 1) = tempArrayshape
                            Exit For
                        End If
                    End If
                Next
            Next
            '-------------------
        End If

        '----- Grouping accessories with the same model code --------
        For i1 = 1 To TempTotalSymbol
            For g1 = i1 + 1 To TempTotalSymbol
                If ArrComponentAccessories(i1).ModelCode.Trim <> String.Empty Then
                    If ArrComponentAccessories(i1).ModelCode = ArrComponentAccessories(g1).ModelCode And ArrComponentAccessories(i1).IsSubSystem = ArrComponentAccessories(g1).IsSubSystem Then
                        tempArrayshape = ArrComponentAccessories(g1)
                        For p As Short = g1 - 1 To i1 + 1 Step -1
                            ArrComponentAccessories(p + 1) = ArrComponentAccessories(p)
                        Next p
                        ArrComponentAccessories(i1 + 1) = tempArrayshape
                        Exit For
                    End If
                End If
            Next
        Next

    End Sub
#End Region
End Class
