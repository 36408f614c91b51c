' Handles the include-in-parts-list toggle for a selected component or envelope, keeping the
' in-memory properties and the drawing entity in step. UpdateIncludeInParrtList resolves the
' drawing entity from the symbol's shape handle and sets the inclusion flags on both the object
' and the entity. Excluding clears and locks item IDs, deletes balloons and can do the same for
' every accessory. Re-including only unlocks the IDs. The entity is then pushed back to the active
' system.
Imports HyDrawSystem
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_ObjectsManager

Partial Public Class PropertyManager
    Inherits UserControl

    ''' <summary>
    ''' SelectedComp is late-bound, and checkedstatus is a String evaluated as a Boolean, so it must
    ''' convert (for example "True" or "False") or the If throws. True means the item is being
    ''' excluded.
    ''' </summary>
    Private Sub UpdateIncludeInParrtList(ByVal SelectedComp As Object, ByVal checkedstatus As String, ByVal excludeAcc As Boolean)
        If Not (SelectedComp Is Nothing) Then

            Dim sId As String = SelectedComp.Symbol.ShapeID
            ' The shape ID is a drawing handle, so every later drawing update in this method
            ' targets this one entity.
            Dim acEntity As Entity = GetEntityFromHandle(sId)
            If TypeOf SelectedComp Is Component Then
                If checkedstatus Then
                    SelectedComp.internalproperties.item("IncludedinPartsList").value = False
                    oSymbolProperty.UpadateInternalPropertyValue(acEntity, SelectedComp.internalproperties.item("IncludedinPartsList"))
                    ' The item ID is emptied in the model here and in the drawing attribute below,
                    ' then its balloon is removed, so no stale number survives exclusion.
                    SelectedComp.symbol.ItemID.value = String.Empty

                    SelectedComp.symbol.ItemID.IsReadonly = True
                    oSymbolProperty.ShowHideItemID(acEntity, False)
                    oSymbolProperty.UpadateItemID(acEntity, String.Empty)
                    oSymbolProperty.DeleteItemIdBalloon(acEntity)
                    ' excludeAcc also strips accessory item IDs and balloons; otherwise
                    ' accessories stay numberable even though the parent is excluded.
                    If excludeAcc Then
                        IncludeAccessoryIds(acEntity, SelectedComp.accessories, False)
                        If SelectedComp.internalproperties.item("IncludedAccessoriesinPartsList") Is Nothing Then
                            oSymbolProperty.AddIncludeAccInPLInternalProperty(acEntity)
                            CheckIncludeAccessoryInpartsListAndAdd(DirectCast(SelectedComp, HyDrawSystem.Component))
                        End If
                        SelectedComp.internalproperties.item("IncludedAccessoriesinPartsList").value = False
                        oSymbolProperty.UpadateInternalPropertyValue(acEntity, SelectedComp.internalproperties.item("IncludedAccessoriesinPartsList"))
                    Else
                        IncludeAccessoryIds(acEntity, SelectedComp.accessories, True)
                        If SelectedComp.accessories.count = 0 Then
                            ' Only a component with no accessories gets its balloon type switched,
                            ' to entry 5 of the type's selection list.
                            SelectedComp.symbol.BalloonType.value = SelectedComp.symbol.BalloonType.selectionList(5)
                        End If
                    End If
                Else
                    SelectedComp.internalproperties.item("IncludedinPartsList").value = True
                    oSymbolProperty.UpadateInternalPropertyValue(acEntity, SelectedComp.internalproperties.item("IncludedinPartsList"))
                    ' On re-inclusion the accessory flag is only updated if it was created
                    ' earlier, because it is never added on this path.
                    If Not (SelectedComp.internalproperties.item("IncludedAccessoriesinPartsList") Is Nothing) Then
                        SelectedComp.internalproperties.item("IncludedAccessoriesinPartsList").value = True
                        oSymbolProperty.UpadateInternalPropertyValue(acEntity, SelectedComp.internalproperties.item("IncludedAccessoriesinPartsList"))
                    End If
                    ' The emptied item ID is not restored; it is only unlocked and shown again for
                    ' the user to refill.
                    SelectedComp.symbol.ItemID.IsReadonly = False
                    oSymbolProperty.ShowHideItemID(acEntity, True)
                    IncludeAccessoryIds(acEntity, SelectedComp.accessories, True)
                End If
            ElseIf TypeOf SelectedComp Is Envelope Then
                If checkedstatus Then
                    SelectedComp.internalproperties.item("IncludedinPartsList").value = False
                    oSymbolProperty.UpadateInternalPropertyValue(acEntity, SelectedComp.internalproperties.item("IncludedinPartsList"))
                    SelectedComp.symbol.ItemID.value = String.Empty

                    SelectedComp.symbol.ItemID.IsReadonly = True

                    oSymbolProperty.DeleteItemIdBalloon(acEntity)
                    If excludeAcc Then
                        IncludeAccessoryIds(acEntity, SelectedComp.accessories, False)
                        If SelectedComp.internalproperties.item("IncludedAccessoriesinPartsList") Is Nothing Then
                            oSymbolProperty.AddIncludeAccInPLInternalProperty(acEntity)
                            ' This builds the same read-only property, default True, that
                            ' CheckIncludeAccessoryInpartsListAndAdd builds for components.
                            Dim propitem As New PropertySpec()
                            propitem.Name = "IncludedAccessoriesinPartsList"
                            propitem.InternalName = "IncludedAccessoriesinPartsList"
                            propitem.Value = True
                            propitem.IsReadonly = True
                            SelectedComp.internalproperties.AddProperty(propitem)
                        End If
                        SelectedComp.internalproperties.item("IncludedAccessoriesinPartsList").value = False
                        oSymbolProperty.UpadateInternalPropertyValue(acEntity, SelectedComp.internalproperties.item("IncludedAccessoriesinPartsList"))
                    Else
                        IncludeAccessoryIds(acEntity, SelectedComp.accessories, True)
                        If SelectedComp.accessories.count = 0 Then
                            SelectedComp.symbol.BalloonType.value = SelectedComp.symbol.BalloonType.selectionList(5)
                        End If
                    End If
                Else
                    SelectedComp.internalproperties.item("IncludedinPartsList").value = True
                    oSymbolProperty.UpadateInternalPropertyValue(acEntity, SelectedComp.internalproperties.item("IncludedinPartsList"))
                    If Not (SelectedComp.internalproperties.item("IncludedAccessoriesinPartsList") Is Nothing) Then
                        SelectedComp.internalproperties.item("IncludedAccessoriesinPartsList").value = True
                        oSymbolProperty.UpadateInternalPropertyValue(acEntity, SelectedComp.internalproperties.item("IncludedAccessoriesinPartsList"))
                    End If
                    SelectedComp.symbol.ItemID.IsReadonly = False
                    IncludeAccessoryIds(acEntity, SelectedComp.accessories, True)
                End If
            End If
            ' This runs after either branch and also for any other object type, since it sits
            ' outside the type checks.
            HyDrawObjectsManager.UpdateActiveHyDrawSystem(acEntity.ObjectId)
        End If
    End Sub
    ''' <summary>
    ''' Adds the read-only accessory flag, defaulting to True, only when absent, so repeated calls
    ''' never create duplicates.
    ''' </summary>
    Public Sub CheckIncludeAccessoryInpartsListAndAdd(ByVal ocomp As Component)
        If Not ocomp.InternalProperties.PropertyExists("IncludedAccessoriesinPartsList") Then
            Dim propitem As New PropertySpec()
            propitem.Name = "IncludedAccessoriesinPartsList"
            propitem.InternalName = "IncludedAccessoriesinPartsList"
            propitem.Value = True
            propitem.IsReadonly = True
            ocomp.InternalProperties.AddProperty(propitem)
        End If
    End Sub
    ''' <summary>
    ''' Nothing happens for an empty collection. Otherwise indices run from 0 to Count-1, so three
    ''' accessories give 0, 1 and 2.
    ''' </summary>
    Private Sub IncludeAccessoryIds(ByVal acEntity As Entity, ByRef Accessories As Accessories, ByVal IsInclude As Boolean)
        If Accessories.Count > 0 Then
            Dim noofAccessories As Integer = Accessories.Count - 1
            If IsInclude = False Then
                For noofAcc = 0 To noofAccessories
                    ' The drawing ID is cleared before the model value, both keyed by the
                    ' accessory's NameID, and then its balloon is deleted.
                    oSymbolProperty.UpdateAccessoryItemID(acEntity.ObjectId, Accessories.Item(noofAcc).NameID, String.Empty)
                    Accessories.Item(noofAcc).ItemID.Value = String.Empty
                    Accessories.Item(noofAcc).ItemID.IsReadonly = True
                    oSymbolProperty.DeleteAccssryBalloon(acEntity.ObjectId, Accessories.Item(noofAcc).NameID)
                Next
            Else
                ' Inclusion only unlocks the accessory IDs; cleared values stay empty.
                For noofAcc = 0 To noofAccessories
                    Accessories.Item(noofAcc).ItemID.IsReadonly = False
                Next

            End If
        End If
    End Sub
End Class
