' Lets the user choose which display properties of the selected drawing items are shown or hidden,
' and then writes those choices back. On load, a read-only pass opens each selected entity and
' looks up its model item by handle in the active system. It caches that item's display-property
' list per ObjectId in symboldict and merges the properties by display name into three grids: port
' blocks go to the port grid, other blocks and envelope polylines to the component grid, and
' connector polylines to the connection grid. On OK, a second pass under a document lock opens
' each entity for write. For every row that holds a definite state and names a property cached for
' that entity, it updates the drawing text through the symbol or connection helper and sets the
' matching entry on the model item. SetResourceManager must run before the form is constructed,
' and the OK pass depends on symboldict having been filled by the load pass.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Collections.Generic
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_Connections

Public Class frmPopulateProperty

    ''' <summary>
    ''' Keyed by the entity's ObjectId and filled during load with each found item's
    ''' display-property list. BtnOK_Click reads it back to decide which grid rows apply to that
    ''' entity. An ObjectId listed twice in the selection makes Dictionary.Add throw, which lands in
    ''' the load pass's Catch.
    ''' </summary>
    Private symboldict As Dictionary(Of ObjectId, HyDrawSystem.DisplayProperties)
    ''' <summary>
    ''' Selection passed to the constructor; the load pass and the OK pass both walk it.
    ''' </summary>
    Private SymbolsObjIDCol As ObjectIdCollection
    Dim oPropSymbol As SymbolProperty  'Symbol Property Object
    Dim oPropConnection As ConnectionProperties
    ''' <summary>
    ''' Active document captured at load; the OK pass locks and writes this same document rather
    ''' than re-reading the active one.
    ''' </summary>
    Dim acdoc As Document
    ''' <summary>
    ''' Shared by all instances. The constructor calls it, so if SetResourceManager has not run
    ''' first, construction fails with a NullReferenceException.
    ''' </summary>
    Shared resManager As RenneRo.ResManager
    Public Shared Sub SetResourceManager(oResourceManager As RenneRo.ResManager)
        resManager = oResourceManager
    End Sub
    ''' <summary>
    ''' Only stores the selection; the grids are filled later in Load.
    ''' </summary>
    Public Sub New(ByVal SelObjIds As ObjectIdCollection)
        InitializeComponent()
        SymbolsObjIDCol = SelObjIds
        ' Replaces control captions and the form title from the resource file. The title also
        ' serves as the caption of every message box this form shows.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)

    End Sub
    Private Sub PopulateProperty_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        symboldict = New Dictionary(Of ObjectId, HyDrawSystem.DisplayProperties)
        acdoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' The helpers are created at load rather than in the constructor, so they bind to
        ' whichever document is active when the form loads.
        oPropSymbol = New SymbolProperty(acdoc)
        oPropConnection = New ConnectionProperties(acdoc)
        ' With nothing selected, only a message is shown and the form stays open with empty grids;
        ' pressing OK then loops over nothing and closes.
        If SymbolsObjIDCol.Count = 0 Then
            MsgBox(resManager.GetString("NoValidSymbolSelected"), , Me.Text)
        Else
            PopulateProperty()
            ' All three grids end up empty when no item was found, when only AccessoryID entries
            ' existed, or when a failure happened before any row was added; the form then closes
            ' without offering OK.
            If CompDataGridView.RowCount = 0 And PortDataGridView.RowCount = 0 And ConnDataGridView.RowCount = 0 Then
                MsgBox(resManager.GetString("ThereIsNoDisplayableProperty"), , Me.Text)
                Me.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds all three grids from scratch on each call. Column 0 holds the display name with the
    ''' internal name in its Tag, and column 1 holds the state as an integer. Because PropetyExist
    ''' matches on display name, two properties sharing a display name but with different internal
    ''' names share one row, tagged with the first one's internal name.
    ''' </summary>
    Private Sub PopulateProperty()
        Dim oHydSystem As HyDrawSystem.HyDSystem = HyDrawCAD_ObjectsManager.HyDrawObjectsManager.ActiveHydrawSystem

        ' These flags record which kinds of item were seen, so the port and component grids are
        ' enabled only when items of that kind are behind them.
        Dim HasPorts As Boolean = False
        Dim HasNoPorts As Boolean = False
        CompDataGridView.Rows.Clear()
        PortDataGridView.Rows.Clear()
        ConnDataGridView.Rows.Clear()
        Dim nRow As Integer = 0
        Dim acTrans As Transaction
        ' Read-only pass that modifies nothing; the commit only ends the transaction normally.
        acTrans = acdoc.Database.TransactionManager.StartTransaction()
        Try

            For Each obj As ObjectId In SymbolsObjIDCol
                ' Entities other than block references and polylines match neither branch and
                ' contribute nothing.
                Dim ent As Entity = acTrans.GetObject(obj, OpenMode.ForRead)

                If TypeOf ent Is BlockReference Then

                    Dim blk As BlockReference = CType(ent, BlockReference)

                    ' Port symbols feed the port grid; every other block feeds the component grid.
                    If oPropSymbol.IsPortSymbol(blk) = True Then   'Check if block is external port symbol 
                        HasPorts = True
                        Dim oPort As New HyDrawSystem.Port
                        ' Lookup uses the numeric handle value. An entity with no item in the
                        ' active system returns Nothing and is skipped, leaving no symboldict
                        ' entry, so the OK pass finds no cached names for it.
                        oPort = oHydSystem.GetItembyID(obj.Handle.Value)

                        If Not (oPort Is Nothing) Then
                            Dim propPort = oPort.Symbol.DisplayProperties
                            ' The OK pass builds its per-entity name list from this cached list,
                            ' so only properties present here can have their drawing text changed
                            ' on this entity.
                            symboldict.Add(obj, propPort)

                            For iProp As Integer = 0 To propPort.Count - 1
                                Dim oDisPrpItem As HyDrawSystem.DisplayPropertySpec = propPort(iProp)
                                ' AccessoryID never gets a row, so it cannot be shown or hidden
                                ' from this form.
                                If oDisPrpItem.InternalName <> "AccessoryID" Then ' Don't populate "Accessory ID" here
                                    Dim PortIndex As Integer = 0
                                    If Not PropetyExist(PortDataGridView, oDisPrpItem.DispalyName, PortIndex) Then
                                        nRow = PortDataGridView.RowCount
                                        PortDataGridView.Rows.Add()
                                        ' After Add, the new row is the last one, so its index is
                                        ' RowCount - 1; for example, with 3 rows, Add makes 4 and
                                        ' the row written is index 3.
                                        nRow = PortDataGridView.RowCount
                                        PortDataGridView.Rows(nRow - 1).Cells(0).Value = oDisPrpItem.DispalyName
                                        PortDataGridView.Rows(nRow - 1).Cells(0).Tag = oDisPrpItem.InternalName
                                        ' Any state other than Visible is stored as Hidden, so a
                                        ' new row starts with one of only these two values.
                                        If oDisPrpItem.Visible = HyDrawSystem.DisplayState.Visible Then
                                            PortDataGridView.Rows(nRow - 1).Cells(1).Value = CInt(HyDrawSystem.DisplayState.Visible)
                                        Else
                                            PortDataGridView.Rows(nRow - 1).Cells(1).Value = CInt(HyDrawSystem.DisplayState.Hidden)
                                        End If
                                    Else
                                        ' The first item showing a property sets the row's state,
                                        ' and a later item whose state differs replaces it with
                                        ' the indeterminate value; for example, item A Visible and
                                        ' item B Hidden for the same name yield one indeterminate
                                        ' row.
                                        If oDisPrpItem.Visible <> PortDataGridView.Rows(PortIndex).Cells(1).Value Then
                                            PortDataGridView.Rows(PortIndex).Cells(1).Value = PropShow.IndeterminateValue ' When first occurance and second occurance of the same property appearing in different state, then indeterminate should be shown
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Else '`This gets the list of component properties from current symbol
                        ' Any block that is not a port marks the component grid as enabled, even
                        ' one later found to have no item in the system.
                        HasNoPorts = True  'Filter out external port symbol
                        Dim oAccessory As Object
                        oAccessory = New Object
                        ' Held as Object, so .Symbol.DisplayProperties is resolved late-bound at
                        ' run time for whatever item type the handle returns.
                        oAccessory = oHydSystem.GetItembyID(obj.Handle.Value)
                        If Not (oAccessory Is Nothing) Then
                            Dim propRepairItem As HyDrawSystem.DisplayProperties = oAccessory.Symbol.DisplayProperties
                            symboldict.Add(obj, propRepairItem)

                            For iProp As Integer = 0 To propRepairItem.Count - 1
                                Dim oDisPrpItem As HyDrawSystem.DisplayPropertySpec = propRepairItem(iProp)
                                If oDisPrpItem.InternalName <> "AccessoryID" Then 'Don't populate "Accessory ID" here
                                    Dim RepairIndex As Integer = 0
                                    If Not PropetyExist(CompDataGridView, oDisPrpItem.DispalyName, RepairIndex) Then
                                        CompDataGridView.Rows.Add()
                                        nRow = CompDataGridView.RowCount
                                        CompDataGridView.Rows(nRow - 1).Cells(0).Value = oDisPrpItem.DispalyName
                                        CompDataGridView.Rows(nRow - 1).Cells(0).Tag = oDisPrpItem.InternalName
                                        If oDisPrpItem.Visible = HyDrawSystem.DisplayState.Visible Then
                                            CompDataGridView.Rows(nRow - 1).Cells(1).Value = CInt(HyDrawSystem.DisplayState.Visible)
                                        Else
                                            CompDataGridView.Rows(nRow - 1).Cells(1).Value = CInt(HyDrawSystem.DisplayState.Hidden)
                                        End If
                                    Else
                                        If oDisPrpItem.Visible <> CompDataGridView.Rows(RepairIndex).Cells(1).Value Then
                                            CompDataGridView.Rows(RepairIndex).Cells(1).Value = PropShow.IndeterminateValue ' When first occurance and second occurance of the same property appearing in different state, then indeterminate should be shown
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If


                ElseIf TypeOf ent Is Polyline Then
                    Dim pline As Polyline = DirectCast(ent, Polyline)

                    ' Envelopes share the component grid with non-port blocks, so the same display
                    ' name on a block and on an envelope merges into one row.
                    If oPropSymbol.IsEnvelope(pline) = True Then

                        HasNoPorts = True
                        Dim oEvl As New HyDrawSystem.Envelope
                        oEvl = oHydSystem.GetItembyID(obj.Handle.Value)
                        If Not (oEvl Is Nothing) Then
                            Dim propEvl = oEvl.Symbol.DisplayProperties
                            symboldict.Add(obj, propEvl)

                            For iProp As Integer = 0 To propEvl.Count - 1
                                Dim oDisPrpItem As HyDrawSystem.DisplayPropertySpec = propEvl(iProp)
                                If oDisPrpItem.InternalName <> "AccessoryID" Then 'Don't populate "Accessory ID" here
                                    Dim EvlIndex As Integer = 0
                                    If Not PropetyExist(CompDataGridView, oDisPrpItem.DispalyName, EvlIndex) Then
                                        CompDataGridView.Rows.Add()
                                        nRow = CompDataGridView.RowCount
                                        CompDataGridView.Rows(nRow - 1).Cells(0).Value = oDisPrpItem.DispalyName
                                        CompDataGridView.Rows(nRow - 1).Cells(0).Tag = oDisPrpItem.InternalName
                                        If oDisPrpItem.Visible = HyDrawSystem.DisplayState.Visible Then
                                            CompDataGridView.Rows(nRow - 1).Cells(1).Value = CInt(HyDrawSystem.DisplayState.Visible)
                                        Else
                                            CompDataGridView.Rows(nRow - 1).Cells(1).Value = CInt(HyDrawSystem.DisplayState.Hidden)
                                        End If
                                    Else
                                        If oDisPrpItem.Visible <> CompDataGridView.Rows(EvlIndex).Cells(1).Value Then
                                            CompDataGridView.Rows(EvlIndex).Cells(1).Value = PropShow.IndeterminateValue ' When first occurance and second occurance of the same property appearing in different state, then indeterminate should be shown
                                        End If
                                    End If
                                End If
                            Next
                        End If

                    ElseIf oPropSymbol.IsHyDrawConnector(pline) = True Then
                        ' Connector polylines feed the connection grid, whose enabled state this
                        ' method never changes; a polyline that is neither an envelope nor a
                        ' connector is ignored.
                        Dim oConnector As New HyDrawSystem.Connection
                        oConnector = oHydSystem.GetItembyID(obj.Handle.Value)
                        If Not (oConnector Is Nothing) Then
                            Dim propConnector = oConnector.Symbol.DisplayProperties
                            symboldict.Add(obj, propConnector)


                            For iProp As Integer = 0 To propConnector.Count - 1
                                Dim oDisPrpItem As HyDrawSystem.DisplayPropertySpec = propConnector(iProp)
                                If oDisPrpItem.InternalName <> "AccessoryID" Then 'Don't populate "Accessory ID" here
                                    Dim ConnIndex As Integer
                                    ' ConnIndex is read only when PropetyExist returned True, and
                                    ' in that case PropetyExist has assigned it.
                                    If Not PropetyExist(ConnDataGridView, oDisPrpItem.DispalyName, ConnIndex) Then
                                        ConnDataGridView.Rows.Add()
                                        nRow = ConnDataGridView.RowCount
                                        ConnDataGridView.Rows(nRow - 1).Cells(0).Value = oDisPrpItem.DispalyName
                                        ConnDataGridView.Rows(nRow - 1).Cells(0).Tag = oDisPrpItem.InternalName
                                        If oDisPrpItem.Visible = HyDrawSystem.DisplayState.Visible Then
                                            ConnDataGridView.Rows(nRow - 1).Cells(1).Value = CInt(HyDrawSystem.DisplayState.Visible)
                                        Else
                                            ConnDataGridView.Rows(nRow - 1).Cells(1).Value = CInt(HyDrawSystem.DisplayState.Hidden)
                                        End If
                                    Else
                                        If oDisPrpItem.Visible <> ConnDataGridView.Rows(ConnIndex).Cells(1).Value Then
                                            ConnDataGridView.Rows(ConnIndex).Cells(1).Value = PropShow.IndeterminateValue ' When first occurance and second occurance of the same property appearing in different state, then indeterminate should be shown
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If

            Next
            acTrans.Commit()
        Catch ex As System.Exception
            ' After a failure, rows already added stay in the grids, and the enabled flags below
            ' are still set from whatever was seen before the failure.
            acTrans.Abort()
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)

        Finally
            acTrans.Dispose()

        End Try

        CompDataGridView.Enabled = HasNoPorts
        PortDataGridView.Enabled = HasPorts
    End Sub
    'check if an property display name has added
    Private Function PropetyExist(ByVal oDataGrid As DataGridView, ByVal PropName As String, ByRef PropIndex As Integer) As Boolean

        ' Linear scan comparing column 0 by value with the display name. On a match, PropIndex
        ' receives the first matching row's index; otherwise it is left as passed. An empty grid
        ' returns False at once.
        For i As Integer = 0 To oDataGrid.RowCount - 1

            If oDataGrid.Rows(i).Cells(0).Value = PropName Then
                PropIndex = i
                Return True
            End If
        Next
        Return False
    End Function
    'check if an property display name has added
    Private Function DisplayPropetyNameExist(ByVal oDispProp As HyDrawSystem.DisplayProperties, ByVal PropName As String) As Boolean

        ' Returns True at the first entry whose display name equals PropName, and False for an
        ' empty list. It compares display names, not internal names.
        For i As Integer = 0 To oDispProp.Count - 1

            If oDispProp.Item(i).DispalyName = PropName Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub BtnCancel_Click(sender As System.Object, e As System.EventArgs) Handles BtnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Applies the grid states to every selected entity inside one transaction. Any exception
    ''' aborts that transaction and shows the message, and the form closes in either case.
    ''' </summary>
    Private Sub BtnOK_Click(sender As System.Object, e As System.EventArgs) Handles BtnOK.Click
        Dim IsVisible As Boolean = True
        ' The lock is needed because entities are opened for write from a form event. It is held
        ' until the Finally block, which releases it after the transaction is disposed.
        Dim acLckDoc As Autodesk.AutoCAD.ApplicationServices.DocumentLock = acdoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim acTrans As Transaction
        acTrans = acdoc.TransactionManager.StartTransaction()
        Try
            Dim Settings As HyDrawCAD2021_Utility.Settings = HyDrawCAD2021_Utility.CUtility.ReadData(acdoc)
            Dim scale As Double = Settings.DisplayTextSize
            Dim tempText As Double = 5

            Dim showproproperty As New ShowProproperty

            Dim oDisPrpSpec As New HyDrawSystem.DisplayProperties
            If Settings.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric Then
                tempText = 5 / 25.4
            End If

            Dim oPropBase As Object = New Object
            ' Each entity is classified again with the same block and polyline tests used by the
            ' load pass, and the rows of the matching grid are applied to it.
            For Each obj As ObjectId In SymbolsObjIDCol

                Dim ent As Entity = acTrans.GetObject(obj, OpenMode.ForWrite)
                ' Holds the internal names cached at load for this entity. A row whose Tag is not
                ' in this list changes no drawing text on this entity, so a property shared by
                ' only some selected items is applied just to those that have it.
                Dim vUnShow As New List(Of String)
                If symboldict.ContainsKey(obj) Then
                    oDisPrpSpec = symboldict.Item(obj)
                    For i As Integer = 0 To oDisPrpSpec.Count - 1
                        vUnShow.Add(oDisPrpSpec.Item(i).InternalName) 'Get all the properties from the symbol to a list
                    Next
                End If
                ' Looked up late-bound with the handle value as a string. When the result is
                ' Nothing, only the drawing text is updated.
                oPropBase = HyDrawCAD_ObjectsManager.HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(obj.Handle.Value.ToString())
                If TypeOf ent Is BlockReference Then

                    Dim blk As BlockReference = CType(ent, BlockReference)

                    If oPropSymbol.IsPortSymbol(blk) = True Then   'Check if block is external port symbol 

                        For iRow As Integer = 0 To PortDataGridView.RowCount - 1
                            Dim strPro As String = PortDataGridView.Rows(iRow).Cells(0).Tag ' get the property name
                            ' Rows with no value or with the indeterminate state are skipped,
                            ' leaving each entity's existing state for that property unchanged.
                            If PortDataGridView.Rows(iRow).Cells(1).Value IsNot Nothing Then
                                If PortDataGridView.Rows(iRow).Cells(1).Value <> CheckState.Indeterminate Then
                                    ' CBool turns the stored integer into the flag: zero becomes
                                    ' False and any other value True.
                                    IsVisible = CBool(PortDataGridView.Rows(iRow).Cells(1).Value)
                                    If strPro <> "AccessoryID" Then 'Accessory ID, should not set.
                                        If vUnShow.Contains(strPro) Then 'If Property Name contains in Un-Dispaly List
                                            ' If ShowHideDisplayText returns False and the
                                            ' property is to be shown, AddDisplayProperty creates
                                            ' the text on the block; when hiding, a False result
                                            ' leads to no further drawing change.
                                            If Not oPropSymbol.ShowHideDisplayText(obj, strPro, IsVisible) Then
                                                If IsVisible Then
                                                    oPropSymbol.AddDisplayProperty(blk, "", strPro, IsVisible)
                                                End If
                                            Else
                                            End If
                                            If Not oPropBase Is Nothing Then
                                                ' Keeps the model item in step: a missing entry is
                                                ' added with the row's display name and the chosen
                                                ' state, and an existing entry is set to Visible or
                                                ' Hidden.
                                                If oPropBase.Symbol.DisplayProperties.Item(strPro) Is Nothing Then
                                                    If vUnShow.Contains(strPro) Then
                                                        oPropBase.Symbol.DisplayProperties.Add(strPro, PortDataGridView.Rows(iRow).Cells(0).Value, IsVisible)
                                                    End If
                                                Else
                                                    If IsVisible Then
                                                        oPropBase.Symbol.DisplayProperties.Item(strPro).Visible = HyDrawSystem.DisplayState.Visible
                                                    Else
                                                        oPropBase.Symbol.DisplayProperties.Item(strPro).Visible = HyDrawSystem.DisplayState.Hidden
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next

                    Else '`This gets the list of component properties from current symbol
                        ' Non-port blocks use the component grid. Unlike the port branch, the
                        ' model update below sits outside the cached-name check, so an existing
                        ' entry on the item is updated even when the name was not cached for this
                        ' entity.
                        For iRow As Integer = 0 To CompDataGridView.RowCount - 1
                            Dim strPro As String = CompDataGridView.Rows(iRow).Cells(0).Tag 'get the property name
                            If CompDataGridView.Rows(iRow).Cells(1).Value IsNot Nothing Then
                                If CompDataGridView.Rows(iRow).Cells(1).Value <> CheckState.Indeterminate Then
                                    IsVisible = CBool(CompDataGridView.Rows(iRow).Cells(1).Value)
                                    If strPro <> "AccessoryID" Then 'Accessory ID, should not set.
                                        If vUnShow.Contains(strPro) Then
                                            If Not oPropSymbol.ShowHideDisplayText(obj, strPro, IsVisible) Then
                                                If IsVisible Then
                                                    oPropSymbol.AddDisplayProperty(blk, "", strPro, IsVisible)
                                                End If
                                            End If
                                        Else
                                        End If
                                        If Not oPropBase Is Nothing Then
                                            If oPropBase.Symbol.DisplayProperties.Item(strPro) Is Nothing Then
                                                If vUnShow.Contains(strPro) Then
                                                    oPropBase.Symbol.DisplayProperties.Add(strPro, CompDataGridView.Rows(iRow).Cells(0).Value, IsVisible)
                                                End If
                                            Else
                                                If IsVisible Then
                                                    oPropBase.Symbol.DisplayProperties.Item(strPro).Visible = HyDrawSystem.DisplayState.Visible
                                                Else
                                                    oPropBase.Symbol.DisplayProperties.Item(strPro).Visible = HyDrawSystem.DisplayState.Hidden
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If


                ElseIf TypeOf ent Is Polyline Then

                    Dim pline As Polyline = DirectCast(ent, Polyline)

                    ' The envelope helper's result is not used and no AddDisplayProperty call
                    ' follows; the model entry's Visible is set directly through Item(strPro),
                    ' relying on the cached name also being on the looked-up item.
                    If oPropSymbol.IsEnvelope(ent) = True Then


                        For iRow As Integer = 0 To CompDataGridView.RowCount - 1
                            Dim strPro As String = CompDataGridView.Rows(iRow).Cells(0).Tag 'get the property name

                            If CompDataGridView.Rows(iRow).Cells(1).Value IsNot Nothing Then
                                If CompDataGridView.Rows(iRow).Cells(1).Value <> CheckState.Indeterminate Then
                                    IsVisible = CBool(CompDataGridView.Rows(iRow).Cells(1).Value)
                                    If strPro <> "AccessoryID" Then 'Accessory ID, should not set.
                                        If vUnShow.Contains(strPro) Then
                                            oPropSymbol.ShowHideEnvelopeDisplayText(obj, strPro, IsVisible)
                                            If Not oPropBase Is Nothing Then
                                                If IsVisible Then
                                                    oPropBase.Symbol.DisplayProperties.Item(strPro).Visible = HyDrawSystem.DisplayState.Visible
                                                Else
                                                    oPropBase.Symbol.DisplayProperties.Item(strPro).Visible = HyDrawSystem.DisplayState.Hidden
                                                End If
                                            End If
                                        Else
                                            'Text tag was not found
                                        End If
                                    End If
                                End If
                            End If
                        Next


                    Else

                        ' Every polyline that is not an envelope goes through the connection grid.
                        ' One that was not cached at load has an empty name list here, so no row
                        ' changes it.
                        For iRow As Integer = 0 To ConnDataGridView.RowCount - 1
                            Dim strPro As String = ConnDataGridView.Rows(iRow).Cells(0).Tag ' get the property name

                            If ConnDataGridView.Rows(iRow).Cells(1).Value IsNot Nothing Then
                                If ConnDataGridView.Rows(iRow).Cells(1).Value <> CheckState.Indeterminate Then
                                    IsVisible = CBool(ConnDataGridView.Rows(iRow).Cells(1).Value)
                                    If strPro <> "AccessoryID" Then 'Accessory ID, should not set. 
                                        If vUnShow.Contains(strPro) Then
                                            ' Connection text is toggled by passing the polyline
                                            ' itself to the connection helper, not its ObjectId.
                                            oPropConnection.ShowHideDisplayText(pline, strPro, IsVisible)

                                            If Not oPropBase Is Nothing Then
                                                If IsVisible Then
                                                    oPropBase.Symbol.DisplayProperties.Item(strPro).Visible = HyDrawSystem.DisplayState.Visible
                                                Else
                                                    oPropBase.Symbol.DisplayProperties.Item(strPro).Visible = HyDrawSystem.DisplayState.Hidden
                                                End If
                                            End If
                                        Else
                                            'Text tag was not found
                                        End If
                                    End If
                                End If
                            End If
                        Next

                    End If
                End If

            Next
            ' Committed once after all entities, so every change in the batch applies together.
            acTrans.Commit()
        Catch ex As System.Exception
            acTrans.Abort()
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)

        Finally
            acTrans.Dispose()
            acLckDoc.Dispose()

        End Try
        ' Closes whether the batch committed or aborted; after an abort, the message has already
        ' been shown.
        Me.Close()

    End Sub
    ''' <summary>
    ''' Once the form is first shown, it is moved to a position computed by the utility.
    ''' </summary>
    Private Sub frmPopulateProperty_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown

        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub
End Class
