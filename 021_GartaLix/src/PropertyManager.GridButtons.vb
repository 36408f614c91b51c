' Handles the property grid's button and checkbox events for the item shown in HyDrawPropertyGrid:
' adding an accessory, saving an accessory to the library, editing connection line size and port
' connection data, and setting whether selected items go in the parts list. Most handlers reread
' DrgSetting from oDocument before acting, so they use the drawing's current settings. The
' accessory and parts-list handlers hold a document lock while they edit. Changes are written back
' to the symbol entity found through the item's Symbol.ShapeID handle. SelectedObject is then
' reassigned so the grid shows the new values.
Imports System.Windows.Forms

Imports System.Math
Imports System.Runtime.InteropServices

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports HyDrawCAD_CommonFunction.CUtilityFunctions
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_DataInterface

Imports RenneRo
Imports HyDrawSystem



Partial Public Class PropertyManager
    Inherits UserControl


#Region "Editing"
    ''' <summary>
    ''' Adds one accessory through the SelectNewAccessory dialog and writes the whole accessory list
    ''' back to the symbol. oInitialAccessories holds a snapshot of the list only while the dialog
    ''' is open, and is reset to Nothing afterwards.
    ''' </summary>
    Private Sub HyDrawPropertyGrid_AccessoryNewButtonClick(sender As Object, e As EventArgs) Handles HyDrawPropertyGrid.AccessoryNewButtonClick
        Dim oComponent As Object = HyDrawPropertyGrid.SelectedObject
        ' This count is taken before the dialog adds anything. A value of 0 therefore means the
        ' new accessory is the first one, which the checks at 44 and 69 rely on.
        Dim noOfExistingAcc As Integer = oComponent.Accessories.count
        DrgSetting = HyDrawCAD2021_Utility.CUtility.ReadData(oDocument)
        Dim selectedAccBalloonType = DrgSetting.AccessoryBalloonType
        If Not oComponent Is Nothing Then
            oInitialAccessories = New Collection
            For Each oOldAccessory As Accessory In oComponent.Accessories
                ' Keys are NameID. VB's Collection.Add throws if two existing accessories share a
                ' NameID.
                oInitialAccessories.Add(oOldAccessory, oOldAccessory.NameID)
            Next

            ' The database is only changed while this lock is held. The lock lasts until
            ' UpdateActiveHyDrawSystem below has run.
            Using acGsDocLock As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, "ModifyAccessory", "ModifyAccessory", False)
                SelectNewAccessory.SetResourceManager(resManager)
                Dim dlg As New SelectNewAccessory
                If dlg.SelectAccessory(oComponent.Accessories, oComponent.Application) Then
                    Dim oNewAccessory = dlg.GetAddedAccessory
                    ' Only a Port gaining its first accessory has its balloon changed, and only
                    ' when the balloon is still the localized "None". For example, a port with 0
                    ' accessories and balloon "None" takes the type set in
                    ' DrgSetting.AccessoryBalloonType.
                    If oComponent.componenttype = "Port" And noOfExistingAcc = 0 Then
                        If oComponent.Symbol.BalloonType.Value = resManager.GetString("None") Then
                            oComponent.Symbol.BalloonType.Value = GetBallonTypeString(selectedAccBalloonType)
                        End If
                    End If
                    Dim strSymbolHandle As String = oComponent.Symbol.ShapeID
                    Dim oChildSymbol As Entity = GetEntityFromHandle(strSymbolHandle)

                    Dim oParentSymbol As Entity = Nothing
                    ' In reference edit mode, the parent symbol is looked up from the child.
                    ' Envelope accessories are then stored on that parent instead of the child.
                    If oSymbolProperty.IsRefEditMode(oDocument) Then
                        oParentSymbol = oSymbolProperty.ReadChildDataUsingParentOrigin(oChildSymbol, oDocument)
                    End If
                    HyDrawCAD_ObjectsManager.HyDrawObjectsManager.AssignItemIDToCompAccessory(oChildSymbol.ObjectId, oComponent, True, False, False)
                    If oSymbolProperty.IsEnvelope(oChildSymbol) Then
                        If oSymbolProperty.IsRefEditMode(oDocument) Then
                            oSymbolProperty.SaveEnvelopeAccessories(oParentSymbol, oComponent.Accessories)
                        Else
                            oSymbolProperty.SaveEnvelopeAccessories(oChildSymbol, oComponent.Accessories)
                        End If
                    Else
                        oSymbolProperty.SaveAccessories(oChildSymbol, oComponent.Accessories)
                    End If

                    ' Reassigning the same object makes the grid reload its properties, so the new
                    ' accessory appears.
                    HyDrawPropertyGrid.SelectedObject = oComponent

                    If noOfExistingAcc = 0 And DrgSetting.DisplayItemIDAsNo1 Then
                        ' A sub item ID is added when the component is in the parts list, or when
                        ' it is not but accessories are not excluded. It is skipped only when the
                        ' component is excluded and ExcludeAccessories is set.
                        If oComponent.InternalProperties.Item("IncludedinPartsList").Value = True Or
                        (oComponent.InternalProperties.Item("IncludedinPartsList").Value = False And
                         Not DrgSetting.ExcludeAccessories) Then
                            HyDrawCAD_ObjectsManager.HyDrawObjectsManager.AddSubItemIDToCompID(oChildSymbol, oComponent, DrgSetting, oSymbolProperty)
                        End If
                    End If
                    HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(oChildSymbol.ObjectId)
                End If
            End Using
            oInitialAccessories = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Saves the chosen accessory to the library only if the selection is an Accessory, write
    ''' permission is granted, and the user presses OK. The ComponentData instance is disposed right
    ''' after the save.
    ''' </summary>
    Private Sub HyDrawPropertyGrid_AccessorySaveButtonClick(sender As Object, e As EventArgs, SelectedItem As Object) Handles HyDrawPropertyGrid.AccessorySaveButtonClick
        If TypeOf (SelectedItem) Is Accessory Then
            DrgSetting = HyDrawCAD2021_Utility.CUtility.ReadData(oDocument)
            Dim oCUt As New HyDrawCAD2021_Utility.CUtility
            If oCUt.CheckDataWritePermission(False) = True Then
                If MsgBox(resManager.GetString("DataWillBeSavedToTheHyDrawLibraryClickOKToContinue"), MsgBoxStyle.OkCancel, Caption) = MsgBoxResult.Ok Then
                    Dim oData = New ComponentData
                    oData.SaveAccessory(SelectedItem, SelectedItem.Application, DrgSetting.DrawingUnit)
                    If Not oData Is Nothing Then
                        oData.Dispose()
                        oData = Nothing
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub HyDrawPropertyGrid_ConnectionLineSize(sender As Object, e As EventArgs) Handles HyDrawPropertyGrid.ConnectionLineSize
        ConnectionLineSizeForm()
    End Sub

    ''' <summary>
    ''' SelectedItem is optional; when it is Nothing the grid's current selection is used. Only a
    ''' Connection opens the dialog, which receives the object, drawing unit, application and its
    ''' PhysicalConnection value.
    ''' </summary>
    Private Sub ConnectionLineSizeForm(Optional SelectedItem As Object = Nothing)
        DrgSetting = HyDrawCAD2021_Utility.CUtility.ReadData(oDocument)
        Dim obj As Object
        If SelectedItem Is Nothing Then
            obj = HyDrawPropertyGrid.SelectedObject
        Else
            obj = SelectedItem
        End If
        If Not obj Is Nothing Then
            If TypeOf obj Is Connection Then
                Dim oConnection = CType(obj, Connection)
                ConnectionLineSize.SetResourceManager(resManager)
                Dim PropertyForm As New ConnectionLineSize(obj,
                                                           DrgSetting.DrawingUnit,
                                                           DrgSetting.Application,
                                                           obj.Symbol.PhysicalConnection.Value)
                ' ShowModalDialog shows the form as a modal dialog owned by the AutoCAD main
                ' window, so this call blocks until the form closes.
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(PropertyForm)
                PropertyForm.Dispose()
                PropertyForm = Nothing
            End If
        End If
        ' This runs even when obj is not a Connection, refreshing whatever the grid already held.
        HyDrawPropertyGrid.SelectedObject = obj
        ' Each DoEvents call processes window messages already queued, so the grid can repaint
        ' before the handler returns.
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The dialog opens only for a Component or Port. UpdateActiveHyDrawSystem still runs for any
    ''' non-null selection, using the entity from its ShapeID.
    ''' </summary>
    Private Sub HyDrawPropertyGrid_EditPortConnectionData(sender As Object, e As EventArgs) Handles HyDrawPropertyGrid.EditPortConnectionData
        DrgSetting = HyDrawCAD2021_Utility.CUtility.ReadData(oDocument)
        Dim oSelectedComp = HyDrawPropertyGrid.SelectedObject
        If Not oSelectedComp Is Nothing Then
            Dim strSymbolHandle As String = oSelectedComp.Symbol.ShapeID
            Dim oEntity As Entity = GetEntityFromHandle(strSymbolHandle)
            If TypeOf (oSelectedComp) Is Component Or TypeOf (oSelectedComp) Is Port Then
                EditPortConnData.SetResourceManager(resManager)
                Dim frm = New EditPortConnData(oSelectedComp, oEntity, DrgSetting.DrawingUnit)
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
                frm.Dispose()
                frm = Nothing
            End If
            HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(oEntity.ObjectId)
        End If
        HyDrawPropertyGrid.SelectedObject = oSelectedComp
    End Sub

#End Region

#Region "IncludeInPartList"

    ''' <summary>
    ''' Applies the parts-list checkbox state to every selected item. When checkedstatus is True and
    ''' an item has accessories, ExcludeAccessories decides whether those accessories are excluded
    ''' too.
    ''' </summary>
    Private Sub HyDrawPropertyGrid_IncludeInPartListClick(checkedstatus As Boolean) Handles HyDrawPropertyGrid.IncludeInPartListClick
        Dim oSelectedComp = HyDrawPropertyGrid.SelectedObject
        Dim ExcludeAccresult As Boolean = False
        If Not oSelectedComp Is Nothing Then
            Using acGsDocLock As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, "EditProperty", "EditProperty", False)
                If Not HyDrawPropertyGrid.SelectedObjects Is Nothing Then
                    DrgSetting = HyDrawCAD2021_Utility.CUtility.ReadData(oDocument)
                    If Not HyDrawPropertyGrid.SelectedObjects Is Nothing Then
                        ' With several items selected, isSelectThru makes the exclude question
                        ' come up at most once: the first time an item with accessories is
                        ' reached. For a selection A (0 accessories), B (2), C (1): A is updated
                        ' with False, then B triggers the question, and B and C both get its
                        ' answer.
                        If HyDrawPropertyGrid.SelectedObjects.Count > 1 Then
                            Dim isSelectThru = False
                            For index = 0 To HyDrawPropertyGrid.SelectedObjects.Count - 1
                                oSelectedComp = HyDrawPropertyGrid.SelectedObjects(index) 'Can get multiple balloon objects
                                If checkedstatus AndAlso (Not isSelectThru And oSelectedComp.accessories.count > 0) Then
                                    ExcludeAccresult = ExcludeAccessories()
                                    isSelectThru = True
                                End If
                                UpdateIncludeInParrtList(oSelectedComp, checkedstatus, ExcludeAccresult)
                            Next
                        Else
                            ' A single selection updates the parts list flag. The item is
                            ' removed by its symbol handle only when it is excluded.
                            HyDrawPropertyGrid.SelectedObject = oSelectedComp
                            If checkedstatus AndAlso oSelectedComp.accessories.count > 0 Then
                                ExcludeAccresult = ExcludeAccessories()
                            End If
                            UpdateIncludeInParrtList(oSelectedComp, checkedstatus, ExcludeAccresult)
                            If checkedstatus Then
                                oHydrwSystem.RemoveItembyID(oSelectedComp.Symbol.ShapeID)
                            End If
                        End If
                    Else
                        ' This branch and the one at 194 handle SelectedObjects being Nothing.
                        ' They fall back to the grid's single SelectedObject.
                        If checkedstatus Then
                            If oSelectedComp.accessories.count > 0 Then
                                ExcludeAccresult = ExcludeAccessories()
                            End If
                        End If
                        oSelectedComp = HyDrawPropertyGrid.SelectedObject
                        UpdateIncludeInParrtList(oSelectedComp, checkedstatus, ExcludeAccresult)
                    End If
                Else
                    If checkedstatus Then
                        If oSelectedComp.accessories.count > 0 Then
                            ExcludeAccresult = ExcludeAccessories()
                        End If
                    End If
                    oSelectedComp = HyDrawPropertyGrid.SelectedObject
                    UpdateIncludeInParrtList(oSelectedComp, checkedstatus, ExcludeAccresult)
                End If
            End Using
            ' The screen is redrawn after the lock is released, so the updated balloons and flags
            ' become visible.
            oDocument.Editor.UpdateScreen()
        End If
    End Sub

    ''' <summary>
    ''' Decides whether accessories are excluded along with their component. When
    ''' ShowExcludeAccDialog is False, the stored ExcludeAccessories value is returned without
    ''' asking the user.
    ''' </summary>
    Private Function ExcludeAccessories() As Boolean
        Try
            If DrgSetting.ShowExcludeAccDialog = False Then
                Return DrgSetting.ExcludeAccessories
            End If

            FExcludeAccessories.SetResourceManager(resManager)
            Using dlg As New FExcludeAccessories(DrgSetting)
                ' The dialog receives DrgSetting, and the settings are saved whichever button is
                ' pressed. Only DialogResult.Yes returns True.
                If dlg.ShowDialog = DialogResult.Yes Then
                    HyDrawCAD2021_Utility.CUtility.SaveData(DrgSetting, oDocument)
                    Return True
                Else
                    HyDrawCAD2021_Utility.CUtility.SaveData(DrgSetting, oDocument)
                    Return False
                End If
            End Using
        Catch ex As System.Exception
            ' Any exception counts as "do not exclude", so the parts-list update continues with
            ' False.
            Return False
        End Try
    End Function
#End Region


End Class
