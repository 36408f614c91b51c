' Handles the property grid's accessory fetch button for the selected component. Under a document
' lock it opens either a linked-accessory dialog or, for ports and when that dialog returns
' "AddNew", a plain accessory picker. It then reassigns accessory item IDs, writes the list back
' to the drawing entity, sorts it, refreshes the grid and synchronizes the active system. When the
' linked dialog reports deletions, UpdateDeletedAccessories rebuilds the list and rewrites each
' accessory's item ID text. The shared fields DrgSetting, oSymbolProperty and the two accessory
' collections link these steps.
Imports HyDrawCAD2021_Utility.CUtility
Imports RenneRo
Imports HyDrawControls
Imports HyDrawSystem
Imports HyDrawSystem.ComponentBase
Imports HyDrawCAD_DataInterface.FProperty
Imports HyDrawCAD_DataInterface.FItem

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports System
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_ObjectsManager.HyDrawObjectsManager
Imports HyDrawCAD_Connections.HyDrawConnections
Imports HyDrawCAD_InsertSymbol
Imports System.Windows.Forms
Imports HyDrawCAD2021_Utility

Partial Public Class PropertyManager
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Acts only on the results "AddNew" and "OK"; any other dialog result leaves the component
    ''' untouched. Any exception is shown in a message box, and the Using block releases the lock on
    ''' every exit path.
    ''' </summary>
    Private Sub HyDrawPropertyGrid_AccessoryFetchButtonClick(sender As Object, e As System.EventArgs) Handles HyDrawPropertyGrid.AccessoryFetchButtonClick
        ' Every branch below writes to the entity, so the document must be locked before any
        ' change.
        Using elock As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, "ModifyAccessory", "ModifyAccessory", False)
            Try
                Dim oTmpComp As Object = HyDrawPropertyGrid.SelectedObject
                ' Exiting here still disposes the lock, because the exit passes through the Using
                ' block.
                If oTmpComp Is Nothing Then Exit Sub

                ' Both collections are recreated on each click, so nothing carries over from an
                ' earlier component.
                oInitialAccessories = New Collection
                oAccessoriesItem = New Collection
                Dim sShapID As String = oTmpComp.Symbol.ShapeID
                Dim oEntity = GetEntityFromHandle(sShapID)

                Dim oAccessory As Accessory
                For Each oAccessory In oTmpComp.Accessories
                    ' The NameID is the collection key; a second accessory with the same NameID
                    ' makes Add raise an error, which the Catch block reports.
                    oInitialAccessories.Add(oAccessory, oAccessory.NameID)
                Next

                DrgSetting = CUtility.ReadData(oDocument)
                Dim iCounterStart As Integer
                If oTmpComp.Accessories IsNot Nothing Then
                    ' Holds the accessory count from before any edit; zero means the component had
                    ' no accessories, which gates the balloon default and the sub-item ID below.
                    iCounterStart = oTmpComp.Accessories.count
                End If
                Dim oLinkedAccessories = New FLinkedAccessories()
                Dim LinkedAccessoriesResult As String = String.Empty
                Dim bComp As Boolean
                Dim oinstrumentAccessory As Accessories

                ' Ports skip the linked-accessory dialog and go straight to the plain picker.
                If oTmpComp.componenttype <> "Port" Then
                    LinkedAccessoriesResult = oLinkedAccessories.SelectLinkedAccessories(oTmpComp.Accessories, oTmpComp.ModelData.Item("ModelCode").Value, oTmpComp.Application, DrgSetting.DrawingUnit, True)
                Else
                    LinkedAccessoriesResult = "AddNew"
                End If

                If LinkedAccessoriesResult = "AddNew" Then
                    FAccessory.SetResourceManager(resManager)
                    Dim oAccessories As FAccessory = New FAccessory
                    bComp = False
                    bComp = oAccessories.SelectComponent(oTmpComp.Accessories, oTmpComp.Application, DrgSetting.DrawingUnit, oinstrumentAccessory)
                    Dim iBalloonTypeSetting As Settings.EnumBalloonType = DrgSetting.AccessoryBalloonType
                    oinstrumentAccessory = oAccessories.GetAddedAccessory

                    ' If the picker returns False, nothing is saved or renumbered.
                    If bComp Then
                        ' Example: a port with no accessories whose balloon reads "None" gets the
                        ' balloon type from the drawing settings.
                        If oTmpComp.componenttype = "Port" And iCounterStart = 0 Then
                            If oTmpComp.Symbol.BalloonType.Value = resManager.GetString("None") Then
                                oTmpComp.Symbol.BalloonType.Value = GetBallonTypeString(iBalloonTypeSetting)
                            End If
                        End If

                        'Add Accessory No
                        Call AssignItemIDToCompAccessory(oEntity.ObjectId, oTmpComp, True, True, False)

                        ' Envelope symbols and ordinary symbols keep their accessories in
                        ' different storage, so each needs its own save call.
                        If oSymbolProperty.IsEnvelope(oEntity) Then
                            Call oSymbolProperty.SaveEnvelopeAccessories(oEntity, oTmpComp.Accessories)
                        Else
                            Call oSymbolProperty.SaveAccessories(oEntity, oTmpComp.Accessories)
                        End If
                        oTmpComp.Accessories.sort()

                        HyDrawPropertyGrid.SelectedObject = oTmpComp

                        ' The Or condition passes unless the component is excluded from the parts
                        ' list and accessories are also excluded. Because of iCounterStart = 0, it
                        ' runs only when the component gets its first accessories.
                        If iCounterStart = 0 And DrgSetting.DisplayItemIDAsNo1 Then
                            If oTmpComp.InternalProperties.Item("IncludedinPartsList").Value = True _
                                Or (oTmpComp.InternalProperties.Item("IncludedinPartsList").Value = False And DrgSetting.ExcludeAccessories = False) Then
                                Call AddSubItemIDToCompID(oEntity, oTmpComp, DrgSetting, oSymbolProperty)
                            End If
                        End If

                        ' Synchronizes the parts list with the changed accessories.
                        Call UpdateActiveHyDrawSystem(oEntity.ObjectId)
                    End If

                ElseIf LinkedAccessoriesResult = "OK" Then
                    Dim iBalloonTypeSetting As Settings.EnumBalloonType = DrgSetting.AccessoryBalloonType
                    oinstrumentAccessory = oLinkedAccessories.GetAddedAccessory
                    Dim oDeletedAccessories As New Collection
                    oDeletedAccessories = oLinkedAccessories.GetDeletedAccessories

                    ' Same port balloon default as in the AddNew branch.
                    If oTmpComp.componenttype = "Port" And iCounterStart = 0 Then
                        If oTmpComp.Symbol.BalloonType.Value = resManager.GetString("None") Then
                            oTmpComp.Symbol.BalloonType.Value = GetBallonTypeString(iBalloonTypeSetting)
                        End If
                    End If

                    'Add Accessory No
                    Call AssignItemIDToCompAccessory(oEntity.ObjectId, oTmpComp, True, True, False)

                    If oSymbolProperty.IsEnvelope(oEntity) Then
                        Call oSymbolProperty.SaveEnvelopeAccessories(oEntity, oTmpComp.Accessories)
                    Else
                        Call oSymbolProperty.SaveAccessories(oEntity, oTmpComp.Accessories)
                    End If

                    ' Item IDs are rewritten only when the dialog removed at least one accessory.
                    If Not oDeletedAccessories Is Nothing AndAlso oDeletedAccessories.Count > 0 Then
                        Call UpdateDeletedAccessories(oEntity, oTmpComp)
                    End If
                    'Sort Accessories
                    oTmpComp.Accessories.sort()

                    HyDrawPropertyGrid.SelectedObject = oTmpComp

                    If iCounterStart = 0 And DrgSetting.DisplayItemIDAsNo1 Then
                        If oTmpComp.InternalProperties.Item("IncludedinPartsList").Value = True _
                            Or (oTmpComp.InternalProperties.Item("IncludedinPartsList").Value = False And DrgSetting.ExcludeAccessories = False) Then
                            Call AddSubItemIDToCompID(oEntity, oTmpComp, DrgSetting, oSymbolProperty)
                        End If
                    End If
                    ' Receives the accessory count after deletions and sorting.
                    Call oSymbolProperty.DeleteUnusedAccessoryIDAndBalloon(oEntity.Id, oTmpComp.Accessories.count)

                    'Synchronize Parts List
                    Call UpdateActiveHyDrawSystem(oEntity.ObjectId)

                    ' Only this branch clears the shared collections; the AddNew branch leaves
                    ' them set.
                    oInitialAccessories = Nothing : oAccessoriesItem = Nothing
                End If
            Catch ex As System.Exception
                MessageBox.Show(ex.Message, "ModifyAccessory", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Rebuilds the component's accessory list in its current order, then writes each accessory's
    ''' item ID to the entity. With assembly IDs on, for example, assembly "A1" and item "3" become
    ''' "A1-3" with the dash separator and "A1.3" otherwise.
    ''' </summary>
    Private Sub UpdateDeletedAccessories(oEntity As Entity, ByRef SelectedComponent As Object)
        Dim sAssemblyID, sSeparator As String
        Dim oTmpAccessories As New Accessories
        Dim oAccessory As Accessory
        Dim i As Integer

        For Each oAccessory In SelectedComponent.Accessories
            ' The accessories are copied out first because the live collection is emptied and
            ' refilled below.
            oTmpAccessories.Add(oAccessory, False)
        Next
        SelectedComponent.Accessories.RemoveAll()

        sAssemblyID = ""
        sSeparator = "."
        ' Without the assembly ID setting, the prefix stays empty and the plain item ID is
        ' written.
        If DrgSetting.DisplayAssemblyID Then
            sAssemblyID = oSymbolProperty.GetAssemblyID(oEntity)
            If DrgSetting.ItemIDSeparator = Settings.EnumItemIDSeparator.kDash Then sSeparator = "-"
        End If

        For i = 0 To oTmpAccessories.Count - 1
            SelectedComponent.Accessories.Add(oTmpAccessories(i))
            ' Envelopes take the bare item ID with the text size and the loop index, and never get
            ' the assembly prefix.
            If oSymbolProperty.IsEnvelope(oEntity) Then
                Call oSymbolProperty.UpdateEnvelopeAccessoryID(oEntity.ObjectId, oTmpAccessories(i).NameID, oTmpAccessories(i).ItemID.Value, DrgSetting.DisplayTextSize, True, i)
            Else
                ' An empty item ID gets no prefix, so no lone separator is written.
                If sAssemblyID <> "" And oTmpAccessories(i).ItemID.Value <> "" Then
                    Call oSymbolProperty.UpdateAccessoryItemID(oEntity.Id, oTmpAccessories(i).NameID, sAssemblyID & sSeparator & oTmpAccessories(i).ItemID.Value)
                Else
                    Call oSymbolProperty.UpdateAccessoryItemID(oEntity.Id, oTmpAccessories(i).NameID, oTmpAccessories(i).ItemID.Value)
                End If
            End If
        Next
    End Sub

End Class
