' Keeps an in-memory hydraulic system model for each AutoCAD drawing, keyed by the drawing window
' handle, and fills it from the drawing's entities. Initialize creates the shared collections,
' hooks document-manager events and, for the document active at load, its database and command
' events, then populates that drawing's model; Terminate detaches the same handlers.
' ReadSymbolProperties sorts block references and polylines into ports, envelopes, connections or
' components through SymbolProperty and ConnectionProperties. The Add helpers append the results
' to ActiveHydrawSystem. Handle strings in decimal form link drawing entities to model items.
#Region "Imports"
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput


Imports System.Text
Imports System.IO

Imports System.Runtime.InteropServices
Imports System
Imports System.ComponentModel

Imports HyDrawSystem
Imports Autodesk.AutoCAD
Imports System.Collections.Generic

Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_Connections

Imports RenneRo
Imports HyDrawCAD2021_Utility
Imports Autodesk.AutoCAD.Colors
#End Region


#Region "HyDrawObjectsManager"
Partial Public Class HyDrawObjectsManager
    Implements IExtensionApplication

    ' ******************************************************************************************************************
    Public Shared HyDSystemCol As Dictionary(Of IntPtr, HyDrawSystem.HyDSystem) ' will store CAD object and associated Hydraw system

    ''' <summary>
    ''' The shared model that every Add helper writes into; WithEvents lets this class handle events
    ''' raised by whichever system is assigned here.
    ''' </summary>
    Public Shared WithEvents ActiveHydrawSystem As HyDrawSystem.HyDSystem ' this is the changing open system in test
    ''' <summary>
    ''' Initialize and Terminate attach and detach the per-document handlers on whatever document
    ''' this holds at the time each runs.
    ''' </summary>
    Private Shared WithEvents ActiveDWGDocument As Document
    Private Shared ActiveSystemUpdated As Boolean = False

    ''' <summary>
    ''' Keyed by IntPtr like HyDSystemCol and created empty in Initialize.
    ''' </summary>
    Private Shared ModelSpaceObjectIDs As Dictionary(Of IntPtr, ObjectId)

    ''' <summary>
    ''' Each constant below holds one pipe-separated list of command names. Some lists use
    ''' underscore-prefixed global names such as _ERASE and others plain names, so a new name must
    ''' match the form its list already uses.
    ''' </summary>
    Private Const CommandstoHandle As String = "COPY|PASTECLIP|GRIP_STRETCH|OFFSET|MIRROR|UNDO|REDO|INSERTSYMBOL|FINDNINSERTSYMBOL|HYDRAWINSERTORIFICEDISC|ENVELOPE|INSERTGAUGEPORT|INSERTSUBSYS|INSERTEXTPORT|INSERTFROMPARTSLIST|CONVERTTOHYDRAW|EXPLODE"
    Private Const CommandsToHandleModifiedItems As String = "ERASE|COPY|PASTECLIP|EATTEDIT|OFFSET|EDITPORTNAME|MATCHCONPROP|PARTSLIST|UPDATEFROMEXCEL|COPYPROPS|EDITSYMBOL|MIRROR"
    Private Const commandsWithItemID As String = "INSERTSYMBOL|FINDNINSERTSYMBOL|HYDRAWINSERTORIFICEDISC|ENVELOPE|INSERTGAUGEPORT|INSERTSUBSYS|INSERTEXTPORT|INSERTFROMPARTSLIST|CONVERTTOHYDRAW|"
    Private Const CommandsToExclude As String = "FINDNINSERTSYMBOL|EXPLODE|DELETESYMBOL|ROTATELEFT|ROTATERIGHT|FLIPVERTICAL|FLIPHORIZONTAL|MERGECONNECTIONS|ENVELOPE|PRESLINE|RESERVOIRLINE|SUCTLINE|CONTROLLINE|DRAINLINE|WORKINGLINE|LINE|HYDRAWINSERTJUMPINGREFERENCE|_REFCLOSE|CONVERTTOHYDRAW|INSERTSYMPORT|HYDRAWEDITPORTNAME|QSAVE|INSERTEXTPORT|CUSTOMLINE|PURGEPROPS|_SAVEAS|EXPORTPDF|EXPORTDWF|EXPORTDWT|EXPORTLAYOUT|EXPORT|BATCHPLOT|PUBLISH|SAVECHANGESPART"
    Private Const CommandsToHandlePartsList As String = "_ASSIGNITEMID|_ASSIGNHOSEID|_PASTECLIP|_GRIPSTRETCH|_DROPGEOM|_COPYPROPS|_UPDATEPROPS|_REFRESHPROPS|_PURGEPROPS|_PURGEPRICE|_UPDATEFROMEXCEL|_MIRROR|_DELETESYMBOL|_ERASE"
    Private Const CommandsToExcludeForSlowness As String = "_REFEDIT|UPDATEPROPS|REFRESHPROPS|ADDNEWDISPPROPS|SHOWHIDEPROPS|_REFCLOSE|PURGEPROPS"

    ''' <summary>
    ''' Instance field, not shared, created empty in Initialize together with NewSymbols and
    ''' SymbolsToProcessForItemID.
    ''' </summary>
    Private ModifiedObjects As ObjectIdCollection ' these are the objects modified by the command to reflect in Hydraw when command ends
    Private Caption As String

    ''' <summary>
    ''' Shared, so one resource manager serves all documents; Initialize replaces any instance
    ''' supplied earlier through SetResourceManager.
    ''' </summary>
    Shared resManager As ResManager
    Private NewSymbols As ObjectIdCollection
    Private SymbolsToProcessForItemID As ObjectIdCollection
    Public CommandInProgress As String = ""
    Dim IsCommandActive As Boolean = False
    Public Shared FetchFromAccessory As Boolean = False


    ' ******************************************************************************************************************
    Public Shared Event ActiveHyDrawSystemUpdated As ActiveHyDrawSystemUpdatedEventHandler ' this is used to inform other command classes that system object has been updated and to be synched with the drawing file
    ''' <summary>
    ''' Shared events, so subscribers receive them without holding an instance of this class.
    ''' </summary>
    Public Shared Event CommandEnded As CommandEndedEventHandler
    Public Shared Event CommandWillStart As CommandWillStartEventHandler
    Public Shared Event BlockEditingCommandEnded As BlockEditingCommandEndedEventHandler

    ''' <summary>
    ''' Initialize assigns a new ResManager, so an instance passed here before Initialize runs is
    ''' overwritten.
    ''' </summary>
    Public Shared Sub SetResourceManager(oResourceManager As RenneRo.ResManager)
        ' for resource
        resManager = oResourceManager
    End Sub

    ''' <summary>
    ''' Runs when AutoCAD loads the assembly. HyDSystemCol must be created before the ContainsKey
    ''' check below, and the per-document handlers are attached only when a document is already
    ''' open.
    ''' </summary>
    Public Sub Initialize() Implements IExtensionApplication.Initialize
        ' for resource
        resManager = New ResManager()

        ModelSpaceObjectIDs = New Dictionary(Of IntPtr, ObjectId)

        ' With no drawing open at load, ActiveDWGDocument stays Nothing and every per-document
        ' step below is skipped.
        If Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            ActiveDWGDocument = Application.DocumentManager.MdiActiveDocument
        End If

        AddHandler Application.DocumentManager.DocumentBecameCurrent, AddressOf oDocsManager_BecameCurrent
        AddHandler Application.DocumentManager.DocumentToBeDestroyed, AddressOf oDocsManager_DocumentToBeDestroyed
        AddHandler Application.DocumentManager.DocumentCreated, AddressOf oDocsManager_DocumentCreated
        AddHandler Application.DocumentManager.DocumentToBeDeactivated, AddressOf oDocsManager_DocumentToBeDeactivated
        ' A line drawn by the connection command (lib/HyDrawCAD_Connections) enters the active system.
        AddHandler HyDrawCAD_Connections.CreateConnection.ConnectionCreated, AddressOf UpdateActiveHyDrawSystem

        HyDSystemCol = New Dictionary(Of IntPtr, HyDrawSystem.HyDSystem)

        ModifiedObjects = New ObjectIdCollection
        NewSymbols = New ObjectIdCollection
        SymbolsToProcessForItemID = New ObjectIdCollection

        ' Only the document that is active at load time gets database and command handlers here.
        If ActiveDWGDocument IsNot Nothing Then
            ' Capturing database and command events

            AddHandler ActiveDWGDocument.Database.ObjectModified, AddressOf ObjectModifiedHandler
            AddHandler ActiveDWGDocument.Database.ObjectErased, AddressOf ObjectErasedHandler
            ' Appended and reappended objects, for example those restored by REDO, go through the
            ' same handler and are treated alike.
            AddHandler ActiveDWGDocument.Database.ObjectAppended, AddressOf OnObjectAppended
            AddHandler ActiveDWGDocument.Database.ObjectReappended, AddressOf OnObjectAppended
            AddHandler ActiveDWGDocument.Database.ObjectUnappended, AddressOf OnObjectUnappended

            AddHandler ActiveDWGDocument.CommandEnded, AddressOf CommandEndedHandler
            AddHandler ActiveDWGDocument.CommandWillStart, AddressOf CommandWillStartHandler
            AddHandler ActiveDWGDocument.CommandCancelled, AddressOf CommandCancelledHandler

            ' The key is the document's window handle. HyDSystemCol is created empty a few lines
            ' above, so at load time this check passes and the drawing is read.
            If HyDSystemCol.ContainsKey(ActiveDWGDocument.Window.Handle) = False Then
                PopulateObjectManager()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes exactly the handlers Initialize attached, taken from the document held in
    ''' ActiveDWGDocument at shutdown.
    ''' </summary>
    Public Sub Terminate() Implements IExtensionApplication.Terminate
        RemoveHandler Application.DocumentManager.DocumentBecameCurrent, AddressOf oDocsManager_BecameCurrent
        RemoveHandler Application.DocumentManager.DocumentToBeDestroyed, AddressOf oDocsManager_DocumentToBeDestroyed
        RemoveHandler Application.DocumentManager.DocumentCreated, AddressOf oDocsManager_DocumentCreated
        RemoveHandler Application.DocumentManager.DocumentToBeDeactivated, AddressOf oDocsManager_DocumentToBeDeactivated
        If (ActiveDWGDocument IsNot Nothing) Then
            RemoveHandler ActiveDWGDocument.Database.ObjectModified, AddressOf ObjectModifiedHandler
            RemoveHandler ActiveDWGDocument.Database.ObjectErased, AddressOf ObjectErasedHandler
            RemoveHandler ActiveDWGDocument.Database.ObjectAppended, AddressOf OnObjectAppended
            RemoveHandler ActiveDWGDocument.Database.ObjectReappended, AddressOf OnObjectAppended
            RemoveHandler ActiveDWGDocument.Database.ObjectUnappended, AddressOf OnObjectUnappended
            RemoveHandler ActiveDWGDocument.CommandEnded, AddressOf CommandEndedHandler
            RemoveHandler ActiveDWGDocument.CommandWillStart, AddressOf CommandWillStartHandler
            RemoveHandler ActiveDWGDocument.CommandCancelled, AddressOf CommandCancelledHandler
        End If
    End Sub

    ''' <summary>
    ''' Reads the ItemID attribute from the symbol and copies it into the matching model item. Any
    ''' exception is swallowed, so a missing active system or an unknown handle leaves the model
    ''' unchanged. objComp is typed Object, so Symbol.ItemID.Value is bound at run time.
    ''' </summary>
    Friend Shared Sub SaveItemIdOnDoubleClick(symbolId As ObjectId)
        Try
            Dim objComp As Object
            Dim ItemID As String
            Dim oSymbolProperty As New SymbolProperty(ActiveDWGDocument)
            ItemID = oSymbolProperty.GetItemID(symbolId)

            ' Handle.Value is a Long, so CStr gives decimal text; handle 0x2A becomes "42". Items
            ' must be registered under that decimal form to be found.
            objComp = ActiveHydrawSystem.GetItembyID(CStr(symbolId.Handle.Value))

            If objComp IsNot Nothing Then
                objComp.Symbol.ItemID.Value = ItemID
            End If

            oSymbolProperty = Nothing
        Catch
        End Try

    End Sub


    ''' <summary>
    ''' The dictionary indexer throws KeyNotFoundException when the document's window has no entry.
    ''' </summary>
    Public Shared Function GetUpdatedHyDrwSystemFromObjectsManager(acDoc As Document) As HyDrawSystem.HyDSystem
        Return HyDrawObjectsManager.HyDSystemCol(acDoc.Window.Handle)

    End Function

    Public Shared Sub Test()
        Call TestMethod()
    End Sub

    ''' <summary>
    ''' ASCIIEncoding replaces bytes above 127 with '?'; bytes {72,105} give "Hi".
    ''' </summary>
    Public Shared Function ByteArrayToStr(dBytes As Byte()) As String
        Dim enc As ASCIIEncoding = New ASCIIEncoding
        ByteArrayToStr = enc.GetString(dBytes)
    End Function

    ''' <summary>
    ''' The handle text must be a decimal integer, the same form CStr produces in
    ''' SaveItemIdOnDoubleClick. A non-numeric value throws before the transaction starts. An
    ''' AutoCAD exception from GetObject aborts the transaction and returns Nothing.
    ''' </summary>
    Private Function GetEntityFromHandle(EntityHandleValue As String) As Entity
        Dim db As Database = ActiveDWGDocument.Database
        Dim objId As ObjectId = db.GetObjectId(False, New Handle(CType(EntityHandleValue, Long)), 0)

        Dim oTransaction = ActiveDWGDocument.Database.TransactionManager.StartTransaction()
        Using (oTransaction)
            Try
                Dim ent As Entity = oTransaction.GetObject(objId, OpenMode.ForRead)
                oTransaction.Commit()
                Return ent
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                oTransaction.Abort()
            End Try
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Only block references and polylines are considered; any other entity type is ignored. For a
    ''' valid symbol that is not a none-component symbol, the branch order decides its kind: a PORT
    ''' type wins over envelope, envelope over connector, and the rest become components. AutoCAD
    ''' exceptions are swallowed; other exceptions reach the caller.
    ''' </summary>
    Public Shared Sub ReadSymbolProperties(oEntity As Entity, SymbolProp As SymbolProperty, ConnectionPorp As ConnectionProperties)
        Try
            If TypeOf oEntity Is Autodesk.AutoCAD.DatabaseServices.BlockReference Then
                If SymbolProp.IsValidSymbol(oEntity) Then
                    ' check if it contains OverallIDTag
                    Dim ComponentType As String
                    ComponentType = SymbolProp.GetComponentType(oEntity)
                    If Not SymbolProp.IsNoneComponentSymbol(oEntity) Then
                        ' The comparison ignores case; a component type of "port" becomes "PORT"
                        ' and matches.
                        If ComponentType.ToUpperInvariant() = "PORT" Then
                            AddPort(ActiveHydrawSystem, oEntity, SymbolProp)
                        ElseIf SymbolProp.IsEnvelope(oEntity) Then
                            AddEnvelope(ActiveHydrawSystem, oEntity, SymbolProp)
                        ElseIf SymbolProp.IsHyDrawConnector(oEntity) Then
                            AddConnection(ActiveHydrawSystem, oEntity, ConnectionPorp)
                        Else
                            AddComponent(ActiveHydrawSystem, oEntity, SymbolProp)
                        End If
                    End If
                End If
            ElseIf TypeOf oEntity Is Autodesk.AutoCAD.DatabaseServices.Polyline Then
                If ConnectionPorp.IsValidConnectionLine(oEntity) = True Then
                    AddConnection(ActiveHydrawSystem, oEntity, ConnectionPorp)
                ElseIf SymbolProp.IsEnvelope(oEntity) Then
                    AddEnvelope(ActiveHydrawSystem, oEntity, SymbolProp)
                End If
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the entity by ObjectId in its own transaction and does not filter by entity type. Any
    ''' entity that is not a valid symbol is tested as a connection line and then as an envelope. An
    ''' abort on an AutoCAD exception does not remove items already appended to ActiveHydrawSystem.
    ''' </summary>
    Public Sub ReadSymbolProperties(symbolId As ObjectId, SymbolProp As SymbolProperty, ConnectionPorp As ConnectionProperties)
        Dim oTransaction = ActiveDWGDocument.Database.TransactionManager.StartTransaction()

        Using (oTransaction)
            Try

                Dim oEntity As Entity = oTransaction.GetObject(symbolId, OpenMode.ForWrite)

                If SymbolProp.IsValidSymbol(oEntity) Then
                    ' check if it contains OverallIDTag
                    Dim ComponentType As String
                    ComponentType = SymbolProp.GetComponentType(oEntity)


                    If Not SymbolProp.IsNoneComponentSymbol(oEntity) Then

                        If ComponentType.ToUpperInvariant() = "PORT" Then
                            AddPort(ActiveHydrawSystem, oEntity, SymbolProp)
                        ElseIf SymbolProp.IsEnvelope(oEntity) Then
                            AddEnvelope(ActiveHydrawSystem, oEntity, SymbolProp)
                        ElseIf SymbolProp.IsHyDrawConnector(oEntity) Then
                            AddConnection(ActiveHydrawSystem, oEntity, ConnectionPorp)
                        Else
                            AddComponent(ActiveHydrawSystem, oEntity, SymbolProp)
                        End If
                    End If
                ElseIf ConnectionPorp.IsValidConnectionLine(oEntity) = True Then
                    AddConnection(ActiveHydrawSystem, oEntity, ConnectionPorp)
                ElseIf SymbolProp.IsEnvelope(oEntity) Then
                    AddEnvelope(ActiveHydrawSystem, oEntity, SymbolProp)
                End If

                oTransaction.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                oTransaction.Abort()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Nothing here checks for an existing entry before Add, so reading the same entity twice
    ''' appends it twice. ByRef lets callers pass the shared ActiveHydrawSystem directly.
    ''' </summary>
    Private Shared Sub AddConnection(ByRef HydrawSystem As HyDrawSystem.HyDSystem, oEntity As Entity, ConnectionPorp As ConnectionProperties)
        Dim oConnection As New HyDrawSystem.Connection

        ' ConnectionProperties fills the new Connection from the entity's data; the following
        ' check skips the add if the reference comes back Nothing.
        ConnectionPorp.ReadData(oEntity, oConnection)
        If oConnection IsNot Nothing Then
            ' add this connection to the list
            HydrawSystem.Connections.Add(oConnection)
            oConnection = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as AddConnection, using SymbolProperty.ReadData to fill a Port.
    ''' </summary>
    Private Shared Sub AddPort(ByRef HydrawSystem As HyDrawSystem.HyDSystem, oEntity As Entity, SymbolProp As SymbolProperty)
        Dim oPort As New Port

        SymbolProp.ReadData(oEntity, oPort)


        If oPort IsNot Nothing Then
            ' add this port to the list
            HydrawSystem.Ports.Add(oPort)
            oPort = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Used for both block and polyline envelopes; SymbolProperty fills the Envelope whatever the
    ''' entity type.
    ''' </summary>
    Private Shared Sub AddEnvelope(ByRef HydrawSystem As HyDrawSystem.HyDSystem, oEntity As Entity, SymbolProp As SymbolProperty)
        Dim oEnv As New Envelope
        SymbolProp.ReadData(oEntity, oEnv)

        If oEnv IsNot Nothing Then
            ' add this envelope to the list
            HydrawSystem.Envelopes.Add(oEnv)
            oEnv = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The fallback for valid symbols that are not ports, envelopes or connectors.
    ''' </summary>
    Private Shared Sub AddComponent(ByRef HydrawSystem As HyDrawSystem.HyDSystem, oEntity As Entity, SymbolProp As SymbolProperty)
        Dim oComponent As New HyDrawSystem.Component
        SymbolProp.ReadData(oEntity, oComponent)

        If oComponent IsNot Nothing Then
            ' add this component to the list
            HydrawSystem.Components.Add(oComponent)
            oComponent = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Returning Nothing from a function typed ObjectId yields the default value, ObjectId.Null, so
    ''' callers should test IsNull. Only AutoCAD exceptions are caught; non-numeric text raises
    ''' InvalidCastException to the caller.
    ''' </summary>
    Private Function GetObjectIDFromHandle(EntityHandleValue As String) As ObjectId
        Try
            Dim db As Database = ActiveDWGDocument.Database
            GetObjectIDFromHandle = db.GetObjectId(False, New Handle(CType(EntityHandleValue, Long)), 0)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return Nothing
        End Try
    End Function

End Class

#End Region
