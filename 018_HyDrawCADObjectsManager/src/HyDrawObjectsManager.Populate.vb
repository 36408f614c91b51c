' Builds an in-memory hydraulic system model for the active drawing by reading every entity that
' carries this application's extended data, then keeps a part list table in step with changes that
' model reports. PopulateObjectManager and the shared IntialiseObjectManager do the same scan
' inside one transaction: they cache the model space ID per window, select symbol entities and
' then environment entities by their registered application name, and hand each one to
' ReadSymbolProperties. After that they read system-level accessories. The finished HyDSystem is
' stored in HyDSystemCol under the document window handle, replacing any earlier one. The event
' handlers are bound through Handles on ActiveHydrawSystem and forward changes to
' UpdatePartListTable unless the running command is one they skip.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Windows.Data
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports System.Math

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Windows
Imports System.Runtime.InteropServices

Imports Autodesk.AutoCAD.Internal
Imports HyDrawSystem
Imports HyDrawCAD_Connections
Imports HyDrawCAD_InsertSymbol
Imports HyDrawUtility

Partial Public Class HyDrawObjectsManager
    Implements IExtensionApplication




    ''' <summary>
    ''' Rebuilds ActiveHydrawSystem from the drawing and registers it for the current window, so it
    ''' must run before any code reads HyDSystemCol for that window.
    ''' </summary>
    Friend Sub PopulateObjectManager()
        ' The cached document is only replaced when none is set, so a stale cached document is
        ' still used if one exists.
        If ActiveDWGDocument Is Nothing Then
            ActiveDWGDocument = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        End If
        Dim oSymbolProperty As New SymbolProperty(ActiveDWGDocument)
        Dim oConnectionProperty As New ConnectionProperties(ActiveDWGDocument)

        ' A single transaction covers both selection passes and the accessory read, so all entity
        ' reads share one consistent view of the database.
        Dim oCurrentTransaction As Transaction = ActiveDWGDocument.Database.TransactionManager.StartTransaction()

        Try

            Dim sfilterlist(0) As Autodesk.AutoCAD.DatabaseServices.TypedValue
            Dim acCurDb1 As Database
            Dim acDocEdt2 As Editor
            Dim oBlocktable As BlockTable
            Dim objCurrentRecord As BlockTableRecord
            Dim acSSPrompt As PromptSelectionResult
            Dim acSelSet As SelectionSet
            Dim acSSFPoly As SelectionFilter
            Dim scltionobjIDCol() As ObjectId

            acCurDb1 = ActiveDWGDocument.Database
            acDocEdt2 = ActiveDWGDocument.Editor
            ' The filter matches on the XData registered application name, so only entities that
            ' carry XData under "VESTHyDraw" are selected; DXF group code 1001 is the application
            ' name.
            sfilterlist.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDraw"), 0)
            Dim obj1 As ObjectId
            Dim oEnt1 As Entity
            acSSFPoly = New SelectionFilter(sfilterlist)

            ' Because ActiveHydrawSystem is bound with Handles, assigning a new instance detaches
            ' the handlers below from the old system and attaches them to this one before any
            ' entity is read.
            ActiveHydrawSystem = New HyDrawSystem.HyDSystem()
            oBlocktable = oCurrentTransaction.GetObject(acCurDb1.BlockTableId, OpenMode.ForRead)

            objCurrentRecord = oCurrentTransaction.GetObject(oBlocktable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            ' Only the first populate for a window records its model space ID; later calls keep
            ' the existing entry instead of overwriting it.
            If Not ModelSpaceObjectIDs.ContainsKey(ActiveDWGDocument.Window.Handle) Then
                ModelSpaceObjectIDs.Add(ActiveDWGDocument.Window.Handle, objCurrentRecord.ObjectId)
            End If

            ' SelectAll scans the whole drawing without prompting the user; when nothing matches,
            ' the status is not OK and Value is Nothing.
            acSSPrompt = acDocEdt2.SelectAll(acSSFPoly)
            acSelSet = acSSPrompt.Value

            If acSSPrompt.Status = PromptStatus.OK Then
                acSelSet = acSSPrompt.Value
            End If

            ' An empty or failed selection skips the loop and leaves the system with no symbols
            ' from this pass.
            If acSelSet Is Nothing = False Then
                scltionobjIDCol = acSelSet.GetObjectIds()
                For Each obj1 In scltionobjIDCol
                    oEnt1 = oCurrentTransaction.GetObject(obj1, OpenMode.ForRead)
                    Me.ReadSymbolProperties(oEnt1, oSymbolProperty, oConnectionProperty)
                Next
            End If


            ' The second pass picks up environment entities tagged "VESTHyDrawEnv". They are read
            ' after the symbols, in the same transaction and into the same system.
            Dim sfilterlistEnv(0) As Autodesk.AutoCAD.DatabaseServices.TypedValue
            sfilterlistEnv.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDrawEnv"), 0)
            acSSFPoly = New SelectionFilter(sfilterlistEnv)

            acSSPrompt = acDocEdt2.SelectAll(acSSFPoly)
            acSelSet = acSSPrompt.Value
            If acSSPrompt.Status = PromptStatus.OK Then
                acSelSet = acSSPrompt.Value
            End If
            Dim prevTime As TimeSpan = Now.TimeOfDay

            If acSelSet Is Nothing = False Then
                scltionobjIDCol = acSelSet.GetObjectIds()
                For Each obj1 In scltionobjIDCol
                    oEnt1 = oCurrentTransaction.GetObject(obj1, OpenMode.ForRead)
                    Me.ReadSymbolProperties(oEnt1, oSymbolProperty, oConnectionProperty)
                Next
            End If
            ' System accessories are read only after both entity passes have filled
            ' ActiveHydrawSystem.
            oSymbolProperty.ReadSystemAccessory(ActiveHydrawSystem)
            oCurrentTransaction.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oCurrentTransaction.Abort()
        Finally
            oCurrentTransaction.Dispose()
        End Try
        oConnectionProperty = Nothing
        ' Removing the key before Add is required, because Dictionary.Add throws on a duplicate
        ' key. Even after an abort, the partly filled system is stored under this window.
        If HyDSystemCol.ContainsKey(ActiveDWGDocument.Window.Handle) Then
            HyDSystemCol.Remove(ActiveDWGDocument.Window.Handle)
        End If

        HyDSystemCol.Add(ActiveDWGDocument.Window.Handle, ActiveHydrawSystem)
    End Sub

    ''' <summary>
    ''' Runs the same scan and registration as PopulateObjectManager, but as a Shared method, so it
    ''' can be called without an instance of the manager.
    ''' </summary>
    Public Shared Sub IntialiseObjectManager()
        If ActiveDWGDocument Is Nothing Then
            ActiveDWGDocument = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        End If
        Dim oSymbolProperty As New SymbolProperty(ActiveDWGDocument)
        Dim oConnectionProperty As New ConnectionProperties(ActiveDWGDocument)
        Dim oCurrentTransaction As Transaction = ActiveDWGDocument.Database.TransactionManager.StartTransaction()

        Try

            Dim sfilterlist(0) As Autodesk.AutoCAD.DatabaseServices.TypedValue
            Dim acCurDb1 As Database
            Dim acDocEdt2 As Editor
            Dim oBlocktable As BlockTable
            Dim objCurrentRecord As BlockTableRecord
            Dim acSSPrompt As PromptSelectionResult
            Dim acSelSet As SelectionSet
            Dim acSSFPoly As SelectionFilter
            Dim scltionobjIDCol() As ObjectId

            acCurDb1 = ActiveDWGDocument.Database
            acDocEdt2 = ActiveDWGDocument.Editor
            sfilterlist.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDraw"), 0)
            Dim obj1 As ObjectId
            Dim oEnt1 As Entity
            acSSFPoly = New SelectionFilter(sfilterlist)

            ActiveHydrawSystem = New HyDrawSystem.HyDSystem()
            oBlocktable = oCurrentTransaction.GetObject(acCurDb1.BlockTableId, OpenMode.ForRead)

            objCurrentRecord = oCurrentTransaction.GetObject(oBlocktable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            If Not ModelSpaceObjectIDs.ContainsKey(ActiveDWGDocument.Window.Handle) Then
                ModelSpaceObjectIDs.Add(ActiveDWGDocument.Window.Handle, objCurrentRecord.ObjectId)
            End If

            acSSPrompt = acDocEdt2.SelectAll(acSSFPoly)
            acSelSet = acSSPrompt.Value

            If acSSPrompt.Status = PromptStatus.OK Then
                acSelSet = acSSPrompt.Value
            End If

            If acSelSet Is Nothing = False Then
                scltionobjIDCol = acSelSet.GetObjectIds()
                For Each obj1 In scltionobjIDCol
                    oEnt1 = oCurrentTransaction.GetObject(obj1, OpenMode.ForRead)
                    ReadSymbolProperties(oEnt1, oSymbolProperty, oConnectionProperty)
                Next
            End If


            Dim sfilterlistEnv(0) As Autodesk.AutoCAD.DatabaseServices.TypedValue
            sfilterlistEnv.SetValue(New Autodesk.AutoCAD.DatabaseServices.TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDrawEnv"), 0)
            acSSFPoly = New SelectionFilter(sfilterlistEnv)

            acSSPrompt = acDocEdt2.SelectAll(acSSFPoly)
            acSelSet = acSSPrompt.Value
            If acSSPrompt.Status = PromptStatus.OK Then
                acSelSet = acSSPrompt.Value
            End If
            Dim prevTime As TimeSpan = Now.TimeOfDay

            If acSelSet Is Nothing = False Then
                scltionobjIDCol = acSelSet.GetObjectIds()
                For Each obj1 In scltionobjIDCol
                    oEnt1 = oCurrentTransaction.GetObject(obj1, OpenMode.ForRead)
                    ReadSymbolProperties(oEnt1, oSymbolProperty, oConnectionProperty)
                Next
            End If
            oSymbolProperty.ReadSystemAccessory(ActiveHydrawSystem)
            oCurrentTransaction.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oCurrentTransaction.Abort()
        Finally
            oCurrentTransaction.Dispose()
        End Try
        oConnectionProperty = Nothing
        If HyDSystemCol.ContainsKey(ActiveDWGDocument.Window.Handle) Then
            HyDSystemCol.Remove(ActiveDWGDocument.Window.Handle)
        End If

        HyDSystemCol.Add(ActiveDWGDocument.Window.Handle, ActiveHydrawSystem)
    End Sub
    Public Sub Log(str As String)
    End Sub
#Region "HyDrawSystem events"

    ''' <summary>
    ''' Skips the update while ASSIGNITEMID, ASSIGNHOSEID or PASTECLIP is running. Otherwise it
    ''' passes the shape ID, the changed property and the accessory name ID to the part list update.
    ''' </summary>
    Private Shared Sub oHydrwSystem_ObjectAccesryItemIDChanged(sender As Object, e As HyDrawSystem.ObjectAccesryChangedEventArgs) Handles ActiveHydrawSystem.ObjectAccesryItemIDChanged
        ' Only AutoCAD runtime exceptions are swallowed here. Unlike the bare Catch in the
        ' handlers below, any other failure reaches the code that raised the event.
        Try
            Dim cmd As String = ActiveDWGDocument.CommandInProgress.ToUpper
            If cmd.Equals("ASSIGNITEMID") Or cmd.Equals("ASSIGNHOSEID") Or cmd.Equals("PASTECLIP") Then
                Exit Sub
            End If

            UpdatePartListTable(e.ObjectChanged.Symbol.ShapeID(), e.PropertyChanged, e.AccessryChanged.NameID)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try


    End Sub

    ''' <summary>
    ''' Model data changes are skipped during PURGEPROPS, PURGEPRICE and PASTECLIP rather than the
    ''' ID-assignment commands, and any exception is silently swallowed.
    ''' </summary>
    Private Shared Sub oHydrwSystem_ObjectAccesryModelDataChanged(sender As Object, e As HyDrawSystem.ObjectAccesryChangedEventArgs) Handles ActiveHydrawSystem.ObjectAccesryModelDataChanged
        Try
            Dim cmd As String = ActiveDWGDocument.CommandInProgress.ToUpper
            If cmd.Equals("PURGEPROPS") Or cmd.Equals("PURGEPRICE") Or cmd.Equals("PASTECLIP") Then
                Exit Sub
            End If
            UpdatePartListTable(e.ObjectChanged.Symbol.ShapeID(), e.PropertyChanged, e.AccessryChanged.NameID)
        Catch
        End Try
    End Sub

    Private Shared Sub oHydrwSystem_ObjectAssemblyIDChanged(sender As Object, e As HyDrawSystem.ObjectPropertyChangedEventArgs) Handles ActiveHydrawSystem.ObjectAssemblyIDChanged
        Try
            Dim cmd As String = ActiveDWGDocument.CommandInProgress.ToUpper
            If cmd.Equals("ASSIGNITEMID") Or cmd.Equals("ASSIGNHOSEID") Or cmd.Equals("PASTECLIP") Then
                Exit Sub
            End If

            ' "Comp" tells UpdatePartListTable that the change belongs to the component itself
            ' rather than to a named accessory.
            UpdatePartListTable(e.ObjectChanged.Symbol.ShapeID(), e.PropertyChanged, "Comp")
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Balloon type changes leave the part list table untouched.
    ''' </summary>
    Private Shared Sub oHydrwSystem_ObjectBalloonTypeChanged(sender As Object, e As HyDrawSystem.ObjectPropertyChangedEventArgs) Handles ActiveHydrawSystem.ObjectBalloonTypeChanged
    End Sub

    ''' <summary>
    ''' Design data changes follow the same skip list as model data changes: PURGEPROPS, PURGEPRICE
    ''' and PASTECLIP.
    ''' </summary>
    Private Shared Sub oHydrwSystem_ObjectDesignDataValeChanged(sender As Object, e As HyDrawSystem.ObjectPropertyChangedEventArgs) Handles ActiveHydrawSystem.ObjectDesignDataValeChanged
        Try
            Dim cmd As String = ActiveDWGDocument.CommandInProgress.ToUpper
            If cmd.Equals("PURGEPROPS") Or cmd.Equals("PURGEPRICE") Or cmd.Equals("PASTECLIP") Then
                Exit Sub
            End If
            UpdatePartListTable(e.ObjectChanged.Symbol.ShapeID(), e.PropertyChanged, "Comp")
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Display state changes leave the part list table untouched.
    ''' </summary>
    Private Shared Sub oHydrwSystem_ObjectDisplayStateChanged(sender As Object, e As HyDrawSystem.ObjectDiaplayStateChangedEventArgs) Handles ActiveHydrawSystem.ObjectDisplayStateChanged
    End Sub

    ''' <summary>
    ''' Item ID changes use the same skip list as the accessory item ID handler and report the
    ''' change as a component-level "Comp" update.
    ''' </summary>
    Private Shared Sub oHydrwSystem_ObjectItemIDChanged(sender As Object, e As HyDrawSystem.ObjectPropertyChangedEventArgs) Handles ActiveHydrawSystem.ObjectItemIDChanged
        Try
            Dim cmd As String = ActiveDWGDocument.CommandInProgress.ToUpper
            If cmd.Equals("ASSIGNITEMID") Or cmd.Equals("ASSIGNHOSEID") Or cmd.Equals("PASTECLIP") Then
                Exit Sub
            End If

            UpdatePartListTable(e.ObjectChanged.Symbol.ShapeID(), e.PropertyChanged, "Comp")
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Same three skipped commands as the design data handler. This handler has no Try block,
    ''' though, so an exception from the update reaches the code that raised the event.
    ''' </summary>
    Private Shared Sub oHydrwSystem_ObjectModelDataValeChanged(sender As Object, e As HyDrawSystem.ObjectPropertyChangedEventArgs) Handles ActiveHydrawSystem.ObjectModelDataValeChanged
        If ActiveDWGDocument.CommandInProgress.ToUpper.Equals("PURGEPROPS") Then
            Exit Sub
        End If

        If ActiveDWGDocument.CommandInProgress.ToUpper.Equals("PURGEPRICE") Then
            Exit Sub
        End If
        If ActiveDWGDocument.CommandInProgress.ToUpper.Equals("PASTECLIP") Then
            Exit Sub
        End If
        UpdatePartListTable(e.ObjectChanged.Symbol.ShapeID(), e.PropertyChanged, "Comp")

    End Sub

    ''' <summary>
    ''' Physical connection changes and symbol type changes do not update the part list table.
    ''' </summary>
    Private Shared Sub oHydrwSystem_ObjectPhysicalConnectionChanged(sender As Object, e As HyDrawSystem.ObjectPropertyChangedEventArgs) Handles ActiveHydrawSystem.ObjectPhysicalConnectionChanged
    End Sub

    Private Shared Sub oHydrwSystem_ObjectSymbolTypeChanged(sender As Object, e As HyDrawSystem.ObjectPropertyChangedEventArgs) Handles ActiveHydrawSystem.ObjectSymbolTypeChanged
    End Sub
    ''' <summary>
    ''' System accessories have no owning shape, so Nothing is passed and the name ID gets a "SYS"
    ''' prefix. For example, name ID "Pump1" becomes "SYSPump1". No command suppresses this update.
    ''' </summary>
    Private Shared Sub oHydrwSystem_SystemAccesryItemIDChanged(sender As Object, e As HyDrawSystem.AccesryPropertyChangedEventArgs) Handles ActiveHydrawSystem.SystemAccesryItemIDChanged
        UpdatePartListTable(Nothing, e.PropertyChanged, "SYS" + e.AccessryChanged.NameID)
    End Sub
    ''' <summary>
    ''' Skips the update during PURGEPROPS and PURGEPRICE but, unlike the object-level handlers,
    ''' still runs during PASTECLIP.
    ''' </summary>
    Private Shared Sub oHydrwSystem_SystemAccesryModelDataChanged(sender As Object, e As HyDrawSystem.AccesryPropertyChangedEventArgs) Handles ActiveHydrawSystem.SystemAccesryModelDataChanged
        If ActiveDWGDocument.CommandInProgress.ToUpper.Equals("PURGEPROPS") Then
            Exit Sub
        End If
        If ActiveDWGDocument.CommandInProgress.ToUpper.Equals("PURGEPRICE") Then
            Exit Sub
        End If
        UpdatePartListTable(Nothing, e.PropertyChanged, "SYS" + e.AccessryChanged.NameID)

    End Sub


#End Region


End Class
