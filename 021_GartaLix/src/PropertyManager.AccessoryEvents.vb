' Pushes edits made in the HyDraw property grid and in the in-memory HyDraw system back into
' AutoCAD drawing entities. Each change handler resolves the changed symbol's ShapeID handle to an
' entity with GetEntityFromHandle. Under a ProtectedAutoWrite document lock, it then asks the
' shared oSymbolProperty helper to update stored data, display texts and balloons, branching on
' envelope versus ordinary symbols and, for item IDs, on RefEdit mode. Handlers that write finish
' with UpdateScreen and UpdateActiveHyDrawSystem so the screen and the cached system match the
' drawing. Some handlers skip all work while particular commands are running.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports System.Windows.Forms
Imports System.ComponentModel
Imports HyDrawControls
Imports HyDrawSystem

Imports HyDrawCAD2021_Utility
Imports HyDrawCAD2021_Utility.CUtility
Imports HyDrawCAD_ObjectsManager.HyDrawObjectsManager
Imports HyDrawCAD_InsertSymbol
Imports RenneRo
Imports Microsoft.WindowsAPICodePack.Dialogs

Partial Public Class PropertyManager
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' HyDrawPropertyGrid_Note ButtonClick
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub HyDrawPropertyGrid_NoteButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HyDrawPropertyGrid.NoteButtonClick
        ' The selected object is typed as Object, so .DesignData and .Symbol inside the With block
        ' are late-bound and resolved at run time; whatever the grid shows must expose both
        ' members.
        Dim oSelectedObject As Object = Me.HyDrawPropertyGrid.SelectedObject
        With oSelectedObject
            If oSelectedObject IsNot Nothing Then
                ' A document lock is needed because this runs from a control event rather than
                ' inside a command, and the steps below write to the drawing database.
                Using oLock As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, "EditProperty", "EditProperty", False)

                    ' After EditNote returns True, this same local is what gets saved, so the
                    ' edited text has to come back through it.
                    Dim DesignNote As String = .DesignData.DesignNote
                    ' The resource manager is set on the form class before the form is
                    ' constructed, so the dialog is created with it already set.
                    EditDesignNote.SetResourceManager(resManager)
                    Dim frmEditDesignNote As New EditDesignNote

                    If frmEditDesignNote.EditNote(DesignNote) = True Then
                        Dim strHandle As String = .Symbol.ShapeID
                        Dim nobjId As Autodesk.AutoCAD.DatabaseServices.Entity = GetEntityFromHandle(strHandle)
                        .DesignData.DesignNote = DesignNote
                        ' The note is written to the entity first; the cached system item is
                        ' dropped and reread only afterwards, so the reread picks up the saved
                        ' note.
                        oSymbolProperty.SaveDesignNote(nobjId.ObjectId, DesignNote)
                        ' Reassigning the selected object makes the grid show the updated note.
                        Me.HyDrawPropertyGrid.SelectedObject = oSelectedObject
                        ' The cached item is keyed by the numeric handle value; removing it and
                        ' calling ReadSymbolProperties rebuilds it from the entity just written.
                        oHydrwSystem.RemoveItembyID(nobjId.Handle.Value)
                        ReadSymbolProperties(nobjId)
                    End If

                End Using
            End If
        End With
    End Sub

    ''' <summary>
    ''' Rows without a property descriptor, such as category rows, make the lookup fail; the
    ''' exception is swallowed so the help label keeps its previous text.
    ''' </summary>
    Private Sub HyDrawPropertyGrid_PropGridEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.GridItem) Handles HyDrawPropertyGrid.PropGridEnter
        Try
            Me.lblHelp.Text = e.PropertyDescriptor.Description
        Catch ex As Exception

        End Try
    End Sub

    Private Sub HyDrawPropertyGrid_SelectedGridItemChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SelectedGridItemChangedEventArgs) Handles HyDrawPropertyGrid.SelectedGridItemChanged
        ' Both checks are needed because category rows carry no descriptor.
        If e.NewSelection IsNot Nothing AndAlso e.NewSelection.PropertyDescriptor IsNot Nothing Then
            Me.lblHelp.Text = e.NewSelection.PropertyDescriptor.Description
        End If
    End Sub

    Private Sub oHydrwSystem_ObjectAccesryItemIDChanged(ByVal sender As Object, ByVal e As ObjectAccesryChangedEventArgs) Handles oHydrwSystem.ObjectAccesryItemIDChanged
        ' The comparison is made case-insensitive by upper-casing; while ASSIGNITEMID or
        ' ASSIGNHOSEID is running, the empty branches leave the drawing untouched.
        If (oDocument.CommandInProgress.ToUpper.Equals("ASSIGNITEMID")) Then

        ElseIf (oDocument.CommandInProgress.ToUpper.Equals("ASSIGNHOSEID")) Then

        Else
            Using oLock As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, "EditProperty", "EditProperty", False)

                ' Settings are reread from the document on every change, so the current text size,
                ' balloon type and separator choice are used; DrgSetting is a class field and is
                ' overwritten here.
                DrgSetting = ReadData(oDocument)

                oSymbolProperty.CommandInProgress = CommandInProgress

                Dim strHandle As String = e.ObjectChanged.Symbol.ShapeID
                Dim nobjId As Autodesk.AutoCAD.DatabaseServices.Entity = GetEntityFromHandle(strHandle)
                ' Drops the first 11 characters of NameID and converts the rest to Integer, e.g.
                ' "AccessoryID3" gives 3; a shorter or non-numeric NameID throws here.
                Dim intAccessoryNumber As Integer = e.AccessryChanged.NameID.Substring(11)
                ' This single visibility flag decides below whether the text is shown and a
                ' balloon drawn, or the text hidden and the balloon deleted.
                Dim bAccessaryIDVisible As Boolean = e.ObjectChanged.Symbol.DisplayProperties.PropertyVisible("AccessoryID")
                Dim sIDTextSize As String = DrgSetting.ItemIDTextSize
                Dim BallonType = DrgSetting.AccessoryBalloonType

                ' oPolylineTemp stays Nothing outside RefEdit and is only used in the RefEdit
                ' branches.
                Dim oPolylineTemp As Entity = Nothing
                If oSymbolProperty.IsRefEditMode(oDocument) Then
                    'During RefEdit, get new reference from DBDictionary using Enity's Polyline iD.
                    oPolylineTemp = oSymbolProperty.ReadChildDataUsingParentOrigin(nobjId, oDocument)
                End If

                ' The assembly prefix defaults to "." as separator, and "-" when ItemIDSeparator
                ' is 1; e.g. assembly "A1" with value "5" gives "A1.5" or "A1-5".
                Dim sAssemblyID As String = ""
                Dim sAssemblySeparator As String = "."
                'Get the AssemblyID
                'code add to read the assemblyID and assign to the component.
                If DrgSetting.DisplayAssemblyID = True Then
                    sAssemblyID = oSymbolProperty.GetAssemblyID(nobjId)
                    If DrgSetting.ItemIDSeparator = 1 Then
                        sAssemblySeparator = "-"
                    End If
                End If


                ' Envelopes keep their accessory texts under the envelope entity and need their
                ' own update, balloon and save calls; other symbols use the plain variants further
                ' down.
                If oSymbolProperty.IsEnvelope(nobjId) Then
                    If bAccessaryIDVisible Then
                        ' An existing text is updated in place; otherwise a new one is added. On
                        ' update, an empty value is written without the assembly prefix; on add,
                        ' the prefix is applied whenever an assembly ID exists.
                        If oSymbolProperty.EnvelopeDisplayTextExist(nobjId.Id, e.AccessryChanged.NameID) Then
                            oSymbolProperty.ShowHideEnvelopeDisplayText(nobjId.Id, e.AccessryChanged.NameID, True)
                            ' In RefEdit the New variant is called on the reference child read
                            ' from the parent's data, not on the handle-resolved entity.
                            If oSymbolProperty.IsRefEditMode(oDocument) Then
                                If sAssemblyID <> "" And e.PropertyChanged.Value <> "" Then
                                    oSymbolProperty.UpdateEnvelopeDisplayTextNew(oPolylineTemp.Id, e.AccessryChanged.NameID, sAssemblyID & sAssemblySeparator & e.PropertyChanged.Value)
                                Else
                                    oSymbolProperty.UpdateEnvelopeDisplayTextNew(oPolylineTemp.Id, e.AccessryChanged.NameID, e.PropertyChanged.Value)
                                End If
                            Else
                                If sAssemblyID <> "" And e.PropertyChanged.Value <> "" Then
                                    oSymbolProperty.UpdateEnvelopeDisplayText(nobjId.Id, e.AccessryChanged.NameID, sAssemblyID & sAssemblySeparator & e.PropertyChanged.Value)
                                Else
                                    oSymbolProperty.UpdateEnvelopeDisplayText(nobjId.Id, e.AccessryChanged.NameID, e.PropertyChanged.Value)
                                End If
                            End If
                        Else
                            If oSymbolProperty.IsRefEditMode(oDocument) Then
                                If sAssemblyID <> "" Then
                                    oSymbolProperty.AddEnvelopeAcessoryItemID(oPolylineTemp.Id, intAccessoryNumber, sAssemblyID & sAssemblySeparator & e.PropertyChanged.Value, sIDTextSize, True)
                                Else
                                    oSymbolProperty.AddEnvelopeAcessoryItemID(oPolylineTemp.Id, intAccessoryNumber, e.PropertyChanged.Value, sIDTextSize, True)
                                End If
                            Else
                                If sAssemblyID <> "" Then
                                    oSymbolProperty.AddEnvelopeAcessoryItemID(nobjId.Id, intAccessoryNumber, sAssemblyID & sAssemblySeparator & e.PropertyChanged.Value, sIDTextSize, True)
                                Else
                                    oSymbolProperty.AddEnvelopeAcessoryItemID(nobjId.Id, intAccessoryNumber, e.PropertyChanged.Value, sIDTextSize, True)
                                End If

                            End If
                        End If
                        'Draw Balloons
                        Dim oTr As Transaction = oDocument.Database.TransactionManager.StartTransaction

                        Try
                            If oSymbolProperty.IsRefEditMode(oDocument) Then
                                oSymbolProperty.DrawEnvelopeAccssryBalloon(oTr, oPolylineTemp, "AccessoryID" & intAccessoryNumber, BallonType)
                            Else
                                oSymbolProperty.DrawEnvelopeAccssryBalloon(oTr, nobjId, "AccessoryID" & intAccessoryNumber, BallonType)
                            End If

                            oTr.Commit()
                        Catch ex As Exception
                            oTr.Abort()
                            'Eat the Exception.
                        Finally
                            oTr.Dispose()
                        End Try

                    Else
                        ' Hiding keeps the display text but removes its balloon, so it can be
                        ' shown again later without being recreated.
                        If oSymbolProperty.IsRefEditMode(oDocument) Then
                            oSymbolProperty.ShowHideEnvelopeDisplayText(oPolylineTemp.Id, e.AccessryChanged.NameID, False)
                            oSymbolProperty.DeleteAccssryBalloon(oPolylineTemp.Id, e.AccessryChanged.NameID)
                        Else
                            oSymbolProperty.ShowHideEnvelopeDisplayText(nobjId.Id, e.AccessryChanged.NameID, False)
                            oSymbolProperty.DeleteAccssryBalloon(nobjId.Id, e.AccessryChanged.NameID)
                        End If

                    End If


                    ' The raw value is stored without the assembly prefix, whether or not the text
                    ' is visible; the prefix is only applied to the displayed text.
                    If oSymbolProperty.IsRefEditMode(oDocument) Then
                        oSymbolProperty.SaveEnvelopeAccessoryItemID(oPolylineTemp, e.AccessryChanged.NameID, e.PropertyChanged.Value)
                    Else
                        oSymbolProperty.SaveEnvelopeAccessoryItemID(nobjId, e.AccessryChanged.NameID, e.PropertyChanged.Value)
                    End If

                Else
                    ' For ordinary symbols the text is created or updated before visibility is
                    ' applied, so a hidden text still holds the current value.
                    If oSymbolProperty.DisplayTextExist(nobjId.Id, e.AccessryChanged.NameID) = True Then
                        If sAssemblyID <> "" And e.PropertyChanged.Value <> "" Then
                            oSymbolProperty.UpdateAccessoryItemID(nobjId.Id, e.AccessryChanged.NameID, sAssemblyID & sAssemblySeparator & e.PropertyChanged.Value)
                        Else
                            oSymbolProperty.UpdateAccessoryItemID(nobjId.Id, e.AccessryChanged.NameID, e.PropertyChanged.Value)
                        End If
                    Else
                        If sAssemblyID <> "" Then
                            oSymbolProperty.AddAccessoryItemIDText(nobjId.Id, intAccessoryNumber, sAssemblyID & sAssemblySeparator & e.PropertyChanged.Value, sIDTextSize, True)
                        Else
                            oSymbolProperty.AddAccessoryItemIDText(nobjId.Id, intAccessoryNumber, e.PropertyChanged.Value, sIDTextSize, True)
                        End If

                    End If

                    ' Balloons are drawn only for visible texts; hiding the text also deletes its
                    ' balloon.
                    If bAccessaryIDVisible Then
                        oSymbolProperty.ShowHideDisplayText(nobjId.Id, e.AccessryChanged.NameID, True)
                        oSymbolProperty.DrawAccssryBalloon(nobjId.Id, False, "AccessoryID" & intAccessoryNumber, False)
                    Else
                        oSymbolProperty.ShowHideDisplayText(nobjId.Id, e.AccessryChanged.NameID, False)
                        oSymbolProperty.DeleteAccssryBalloon(nobjId.Id, e.AccessryChanged.NameID)
                    End If

                    oSymbolProperty.SaveAccessoryItemID(nobjId, e.AccessryChanged.NameID, e.PropertyChanged.Value)

                End If

                ' The last used item ID is recorded only for non-port symbols with a non-blank
                ' accessory ItemID, and only when accessory IDs are not numbered per component;
                ' And evaluates both sides.
                If oSymbolProperty.IsPortSymbol(nobjId) = False And e.AccessryChanged.ItemID.Value.Trim() <> String.Empty Then
                    If DrgSetting.DisplayAccessoryItemIDAsPerComponent = False Then
                        SaveLastItemIDUsed(e.AccessryChanged.ItemID.Value, oDocument)
                    End If
                End If
                ' The screen is refreshed and the cached HyDraw system updated from the entity, so
                ' the grid reflects what was written.
                oDocument.Editor.UpdateScreen()
                UpdateActiveHyDrawSystem(nobjId.ObjectId)
            End Using
        End If
    End Sub

    Private Sub oHydrwSystem_ObjectAccesryModelDataChanged(ByVal sender As Object, ByVal e As ObjectAccesryChangedEventArgs) Handles oHydrwSystem.ObjectAccesryModelDataChanged
        ' While PURGEPROPS or PURGEPRICE is running, the empty branches skip saving model data.
        If (oDocument.CommandInProgress.ToUpper.Equals("PURGEPROPS")) Then

        ElseIf (oDocument.CommandInProgress.ToUpper.Equals("PURGEPRICE")) Then

        Else
            Using oLock As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, "EditProperty", "EditProperty", False)
                Dim strHandle As String = e.ObjectChanged.Symbol.ShapeID
                Dim nobjId As Autodesk.AutoCAD.DatabaseServices.Entity = GetEntityFromHandle(strHandle)

                If oSymbolProperty.IsEnvelope(nobjId) Then
                    ' The whole changed property object is passed, not only its value, so the
                    ' helper can store it under the accessory's NameID.
                    oSymbolProperty.SaveEnvelopeAccessoryProperty(nobjId, e.AccessryChanged.NameID, e.PropertyChanged)
                Else
                    oSymbolProperty.SaveAccessoryProperty(nobjId, e.AccessryChanged.NameID, e.PropertyChanged)
                End If
                oDocument.Editor.UpdateScreen()
                UpdateActiveHyDrawSystem(nobjId.ObjectId)
            End Using
        End If
    End Sub

    Private Sub oHydrwSystem_ObjectAssemblyIDChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs) Handles oHydrwSystem.ObjectAssemblyIDChanged
        If (oDocument.CommandInProgress.ToUpper.Equals("ASSIGNITEMID")) Then

        ElseIf (oDocument.CommandInProgress.ToUpper.Equals("ASSIGNHOSEID")) Then

        Else
            Using oLock As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, "EditProperty", "EditProperty", False)
                Dim strHandle As String = e.ObjectChanged.Symbol.ShapeID
                Dim nobjId As Autodesk.AutoCAD.DatabaseServices.Entity = GetEntityFromHandle(strHandle)

                ' The previous assembly ID is read from the entity before any update; if it equals
                ' the new value, nothing is written or redrawn.
                Dim PreviousAssemblyID As String = oSymbolProperty.GetAssemblyID(nobjId.ObjectId)
                If PreviousAssemblyID <> CStr(e.PropertyChanged.Value) Then

                    ' The old item ID is taken from the in-memory symbol before the update, so the
                    ' item ID rewrite below can strip the old prefix without reading the drawing
                    ' again.
                    Dim sOldAssyID As String = e.ObjectChanged.Symbol.ItemID.value
                    If oSymbolProperty.IsEnvelope(nobjId) Then
                        oSymbolProperty.UpadateEnvelopeAssemblyID(nobjId, e.PropertyChanged.Value, e.PropertyChanged)
                    Else
                        oSymbolProperty.UpadateAssemblyID(nobjId, e.PropertyChanged.Value, e.PropertyChanged)
                    End If
                    ' The entity's item ID and accessory texts are rebuilt only after the assembly
                    ' ID itself has been stored.
                    UpdateDrawingItemIDAsperAssemblyID(nobjId, PreviousAssemblyID, e.PropertyChanged.Value, sOldAssyID)
                    oDocument.Editor.UpdateScreen()
                    UpdateActiveHyDrawSystem(nobjId.ObjectId)
                End If

                ' The resolved entity is disposed after the lock work, whether or not the assembly
                ' ID changed.
                nobjId.Dispose()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the entity's displayed item ID around a new assembly ID. E.g. with the default
    ''' setting, old "A1.7", old assembly "A1" and new "B2" give "B2.7"; with ItemIDSeparator 1,
    ''' "A1-7" gives "B2-7". An empty new value strips the prefix, leaving "7".
    ''' </summary>
    Private Sub UpdateDrawingItemIDAsperAssemblyID(ByVal oEntity As Entity, ByVal oldAsseyID As String, ByVal NewValue As String, Optional ByVal mvrItemID As String = "")

        'Default separator "-".
        Dim sAssemblySeparator = "-"
        ' Despite their names, the joining character used below is the one held in
        ' sItemIDSeparator: "." by default and "-" when the setting is 1.
        Dim sItemIDSeparator = "."
        Dim DrgSetting As Settings = ReadData(oDocument)

        ' When assembly IDs are not displayed, item IDs and accessory texts are left alone and
        ' only the balloons are redrawn.
        If DrgSetting.DisplayAssemblyID = True Then

            If DrgSetting.ItemIDSeparator = 1 Then
                sAssemblySeparator = "."
                sItemIDSeparator = "-"
            End If

            Dim NewItemID As String = String.Empty
            Dim OldItemID_ As String = String.Empty
            ' A caller-supplied old item ID takes priority; a blank one falls back to the ID
            ' stored on the entity.
            If mvrItemID.Trim() = "" Then
                OldItemID_ = oSymbolProperty.GetItemID(oEntity.ObjectId)
            Else
                OldItemID_ = mvrItemID
            End If

            ' A non-blank new value replaces or adds the prefix; an old item ID that does not
            ' start with the old prefix keeps its whole text, which is then prefixed.
            If NewValue.Trim() <> "" Then
                If sAssemblySeparator = "." Then
                    If OldItemID_.StartsWith(oldAsseyID.ToString() & "-") Then
                        Dim sOldItemIDWithoutAssyID = OldItemID_.Replace(oldAsseyID & "-", "")
                        NewItemID = NewValue.Trim() & "-" & sOldItemIDWithoutAssyID
                    Else
                        NewItemID = NewValue.Trim() & "-" & OldItemID_
                    End If
                Else
                    If OldItemID_.StartsWith(oldAsseyID.ToString & ".") Then
                        Dim sOldItemIDWithoutAssyID = OldItemID_.Replace(oldAsseyID & ".", "")
                        NewItemID = NewValue.Trim() & "." & sOldItemIDWithoutAssyID
                    Else
                        NewItemID = NewValue.Trim() & "." & OldItemID_
                    End If
                End If
                ' The item ID is only rewritten when the composed ID is non-empty.
                If DrgSetting.DisplayAssemblyID = True And NewItemID <> String.Empty Then ChangeItemIdDispType(oEntity.ObjectId, NewItemID)
            Else

                ' With no new assembly ID, the old prefix is removed if present; otherwise the old
                ' item ID is written back unchanged.
                If sAssemblySeparator = "." Then
                    If OldItemID_.StartsWith(oldAsseyID.ToString() & "-") Then
                        Dim sOldItemIDWithoutAssyID = OldItemID_.Replace(oldAsseyID & "-", "")
                        NewItemID = sOldItemIDWithoutAssyID
                    Else
                        NewItemID = OldItemID_
                    End If
                Else
                    If OldItemID_.StartsWith(oldAsseyID.ToString() & ".") Then
                        NewItemID = OldItemID_.Replace(oldAsseyID & ".", "")
                    Else
                        NewItemID = OldItemID_
                    End If
                End If

                ChangeItemIdDispType(oEntity.ObjectId, NewItemID)
            End If

            ' Accessory texts are re-prefixed only when the assembly ID actually changed, using
            ' the same joining character as the item ID.
            If NewValue <> oldAsseyID Then
                UpdateAccessoryItemIDAsperAssemblyID(oEntity, sItemIDSeparator, NewValue)
            End If
        End If

        ' Balloons are redrawn after the text updates, and also when assembly IDs are not
        ' displayed.
        oSymbolProperty.ReDrawSymbolsBalloons(oEntity.ObjectId, True, False)
        DrgSetting = Nothing

    End Sub

    ''' <summary>
    ''' Rewrites every accessory's display text as new assembly, separator and the accessory's own
    ''' ItemID, or the bare ItemID when the new value is empty. Balloon names come from the loop
    ''' index, "AccessoryID" plus n, so accessory n must be named that way.
    ''' </summary>
    Private Sub UpdateAccessoryItemIDAsperAssemblyID(ByVal oEntity As Entity, ByVal AssemblyIDSeparator As String, ByVal NewValue As String)
        Dim bAccessaryIDVisible As Boolean
        Dim Accessories As HyDrawSystem.Accessories = oSymbolProperty.ReadAccessory(oEntity)
        Dim OId As ObjectId = oEntity.ObjectId
        bAccessaryIDVisible = False
        If oSymbolProperty.IsEnvelope(oEntity) Then
            ' For envelopes, the visibility of AccessoryID0 decides for all accessories of the
            ' entity.
            bAccessaryIDVisible = oSymbolProperty.IsEnvelopePropertyVisible(oEntity, "AccessoryID0")

            ' Entities excluded from the part list always get their accessory texts hidden and no
            ' balloons.
            If oSymbolProperty.IsIncludedinPartList(oEntity) = False Then
                bAccessaryIDVisible = False
            End If

            For nCount = 0 To Accessories.Count - 1
                ' The envelope branch adds the prefix even when an accessory's ItemID is empty.
                If NewValue <> String.Empty Then
                    oSymbolProperty.UpdateEnvelopeDisplayText(OId, Accessories(nCount).NameID, NewValue & AssemblyIDSeparator & Accessories(nCount).ItemID.Value)
                Else
                    oSymbolProperty.UpdateEnvelopeDisplayText(OId, Accessories(nCount).NameID, Accessories(nCount).ItemID.Value)
                End If

                oSymbolProperty.ShowHideEnvelopeDisplayText(OId, Accessories(nCount).NameID, bAccessaryIDVisible)

                If bAccessaryIDVisible Then
                    ' The balloon type is read from the entity on each pass.
                    oSymbolProperty.DrawEnvelopeAccssryBalloon(OId, "AccessoryID" & nCount, oSymbolProperty.GetBalloonType(OId))
                End If
            Next

        Else
            bAccessaryIDVisible = oSymbolProperty.IsAccessoryIDVisible(OId)

            If oSymbolProperty.IsIncludedinPartList(oEntity) = False Then
                bAccessaryIDVisible = False
            End If

            For nCount As Integer = 0 To Accessories.Count - 1

                ' Unlike the envelope branch, an accessory with an empty ItemID gets no assembly
                ' prefix, so it does not show a bare prefix.
                If NewValue <> String.Empty And Accessories(nCount).ItemID.Value <> "" Then
                    oSymbolProperty.UpdateAccessoryItemID(OId, Accessories(nCount).NameID, NewValue & AssemblyIDSeparator & Accessories(nCount).ItemID.Value)
                Else
                    oSymbolProperty.UpdateAccessoryItemID(OId, Accessories(nCount).NameID, Accessories(nCount).ItemID.Value)
                End If

                oSymbolProperty.ShowHideDisplayText(OId, Accessories(nCount).NameID, bAccessaryIDVisible)
                If bAccessaryIDVisible Then

                    ' Children of a valid subsystem use a separate balloon drawing call; other
                    ' symbols use the general one.
                    If oSymbolProperty.IsValidSubSystem(oEntity) Then
                        oSymbolProperty.DrawAccssryBalloonForSubsystemChild(OId, "AccessoryID" & nCount)
                    Else
                        oSymbolProperty.DrawAccssryBalloon(OId, True, "AccessoryID" & nCount, False)
                    End If


                End If
            Next
        End If
    End Sub

End Class
