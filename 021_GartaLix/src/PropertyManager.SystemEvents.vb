' Writes edits made in the HyDraw system property grids back to the drawing, and maps clicks and
' buttons in those grids to drawing actions. Each model event handler locks the active document
' and resolves the drawing entity from the symbol's shape handle. It then updates that entity's
' stored properties or display text, and refreshes the active HyDraw system and the property grid.
' The physical-connection, symbol-type and item-id handlers run in a transaction that is committed
' only when every step succeeds and aborted on any exception. Other handlers save accessory
' changes, zoom to and select the clicked symbol, or delete an accessory after the user confirms.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vb = Microsoft.VisualBasic
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawControls
Imports HyDrawSystem
Imports HyDrawCAD_Connections
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_CommonFunctions
Imports HyDrawCAD_ObjectsManager
Imports HyDrawCAD_DataInterface
Imports RenneRo
Imports RenneRen
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Tab
Imports Autodesk.AutoCAD.Colors

Partial Public Class PropertyManager
    Inherits UserControl

#Region "member variable"

#End Region

#Region "HyDrawSystem"


#Region "Hydrawsystem events"
    ''' <summary>
    ''' Called when a model property value of a component or port changes. It stores the value on
    ''' the entity and then makes sure the matching display text exists and shows the new value.
    ''' </summary>
    Private Sub oHydrwSystem_ObjectModelDataValeChanged(sender As Object, e As ObjectPropertyChangedEventArgs) Handles oHydrwSystem.ObjectModelDataValeChanged
        ' While PURGEPROPS or PURGEPRICE is the running command, the handler returns without
        ' touching the drawing. The command name is uppercased first, so the match ignores case.
        If oDocument.CommandInProgress.ToUpper.Equals("PURGEPROPS") Then Exit Sub
        If oDocument.CommandInProgress.ToUpper.Equals("PURGEPRICE") Then Exit Sub
        ' Drawing data is changed from a palette event rather than a command, so the document must
        ' be locked before any write.
        Using DocumentLock As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite,
                                               "EditProperty", "EditProperty", False)
            ' Settings are read again on every event, so the text size and unit below always come
            ' from the current drawing.
            DrgSetting = HyDrawCAD2021_Utility.CUtility.ReadData(oDocument)

            Dim textsize As Double = DrgSetting.DisplayTextSize
            ' Non-metric drawings keep 5.0. Metric drawings get 5 / 25.4 ≈ 0.1969. Both this value
            ' and textsize are passed only to AddDisplayProperties.
            Dim lineLen As Double = 5.0 * 1.0
            If DrgSetting.DrawingUnit = Settings.EnumUnitType.kMetric Then
                lineLen = 5.0 / 25.4 '(1 inch = 25.4 mm)
            End If
            ' Stays empty and is passed unchanged to AddDisplayProperties.
            Dim Displayunit As String = String.Empty
            Dim dshapeId As String = e.ObjectChanged.Symbol.ShapeID
            ' Any exception in this block is caught and discarded with no message. The Using block
            ' still releases the document lock.
            Try
                ' ment and dbobject refer to the same object. The DBObject view supplies the Id
                ' used by the display-text calls.
                Dim ment As Entity = GetEntityFromHandle(dshapeId)
                Dim dbobject As DBObject = ment
                'if object is a symbol (either parent or child)
                Dim ment1 As Entity
                ' The new value is stored on the entity before any display text is checked or
                ' refreshed.
                oSymbolProperty.UpadateModelPropertyValue(ment, e.PropertyChanged)

                ' In reference-edit mode the child entity is located through the parent's origin.
                ' Otherwise ment1 stays Nothing and the display updates below target ment.
                If oSymbolProperty.IsRefEditMode(oDocument) Then
                    ment1 = oSymbolProperty.ReadChildDataUsingParentOrigin(ment, oDocument)
                End If

                ' Connectors and envelopes have their own display updaters. Each one is given
                ' ment1's id when a child was found, and ment's id otherwise.
                If oSymbolProperty.IsHyDrawConnector(ment) = True Then
                    If ment1 IsNot Nothing Then
                        oConnectionProperty.UpdateDisplayPropertyValue(e.ObjectChanged, ment1.ObjectId, e.PropertyChanged)
                    Else
                        oConnectionProperty.UpdateDisplayPropertyValue(e.ObjectChanged, ment.ObjectId, e.PropertyChanged)
                    End If

                ElseIf oSymbolProperty.IsEnvelope(ment) Then
                    If ment1 IsNot Nothing Then
                        oSymbolProperty.UpdateEnvelopeDisplayPropertyValue(e.ObjectChanged, ment1.ObjectId, e.PropertyChanged)
                    Else
                        oSymbolProperty.UpdateEnvelopeDisplayPropertyValue(e.ObjectChanged, ment.ObjectId, e.PropertyChanged)

                    End If

                Else
                    ' If display text already exists for this property, only the values are
                    ' refreshed. If not, a display property is created first and then all values
                    ' are refreshed.
                    If oSymbolProperty.DisplayTextExist(dbobject.Id, e.PropertyChanged.InternalName) = True Then
                        oSymbolProperty.UpdateAllDisplayPropertyValue(e.ObjectChanged, ment.ObjectId)
                    Else
                        Dim typeOfcomp As String = oSymbolProperty.GetComponentType(ment)
                        Dim ApplicationTypeID As Integer = oSymbolProperty.GetApplicationTypeID(ment)
                        Dim Display As Boolean = False
                        ' The changed object that is not a Component is a Port.
                        If TypeOf (e.ObjectChanged) Is Component Then
                            Dim oComponet As Component = CType(e.ObjectChanged, Component)
                            ' Visibility of the new display text follows the symbol's
                            ' DisplayProperties setting for this property's internal name.
                            Display = oComponet.Symbol.DisplayProperties.PropertyVisible(e.PropertyChanged.InternalName)
                        Else
                            Dim oPort As HyDrawSystem.Port = CType(e.ObjectChanged, HyDrawSystem.Port)
                            Display = oPort.Symbol.DisplayProperties.PropertyVisible(e.PropertyChanged.InternalName)
                        End If
                        oSymbolProperty.AddDisplayProperties(dbobject.Id, e.PropertyChanged.InternalName, ApplicationTypeID, typeOfcomp, textsize, lineLen, Display, Displayunit, False, False, False)
                        oSymbolProperty.UpdateAllDisplayPropertyValue(e.ObjectChanged, ment.ObjectId)
                    End If
                End If
                ' The screen is redrawn before the active system is refreshed from the changed
                ' object's id.
                oDocument.Editor.UpdateScreen()
                HyDrawObjectsManager.UpdateActiveHyDrawSystem(dbobject.ObjectId)

            Catch ex As Exception

            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Fires when an accessory's item id changes. Like the model-data handler below, it saves the
    ''' accessory under its NameID together with the changed property.
    ''' </summary>
    Private Sub oHydrwSystem_SystemAccesryItemIDChanged(sender As Object, e As AccesryPropertyChangedEventArgs) Handles oHydrwSystem.SystemAccesryItemIDChanged
        Using DocumentLock As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite,
                                             "EditProperty", "EditProperty", False)
            oSymbolProperty.SaveSystemAccessory(e.AccessryChanged.NameID, e.PropertyChanged)
        End Using
    End Sub
    Private Sub oHydrwSystem_SystemAccesryModelDataChanged(sender As Object, e As AccesryPropertyChangedEventArgs) Handles oHydrwSystem.SystemAccesryModelDataChanged
        Using DocumentLock As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite,
                                     "EditProperty", "EditProperty", False)
            oSymbolProperty.SaveSystemAccessory(e.AccessryChanged.NameID, e.PropertyChanged)
        End Using
    End Sub
    Private Sub oHydrwSystem_ObjectPhysicalConnectionChanged(sender As Object, e As ObjectPropertyChangedEventArgs) Handles oHydrwSystem.ObjectPhysicalConnectionChanged
        ' Nothing happens unless the symbol has a SymbolType object. Its Value is read further
        ' down.
        If Not e.ObjectChanged.Symbol.SymbolType Is Nothing Then
            Using DocumentLock As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite,
                                                 "EditProperty", "EditProperty", False)
                Dim objid As ObjectId = GetObjectIDFromHandle(e.ObjectChanged.Symbol.ShapeID)
                ' StartOpenCloseTransaction is used here. On an exception the transaction is
                ' aborted and the lock is still released by the outer Using.
                Using oTrans As Transaction = oTransactionManager.StartOpenCloseTransaction()
                    Try
                        Dim oEnt As Entity = CType(oTrans.GetObject(objid, OpenMode.ForRead), Entity)
                        ' The current value is read from "InternalProperties" before the change
                        ' and handed to ChangePhysicalConnectionProperties as the old value.
                        Dim oldvalue As String = oConnectionProperty.GetPropValue(oTrans, oEnt, "Application", "InternalProperties")
                        oConnectionProperty.ChangePhysicalConnectionProperties(oTrans, oEnt, DrgSetting, e.ObjectChanged.Symbol.SymbolType.Value, e.ObjectChanged.Symbol.PhysicalConnection.Value, oldvalue)
                        HyDrawObjectsManager.UpdateActiveHyDrawSystem(oEnt.ObjectId)
                        Dim oItem = oHydrwSystem.GetItembyID(oEnt.Handle.Value)
                        ' The connection names are compared with localized resource strings. The
                        ' model fetch button is hidden for DrillHole or Wire and shown for every
                        ' other connection.
                        If e.ObjectChanged.Symbol.PhysicalConnection.Value = resManager.GetString("DrillHole") _
                           Or e.ObjectChanged.Symbol.PhysicalConnection.Value = resManager.GetString("Wire") Then
                            HyDrawPropertyGrid.ModelFetchButtonVisible = False
                        Else
                            HyDrawPropertyGrid.ModelFetchButtonVisible = True
                        End If
                        ' The grid is reloaded with the system item found by the entity's handle
                        ' value, so it shows the updated properties.
                        HyDrawPropertyGrid.SelectedObject = oItem
                        oTrans.Commit()
                    Catch ex As Exception
                        oTrans.Abort()
                    End Try
                End Using
            End Using
        End If
    End Sub
    Private Sub oHydrwSystem_ObjectSymbolTypeChanged(sender As Object, e As ObjectPropertyChangedEventArgs) Handles oHydrwSystem.ObjectSymbolTypeChanged
        Using DocumentLock As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite,
                                                 "EditProperty", "EditProperty", False)
            Using oTrans As Transaction = oTransactionManager.StartOpenCloseTransaction()
                Dim objid As ObjectId = GetObjectIDFromHandle(e.ObjectChanged.Symbol.ShapeID)
                Try
                    ' The entity is opened read-only, only to get its id and handle. The
                    ' connection type itself is changed by id inside ChangeConnectionType.
                    Dim oEnt As Entity = CType(oTrans.GetObject(objid, OpenMode.ForRead), Entity)
                    oConnectionProperty.ChangeConnectionType(objid, e.PropertyChanged)
                    HyDrawObjectsManager.UpdateActiveHyDrawSystem(oEnt.ObjectId)
                    HyDrawPropertyGrid.SelectedObject = oHydrwSystem.GetItembyID(oEnt.Handle.Value)
                    oTrans.Commit()
                Catch ex As Exception
                    oTrans.Abort()
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Writes strng as the item id shown on a symbol. For a block reference this is the first
    ''' attribute tagged ITEM#, matched case-insensitively. For a polyline that is an envelope, the
    ''' envelope's own item-id update is used. Other entity types are left unchanged, and the
    ''' transaction is still committed.
    ''' </summary>
    Private Sub ChangeItemIdDispType(ByVal symbolObjID As ObjectId, ByVal strng As String)
        Using lock As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite,
                                                "EditProperty", "EditProperty", False)
            Using tr As Transaction = oDocument.Database.TransactionManager.StartTransaction
                Try

                    Dim ent As Entity = CType(tr.GetObject(symbolObjID, OpenMode.ForRead), Entity)
                    If TypeOf ent Is BlockReference Then
                        ' The same id is opened again as a BlockReference to reach its attribute
                        ' collection.
                        Dim conblkRef As BlockReference = CType(tr.GetObject(symbolObjID, OpenMode.ForRead), BlockReference)
                        Dim attributeCollection As AttributeCollection = conblkRef.AttributeCollection
                        If attributeCollection.Count > 0 Then
                            Dim attributeID As ObjectId
                            For Each attridRef As ObjectId In attributeCollection
                                attributeID = attridRef
                                Dim attRef As AttributeReference = CType(tr.GetObject(attributeID, OpenMode.ForWrite), AttributeReference)
                                If attRef.Tag.ToUpperInvariant() = "ITEM#" Then
                                    attRef.TextString = strng
                                    attRef.Dispose()
                                    ' Only the first ITEM# attribute is changed. Any later
                                    ' attribute with the same tag keeps its text.
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        If TypeOf ent Is Polyline Then
                            If oSymbolProperty.IsEnvelope(ent) Then
                                'update the item id for the envelope.
                                oSymbolProperty.ChangeEnvelopeItemID(symbolObjID, strng)
                            End If
                        End If
                    End If
                    tr.Commit()

                Catch ex As Exception
                    tr.Abort()
                End Try
            End Using
        End Using
    End Sub

