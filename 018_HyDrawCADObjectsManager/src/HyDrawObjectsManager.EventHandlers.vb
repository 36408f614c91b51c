' Keeps each drawing's HyDraw system in step with what AutoCAD commands do to the drawing. While a
' command runs, the database handlers collect ObjectIds: appended objects go into NewSymbols, and
' edited or unerased objects go into ModifiedObjects. Erased and unappended objects are removed
' from the active system at once. When the command ends, CommandEndedHandler adds the new block
' references and polylines, updates or removes the modified ones, and refreshes the part list
' where needed. It then resets the collections and raises ActiveHyDrawSystemUpdated if anything
' changed. The document manager handlers choose the active system from HyDSystemCol, keyed by
' window handle, and attach or detach the per-document handlers.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD_Connections
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD2021_Utility
Imports HyDrawSystem

Partial Public Class HyDrawObjectsManager
    Implements Autodesk.AutoCAD.Runtime.IExtensionApplication


    Public Delegate Sub ActiveHyDrawSystemUpdatedEventHandler(sender As Object, eDocument As Document)
    Public Delegate Sub BlockEditingCommandEndedEventHandler(sender As Object, e As Autodesk.AutoCAD.ApplicationServices.CommandEventArgs)
    Public Delegate Sub CommandEndedEventHandler(sender As Object, e As Autodesk.AutoCAD.ApplicationServices.CommandEventArgs)
    Public Delegate Sub CommandWillStartEventHandler(sender As Object, e As Autodesk.AutoCAD.ApplicationServices.CommandEventArgs)

    ''' <summary>
    ''' Handles each command finished event
    ''' usually updates partlist table and propagates data change in AutoCAD Utlity
    ''' </summary>
    Private Sub CommandEndedHandler(sender As Object, e As Autodesk.AutoCAD.ApplicationServices.CommandEventArgs)
        Dim olystData As Settings
        Dim oSymbolPropObj As SymbolProperty
        Dim ConnectionObj As ConnectionProperties
        Dim itemID As ObjectId
        Dim UsePartID As Boolean
        Dim oPtInCol As Collection
        Dim oSysCol As Collection
        Dim eOBjectID As ObjectId

        ' With no tracked document, nothing below runs, so CommandEnded is not re-raised and
        ' IsCommandActive keeps its value.
        If ActiveDWGDocument Is Nothing Then Exit Sub
        ' Subscribers are notified before IsCommandActive is cleared. Clearing it makes every
        ' database handler in this class ignore later events until a new command starts.
        RaiseEvent CommandEnded(sender, e)
        IsCommandActive = False
        ' Both helpers serve the new-item pass and the modified-item pass. They are dropped again
        ' once those passes finish.
        oSymbolPropObj = New SymbolProperty(ActiveDWGDocument)
        ConnectionObj = New ConnectionProperties(ActiveDWGDocument)
        ' Block and reference editing commands take their own path. It switches the active system
        ' and throws away whatever IDs were collected instead of processing them.
        If e.GlobalCommandName.ToUpperInvariant() = "-BEDIT" Or e.GlobalCommandName.ToUpperInvariant() = "BCLOSE" Or
            e.GlobalCommandName.ToUpperInvariant() = "REFEDIT" Or e.GlobalCommandName.ToUpperInvariant() = "REFCLOSE" _
            Or e.GlobalCommandName.ToUpperInvariant() = "EDITSYMBOL" Then
            ' This match is case-sensitive, unlike the upper-cased comparison above. "-BEDIT",
            ' "REFEDIT" and "EDITSYMBOL" land here, while "BCLOSE" and "REFCLOSE" take the next
            ' branch.
            If e.GlobalCommandName.Contains("EDIT") Then
                ' After an editing command, a subsystem found through model space becomes active.
                ' If none is found, the system registered for this window is used.
                ActiveHydrawSystem = GetHyDrawSystemForSubSystemFromModelSpace()
                If ActiveHydrawSystem Is Nothing Then
                    ' No ContainsKey check is made here, so the window must already have an entry
                    ' in HyDSystemCol.
                    ActiveHydrawSystem = HyDSystemCol(ActiveDWGDocument.Window.Handle)
                End If
            ElseIf e.GlobalCommandName.EndsWith("CLOSE") Then
                ActiveHydrawSystem = HyDSystemCol(ActiveDWGDocument.Window.Handle)
            End If
            RaiseEvent BlockEditingCommandEnded(sender, e)
            ' The collections are recreated empty, so objects touched inside the block or
            ' reference editor never reach the HyDraw system.
            NewSymbols = New ObjectIdCollection
            SymbolsToProcessForItemID = New ObjectIdCollection
            ModifiedObjects = New ObjectIdCollection
            AttachHandlesBack(e.GlobalCommandName)
        Else
            ' QUIT and CLOSE leave before the collections are reset, before handlers are
            ' reattached and before ActiveSystemUpdated is cleared.
            If e.GlobalCommandName.ToUpperInvariant() = "QUIT" Or e.GlobalCommandName.ToUpperInvariant() = "CLOSE" Then
                Exit Sub
            End If
            ' New objects are processed only for commands listed in CommandstoHandle, and only if
            ' at least one ID was collected.
            If CommandstoHandle.Contains(e.GlobalCommandName.ToUpperInvariant()) Then
                If NewSymbols.Count > 0 Then
                    UsePartID = True
                    ' UsePartID is True by default and False for commands also listed in
                    ' commandsWithItemID. For example, a command in both lists adds its items with
                    ' UsePartID False.
                    If commandsWithItemID.Contains(e.GlobalCommandName.ToUpperInvariant()) Then
                        UsePartID = False
                    End If
                    ' The settings come from the MDI active document rather than
                    ' ActiveDWGDocument. The two collections are created once per command and
                    ' shared by every AddNewItemsToActiveHyDrawSystem call in the loop.
                    olystData = CUtility.ReadData(Core.Application.DocumentManager.MdiActiveDocument)
                    oPtInCol = New Collection
                    oSysCol = New Collection
                    Dim oIsoPrefix As String = String.Empty
                    ' The ISO prefix is looked up once per command and only for the ISO naming
                    ' style; every other style passes an empty string.
                    If olystData.NamingStyle = Settings.EnumNamingStyle.kISOStyle Then
                        oIsoPrefix = CUtility.GetISOPrefix(ActiveDWGDocument)
                    End If
                    For Each eOBjectID In NewSymbols
                        itemID = eOBjectID
                        ' Erased IDs are skipped. The DXF name test then lets only block
                        ' references (INSERT) and lightweight polylines through, so the DBText and
                        ' MText IDs that OnObjectAppended collects are not added here.
                        If Not itemID.IsErased And Not itemID.IsEffectivelyErased Then
                            If itemID.ObjectClass.DxfName.ToUpperInvariant.Equals("INSERT") Or
                                itemID.ObjectClass.DxfName.ToUpperInvariant.Equals("LWPOLYLINE") Then
                                ' The upper-cased command name is stored on the manager before
                                ' each add, so the add step can see which command produced the
                                ' item.
                                Me.CommandInProgress = e.GlobalCommandName.ToUpperInvariant()
                                AddNewItemsToActiveHyDrawSystem(itemID, UsePartID, oIsoPrefix, olystData, oPtInCol, oSysCol, oSymbolPropObj, ConnectionObj)
                                SymbolsToProcessForItemID.Remove(itemID)
                            End If
                        End If
                        ' This runs for every collected ID, outside the erased and type checks
                        ' above. Pasted or copied subsystems therefore get their child assembly
                        ' IDs refreshed.
                        If e.GlobalCommandName.ToUpperInvariant() = "PASTECLIP" Or e.GlobalCommandName.ToUpperInvariant() = "COPY" Then
                            If oSymbolPropObj.IsValidSubSystem(itemID) Then
                                oSymbolPropObj.UpadateSubSystemChildAssemblyID(itemID)
                            End If
                        End If
                    Next
                End If
            End If
            ' MIRROR calls MirrorSchematics whether or not any new symbols were collected.
            If e.GlobalCommandName.ToUpperInvariant() = "MIRROR" Then
                MirrorSchematics()
            End If
            If ModifiedObjects IsNot Nothing Then
                ' Modified objects are processed only for commands in
                ' CommandsToHandleModifiedItems. This is the same list that ObjectModifiedHandler
                ' uses to decide what to collect.
                If CommandsToHandleModifiedItems.Contains(e.GlobalCommandName.ToUpperInvariant()) Then
                    ' An AutoCAD exception skips only the item that raised it. Exceptions
                    ' of other types propagate.
                    For Each eOBjectID In ModifiedObjects
                        Try
                            itemID = eOBjectID
                            ' Items that are also new were already handled by the add pass, so
                            ' they are not updated a second time.
                            If NewSymbols.Contains(itemID) Then Continue For
                            If Not itemID.IsErased And Not itemID.IsEffectivelyErased Then
                                If itemID.ObjectClass.DxfName.ToUpperInvariant.Equals("INSERT") Or
                                    itemID.ObjectClass.DxfName.ToUpperInvariant.Equals("LWPOLYLINE") Then
                                    ' Attribute edits (EATTEDIT with or without the underscore)
                                    ' store the item ID and refresh subsystem child assembly IDs
                                    ' instead of running a full part update.
                                    If e.GlobalCommandName.ToUpperInvariant() = "_EATTEDIT" Or e.GlobalCommandName.ToUpperInvariant() = "EATTEDIT" Then
                                        SaveItemIdOnDoubleClick(itemID)
                                        If oSymbolPropObj Is Nothing Then oSymbolPropObj = New SymbolProperty(ActiveDWGDocument)
                                        If oSymbolPropObj.IsValidSubSystem(itemID) Then
                                            oSymbolPropObj.UpadateSubSystemChildAssemblyID(itemID)
                                        End If
                                    Else
                                        UpdateActiveHyDrawSystemPart(itemID, False, oSymbolPropObj, ConnectionObj)
                                    End If
                                End If
                            Else
                                ' A modified ID that is now erased is removed from the active
                                ' system by its handle value.
                                ActiveHydrawSystem.RemoveItembyID(itemID.Handle.Value)
                            End If
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        End Try
                    Next
                End If
            End If
            oSymbolPropObj = Nothing
            ' Only DELETESYMBOL, with or without the underscore, refreshes the part list here.
            ' Plain erasures are handled in ObjectErasedHandler.
            Dim dx_partlist = (e.GlobalCommandName.ToUpperInvariant() = "DELETESYMBOL" Or e.GlobalCommandName.ToUpperInvariant() = "_DELETESYMBOL")
            If dx_partlist = True Then UpdatePartListTableForErased()
            AttachHandlesBack(e.GlobalCommandName)
            ' The collections are reset so the next command starts with empty ones.
            NewSymbols = New ObjectIdCollection
            ModifiedObjects = New ObjectIdCollection
            SymbolsToProcessForItemID = New ObjectIdCollection
            ' At most one ActiveHyDrawSystemUpdated event is raised per command, after all
            ' processing, and the flag is then cleared.
            Dim updated = ActiveSystemUpdated
            If updated = True Then
                RaiseEvent ActiveHyDrawSystemUpdated(Nothing, ActiveDWGDocument)
            End If
            ActiveSystemUpdated = False
        End If
    End Sub
    ''' <summary>
    ''' An empty name or "U" does nothing. Only commands in CommandsToExcludeForSlowness resubscribe
    ''' the five database handlers, and ObjectReappended is routed to OnObjectAppended. AddHandler
    ''' does not check for an existing subscription, so these handlers are expected to be detached
    ''' when such a command ends; otherwise each event would be delivered twice.
    ''' </summary>
    Private Sub AttachHandlesBack(ByVal oCommandName As String)
        If oCommandName = "" Then Exit Sub
        If oCommandName.ToUpperInvariant() = "U" Then Exit Sub
        If CommandsToExcludeForSlowness.Contains(oCommandName.ToUpperInvariant()) Then
            AddHandler ActiveDWGDocument.Database.ObjectAppended, AddressOf OnObjectAppended
            AddHandler ActiveDWGDocument.Database.ObjectModified, AddressOf Me.ObjectModifiedHandler
            AddHandler ActiveDWGDocument.Database.ObjectErased, AddressOf Me.ObjectErasedHandler
            AddHandler ActiveDWGDocument.Database.ObjectReappended, AddressOf OnObjectAppended
            AddHandler ActiveDWGDocument.Database.ObjectUnappended, AddressOf OnObjectUnappended
        End If
    End Sub

    ''' <summary>
    ''' Collects IDs only while a command is active and the running command is in
    ''' CommandsToHandleModifiedItems. IDs already in either collection are not added again, and
    ''' erased block references and polylines are ignored.
    ''' </summary>
    Private Sub ObjectModifiedHandler(sender As Object, e As Autodesk.AutoCAD.DatabaseServices.ObjectEventArgs)
        If Not IsCommandActive Then Exit Sub
        If ActiveDWGDocument Is Nothing Then Exit Sub
        Try
            'If the command in progress modifies items, add the entity ID into modifiedobjects collection
            If CommandsToHandleModifiedItems.Contains(ActiveDWGDocument.CommandInProgress.ToUpperInvariant()) Then
                If TypeOf e.DBObject Is BlockReference Then
                    If Not e.DBObject.IsErased Then
                        If Not ModifiedObjects.Contains(e.DBObject.ObjectId) And Not NewSymbols.Contains(e.DBObject.ObjectId) Then
                            ModifiedObjects.Add(e.DBObject.ObjectId)
                        End If
                    End If
                ElseIf TypeOf e.DBObject Is Polyline Then
                    If Not e.DBObject.IsErased Then
                        If Not ModifiedObjects.Contains(e.DBObject.ObjectId) And Not NewSymbols.Contains(e.DBObject.ObjectId) Then
                            ModifiedObjects.Add(e.DBObject.ObjectId)
                        End If
                    End If
                ElseIf TypeOf e.DBObject Is AttributeReference Then
                    ' A changed attribute is recorded as its owner, so editing a tag value queues
                    ' the block reference that holds it.
                    If Not ModifiedObjects.Contains(e.DBObject.OwnerId) And Not NewSymbols.Contains(e.DBObject.OwnerId) Then
                        ModifiedObjects.Add(e.DBObject.OwnerId)
                    End If
                ElseIf TypeOf e.DBObject Is DBText Then
                    If Not ModifiedObjects.Contains(e.DBObject.ObjectId) And Not NewSymbols.Contains(e.DBObject.ObjectId) Then
                        ModifiedObjects.Add(e.DBObject.ObjectId)
                    End If
                ElseIf TypeOf e.DBObject Is MText Then
                    If Not ModifiedObjects.Contains(e.DBObject.ObjectId) And Not NewSymbols.Contains(e.DBObject.ObjectId) Then
                        ModifiedObjects.Add(e.DBObject.ObjectId)
                    End If
                End If
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Sub
    ''' <summary>
    ''' When e.Erased is True, a block reference or polyline is removed from the active system at
    ''' once. When it is False (the object was unerased, as by undo), it is queued in
    ''' ModifiedObjects so command end can update it again.
    ''' </summary>
    Private Sub ObjectErasedHandler(sender As Object, e As Autodesk.AutoCAD.DatabaseServices.ObjectErasedEventArgs)
        If Not IsCommandActive Then Exit Sub
        If ActiveDWGDocument Is Nothing Then Exit Sub
        Try
            If e.Erased Then
                If (TypeOf e.DBObject Is BlockReference Or TypeOf e.DBObject Is Polyline) And Not ActiveHydrawSystem Is Nothing Then
                    'an item has been erased
                    ActiveHydrawSystem.RemoveItembyID(e.DBObject.Handle.Value)
                    ActiveSystemUpdated = True
                    ' The Boolean becomes -1 or 0 in an Integer, and any nonzero value counts as
                    ' true. The test holds when the command name is part of "_ERASE", for example
                    ' "ERASE" or "_ERASE", and then the part list is refreshed right away.
                    Dim xbool As Integer = Not ActiveDWGDocument.CommandInProgress.Equals("") AndAlso "_ERASE".Contains(ActiveDWGDocument.CommandInProgress)
                    If xbool Then UpdatePartListTableForErased()
                End If
            Else
                If TypeOf e.DBObject Is BlockReference Or TypeOf e.DBObject Is Polyline Then
                    If Not ModifiedObjects.Contains(e.DBObject.ObjectId) Then
                        ModifiedObjects.Add(e.DBObject.ObjectId)
                    End If
                End If
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Sub
    ''' <summary>
    ''' Makes the newly current document the tracked one. A window that already has a system reuses
    ''' it; any other window gets one built by PopulateObjectManager.
    ''' </summary>
    Private Sub oDocsManager_BecameCurrent(sender As Object, e As DocumentCollectionEventArgs)
        If e.Document Is Nothing Then Exit Sub
        If Not e.Document.IsActive Then Exit Sub
        ActiveDWGDocument = e.Document
        If HyDSystemCol.ContainsKey(ActiveDWGDocument.Window.Handle) Then
            '11/16/2017- clear the active DrawSystem before populating it with items
            'this is because ACSD Object model fires new symbol events while opening the document
            'leading to duplicate items in HyDSystemCol
            ActiveHydrawSystem = Nothing
            ActiveHydrawSystem = HyDSystemCol(ActiveDWGDocument.Window.Handle)
        Else
            PopulateObjectManager()
        End If
    End Sub

    ''' <summary>
    ''' Acts only when the closing document is ActiveDWGDocument. It then detaches all eight
    ''' handlers and removes the window's system, and any exception is swallowed. A closing document
    ''' that is not tracked keeps its HyDSystemCol entry.
    ''' </summary>
    Private Sub oDocsManager_DocumentToBeDestroyed(sender As Object, e As DocumentCollectionEventArgs)
        If e.Document Is Nothing Then Exit Sub
        Try

            If Not e.Document Is ActiveDWGDocument Then Exit Sub

            RemoveHandler ActiveDWGDocument.CommandEnded, AddressOf Me.CommandEndedHandler
            RemoveHandler ActiveDWGDocument.CommandWillStart, AddressOf Me.CommandWillStartHandler
            RemoveHandler ActiveDWGDocument.CommandCancelled, AddressOf Me.CommandCancelledHandler
            RemoveHandler ActiveDWGDocument.Database.ObjectModified, AddressOf Me.ObjectModifiedHandler
            RemoveHandler ActiveDWGDocument.Database.ObjectErased, AddressOf Me.ObjectErasedHandler
            RemoveHandler ActiveDWGDocument.Database.ObjectAppended, AddressOf OnObjectAppended
            RemoveHandler ActiveDWGDocument.Database.ObjectReappended, AddressOf OnObjectAppended
            RemoveHandler ActiveDWGDocument.Database.ObjectUnappended, AddressOf OnObjectUnappended
            If HyDSystemCol.ContainsKey(e.Document.Window.Handle) Then HyDSystemCol.Remove(e.Document.Window.Handle)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Returns in every case without changing any state.
    ''' </summary>
    Private Sub oDocsManager_DocumentToBeDeactivated(sender As Object, e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        If e.Document Is Nothing Then Exit Sub
        Try
            If Not e.Document Is ActiveDWGDocument Then Exit Sub

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Handles only the active new document. It reuses an existing system for the window but does
    ''' not populate one, unlike BecameCurrent, and then subscribes the command and database
    ''' handlers.
    ''' </summary>
    Private Sub oDocsManager_DocumentCreated(sender As Object, e As DocumentCollectionEventArgs)
        If e.Document Is Nothing Then Exit Sub
        If Not e.Document.IsActive Then Exit Sub
        ActiveDWGDocument = e.Document
        If HyDSystemCol.ContainsKey(ActiveDWGDocument.Window.Handle) Then
            ActiveHydrawSystem = Nothing
            ActiveHydrawSystem = HyDSystemCol(ActiveDWGDocument.Window.Handle)
        End If
        AddHandler ActiveDWGDocument.Database.ObjectModified, AddressOf Me.ObjectModifiedHandler
        AddHandler ActiveDWGDocument.Database.ObjectErased, AddressOf Me.ObjectErasedHandler
        AddHandler ActiveDWGDocument.Database.ObjectUnappended, AddressOf OnObjectUnappended
        AddHandler ActiveDWGDocument.Database.ObjectAppended, AddressOf OnObjectAppended
        AddHandler ActiveDWGDocument.Database.ObjectReappended, AddressOf OnObjectAppended
        AddHandler ActiveDWGDocument.CommandEnded, AddressOf Me.CommandEndedHandler
        AddHandler ActiveDWGDocument.CommandWillStart, AddressOf Me.CommandWillStartHandler
        AddHandler ActiveDWGDocument.CommandCancelled, AddressOf Me.CommandCancelledHandler
    End Sub

    ''' <summary>
    ''' An object unappended during a command, as when undo removes a creation, is removed from the
    ''' active system by handle whatever its type, and the system is flagged as updated.
    ''' </summary>
    Private Sub OnObjectUnappended(ByVal sender As Object, ByVal e As ObjectEventArgs)
        If Not IsCommandActive Then Exit Sub
        If ActiveDWGDocument Is Nothing Then Exit Sub
        ActiveHydrawSystem.RemoveItembyID(e.DBObject.Handle.Value)
        ActiveSystemUpdated = True
    End Sub
    'DB object has been appended
    Private Sub OnObjectAppended(ByVal sender As Object, ByVal e As ObjectEventArgs)
        If Not IsCommandActive Then Exit Sub
        If ActiveDWGDocument Is Nothing Then Exit Sub
        Try
            'check to see if a running command is creating a new item in model space
            If Not ActiveDWGDocument.CommandInProgress.ToUpperInvariant() = String.Empty And ModelSpaceObjectIDs.ContainsKey(ActiveDWGDocument.Window.Handle) Then
                Dim EObjectId As ObjectId
                EObjectId = ModelSpaceObjectIDs(ActiveDWGDocument.Window.Handle)
                If EObjectId.Equals(e.DBObject.OwnerId) Then
                    ' Block references and polylines go into both NewSymbols and
                    ' SymbolsToProcessForItemID, while text and MText go into NewSymbols only.
                    ' Because ObjectReappended also lands here, redoing a creation queues the
                    ' object again.
                    If TypeOf e.DBObject Is BlockReference Then
                        If Not e.DBObject.IsErased And Not e.DBObject.ObjectId.IsEffectivelyErased And Not NewSymbols.Contains(e.DBObject.ObjectId) Then
                            If Not NewSymbols.Contains(e.DBObject.ObjectId) Then
                                NewSymbols.Add(e.DBObject.ObjectId)
                                SymbolsToProcessForItemID.Add(e.DBObject.ObjectId)
                            End If
                        End If
                    ElseIf TypeOf e.DBObject Is Polyline Then
                        If Not e.DBObject.IsErased And Not e.DBObject.ObjectId.IsEffectivelyErased And Not NewSymbols.Contains(e.DBObject.ObjectId) Then
                            If Not NewSymbols.Contains(e.DBObject.ObjectId) Then
                                NewSymbols.Add(e.DBObject.ObjectId)
                                SymbolsToProcessForItemID.Add(e.DBObject.ObjectId)
                            End If
                        End If
                    ElseIf TypeOf e.DBObject Is DBText Then
                        If Not e.DBObject.IsErased And Not e.DBObject.ObjectId.IsEffectivelyErased And Not NewSymbols.Contains(e.DBObject.ObjectId) Then
                            If Not NewSymbols.Contains(e.DBObject.ObjectId) Then
                                NewSymbols.Add(e.DBObject.ObjectId)
                            End If
                        End If
                    ElseIf TypeOf e.DBObject Is MText Then
                        If Not e.DBObject.IsErased And Not e.DBObject.ObjectId.IsEffectivelyErased And Not NewSymbols.Contains(e.DBObject.ObjectId) Then
                            If Not NewSymbols.Contains(e.DBObject.ObjectId) Then
                                NewSymbols.Add(e.DBObject.ObjectId)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

    End Sub

    ''' <summary>
    ''' Shows a modal OK-only message box and touches no manager state.
    ''' </summary>
    Public Shared Sub TestMethod()
        MsgBox("Testing", MsgBoxStyle.OkOnly)
    End Sub

End Class
