' Drives the buttons and events of two property grids: one for the current system and its
' accessories, one for the selected symbol's properties. Accessory handlers open a picker dialog,
' give new items IDs and save the list through oSymbolProperty. Link handlers lock the document,
' add a file to the symbol's LinkedData, write it to the drawing entity and rebuild the grid. Tab,
' command-end and system-update events reload oHydrwSystem into the system grid. The plugged-port
' handler changes the port type of every selected symbol and reselects the symbols that result in
' the editor.
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_ObjectsManager
Imports HyDrawSystem
Imports HyDrawCAD2021_Utility
Imports RenneRo
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application


Partial Public Class PropertyManager
    Inherits System.Windows.Forms.UserControl

#Region "Fetch System Accessory Event"
    ''' <summary>
    ''' Only when SelectComponent returns True is the list of added items read back, each given an
    ''' item ID against the system's existing accessories, and the whole list saved.
    ''' </summary>
    Private Sub HyDrawPropertyGridSystem_SystemAccessoryFetchButtonClick(sender As Object, e As EventArgs) Handles HyDrawPropertyGridSystem.SystemAccessoryFetchButtonClick
        Dim oHydrwSys = HyDrawPropertyGridSystem.SelectedObject

        If oHydrwSys IsNot Nothing Then
            ' Only the Application setting is used here, and it is read with no document passed.
            Dim oHydrsetting = CUtility.ReadData(Nothing)
            ' Set on the dialog type before an instance is made, so the new form already has
            ' resManager.
            FAccessory.SetResourceManager(resManager)
            Dim oFAccessory As New FAccessory
            Dim oNewAcccessories As New Accessories
            Dim bRet As Boolean
            bRet = oFAccessory.SelectComponent(oHydrwSys.Accessories, oHydrsetting.Application, DrgSetting.DrawingUnit, oNewAcccessories)

            If bRet Then
                ' This replaces the empty collection passed to SelectComponent with the items the
                ' dialog reports as added.
                oNewAcccessories = oFAccessory.GetAddedAccessory
                For Each oAccberry As Accessory In oNewAcccessories
                    ' IDs are assigned per new item against the current list, so they are set
                    ' before the list is saved below.
                    HyDrawObjectsManager.AssignItemIDToSystemAccessory(oAccberry, oHydrwSys.Accessories)
                Next
                oSymbolProperty.SaveSystemAccessory(oHydrwSys.Accessories)
                ' The same object is assigned back so the grid shows the changed accessory list.
                HyDrawPropertyGridSystem.SelectedObject = oHydrwSys
            End If
            oFAccessory = Nothing
            oHydrsetting = Nothing
        End If
    End Sub
#End Region

#Region "Add New System Accessory Event"
    ''' <summary>
    ''' Unlike the fetch handler, IDs are reassigned across the whole accessory list with
    ''' AssignSystemAccessoryID rather than item by item.
    ''' </summary>
    Private Sub HyDrawPropertyGridSystem_SystemAccessoryNewFetchButtonClick(sender As Object, e As EventArgs) Handles HyDrawPropertyGridSystem.SystemAccessoryNewFetchButtonClick
        Dim oHydrwSys = HyDrawPropertyGridSystem.SelectedObject

        If oHydrwSys IsNot Nothing Then
            Dim oHydrsetting = CUtility.ReadData(Nothing)
            SelectNewAccessory.SetResourceManager(resManager)
            Dim oSelectNewAccessory As New SelectNewAccessory
            If oSelectNewAccessory.SelectAccessory(oHydrwSys.Accessories, oHydrsetting.Application) Then
                Dim oComponent As Accessory = oSelectNewAccessory.GetAddedAccessory
                AssignSystemAccessoryID(oHydrwSys.Accessories)
                oSymbolProperty.SaveSystemAccessory(oHydrwSys.Accessories)
                HyDrawPropertyGridSystem.SelectedObject = oHydrwSys
            End If

            oHydrsetting = Nothing
        End If
    End Sub
#End Region