#End Region


#End Region

    ''' <summary>
    ''' Delegates the string-to-enum mapping to CUtility so this control and the utility library
    ''' share one conversion.
    ''' </summary>
    Private Function GetBalloonTypeIndex(ByVal BalloonTypeString As String) As Settings.EnumBalloonType
        Return HyDrawCAD2021_Utility.CUtility.GetBalloonTypeIndex(BalloonTypeString)
    End Function

#Region "Drg Property"

    ''' <summary>
    ''' Acts only after SystemPropGridPopulated is set. A click on a grid item zooms to the item's
    ''' symbol, selects it in the drawing and clears the main property grid.
    ''' </summary>
    Private Sub HyDrawPropertyGridSystem_PropGridMouseClick(sender As Object, e As GridItem) Handles HyDrawPropertyGridSystem.PropGridMouseClick
        If SystemPropGridPopulated = True Then
            'zoom to Symbol object ID
            Try
                Dim ids() As ObjectId = Nothing
                ' The current pickfirst selection is cleared first. If the entity is not found,
                ' nothing is left selected.
                oDocument.Editor.SetImpliedSelection(ids)
                Dim dshapeId As String = e.Value.Symbol.ShapeID
                Dim ment As Entity = GetEntityFromHandle(dshapeId)
                If ment IsNot Nothing Then
                    ' A one-element array holds the entity's id, which becomes the new implied
                    ' selection.
                    ids = New ObjectId(0) {}
                    ids(0) = ment.ObjectId
                    ZoomObjects(ment.ObjectId)
                    oDocument.Editor.SetImpliedSelection(ids)
                    HyDrawPropertyGrid.SelectedObject = Nothing
                    oDocument.Editor.UpdateScreen()
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Opens every entity in model space for write and removes its highlight. Entities in paper
    ''' space and other blocks are not visited. Any exception aborts the whole pass.
    ''' </summary>
    Private Sub UnhighlightAllComponents()
        Dim Doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Using lock As DocumentLock = Doc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Using tr As Transaction = Doc.Database.TransactionManager.StartTransaction
                Try
                    Dim bt As BlockTable = tr.GetObject(Doc.Database.BlockTableId, OpenMode.ForRead)
                    Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                    For Each obid As ObjectId In btr
                        Dim ent As Entity = tr.GetObject(obid, OpenMode.ForWrite)
                        ent.Unhighlight()
                    Next
                    tr.Commit()
                Catch ex As Exception
                    tr.Abort()
                End Try
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Zooms the current view to one entity's extents. It builds the world-to-display matrix from
    ''' the view direction, target and twist, then inverts it so that world extents can be moved
    ''' into view coordinates.
    ''' </summary>
    Private Sub ZoomObjects(ByVal objid As ObjectId)
        Dim Doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using DocOpen As Transaction = Doc.Database.TransactionManager.StartTransaction
            Try
                Dim ment As Entity = DocOpen.GetObject(objid, OpenMode.ForRead)
                Dim ed As Editor = Doc.Editor
                ' Get the current view so that it can be modified
                Using view As Autodesk.AutoCAD.DatabaseServices.ViewTableRecord = ed.GetCurrentView()
                    Dim matWCS2DCS As Matrix3d
                    ' The matrix is built as plane-to-world, then displaced by the target, then
                    ' rotated by minus the twist. The inverse of that product maps WCS to DCS.
                    matWCS2DCS = Matrix3d.PlaneToWorld(view.ViewDirection)
                    matWCS2DCS = Matrix3d.Displacement(view.Target - Point3d.Origin) * matWCS2DCS
                    matWCS2DCS = Matrix3d.Rotation(-view.ViewTwist, view.ViewDirection, view.Target) * matWCS2DCS
                    matWCS2DCS = matWCS2DCS.Inverse()

                    ' Transform the extents of the Entity into the view's coordinate system
                    Dim ext As Extents3d = ment.GeometricExtents
                    ext.TransformBy(matWCS2DCS)

                    ' Zoom to the selected entity
                    view.Width = ext.MaxPoint.X - ext.MinPoint.X + 5
                    view.Height = ext.MaxPoint.Y - ext.MinPoint.Y + 5
                    view.CenterPoint = New Point2d((ext.MaxPoint.X + ext.MinPoint.X) / 2.0, (ext.MaxPoint.Y + ext.MinPoint.Y) / 2.0)
                    ed.SetCurrentView(view)
                End Using

                ' Only the view is changed here. Committing closes the read-only entity, and any
                ' failure aborts the transaction without moving the view.
                DocOpen.Commit()
            Catch ex As Exception
                DocOpen.Abort()
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Acts only on a Yes answer and only when the selected item is an Accessory. The accessory is
    ''' removed from the system, the whole accessory list is saved, the grid is rebound to the
    ''' system, and the part-list table is updated for the erased NameID.
    ''' </summary>
    Private Sub HyDrawPropertyGridSystem_SystemAccessoryDeleteButtonClick(sender As Object, e As EventArgs, SelectedItem As Object) Handles HyDrawPropertyGridSystem.SystemAccessoryDeleteButtonClick
        If MsgBox(resManager.GetString("AreYouSureYouWantToDeleteTheAccessory"),
                  MsgBoxStyle.YesNo, Caption) = MsgBoxResult.Yes Then
            If TypeOf SelectedItem Is Accessory Then
                oHydrwSystem.Accessories.RemoveItem(CType(SelectedItem, Accessory))
                oSymbolProperty.SaveSystemAccessory(oHydrwSystem.Accessories)
                HyDrawPropertyGridSystem.SelectedObject = oHydrwSystem
                ' The type was checked just above, so this cast always succeeds and its NameID can
                ' be read.
                Dim acessery = TryCast(SelectedItem, Accessory)
                HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdatePartListTableForErased(Nothing, acessery.NameID)
            End If
        End If
    End Sub
#End Region
End Class
