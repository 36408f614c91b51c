' Keeps the in-memory ActiveHydrawSystem model in step with drawing entities, and optionally
' pushes their property data into the part list table. For each ObjectId, any item already held
' under the same handle value is removed, the entity is opened read-only in a transaction, and it
' is sorted into a port, envelope, connector, component or connection line. A freshly read object
' is then added to the matching collection. Single-ID entry points share one private worker, while
' the collection overloads repeat the same sorting inline under one transaction. Most entry points
' end by raising ActiveHyDrawSystemUpdated so listeners can refresh.
Imports System.Drawing.Drawing2D
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawSystem
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD2021_Utility.Constants

Partial Public Class HyDrawObjectsManager
    Implements IExtensionApplication

    ''' <summary>
    ''' Shared worker for the single-ID entry points. IgnorePartsList set to True keeps the part
    ''' list table untouched. Removing by handle before re-reading keeps one entry per entity, so
    ''' the read replaces the entry instead of duplicating it. The removal happens before the
    ''' transaction starts, so an entity that fails to read or falls out of scope is left out of the
    ''' model. Only AutoCAD runtime exceptions are caught and abort the transaction; any other
    ''' exception propagates after Finally disposes it.
    ''' </summary>
    Private Shared Sub UpdateActiveHyDrawSystemPart(ByVal SymbolID As ObjectId, IgnorePartsList As Boolean, ByVal oSharedSymProp As HyDrawCAD_InsertSymbol.SymbolProperty, ByVal oSharedConProp As HyDrawCAD_Connections.ConnectionProperties)
        If SymbolID.IsNull Then Exit Sub
        ' Refreshes the shared document reference, which the scope test below and the
        ' ActiveHyDrawSystemUpdated event raised by the callers both use.
        ActiveDWGDocument = Core.Application.DocumentManager.MdiActiveDocument
        If Not ActiveHydrawSystem.GetItembyID(SymbolID.Handle.Value) Is Nothing Then
            ActiveHydrawSystem.RemoveItembyID(SymbolID.Handle.Value)
        End If

        Dim oTr As Transaction = ActiveDWGDocument.Database.TransactionManager.StartTransaction
        Try
            Dim oSymbol As Entity = oTr.GetObject(SymbolID, OpenMode.ForRead)
            ' The entity is in scope when it lives in model space (block name compared
            ' case-insensitively) outside reference editing, or whenever reference editing is
            ' active. For example, a paper-space entity with no refedit session is skipped, yet
            ' its old entry has already been removed above.
            If (oSymbol.BlockName.ToUpperInvariant = "*Model_Space".ToUpperInvariant And oSharedSymProp.IsRefEditMode(ActiveDWGDocument) = False) Or oSharedSymProp.IsRefEditMode(ActiveDWGDocument) = True Then
                ' Valid symbols go through the type dispatch below; anything else can only become
                ' a connection line or an envelope in the Else branch.
                If oSharedSymProp.IsValidSymbol(oSymbol) = True Then
                    ' Set only for valid in-scope symbols, so entities handled in the Else branch
                    ' do not set it.
                    ActiveSystemUpdated = True
                    Dim strCompType As String = oSharedSymProp.GetComponentType(oSymbol)
                    ' None-component symbols add nothing, although the flag above is already set
                    ' and any old entry is gone.
                    If oSharedSymProp.IsNoneComponentSymbol(oSymbol) = False Then
                        ' The PORT test comes before the envelope test, so a symbol whose
                        ' component type is PORT becomes a Port even if IsEnvelope would also
                        ' hold.
                        If strCompType.ToUpperInvariant = "PORT" Then
                            Dim oPort As Port = New Port()
                            oSharedSymProp.ReadData(oSymbol, oPort)
                            If Not oPort Is Nothing Then
                                ActiveHydrawSystem.Ports.Add(oPort)

                                ' For ports, UpdateforObjectManager skips model and design data
                                ' and pushes only accessory rows.
                                If IgnorePartsList = False Then UpdateforObjectManager(SymbolID, oPort)
                            End If
                        ElseIf oSharedSymProp.IsEnvelope(oSymbol) = True Then
                            Dim oEnv As Envelope = New Envelope()
                            oSharedSymProp.ReadData(oSymbol, oEnv)
                            If Not oEnv Is Nothing Then
                                ActiveHydrawSystem.Envelopes.Add(oEnv)

                                If IgnorePartsList = False Then UpdateforObjectManager(SymbolID, oEnv)
                            End If
                        ElseIf oSharedSymProp.IsHyDrawConnector(oSymbol) = True Then
                            Dim oConn As Connection = New Connection()
                            ' Connector symbols are read through ConnectionProperties rather than
                            ' SymbolProperty. Connections are never sent to the part list table.
                            oSharedConProp.ReadData(oSymbol, oConn)
                            If Not oConn Is Nothing Then
                                ActiveHydrawSystem.Connections.Add(oConn)
                            End If
                        Else
                            Dim oComp As Component = New Component
                            oSharedSymProp.ReadData(oSymbol, oComp)
                            If Not oComp Is Nothing Then
                                ActiveHydrawSystem.Components.Add(oComp)

                                If IgnorePartsList = False Then UpdateforObjectManager(SymbolID, oComp)
                            End If
                        End If
                    End If
                Else
                    ' A non-symbol entity is checked as a connection line first, then as an
                    ' envelope. An entity matching neither drops out of the model.
                    If oSharedConProp.IsValidConnectionLine(oSymbol) = True Then
                        Dim oConn As Connection = New Connection()
                        oSharedConProp.ReadData(oSymbol, oConn)
                        If Not oConn Is Nothing Then
                            ActiveHydrawSystem.Connections.Add(oConn)
                        End If
                    ElseIf oSharedSymProp.IsEnvelope(oSymbol) = True Then
                        Dim oEnv As Envelope = New Envelope()
                        oSharedSymProp.ReadData(oSymbol, oEnv)
                        If Not oEnv Is Nothing Then
                            ActiveHydrawSystem.Envelopes.Add(oEnv)
                            If IgnorePartsList = False Then UpdateforObjectManager(SymbolID, oEnv)
                        End If
                    End If
                End If
            End If
            oSymbol.Dispose()
            ' Commit runs only when the whole read finishes without a runtime exception. The
            ' transaction only reads, so committing just closes it.
            oTr.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oTr.Abort()
        Finally
            oTr.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Updates the model for one entity without touching the part list table, then notifies
    ''' listeners.
    ''' </summary>
    Public Shared Sub UpdateActiveHyDrawSystemIgnorePartsList(ByVal SymbolID As ObjectId)
        ' Both helpers are built with ActiveDWGDocument as it stands before the worker reassigns
        ' it from MdiActiveDocument.
        Dim oSharedSymProp As HyDrawCAD_InsertSymbol.SymbolProperty = New HyDrawCAD_InsertSymbol.SymbolProperty(ActiveDWGDocument)
        Dim oSharedConProp As HyDrawCAD_Connections.ConnectionProperties = New HyDrawCAD_Connections.ConnectionProperties(ActiveDWGDocument)
        UpdateActiveHyDrawSystemPart(SymbolID, True, oSharedSymProp, oSharedConProp)

        RaiseEvent ActiveHyDrawSystemUpdated(Nothing, ActiveDWGDocument)
    End Sub
    ''' <summary>
    ''' Updates the model and the part list table for one entity, then notifies listeners.
    ''' </summary>
    Public Shared Sub UpdateActiveHyDrawSystem(ByVal SymbolID As ObjectId)
        Dim oSharedSymProp As HyDrawCAD_InsertSymbol.SymbolProperty = New HyDrawCAD_InsertSymbol.SymbolProperty(ActiveDWGDocument)
        Dim oSharedConProp As HyDrawCAD_Connections.ConnectionProperties = New HyDrawCAD_Connections.ConnectionProperties(ActiveDWGDocument)
        UpdateActiveHyDrawSystemPart(SymbolID, False, oSharedSymProp, oSharedConProp)

        RaiseEvent ActiveHyDrawSystemUpdated(Nothing, ActiveDWGDocument)
    End Sub

    ''' <summary>
    ''' Same work as UpdateActiveHyDrawSystem for one ID, but no ActiveHyDrawSystemUpdated event is
    ''' raised, so listeners are not refreshed.
    ''' </summary>
    Public Shared Sub UpdateActiveHyDrawSystemWithoutUpdateInPropManager(ByVal SymbolID As ObjectId)
        Dim oSharedSymProp As HyDrawCAD_InsertSymbol.SymbolProperty = New HyDrawCAD_InsertSymbol.SymbolProperty(ActiveDWGDocument)
        Dim oSharedConProp As HyDrawCAD_Connections.ConnectionProperties = New HyDrawCAD_Connections.ConnectionProperties(ActiveDWGDocument)
        UpdateActiveHyDrawSystemPart(SymbolID, False, oSharedSymProp, oSharedConProp)
    End Sub
    ''' <summary>
    ''' Rebuilds the system-level accessory list by clearing it and rereading it from the drawing.
    ''' Unlike the collection overload, this does not initialise ActiveHydrawSystem when it is
    ''' Nothing.
    ''' </summary>
    Public Shared Sub UpdateSystsemAccessories()
        Dim oSharedSymProp As HyDrawCAD_InsertSymbol.SymbolProperty = New HyDrawCAD_InsertSymbol.SymbolProperty(ActiveDWGDocument)
        ActiveHydrawSystem.Accessories.RemoveAll()
        oSharedSymProp.ReadSystemAccessory(ActiveHydrawSystem)
        RaiseEvent ActiveHyDrawSystemUpdated(Nothing, ActiveDWGDocument)
    End Sub

    ''' <summary>
    ''' All IDs share one transaction. An erased ID only drops out of the model. A runtime exception
    ''' on one ID skips every ID after it, but entries already removed or added in memory stay as
    ''' they are, and the event below is still raised.
    ''' </summary>
    Public Shared Sub UpdateActiveHyDrawSystem(ByVal SymbolIDCollection As ObjectIdCollection, IsSystemAccessoriesUpdated As Boolean)
        ActiveDWGDocument = Core.Application.DocumentManager.MdiActiveDocument
        Dim oSharedSymProp As HyDrawCAD_InsertSymbol.SymbolProperty = New HyDrawCAD_InsertSymbol.SymbolProperty(ActiveDWGDocument)

        ' The accessory refresh runs before the empty-collection check. An empty collection with
        ' the flag set still raises one event here. A non-empty collection raises the event twice,
        ' once here and once at the end.
        If IsSystemAccessoriesUpdated Then
            If ActiveHydrawSystem Is Nothing Then
                IntialiseObjectManager()
            End If
            ActiveHydrawSystem.Accessories.RemoveAll()
            oSharedSymProp.ReadSystemAccessory(ActiveHydrawSystem)
            RaiseEvent ActiveHyDrawSystemUpdated(Nothing, ActiveDWGDocument)
        End If

        ' Returning here skips the final event, so an empty collection without the flag notifies
        ' no one.
        If SymbolIDCollection.Count = 0 Then Exit Sub
        Dim oSharedConProp As HyDrawCAD_Connections.ConnectionProperties = New HyDrawCAD_Connections.ConnectionProperties(ActiveDWGDocument)
        Dim oTr As Transaction = ActiveDWGDocument.Database.TransactionManager.StartTransaction
        Try
            For Each SymbolID As ObjectId In SymbolIDCollection
                ' The model is created lazily on first use inside the loop, so the removal that
                ' follows always has a target.
                If ActiveHydrawSystem Is Nothing Then
                    IntialiseObjectManager()
                End If
                If Not ActiveHydrawSystem.GetItembyID(SymbolID.Handle.Value) Is Nothing Then
                    ActiveHydrawSystem.RemoveItembyID(SymbolID.Handle.Value)
                End If
                ' The erased check comes after the removal, so deleting an entity clears its entry
                ' without trying to open it.
                If SymbolID.IsErased Then Continue For
                Dim oSymbol As Entity = oTr.GetObject(SymbolID, OpenMode.ForRead)
                ' Same scope rule as the single-ID worker: model space outside refedit, or
                ' anything while refedit is active.
                If (oSymbol.BlockName.ToUpperInvariant = "*Model_Space".ToUpperInvariant And oSharedSymProp.IsRefEditMode(ActiveDWGDocument) = False) Or oSharedSymProp.IsRefEditMode(ActiveDWGDocument) = True Then
                    If oSharedSymProp.IsValidSymbol(oSymbol) = True Then
                        ActiveSystemUpdated = True
                        Dim strCompType As String = oSharedSymProp.GetComponentType(oSymbol)
                        If oSharedSymProp.IsNoneComponentSymbol(oSymbol) = False Then
                            If strCompType.ToUpperInvariant = "PORT" Then
                                Dim oPort As Port = New Port()
                                oSharedSymProp.ReadData(oSymbol, oPort)
                                If Not oPort Is Nothing Then
                                    ActiveHydrawSystem.Ports.Add(oPort)
                                    ' Unlike the worker, this overload always attempts the part
                                    ' list update. That update still does nothing when no part
                                    ' list table exists.
                                    UpdateforObjectManager(SymbolID, oPort)
                                End If
                            ElseIf oSharedSymProp.IsEnvelope(oSymbol) = True Then
                                Dim oEnv As Envelope = New Envelope()
                                oSharedSymProp.ReadData(oSymbol, oEnv)
                                If Not oEnv Is Nothing Then
                                    ActiveHydrawSystem.Envelopes.Add(oEnv)
                                    UpdateforObjectManager(SymbolID, oEnv)
                                End If
                            ElseIf oSharedSymProp.IsHyDrawConnector(oSymbol) = True Then
                                Dim oConn As Connection = New Connection()
                                oSharedConProp.ReadData(oSymbol, oConn)
                                If Not oConn Is Nothing Then
                                    ActiveHydrawSystem.Connections.Add(oConn)
                                End If
                            Else
                                Dim oComp As Component = New Component
                                oSharedSymProp.ReadData(oSymbol, oComp)
                                If Not oComp Is Nothing Then
                                    ActiveHydrawSystem.Components.Add(oComp)
                                    UpdateforObjectManager(SymbolID, oComp)
                                End If
                            End If
                        End If
                    Else
                        If oSharedConProp.IsValidConnectionLine(oSymbol) = True Then
                            Dim oConn As Connection = New Connection()
                            oSharedConProp.ReadData(oSymbol, oConn)
                            If Not oConn Is Nothing Then
                                ActiveHydrawSystem.Connections.Add(oConn)
                            End If
                        ElseIf oSharedSymProp.IsEnvelope(oSymbol) = True Then
                            Dim oEnv As Envelope = New Envelope()
                            oSharedSymProp.ReadData(oSymbol, oEnv)
                            If Not oEnv Is Nothing Then
                                ActiveHydrawSystem.Envelopes.Add(oEnv)
                                UpdateforObjectManager(SymbolID, oEnv)
                            End If
                        End If
                    End If
                End If
            Next
            ' A runtime exception on any ID aborts the whole loop. The removals and additions
            ' already made in memory are not undone.
            oTr.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oTr.Abort()
        Finally
            oTr.Dispose()
        End Try
        oSharedConProp = Nothing
        oSharedSymProp = Nothing

        RaiseEvent ActiveHyDrawSystemUpdated(Nothing, ActiveDWGDocument)
    End Sub

    ''' <summary>
    ''' Collection form of the ignore-parts-list update. The sorting is the same as the overload
    ''' above, but there are no UpdateforObjectManager calls and no system accessory refresh. An
    ''' empty collection returns before any event is raised.
    ''' </summary>
    Public Shared Sub UpdateActiveHyDrawSystemIgnorePartsList(ByVal SymbolIDCollection As ObjectIdCollection)
        ActiveDWGDocument = Core.Application.DocumentManager.MdiActiveDocument
        Dim oSharedSymProp As HyDrawCAD_InsertSymbol.SymbolProperty = New HyDrawCAD_InsertSymbol.SymbolProperty(ActiveDWGDocument)
        If SymbolIDCollection.Count = 0 Then Exit Sub
        Dim oSharedConProp As HyDrawCAD_Connections.ConnectionProperties = New HyDrawCAD_Connections.ConnectionProperties(ActiveDWGDocument)
        Dim oTr As Transaction = ActiveDWGDocument.Database.TransactionManager.StartTransaction
        Try

            For Each SymbolID As ObjectId In SymbolIDCollection
                If ActiveHydrawSystem Is Nothing Then
                    IntialiseObjectManager()
                End If
                ' The remove-then-re-add by handle value keeps repeated IDs in the collection from
                ' producing duplicate entries.
                If Not ActiveHydrawSystem.GetItembyID(SymbolID.Handle.Value) Is Nothing Then
                    ActiveHydrawSystem.RemoveItembyID(SymbolID.Handle.Value)
                End If
                ' Erased entities only leave the model; they are never opened.
                If SymbolID.IsErased Then Continue For
                Dim oSymbol As Entity = oTr.GetObject(SymbolID, OpenMode.ForRead)
                If (oSymbol.BlockName.ToUpperInvariant = "*Model_Space".ToUpperInvariant And oSharedSymProp.IsRefEditMode(ActiveDWGDocument) = False) Or oSharedSymProp.IsRefEditMode(ActiveDWGDocument) = True Then
                    If oSharedSymProp.IsValidSymbol(oSymbol) = True Then
                        ActiveSystemUpdated = True
                        Dim strCompType As String = oSharedSymProp.GetComponentType(oSymbol)
                        If oSharedSymProp.IsNoneComponentSymbol(oSymbol) = False Then
                            If strCompType.ToUpperInvariant = "PORT" Then
                                Dim oPort As Port = New Port()
                                oSharedSymProp.ReadData(oSymbol, oPort)
                                If Not oPort Is Nothing Then
                                    ActiveHydrawSystem.Ports.Add(oPort)

                                End If
                            ElseIf oSharedSymProp.IsEnvelope(oSymbol) = True Then
                                Dim oEnv As Envelope = New Envelope()
                                oSharedSymProp.ReadData(oSymbol, oEnv)
                                If Not oEnv Is Nothing Then
                                    ActiveHydrawSystem.Envelopes.Add(oEnv)

                                End If
                            ElseIf oSharedSymProp.IsHyDrawConnector(oSymbol) = True Then
                                Dim oConn As Connection = New Connection()
                                oSharedConProp.ReadData(oSymbol, oConn)
                                If Not oConn Is Nothing Then
                                    ActiveHydrawSystem.Connections.Add(oConn)
                                End If
                            Else
                                Dim oComp As Component = New Component
                                oSharedSymProp.ReadData(oSymbol, oComp)
                                If Not oComp Is Nothing Then
                                    ActiveHydrawSystem.Components.Add(oComp)

                                End If
                            End If
                        End If
                    Else
                        If oSharedConProp.IsValidConnectionLine(oSymbol) = True Then
                            Dim oConn As Connection = New Connection()
                            oSharedConProp.ReadData(oSymbol, oConn)
                            If Not oConn Is Nothing Then
                                ActiveHydrawSystem.Connections.Add(oConn)
                            End If
                        ElseIf oSharedSymProp.IsEnvelope(oSymbol) = True Then
                            Dim oEnv As Envelope = New Envelope()
                            oSharedSymProp.ReadData(oSymbol, oEnv)
                            If Not oEnv Is Nothing Then
                                ActiveHydrawSystem.Envelopes.Add(oEnv)

                            End If
                        End If
                    End If
                End If
            Next
            oTr.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oTr.Abort()
        Finally
            oTr.Dispose()
        End Try
        oSharedConProp = Nothing
        oSharedSymProp = Nothing

        ' Raised even after an aborted transaction, so listeners see whatever partial state the
        ' loop left.
        RaiseEvent ActiveHyDrawSystemUpdated(Nothing, ActiveDWGDocument)
    End Sub

    ''' <summary>
    ''' HydrwComp is typed Object, so ModelData, DesignData and Accessories are resolved by late
    ''' binding at run time. Any object passed in must expose those members. Rows are keyed by the
    ''' entity's handle value, and the whole method does nothing when no part list table exists.
    ''' </summary>
    Private Shared Sub UpdateforObjectManager(ByVal SymbolID As ObjectId, HydrwComp As Object)

        If IspartListTableAvailable() = True Then
            ' Ports contribute no model or design rows. Every other object has both lists pushed,
            ' each row tagged "Comp".
            If TypeOf (HydrwComp) IsNot Port Then
                For Each item As PropertySpec In HydrwComp.ModelData
                    UpdatePartListTable(SymbolID.Handle.Value, item, "Comp")
                Next

                For Each item As PropertySpec In HydrwComp.DesignData
                    UpdatePartListTable(SymbolID.Handle.Value, item, "Comp")
                Next
            End If
            ' Accessory rows carry the accessory's NameID instead of "Comp". For example, a
            ' component with 3 model properties, 2 design properties and one accessory with 4
            ' properties makes 3 + 2 + 4 = 9 UpdatePartListTable calls.
            If HydrwComp.Accessories.Count > 0 Then
                For Each oAccssory As Accessory In HydrwComp.Accessories
                    For Each item As PropertySpec In oAccssory.ModelData
                        UpdatePartListTable(SymbolID.Handle.Value, item, oAccssory.NameID)
                    Next
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Instance-level wrapper that hands the string straight to CUtility.GetBalloonTypeIndex and
    ''' returns its result.
    ''' </summary>
    Private Function GetBalloonTypeIndex(BalloonTypeString As String) As Settings.EnumBalloonType

        Return CUtility.GetBalloonTypeIndex(BalloonTypeString)

    End Function

    ''' <summary>
    ''' Refreshes part list rows for the given entities using settings read from the current
    ''' drawing. System accessory rows are rewritten only when the flag is set and the model holds
    ''' at least one accessory. When no part list table exists, nothing is read or written.
    ''' </summary>
    Public Shared Sub UpdatePartListTableforActiveSystem(ByVal SymbolIDCollection As ObjectIdCollection, IsSystemAccessoriesUpdated As Boolean)
        If IspartListTableAvailable() = False Then Exit Sub
        Dim mdiDoc As Autodesk.AutoCAD.ApplicationServices.Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim oSharedSymProp = New HyDrawCAD_InsertSymbol.SymbolProperty(mdiDoc)
        Dim mySettings As Settings = CUtility.ReadData(mdiDoc)
        UpdatePartListTableForComps(SymbolIDCollection, mySettings, oSharedSymProp)
        If IsSystemAccessoriesUpdated = True Then
            ' ActiveHydrawSystem is dereferenced here without being initialised, so it must
            ' already exist whenever the flag is True.
            If ActiveHydrawSystem.Accessories.Count > 0 Then
                UpdatePartListTableForSystem(mySettings, oSharedSymProp)
            End If
        End If
    End Sub
End Class
