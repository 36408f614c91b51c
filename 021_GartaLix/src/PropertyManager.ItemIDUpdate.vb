' Keeps accessory item IDs and drawn balloons in step with property edits on the PropertyManager
' control. When a component's item ID changes, the old and new IDs lose their count suffix, and
' each accessory ID's leading component part is rewritten before the list is saved back to the
' entity. Two handlers on oHydrwSystem react to balloon-type and design-data changes. Each finds
' the entity from the symbol's ShapeID handle and works under a document lock. It then redraws or
' updates the display and refreshes the screen and the active system, returning early while
' certain named commands run.
#Region "Imports"


Imports HyDrawSystem
Imports HyDrawControls
Imports HyDrawCAD_ObjectsManager
Imports HyDrawCAD_CommonFunction

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Imports RenneRo.CLocalization
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_Connections
Imports HyDraw_UnitConverter
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_DataInterface

#End Region


Partial Public Class PropertyManager
    Inherits System.Windows.Forms.UserControl


#Region "Component Accessory ItemID Methods"
    ''' <summary>
    ''' Update ItemID of availble Accessory Comp by removing occurance of component id
    ''' </summary>
    ''' <param name="oEntity">Entity which contains component</param>
    ''' <param name="oComp">Newly udpated component object</param>
    ''' <param name="OldValue">OldValue of updated ItemidID</param>
    Private Sub UpdateAccessoryIDOnItemIDUpdate(ByVal oEntity As Entity, ByRef oComp As Object, ByVal OldValue As String, ByVal NewItemID As String)
        Try

            ' Accessory IDs are rewritten only when this drawing setting is on; otherwise they
            ' stay as they were.
            If DrgSetting.DisplayAccessoryItemIDAsPerComponent = True Then
                Dim nEntityID As ObjectId = oEntity.ObjectId
                Dim bIsIDVisible As Boolean = oSymbolProperty.IsAccessoryIDVisible(nEntityID)

                Dim strAccSubID As String = ""
                Dim istart As Integer = 0

                If oSymbolProperty.IsIncludedinPartList(oEntity) = False Then
                    bIsIDVisible = False
                End If


                ' Settings are read from the current document; they choose both the separator
                ' inserted below and how count suffixes are stripped.
                Dim oDrgSettings As HyDrawCAD2021_Utility.Settings
                oDrgSettings = CUtility.ReadData(oDocument)

                ' Str2 is the separator placed between component ID and accessory ID: a dash by
                ' default, a dot when ItemIDSeparator is kDot.
                Dim Str1 As String = "."
                Dim Str2 As String = "-"

                If oDrgSettings.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                    Str1 = "-"
                    Str2 = "."
                End If

                ' Counts are stripped so that grouped copies compare by their base ID, e.g. with
                ' dot separators "12.2" and "12.3" both become "12" and the method exits at the
                ' next line without touching any accessory.
                NewItemID = RemoveCountFromCompItemID(NewItemID, oDrgSettings)
                OldValue = RemoveCountFromCompItemID(OldValue, oDrgSettings)

                If NewItemID = OldValue Then Exit Sub

                ' oComp is late-bound, so it must expose Accessories with Count and
                ' Item(i).ItemID.Value at run time.
                For i = 0 To oComp.Accessories.Count - 1

                    strAccSubID = CStr(oComp.Accessories.Item(i).ItemID.Value)
                    istart = OldValue.Length
                    ' An empty old ID means no prefix to replace, so every accessory gets one; new
                    ' "15" with a dash separator turns "1" into "15-1". Both IDs cannot be empty
                    ' here, because equal values exit earlier.
                    If OldValue = String.Empty Then
                        'For blank old value Add new component id to accessory item id
                        strAccSubID = NewItemID & Str2 & strAccSubID
                    Else
                        ' StartsWith checks that the accessory id begins with the old id, and Remove
                        ' cuts those OldValue.Length characters. For example, old "12", accessory "12.1" and
                        ' new "15" give ".1", then "15.1".
                        If OldValue <> strAccSubID And strAccSubID.StartsWith(OldValue) = True Then
                            'Remove old component id from accessory item id
                            strAccSubID = strAccSubID.Remove(0, istart)
                            strAccSubID = NewItemID & strAccSubID
                            ' A leading separator can only remain when NewItemID is empty: old
                            ' "12", new "" and accessory "12.1" give ".1", then "1".
                            If strAccSubID.StartsWith(".") = True Or strAccSubID.StartsWith("-") = True Then
                                strAccSubID = strAccSubID.Remove(0, 1)
                            End If
                        Else
                            ' Accessories that do not start with the old ID, or equal it exactly,
                            ' get the new prefix; when the new ID is empty they are left
                            ' unchanged.
                            If NewItemID <> "" Then
                                'Add new component id to accessory item id if accessory has no occurance of old value
                                strAccSubID = NewItemID & Str2 & strAccSubID
                            End If
                        End If
                    End If

                    oComp.Accessories.Item(i).ItemID.Value = strAccSubID

                Next


                ' The loop only changes the in-memory accessory objects; this call writes them
                ' back to the entity.
                oSymbolProperty.SaveAccessories(oEntity, oComp.Accessories)
            End If


        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Remove count suffix from item id to generate ID which can be synchronized with Accessory
    ''' </summary>
    Private Shared Function RemoveCountFromCompItemID(ByVal ItemID As String, ByVal DrgSetting As HyDrawCAD2021_Utility.Settings) As String
        ' Grouped identical items use the component separator and count settings; otherwise
        ' DisplayItemIDAsNo1 selects the general separator and accessory count settings.
        If DrgSetting.CompGroupIdenticalItems = True Then

            Dim strSeparator As String = String.Empty
            If DrgSetting.ComponentItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                strSeparator = "-"
            Else
                If DrgSetting.ComponentItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                    strSeparator = "."
                End If
            End If

            If strSeparator <> String.Empty Then
                ' LastIndexOf removes only the last segment, so "12.3.2" becomes "12.3"; an index
                ' of 0 (leading separator) or -1 (none) returns the ID unchanged.
                Dim separatorIndex As Integer = ItemID.LastIndexOf(strSeparator)
                If separatorIndex > 0 Then
                    Return ItemID.Substring(0, separatorIndex)
                Else
                    Return ItemID
                End If
            Else
                If DrgSetting.ComponentItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kNumeric Then
                    Dim istart As Integer = ItemID.Length
                    ' Walking back from the end, the first digit found ends the result, so
                    ' trailing non-digits are cut: "12ab" becomes "12". An ID with no digit is
                    ' returned whole.
                    For k As Integer = istart To 1 Step -1
                        If IsNumeric(ItemID.Substring(k - 1, 1)) = True Then
                            Return ItemID.Substring(0, k)
                        End If
                    Next
                    Return ItemID
                Else
                    Return ItemID
                End If
            End If
        ElseIf DrgSetting.DisplayItemIDAsNo1 = True Then
            Dim strSeparator As String = String.Empty
            If DrgSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash Then
                strSeparator = "-"
            Else
                If DrgSetting.ItemIDSeparator = HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDot Then
                    strSeparator = "."
                End If
            End If

            If strSeparator <> String.Empty Then
                Dim separatorIndex As Integer = ItemID.LastIndexOf(strSeparator)
                If separatorIndex > 0 Then
                    Return ItemID.Substring(0, separatorIndex)
                Else
                    Return ItemID
                End If
            Else
                If DrgSetting.AccessoryItemIDCount = HyDrawCAD2021_Utility.Settings.EnumItemIDCount.kNumeric Then
                    Dim istart As Integer = ItemID.Length
                    For k As Integer = istart To 1 Step -1
                        If IsNumeric(ItemID.Substring(k - 1, 1)) = True Then
                            Return ItemID.Substring(0, k)
                        End If
                    Next
                    Return ItemID
                Else
                    Return ItemID
                End If
            End If
        End If
        ' Neither setting applies, so the ID is used as given.
        Return ItemID
    End Function
#End Region

#Region "Balloon Events"

    ''' <summary>
    ''' Redraw ItemID Balloon
    ''' and redraw Accessory item balloon
    ''' </summary>
    Private Sub oHydrwSystem_ObjectBalloonTypeChanged(sender As Object, e As ObjectPropertyChangedEventArgs) _
                            Handles oHydrwSystem.ObjectBalloonTypeChanged
        ' Balloon redraws are skipped while these item-ID assignment commands are running.
        If oDocument.CommandInProgress.ToUpper().Equals("ASSIGNITEMID") Then Exit Sub
        If oDocument.CommandInProgress.ToUpper().Equals("ASSIGNHOSEID") Then Exit Sub
        ' The lock lets the handler modify the drawing from a control event; Using releases it
        ' even when drawing fails.
        Using DLock As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, "EditProperty", "EditProperty", False)
            Dim stHandle As String = e.ObjectChanged.Symbol.ShapeID
            Dim Entity As Entity = GetEntityFromHandle(stHandle)
            ' The balloon type index comes from the new property value and is reused for every
            ' accessory balloon below.
            oSymbolProperty.DrawBalloon(Entity.Id, GetBalloonTypeIndex(e.PropertyChanged.Value), False)
            If e.ObjectChanged.Accessories.count > 0 Then
                For i As Integer = 0 To e.ObjectChanged.Accessories.count - 1
                    ' Accessories whose ItemID is blank or whitespace have no balloon to redraw
                    ' and are skipped.
                    If e.ObjectChanged.Accessories(i).ItemID.Value.Trim <> String.Empty Then
                        oSymbolProperty.DrawAccssryBalloon(Entity.ObjectId, e.ObjectChanged.Accessories(i).NameID, GetBalloonTypeIndex(e.PropertyChanged.Value), False)
                    End If
                Next
            End If
            oDocument.Editor.UpdateScreen()
            HyDrawObjectsManager.UpdateActiveHyDrawSystem(Entity.ObjectId)
        End Using
    End Sub
#End Region

    ''' <summary>
    ''' Design data edits are written to the entity, and then the shown text is refreshed: envelopes
    ''' update the one changed property, other symbols update all shown properties, and connectors
    ''' update text by the property's internal name.
    ''' </summary>
    Private Sub oHydrwSystem_ObjectDesignDataValeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs) Handles oHydrwSystem.ObjectDesignDataValeChanged

        ' Purge commands change many values at once, so per-property display updates are skipped
        ' while they run.
        If oDocument.CommandInProgress.ToUpper().Equals("PURGEPROPS") Then Exit Sub
        If oDocument.CommandInProgress.ToUpper().Equals("PURGEPRICE") Then Exit Sub

        Using DLock As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, "EditProperty", "EditProperty", False)
            Dim stHandle As String = e.ObjectChanged.Symbol.ShapeID
            Try

                Dim Entity As Entity = GetEntityFromHandle(stHandle)
                ' The stored design value is updated first, so the display updates below read the
                ' new value.
                oSymbolProperty.UpadateDesignPropertyValue(Entity, e.PropertyChanged)

                If oSymbolProperty.IsHyDrawConnector(Entity) = False Then

                    If oSymbolProperty.IsEnvelope(Entity) = True Then
                        oSymbolProperty.UpdateEnvelopeDisplayPropertyValue(e.ObjectChanged, Entity.ObjectId, e.PropertyChanged)
                    Else
                        oSymbolProperty.UpdateAllDisplayPropertyValue(e.ObjectChanged, Entity.ObjectId)
                    End If
                Else
                    oConnectionProperty.UpdateDisplayText(Entity, _
                        e.PropertyChanged.InternalName, _
                        e.PropertyChanged.Value)
                End If


                oDocument.Editor.UpdateScreen()

                ' Errors inside this block are caught here, so the screen refresh and system
                ' update run only when all earlier steps succeed.
                HyDrawObjectsManager.UpdateActiveHyDrawSystem(Entity.ObjectId)
            Catch ex As Exception

            End Try

        End Using


    End Sub


End Class
