' Handles the property grid's two delete buttons, one removing a linked document and one removing
' an accessory from the symbol object the grid is showing. Each handler asks the user to confirm,
' locks the active document, edits the grid's selected object and saves the change back to the
' symbol entity found from the handle in Symbol.ShapeID. It then assigns the object to the grid
' again and calls UpdateActiveHyDrawSystem on that entity. The accessory handler also reloads the
' saved accessories from the entity, rewrites each accessory's displayed item ID and updates the
' part list table. The document lock is released in a Finally block in both handlers.
#Region "Imports"
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Imports System
Imports Autodesk
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application

Imports HydrawPowerPack.Common.CommonFunction
Imports HyDrawSystem
Imports HyDrawCAD_ObjectsManager
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_NotesBalloonsTable
Imports RenneRo

#End Region

Partial Public Class PropertyManager
    Inherits System.Windows.Forms.UserControl

#Region "多國語系"

#End Region

    ''' <summary>
    ''' Removes the first linked document whose FileName matches the clicked item. Nothing is saved
    ''' when the item is not a LinkedDocument or no file name matches.
    ''' </summary>
    Private Sub HyDrawPropertyGrid_DocumentDeleteButtonClick(ByVal sender As Object, ByVal e As System.EventArgs, ByVal SelectedItem As Object) Handles HyDrawPropertyGrid.DocumentDeleteButtonClick
        Dim IsDeleted As Boolean = False

        If MsgBox(resManager.GetString("AreYouSureYouWantToDeleteTheFile"), MsgBoxStyle.YesNo, Caption) = MsgBoxResult.Yes Then
            ' The drawing is changed from a form event, so it is locked first. The Finally block
            ' disposes the lock even if a save throws.
            Dim Docloc As Autodesk.AutoCAD.ApplicationServices.DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, "DeleteDocument", "DeleteDocument", False)

            Try

                Dim oHyDrawObj As Object
                ' The object is late-bound, so LinkedData, Accessories and Symbol are resolved
                ' only at run time.
                oHyDrawObj = HyDrawPropertyGrid.SelectedObject

                'Execute code only when selected item is a linked document
                If TypeOf SelectedItem Is HyDrawSystem.LinkedDocument Then
                    If oHyDrawObj.LinkedData.LinkedDocuments IsNot Nothing Then
                        If oHyDrawObj.LinkedData.LinkedDocuments.count > 0 Then
                            For iX As Integer = 0 To oHyDrawObj.LinkedData.LinkedDocuments.count - 1
                                If oHyDrawObj.LinkedData.LinkedDocuments(iX).FileName = SelectedItem.FileName Then
                                    oHyDrawObj.LinkedData.LinkedDocuments.RemoveAt(iX)

                                    IsDeleted = True
                                    ' The For bound is computed once, so the loop must stop after
                                    ' RemoveAt. With 3 documents and a match at index 1, going on
                                    ' to index 2 would read past the end of the 2-item list.
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If

                If IsDeleted Then
                    Dim sSymbolHandle As String = oHyDrawObj.Symbol.ShapeID
                    Dim oEntity As Entity = GetEntityFromHandle(sSymbolHandle)
                    oSymbolProperty.SavelinkedData(oEntity, oHyDrawObj.LinkedData)
                    ' Assigning the edited object again makes the grid show the removed entry
                    ' gone.
                    HyDrawPropertyGrid.SelectedObject = oHyDrawObj

                    HyDrawObjectsManager.UpdateActiveHyDrawSystem(oEntity.ObjectId)

                End If

            Finally
                If Docloc IsNot Nothing Then Docloc.Dispose()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Removes the clicked Accessory and saves the remaining list. It then renumbers the displayed
    ''' IDs of the stored accessories and updates the part list.
    ''' </summary>
    Private Sub HyDrawPropertyGrid_AccessoryDeleteButtonClick(ByVal sender As Object, ByVal e As System.EventArgs, ByVal SelectedItem As Object) Handles HyDrawPropertyGrid.AccessoryDeleteButtonClick
        Dim sID As String
        Dim sSeparator As String

        If MsgBox(resManager.GetString("AreYouSureYouWantToDeleteTheAccessory"), MsgBoxStyle.YesNo, Caption) = MsgBoxResult.Yes Then
            Dim Docloc As Autodesk.AutoCAD.ApplicationServices.DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, "DeleteAccessory", "DeleteAccessory", False)

            Try


                If TypeOf SelectedItem Is Accessory Then
                    Dim oHyDrawObj As Object
                    oHyDrawObj = HyDrawPropertyGrid.SelectedObject

                    Dim iCount As Integer = oHyDrawObj.Accessories.count
                    oHyDrawObj.Accessories.RemoveItem(SelectedItem)

                    'save accessories
                    Dim sSymbolHandle As String = oHyDrawObj.Symbol.ShapeID
                    Dim oEntity As Entity = GetEntityFromHandle(sSymbolHandle)

                    ' The removed accessory's NameID is kept so its part list row can be erased
                    ' later.
                    Dim sObjHandle As String = SelectedItem.NameID

                    ' Envelope and ordinary symbols store accessories through different calls.
                    ' Only the envelope cleanup is also given the deleted NameID.
                    If oSymbolProperty.IsEnvelope(oEntity) = True Then
                        oSymbolProperty.SaveEnvelopeAccessories(oEntity, oHyDrawObj.Accessories)
                        oSymbolProperty.DeleteUnusedEnvelopeAccessoryIDAndBalloon(oEntity.Id, oHyDrawObj.Accessories.count, SelectedItem.NameID)
                    Else
                        oSymbolProperty.SaveAccessories(oEntity, oHyDrawObj.Accessories)
                        oSymbolProperty.DeleteUnusedAccessoryIDAndBalloon(oEntity.Id, oHyDrawObj.Accessories.count)
                    End If


                    ' The in-memory list is cleared and refilled from the entity so it matches
                    ' what was just stored.
                    oHyDrawObj.Accessories.removeall()
                    Dim oAccessories As Accessories = oSymbolProperty.ReadAccessory(oEntity)


                    DrgSetting = CUtility.ReadData(oDocument)

                    sID = ""

                    ' The separator is "." unless the assembly ID is shown and the setting is
                    ' kDash. For example, assembly "A3" and item "2" give "A3-2" with kDash and
                    ' "A3.2" otherwise.
                    sSeparator = "."
                    If DrgSetting.DisplayAssemblyID = True Then
                        sID = oSymbolProperty.GetAssemblyID(oEntity)
                        If DrgSetting.ItemIDSeparator = Settings.EnumItemIDSeparator.kDash Then
                            sSeparator = "-"
                        End If
                    End If

                    For i As Integer = 0 To oAccessories.Count - 1
                        oHyDrawObj.Accessories.add(oAccessories(i))

                        If oSymbolProperty.IsEnvelope(oEntity) = True Then
                            ' When either the assembly ID or the item ID is empty, only the item
                            ' ID is written.
                            If sID <> "" And oAccessories(i).ItemID.Value <> "" Then
                                ' The loop index i is the accessory's position in the reloaded
                                ' list.
                                oSymbolProperty.UpdateEnvelopeAccessoryID(oEntity.ObjectId, oAccessories(i).NameID, sID & sSeparator & oAccessories(i).ItemID.Value, DrgSetting.DisplayTextSize, True, i)
                            Else
                                oSymbolProperty.UpdateEnvelopeAccessoryID(oEntity.ObjectId, oAccessories(i).NameID, oAccessories(i).ItemID.Value, DrgSetting.DisplayTextSize, True, i)
                            End If
                        Else
                            If sID <> "" And oAccessories(i).ItemID.Value <> "" Then
                                oSymbolProperty.UpdateAccessoryItemID(oEntity.Id, oAccessories(i).NameID, sID & sSeparator & oAccessories(i).ItemID.Value)
                            Else
                                oSymbolProperty.UpdateAccessoryItemID(oEntity.Id, oAccessories(i).NameID, oAccessories(i).ItemID.Value)
                            End If

                        End If

                    Next

                    HyDrawPropertyGrid.SelectedObject = oHyDrawObj

                    '----Update part list table---
                    Dim oObjID As ObjectId = oEntity.ObjectId
                    Dim oHandle As Handle = oObjID.Handle
                    ' The part list is looked up by the symbol's numeric handle value and the
                    ' erased accessory's NameID.
                    HyDrawObjectsManager.UpdatePartListTableForErased(oHandle.Value, sObjHandle)
                    'If user erase all accessories and set item id as no.1, remove all subitem id from component base
                    If oAccessories.Count = 0 And DrgSetting.DisplayItemIDAsNo1 = True Then
                        HyDrawObjectsManager.RemoveSubItemIdFromCompId(oEntity, oHyDrawObj, DrgSetting, oSymbolProperty)
                    End If


                    ' This runs last, after every save, renumbering and table update.
                    HyDrawObjectsManager.UpdateActiveHyDrawSystem(oEntity.ObjectId)
                End If

            Finally
                If Docloc IsNot Nothing Then Docloc.Dispose()
            End Try
        End If
    End Sub


End Class