#Region "Save Accessory Property"
    Private Sub HyDrawPropertyGridSystem_SystemAccessorySaveButtonClick(sender As Object, e As EventArgs, SelectedItem As Object) Handles HyDrawPropertyGridSystem.SystemAccessorySaveButtonClick
        Dim oUtility As New CUtility
        ' With no write permission the handler returns before any prompt is shown.
        If oUtility.CheckDataWritePermission(False) = False Then
            Exit Sub
        End If
        ' Rows of other types reach this handler too; only an Accessory is saved.
        If TypeOf SelectedItem Is Accessory Then
            If MsgBox(resManager.GetString("DataWillBeSavedToTheHyDrawLibraryClickOKToContinue"), MsgBoxStyle.OkCancel, Caption) = MsgBoxResult.Ok Then
                Dim oCompData As New ComponentData
                ' SelectedItem is typed Object, so its Application member is resolved at run time.
                oCompData.SaveAccessory(SelectedItem, SelectedItem.Application, DrgSetting.DrawingUnit)
                oCompData.Dispose()
                oCompData = Nothing
            End If
        End If
    End Sub
#End Region

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Tab 0 rebuilds the selection list; any other tab shows the cached oHydrwSystem.
        If TabControl1.SelectedIndex = 0 Then
            PopulateSelectionList(True)
        Else
            HyDrawPropertyGridSystem.SelectedObject = oHydrwSystem
        End If
    End Sub

    ''' <summary>
    ''' The entity is found from the handle string in the symbol's ShapeID, and the document stays
    ''' locked while LinkedData is written to it.
    ''' </summary>
    Private Sub HyDrawPropertyGrid_CADFilesFetchButtonClick(sender As Object, e As EventArgs) Handles HyDrawPropertyGrid.CADFilesFetchButtonClick
        Dim oSymbProps = HyDrawPropertyGrid.SelectedObject

        If oSymbProps IsNot Nothing Then
            Using lock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, "FetchLinkedData", "FetchLinkedData", False)
                Dim sShapeHandle As String = oSymbProps.Symbol.ShapeID
                Dim oEntity = GetEntityFromHandle(sShapeHandle)
                fLinkCADFile.SetResourceManager(resManager)
                Dim ofLink As New fLinkCADFile
                ' Cancelling the dialog still runs the save and refresh below, with LinkedData
                ' unchanged.
                If ofLink.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    Dim LinkedFile As LinkedDocument = ofLink.SelectedCADFile
                    Dim LinkedFiles As LinkedDocuments = oSymbProps.LinkedData.LinkedGeometries
                    ' A symbol with no linked geometry yet has no collection, so one is made here
                    ' and stored back only when a file was chosen.
                    If LinkedFiles Is Nothing Then
                        LinkedFiles = New LinkedDocuments
                    End If
                    If LinkedFile IsNot Nothing Then
                        LinkedFiles.Add(LinkedFile)
                        oSymbProps.LinkedData.LinkedGeometries = LinkedFiles
                    End If
                End If
                oSymbolProperty.SavelinkedData(oEntity, oSymbProps.LinkedData)
                HyDrawPropertyGrid.SelectedObject = oSymbProps
                ' The system's cached item for this entity is removed by handle value, and
                ' ReadSymbolProperties then reads it again from the entity.
                oHydrwSystem.RemoveItembyID(oEntity.Handle.Value)
                ReadSymbolProperties(oEntity)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' The dialog returns only a file name; the full record is looked up with GetDocuments and
    ''' converted by PopulateLinkedDoc.
    ''' </summary>
    Private Sub HyDrawPropertyGrid_DocumentFetchButtonClick(sender As Object, e As EventArgs) Handles HyDrawPropertyGrid.DocumentFetchButtonClick
        Dim oSymbProps = HyDrawPropertyGrid.SelectedObject

        If oSymbProps IsNot Nothing Then
            Using lock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, "FetchLinkedData", "FetchLinkedData", False)
                Dim sShapeHandle As String = oSymbProps.Symbol.ShapeID
                Dim oEntity = GetEntityFromHandle(sShapeHandle)
                FLinkDocument.SetResourceManager(resManager)
                Dim ofLink As New FLinkDocument
                If ofLink.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    Dim sFileName = ofLink.SelectedFileName
                    ' A blank or whitespace-only name adds nothing, but LinkedData is still saved
                    ' below.
                    If sFileName.Trim <> String.Empty Then
                        Dim LinkedDocs As LinkedDocuments = oSymbProps.LinkedData.LinkedDocuments
                        If LinkedDocs Is Nothing Then
                            LinkedDocs = New LinkedDocuments
                        End If
                        Dim ComponentData As ComponentData = New ComponentData
                        Dim oDocsTable As DataTable = ComponentData.GetDocuments(String.Empty, sFileName)
                        If ComponentData IsNot Nothing Then
                            ComponentData.Dispose()
                            ComponentData = Nothing
                        End If
                        If oDocsTable IsNot Nothing Then
                            ' Only the first matching row is linked; any further rows are ignored.
                            If oDocsTable.Rows.Count > 0 Then
                                LinkedDocs.Add(PopulateLinkedDoc(oDocsTable.Rows(0)))
                            End If
                        End If

                        oSymbProps.LinkedData.LinkedDocuments = LinkedDocs
                    End If
                End If
                oSymbolProperty.SavelinkedData(oEntity, oSymbProps.LinkedData)
                HyDrawPropertyGrid.SelectedObject = oSymbProps
                ' This refresh goes through UpdateActiveHyDrawSystem with the entity's ObjectId,
                ' not through RemoveItembyID and ReadSymbolProperties as the CAD-file handler
                ' does.
                HyDrawObjectsManager.UpdateActiveHyDrawSystem(oEntity.ObjectId)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Columns are read by position: 1 file name, 2 description, 3 relative path, 4 base path, 5 a
    ''' flag that picks "/" over "\" as the separator.
    ''' </summary>
    Private Function PopulateLinkedDoc(ByVal LinkedDocDataRow As DataRow) As LinkedDocument
        Dim UseForwardSlash As Boolean
        Dim LinkedDoc As New LinkedDocument
        LinkedDoc.FileName = LinkedDocDataRow(1)
        LinkedDoc.Description = LinkedDocDataRow(2)
        Dim Path As String = LinkedDocDataRow(3)
        Dim TempDocFullPath As String = LinkedDocDataRow(4)
        UseForwardSlash = LinkedDocDataRow(5)
        ' The separator is added only when the relative part lacks one: base "D:\Docs" with
        ' "Pumps" gives "D:\Docs\Pumps", and with "\Pumps" also gives "D:\Docs\Pumps".
        If UseForwardSlash = False Then
            If Path.StartsWith("\") = False Then
                LinkedDoc.FolderPath = TempDocFullPath + "\" + Path
            Else
                LinkedDoc.FolderPath = TempDocFullPath + Path
            End If
        Else
            If Path.StartsWith("/") = False Then
                LinkedDoc.FolderPath = TempDocFullPath + "/" + Path
            Else
                LinkedDoc.FolderPath = TempDocFullPath + Path
            End If
        End If
        Return LinkedDoc
    End Function

    ''' <summary>
    ''' The dialog is chosen by the property's InternalName: CavityName and Manufacturer have their
    ''' own forms, and every other name opens the master list keyed by that name.
    ''' </summary>
    Private Sub SelectFromList(ByRef PropertyChanged As PropertySpec)
        ' Declared as Object, so ShowDialog and SelectedItem are bound at run time on whichever
        ' form was made.
        Dim oSelect As Object
        If PropertyChanged.InternalName = "CavityName" Then
            SelectCavity.SetResourceManager(resManager)
            oSelect = New SelectCavity
        ElseIf PropertyChanged.InternalName = "Manufacturer" Then
            SelectManufacturer.SetResourceManager(resManager)
            oSelect = New SelectManufacturer
        Else
            SelectFromMasterList.SetResourceManager(resManager)
            oSelect = New SelectFromMasterList(PropertyChanged.InternalName)
        End If
        If oSelect.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Dim sSelected As String
            ' The current value is the fallback: if reading SelectedItem throws, the exception is
            ' swallowed and the property keeps its old value.
            sSelected = PropertyChanged.Value
            Try
                sSelected = oSelect.SelectedItem
            Catch ex As Exception

            End Try
            PropertyChanged.Value = sSelected
        End If
    End Sub

    Private Sub ActiveHyDrawSystemUpdated(ByVal sender As Object, ByVal eDocument As Document)
        ' Only index 1, the system tab, is refreshed; the system is looked up by the active
        ' document's window handle.
        If TabControl1.SelectedIndex = 1 Then
            oHydrwSystem = HyDrawObjectsManager.HyDSystemCol(oDocument.Window.Handle)
            HyDrawPropertyGridSystem.SelectedObject = oHydrwSystem
        End If
    End Sub

    Private Sub BlockEditingCommandEnded(ByVal sender As Object, ByVal e As CommandEventArgs)
        ' "EDITSYMBOL" does not end with "EDIT", so it needs its own test. A command such as
        ' REFEDIT matches the first test. Or evaluates both sides.
        If e.GlobalCommandName.EndsWith("EDIT") Or e.GlobalCommandName.ToUpperInvariant = "EDITSYMBOL" Then
            oHydrwSystem = HyDrawObjectsManager.ActiveHydrawSystem
            ' With no active system, the per-window system is used, but not while a reference edit
            ' is open.
            If oHydrwSystem Is Nothing Then
                If oSymbolProperty.IsRefEditMode(oDocument) = False Then
                    oHydrwSystem = HyDrawObjectsManager.HyDSystemCol(oDocument.Window.Handle)
                End If
            End If
        ElseIf e.GlobalCommandName.EndsWith("CLOSE") Then
            If oSymbolProperty.IsRefEditMode(oDocument) = False Then
                oHydrwSystem = HyDrawObjectsManager.HyDSystemCol(oDocument.Window.Handle)
            End If
        End If
        ' Runs for every command, so other commands just show the cached oHydrwSystem again.
        HyDrawPropertyGridSystem.SelectedObject = oHydrwSystem
    End Sub
    ''' <summary>
    ''' Returns the first block reference to the origin block of the document's current long
    ''' transaction. With no long transaction, or on any error, it returns the default null
    ''' ObjectId.
    ''' </summary>
    Private Function GetSubSystemObjId() As ObjectId
        Dim SubSystemObjID As ObjectId
        Dim transId As ObjectId = Autodesk.AutoCAD.ApplicationServices.Core.Application.LongTransactionManager.CurrentLongTransactionFor(oDocument)
        Using lock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Dim tr As Transaction = oDocument.Database.TransactionManager.StartTransaction()
            Using tr
                Try
                    If transId <> ObjectId.Null Then
                        Dim LongTrans As LongTransaction = CType(transId.GetObject(OpenMode.ForWrite, False), LongTransaction)
                        Dim OrginBlockReference As ObjectId = LongTrans.OriginBlock
                        Dim oBlkTblRec As BlockTableRecord = CType(OrginBlockReference.GetObject(OpenMode.ForRead, False), BlockTableRecord)
                        Dim oIdCol As ObjectIdCollection = oBlkTblRec.GetBlockReferenceIds(True, False)
                        ' An empty collection makes this index throw, which the Catch turns into a
                        ' null result.
                        SubSystemObjID = oIdCol(0)
                    End If
                    tr.Commit()
                Catch ex As Exception
                    tr.Abort()
                End Try
            End Using
        End Using
        Return SubSystemObjID
    End Function
    Private Sub HyDrawPropertyGrid_PluggedPort(ByVal checkedstatus As Boolean) Handles HyDrawPropertyGrid.PluggedPortClick
        Dim oNewSymbolIDs As ObjectIdCollection
        Dim oNewSymbolID As New ObjectId
        ' Starts with two slots; the multi-select path resizes it to exactly one slot per selected
        ' object.
        Dim SymbolArray(1) As Object
        oNewSymbolIDs = New ObjectIdCollection
        Dim oSymbProps = HyDrawPropertyGrid.SelectedObject
        If oSymbProps IsNot Nothing Then
            Using lock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, "EditProperty", "EditProperty", False)
                Dim oSymbolID As ObjectId
                oSymbolID = New ObjectId
                ' DrgSetting is reloaded from this document only when SelectedObjects is set.
                If HyDrawPropertyGrid.SelectedObjects Is Nothing = False Then
                    DrgSetting = CUtility.ReadData(oDocument)
                    If HyDrawPropertyGrid.SelectedObjects Is Nothing = False Then
                        ' For several objects, each one's port is changed, its new ID collected
                        ' and its system item looked up by handle, so the grid and the editor
                        ' selection both show the changed symbols.
                        If HyDrawPropertyGrid.SelectedObjects.Count > 1 Then
                            ReDim Preserve SymbolArray(HyDrawPropertyGrid.SelectedObjects.Count - 1)
                            For i = 0 To HyDrawPropertyGrid.SelectedObjects.Count - 1
                                oNewSymbolID = New ObjectId
                                oSymbProps = HyDrawPropertyGrid.SelectedObjects(i)
                                ' oNewSymbolID is reset each pass and, after ChangePortType, is
                                ' the ID that is selected and looked up.
                                ChangePortType(oSymbProps, checkedstatus, oNewSymbolID)
                                oNewSymbolIDs.Add(oNewSymbolID)
                                SymbolArray(i) = oHydrwSystem.GetItembyID(oNewSymbolID.Handle.Value)
                            Next
                            SelectSymbols(oNewSymbolIDs)
                            HyDrawPropertyGrid.SelectedObjects = SymbolArray
                        Else
                            oSymbProps = HyDrawPropertyGrid.SelectedObject
                            ChangePortType(oSymbProps, checkedstatus, oNewSymbolID)
                            ' The single object is given back to the grid before SelectSymbol
                            ' repopulates its properties.
                            HyDrawPropertyGrid.SelectedObject = oSymbProps
                            SelectSymbol(oNewSymbolID)
                        End If
                    Else
                        oSymbProps = HyDrawPropertyGrid.SelectedObject
                        ChangePortType(oSymbProps, checkedstatus, oNewSymbolID)
                        SelectSymbol(oNewSymbolID)
                    End If
                Else
                    oSymbProps = HyDrawPropertyGrid.SelectedObject
                    ChangePortType(oSymbProps, checkedstatus, oNewSymbolID)
                    SelectSymbol(oNewSymbolID)
                End If
            End Using
            ' The screen is redrawn after the lock is released.
            oDocument.Editor.UpdateScreen()
        End If
    End Sub
    Private Sub SelectSymbol(ByVal SymbolID As ObjectId)
        ' Null IDs are skipped, so nothing is selected or repopulated for them.
        If SymbolID.IsNull = False Then
            Dim SymbolIDArray() As ObjectId = {SymbolID}
            ' Replaces the editor's pickfirst selection with this one symbol, then
            ' PopulateSymbolProperty reloads the grid for it.
            oDocument.Editor.SetImpliedSelection(SymbolIDArray)
            oDocument.Editor.UpdateScreen()
            PopulateSymbolProperty(SymbolID, True)
        End If
    End Sub
    Private Sub SelectSymbols(ByVal SymbolIDs As ObjectIdCollection)
        Dim SymbolIDArray() As ObjectId
        If SymbolIDs Is Nothing = False Then
            ' The array is sized to the collection's count, so an empty collection gives an empty
            ' selection. Unlike SelectSymbol, no properties are repopulated; the caller sets the
            ' grid itself.
            ReDim Preserve SymbolIDArray(SymbolIDs.Count - 1)
            SymbolIDs.CopyTo(SymbolIDArray, 0)
            oDocument.Editor.SetImpliedSelection(SymbolIDArray)
            oDocument.Editor.UpdateScreen()
        End If
    End Sub
End Class
