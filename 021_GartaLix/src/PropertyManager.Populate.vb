' Keeps two property grids in step with the active AutoCAD drawing: one shows the system object
' stored for the current document window, the other shows the objects the user has picked. The
' constructor and the document-manager handlers attach one EnteringQuiescentState handler to
' whichever document is current and rebuild the per-document helpers whenever the current document
' changes. When the editor goes idle, PopulateSelectionList reads the implied selection and fills
' the selection grid. ReadSymbolProperties sorts an entity by kind, and the Add functions read it
' into a new object that is appended to oHydrwSystem. oDocument, oTransactionManager,
' oSymbolProperty, oConnectionProperty and oHydrwSystem are shared by every method and are
' expected to describe the same document.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawSystem
Imports HyDrawCAD_ObjectsManager.HyDrawObjectsManager

Partial Public Class PropertyManager
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' System object shown on the system grid; the Add functions append to its collections, so they
    ''' throw while it is Nothing, and ReadSymbolProperties then returns Nothing.
    ''' </summary>
    Private WithEvents oHydrwSystem As HyDrawSystem.HyDSystem
    Private WithEvents oDocument As Document
    ''' <summary>
    ''' Two-entry filter array filled in RefreshPropertyMngr with the two registered application
    ''' names used for the select-all filter.
    ''' </summary>
    Private acTypValAr(1) As TypedValue
    Private SystemPropGridPopulated As Boolean = False
    Private ValidOnlineDataUser As Boolean = False
    ''' <summary>
    ''' Public flag that PopulateSelectionList resets to False after it fills the grid for a single
    ''' object.
    ''' </summary>
    Public UpdateSystemAccessory As Boolean = False
    ''' <summary>
    ''' Ten localized tooltip strings, indices 0 to 9, filled by SetToolTips and handed to both
    ''' grids in that order.
    ''' </summary>
    Private oToolTips(9) As String
    Private IsEvalVersion As Boolean = False

    ''' <summary>
    ''' The constructor reads resManager, so this shared setter must run before any instance is
    ''' created.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As RenneRo.ResManager)
        resManager = oResourceManager
    End Sub
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        oWindows = Autodesk.AutoCAD.ApplicationServices.Core.Application.MainWindow
        ' Add any initialization after the InitializeComponent() call.
        Dim oUtility As New HyDrawCAD2021_Utility.CUtility
        HyDrawPropertyGrid.SymbolLibraryPathString = oUtility.SymbolLibraryPath
        oDocsManager = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        ModifiedObjects = New ObjectIdCollection
        ' These three handlers move the quiescent-state subscription between documents; see
        ' oDocsManager_BecameCurrent.
        AddHandler oDocsManager.DocumentBecameCurrent, AddressOf oDocsManager_BecameCurrent
        AddHandler oDocsManager.DocumentToBeDestroyed, AddressOf oDocsManager_DocumentToBeDestroyed
        AddHandler oDocsManager.DocumentToBeDeactivated, AddressOf oDocsManager_DocumentToBeDeactivated
        AddHandler HyDrawCAD_ObjectsManager.HyDrawObjectsManager.ActiveHyDrawSystemUpdated, AddressOf ActiveHyDrawSystemUpdated
        AddHandler HyDrawCAD_ObjectsManager.HyDrawObjectsManager.BlockEditingCommandEnded, AddressOf BlockEditingCommandEnded
        oDocument = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If Not oDocument Is Nothing Then
            DrgSetting = HyDrawCAD2021_Utility.CUtility.ReadData(oDocument)
            oTransactionManager = oDocument.Database.TransactionManager
            oSymbolProperty = New HyDrawCAD_InsertSymbol.SymbolProperty(oDocument)
            oConnectionProperty = New HyDrawCAD_Connections.ConnectionProperties(oDocument)
            ' Only the current document gets the idle handler, which is what drives automatic
            ' refresh of the selection grid.
            AddHandler oDocument.Editor.EnteringQuiescentState, AddressOf onEnteringQuiescentState

            ' Systems are keyed by the document window handle; when there is no entry,
            ' oHydrwSystem stays Nothing and the system grid starts empty.
            If Not HyDrawCAD_ObjectsManager.HyDrawObjectsManager.HyDSystemCol.ContainsKey(oDocument.Window.Handle) Then

            Else
                oHydrwSystem = HyDrawCAD_ObjectsManager.HyDrawObjectsManager.HyDSystemCol.Item(oDocument.Window.Handle)
            End If
        End If
        CheckForIllegalCrossThreadCalls = False
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        Caption = resManager.GetString("HyDrawPropertyManager")

    End Sub
    ''' <summary>
    ''' Idle handler that throttles refreshes: it repopulates only when more than 0.5 s of time of
    ''' day have passed since LastPopultedTime, e.g. 100.2 s then 100.6 s gives 0.4 and is skipped,
    ''' while 100.8 s gives 0.6 and runs.
    ''' </summary>
    Private Sub onEnteringQuiescentState(ByVal sender As Object, ByVal e As EventArgs)
        If oDocument Is Nothing Then Exit Sub
        ' No refresh while an EXPLODE command is running.
        If oDocument.CommandInProgress.ToUpperInvariant.Equals("EXPLODE") Then Exit Sub
        Dim oNow As Date = Now
        Dim oTime As TimeSpan = oNow.TimeOfDay
        If oTime.TotalSeconds - LastPopultedTime.TotalSeconds > 0.5 Then
            CommandInProgress = ""
            PopulateSelectionList(False)
        End If
    End Sub
    ''' <summary>
    ''' Detaches the idle handler from the tracked document, then either rebinds everything to the
    ''' newly active document or clears the grids and helpers.
    ''' </summary>
    Private Sub oDocsManager_BecameCurrent(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        If e.Document Is Nothing Then Exit Sub
        If e.Document Is oDocument Then
            RemoveHandler oDocument.Editor.EnteringQuiescentState, AddressOf onEnteringQuiescentState
        End If
        If e.Document.IsActive Then
            Try
                oDocument = e.Document
                oTransactionManager = oDocument.Database.TransactionManager
                oSymbolProperty = New HyDrawCAD_InsertSymbol.SymbolProperty(oDocument)
                oConnectionProperty = New HyDrawCAD_Connections.ConnectionProperties(oDocument)
                ' With no system stored for this window, the system grid is cleared under a
                ' status-bar message instead of showing a stale system.
                If Not HyDrawCAD_ObjectsManager.HyDrawObjectsManager.HyDSystemCol.ContainsKey(oDocument.Window.Handle) Then
                    Dim ocommand As New HyDrawCAD_CommonFunction.CCommand
                    ocommand.ShowStatusMessage(resManager.GetString("Updating") & " " & resManager.GetString("HyDrawPropertyManager"))
                    oHydrwSystem = Nothing
                    PopulatePropertyManager()
                    ocommand.HideStausMessage()
                    ocommand = Nothing
                Else
                    oHydrwSystem = Nothing
                    ' During reference editing the system comes from the subsystem object rather
                    ' than from the window-keyed collection.
                    If Not oSymbolProperty.IsRefEditMode(oDocument) Then
                        oHydrwSystem = HyDrawCAD_ObjectsManager.HyDrawObjectsManager.HyDSystemCol.Item(oDocument.Window.Handle)
                    Else
                        Dim oSubSystemObjId As ObjectId = GetSubSystemObjId()
                        oHydrwSystem = HyDrawCAD_ObjectsManager.HyDrawObjectsManager.GetHyDrawSystemForSubSystem(oSubSystemObjId)
                    End If
                    HyDrawPropertyGridSystem.SelectedObject = oHydrwSystem
                    PopulateSelectionList(False)
                End If

                ' The idle handler is attached again here, so the previous RemoveHandler keeps a
                ' document from holding two subscriptions.
                AddHandler oDocument.Editor.EnteringQuiescentState, AddressOf onEnteringQuiescentState
            Catch
            End Try
        Else
            ' A document that becomes current but is not active leaves the control unbound, so the
            ' grids and helpers are cleared.
            HyDrawPropertyGridSystem.SelectedObject = Nothing
            HyDrawPropertyGrid.SelectedObject = Nothing
            oTransactionManager = Nothing
            oSymbolProperty = Nothing
            oConnectionProperty = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Stops idle refreshes for a document that is closing, so the handler is not called for it
    ''' after destruction.
    ''' </summary>
    Private Sub oDocsManager_DocumentToBeDestroyed(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        If e.Document Is Nothing Then Exit Sub
        If e.Document Is oDocument Then
            RemoveHandler oDocument.Editor.EnteringQuiescentState, AddressOf onEnteringQuiescentState
        End If
    End Sub
    Private Sub oDocsManager_DocumentToBeDeactivated(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        If e.Document Is Nothing Then Exit Sub
        If e.Document Is oDocument Then
            RemoveHandler oDocument.Editor.EnteringQuiescentState, AddressOf onEnteringQuiescentState
        End If
    End Sub

    ''' <summary>
    ''' Takes the system back from the grid, removes the named item only when the section is
    ''' "ENVELOPE" (case-insensitive), and reassigns the grid so it redraws; any other section just
    ''' redraws.
    ''' </summary>
    Public Sub DeleteFromHyDrawSystemTab(ByVal Section As String, ByVal SymbolNameID As String)
        oHydrwSystem = HyDrawPropertyGridSystem.SelectedObject
        If Section.ToUpperInvariant = "ENVELOPE" Then
            oHydrwSystem.Envelopes.RemoveItembyNameID(SymbolNameID)
        End If
        HyDrawPropertyGridSystem.SelectedObject = oHydrwSystem
    End Sub

    ''' <summary>
    ''' Rebuilds the active system: reloads system accessories, selects every entity matching the
    ''' two-name filter, and passes each id to UpdateActiveHyDrawSystem inside one transaction.
    ''' </summary>
    Public Sub RefreshPropertyMngr()
        Dim ocommand As New HyDrawCAD_CommonFunction.CCommand
        ocommand.ShowStatusMessage(resManager.GetString("LoadingHyDrawPropertyManager"))

        Dim oTrsn As Autodesk.AutoCAD.DatabaseServices.Transaction = oTransactionManager.StartTransaction

        Using oTrsn
            Try
                Dim oDb As Autodesk.AutoCAD.DatabaseServices.Database = oDocument.Database
                Dim oEd As Editor = oDocument.Editor

                oSymbolProperty.ReadSystemAccessory(oHydrwSystem)
                acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDraw"), 0)
                acTypValAr.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDrawEnv"), 1)
                acSelFtr = New SelectionFilter(acTypValAr)
                Dim oPsrSel As PromptSelectionResult = oEd.SelectAll(acSelFtr)
                Dim oBlkTbl As BlockTable = oTrsn.GetObject(oDb.BlockTableId, OpenMode.ForRead)
                Dim oSelSet As SelectionSet = oPsrSel.Value
                If oPsrSel.Status = PromptStatus.OK Then oSelSet = oPsrSel.Value
                ' With no matching entities, the selection grid is emptied, but the system grid is
                ' still refreshed below.
                If oSelSet Is Nothing Then
                    Me.HyDrawPropertyGrid.SelectedObject = Nothing
                Else
                    Dim oIDArr() As ObjectId = oSelSet.GetObjectIds
                    For Each oID In oIDArr
                        HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(oID)
                    Next
                End If
                HyDrawPropertyGridSystem.SelectedObject = oHydrwSystem
                oTrsn.Commit()

            Catch ex As Exception
                oTrsn.Abort()
            End Try
        End Using
        ocommand.HideStausMessage()
        ocommand = Nothing
    End Sub

    ''' <summary>
    ''' Rebinds the helpers to oDocument and remembers the pickfirst selection only when it holds
    ''' exactly one object, because PopulatePropertyManager runs before that object is restored.
    ''' </summary>
    Public Sub ShowPropertyMngr()
        oSymbolProperty = New HyDrawCAD_InsertSymbol.SymbolProperty(oDocument)
        oConnectionProperty = New HyDrawCAD_Connections.ConnectionProperties(oDocument)
        Dim oPromptRes As PromptSelectionResult = oDocument.Editor.SelectImplied()
        Dim oSymID As ObjectId
        If (oPromptRes.Status = PromptStatus.OK) Then
            If oPromptRes.Value.GetObjectIds.Length = 1 Then
                oSymID = oPromptRes.Value.GetObjectIds(0)
            End If
        End If
        PopulatePropertyManager()
        ' With one remembered object, the tab at index 1 is shown and the same single object is
        ' put back as the implied selection.
        If oSymID.IsNull = False Then
            TabControl1.SelectedIndex = 1
            Dim oIDs() As ObjectId = {oSymID}
            oDocument.Editor.SetImpliedSelection(oIDs)
        End If
    End Sub
    Private Sub SetToolTips()

        oToolTips(0) = resManager.GetString("SelectfromLibrary_ToolTip")
        oToolTips(1) = resManager.GetString("SavetoLibrary_ToolTip")
        oToolTips(2) = resManager.GetString("EditdesignNote_ToolTip")
        oToolTips(3) = resManager.GetString("AddNew_ToolTip")
        oToolTips(4) = resManager.GetString("DeleteSelectedItem_ToolTip")
        oToolTips(5) = resManager.GetString("ExcludeInPartsList_ToolTip")
        oToolTips(6) = resManager.GetString("ConfigureModelCode_ToolTip")
        oToolTips(7) = resManager.GetString("CompleteCartridgeInformation_ToolTip")
        oToolTips(8) = resManager.GetString("LineSize_ToolTip")
        oToolTips(9) = resManager.GetString("EditPortOperatingParameters_ToolTip")

        ' Both grids receive the same array, so index meanings must match in each grid's
        ' SetToolTips.
        HyDrawPropertyGrid.SetToolTips(oToolTips)
        HyDrawPropertyGridSystem.SetToolTips(oToolTips)
    End Sub
    ''' <summary>
    ''' Any exception while assigning the system grid is ignored, and SystemPropGridPopulated then
    ''' stays as it was.
    ''' </summary>
    Private Sub PopulatePropertyManager()
        Try
            CheckForIllegalCrossThreadCalls = False
            HyDrawPropertyGridSystem.SelectedObject = oHydrwSystem
            SystemPropGridPopulated = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Classification order matters: for a valid symbol, none-component symbols return Nothing, a
    ''' component type of "PORT" wins over envelope and connector checks, and anything else becomes
    ''' a component; non-symbols are tried as connection lines, then envelopes. Each match appends a
    ''' new object to oHydrwSystem, so calling this twice for one entity adds it twice; unmatched
    ''' entities and exceptions give Nothing.
    ''' </summary>
    Public Function ReadSymbolProperties(ByVal oEntity As Entity) As Object
        Dim sComponentType As String
        Try
            If oSymbolProperty.IsValidSymbol(oEntity) Then
                sComponentType = oSymbolProperty.GetComponentType(oEntity)
                If oSymbolProperty.IsNoneComponentSymbol(oEntity) = False Then
                    If sComponentType.ToUpperInvariant = "PORT" Then
                        Return AddPort(oEntity)
                    ElseIf oSymbolProperty.IsEnvelope(oEntity) Then
                        Return AddEnvelope(oEntity)
                    ElseIf oSymbolProperty.IsHyDrawConnector(oEntity) Then
                        Return AddConnection(oEntity)
                    Else
                        Return AddComponent(oEntity)
                    End If
                End If
            ElseIf oConnectionProperty.IsValidConnectionLine(oEntity) Then
                Return AddConnection(oEntity)
            ElseIf oSymbolProperty.IsEnvelope(oEntity) Then
                Return AddEnvelope(oEntity)
            End If
        Catch ex As Exception

        End Try
        Return Nothing
    End Function
    Private Function AddConnection(ByVal oEntity As Entity) As Connection
        Dim oConnector As New Connection
        oConnectionProperty.ReadData(oEntity, oConnector)
        oHydrwSystem.Connections.Add(oConnector)
        Return oConnector
    End Function
    Private Function AddPort(ByVal oEntity As Entity) As HyDrawSystem.Port
        Dim oPort As New HyDrawSystem.Port

        oSymbolProperty.ReadData(oEntity, oPort)
        oHydrwSystem.Ports.Add(oPort)
        Return oPort
    End Function
    Private Function AddEnvelope(ByVal oEntity As Entity) As Envelope
        Dim oEnvelope As New Envelope

        oSymbolProperty.ReadData(oEntity, oEnvelope)
        oHydrwSystem.Envelopes.Add(oEnvelope)
        Return oEnvelope
    End Function

    Private Function AddComponent(ByVal oEntity As Entity) As Component
        ' The new component is also kept in mvarComponent, so that field holds the last component
        ' read.
        mvarComponent = New Component()
        oSymbolProperty.ReadData(oEntity, mvarComponent)
        oHydrwSystem.Components.Add(mvarComponent)
        Return mvarComponent
    End Function

    ''' <summary>
    ''' Decodes with ASCII, so each byte above 127 becomes "?".
    ''' </summary>
    Public Overloads Shared Function ByteArrayToStr(ByVal dBytes() As Byte) As String
        Dim EC As New System.Text.ASCIIEncoding()
        Return EC.GetString(dBytes)
    End Function

    ''' <summary>
    ''' Fills the selection grid from the pickfirst set in three cases: one object, several objects,
    ''' or none; a failed prompt or any exception leaves or clears the grid without raising an
    ''' error.
    ''' </summary>
    Private Sub PopulateSelectionList(ByVal IgnoreSelectionMethod As Boolean)
        Try
            lblHelp.Text = ""
            HyDrawPropertyGrid.AcessoryGridVisible = True
            Dim oEd As Editor = oDocument.Editor
            Dim oPromptSelRes As PromptSelectionResult = oEd.SelectImplied
            If oPromptSelRes.Status = PromptStatus.OK Then
                Dim oSelectionSet As SelectionSet = oPromptSelRes.Value
                If oSelectionSet.Count = 1 Then
                    ' With PICKADD on and an object already shown, a single-object set does not
                    ' replace the grid contents.
                    If Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("PICKADD") <> 0 Then
                        If Not HyDrawPropertyGrid.SelectedObject Is Nothing Then
                            Exit Sub
                        End If
                    End If
                    CurrentSymbolID = oSelectionSet.Item(0).ObjectId
                    ' Objects picked without a graphical method are skipped unless
                    ' IgnoreSelectionMethod is True; the idle handler always passes False.
                    If oSelectionSet.Item(0).SelectionMethod <> SelectionMethod.NonGraphical Or IgnoreSelectionMethod = True Then
                        PopulateSymbolProperty(CurrentSymbolID, True)
                        If UpdateSystemAccessory Then
                            UpdateSystemAccessory = False
                        End If
                    End If

                ElseIf oSelectionSet.Count > 1 Then
                    Dim IsWindowCrossingSelect As Boolean = False
                    Dim objects() As Object
                    ' Only items that the system finds by handle are kept, and the array grows one
                    ' slot at a time; e.g. three picked with two known gives a two-element array,
                    ' and none known leaves it Nothing, which clears the grid. CurrentSymbolID
                    ' ends on the last picked item.
                    For Z As Integer = 0 To oSelectionSet.Count - 1
                        CurrentSymbolID = oSelectionSet.Item(Z).ObjectId
                        Dim oComp As Object = Nothing
                        If Not oHydrwSystem Is Nothing Then oComp = oHydrwSystem.GetItembyID(CurrentSymbolID.Handle.Value)
                        If Not oComp Is Nothing Then
                            If objects Is Nothing Then
                                ReDim Preserve objects(0)
                            Else
                                ReDim Preserve objects(objects.Length)
                            End If
                            objects(objects.Length - 1) = oComp
                        End If
                    Next
                    Me.HyDrawPropertyGrid.SelectedObjects = objects

                Else
                    ' An empty selection clears both the single and the multiple selection of the
                    ' grid.
                    If Not HyDrawPropertyGrid.SelectedObject Is Nothing Then
                        HyDrawPropertyGrid.SelectedObject = Nothing
                        HyDrawPropertyGrid.SelectedObjects = Nothing
                    End If
                End If
            Else
                If Not HyDrawPropertyGrid.SelectedObject Is Nothing Then HyDrawPropertyGrid.SelectedObject = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Accessories are emptied before they are read again so repeated calls do not duplicate them,
    ''' then the system grid is reassigned to redraw.
    ''' </summary>
    Friend Sub PopulateSystemAccessories()
        oHydrwSystem.Accessories.RemoveAll()
        oSymbolProperty.ReadSystemAccessory(oHydrwSystem)
        HyDrawPropertyGridSystem.SelectedObject = oHydrwSystem
    End Sub

End Class
