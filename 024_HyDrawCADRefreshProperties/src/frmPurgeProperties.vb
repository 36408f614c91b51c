' Clears chosen property values from drawing symbols in the active AutoCAD document, through a
' dialog that moves between panels. A selection panel picks which kinds of item to include.
' ButtSelectNext_Click then reads the selected symbols into a fresh HyDrawSystem.HyDSystem through
' ReadDrawing and fills two checked lists with the distinct model and design property names.
' ButtOK_Click empties the checked properties on each item inside one transaction on a locked
' document, then refreshes a parts list if one is available. The Include flags, selHyDrawSystem,
' oSymbolProperty and the two name lists are state that earlier steps set and later steps read,
' and SetResourceManager must run before either constructor.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.GraphicsSystem
Imports System.Math
Imports System.Runtime.InteropServices
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_ObjectsManager
Public Class frmPurgeProperties

#Region "Global Variables"
    ''' <summary>
    ''' Reads and saves symbol data on the active document; it is recreated on every pass through
    ''' ButtSelectNext_Click and set to Nothing after a successful purge.
    ''' </summary>
    Private oSymbolProperty As HyDrawCAD_InsertSymbol.SymbolProperty
    ''' <summary>
    ''' ObjectIds supplied by the caller; ReadDrawing returns at once when the collection is empty,
    ''' and the parts-list refresh is given the same collection.
    ''' </summary>
    Private SelectedSymbolsID As ObjectIdCollection
    Private selType As SelectionType
    ''' <summary>
    ''' These flags, together with IncludeSubItems, decide which kinds of item are read, listed and
    ''' purged; the second constructor sets them, otherwise ButtSelectNext_Click copies them from
    ''' the checkboxes.
    ''' </summary>
    Private IncludeSystemAccessories As Boolean = False
    Private IncludeCompAccessories As Boolean = False
    Private IncludeComponents As Boolean = False
    ''' <summary>
    ''' Shared between instances and set to Nothing when the form closes.
    ''' </summary>
    Private Shared myInstance As frmRereshProperties
    ''' <summary>
    ''' Holds the components, envelopes, ports and system accessories that ReadDrawing collects;
    ''' propulateProperties and the Purge methods consume it.
    ''' </summary>
    Private selHyDrawSystem As HyDrawSystem.HyDSystem
    ''' <summary>
    ''' Set by the cancel button while a purge runs; the purge loops see it only after CallDoEvents
    ''' lets the click be handled, and PurgeProperties then aborts instead of committing.
    ''' </summary>
    Private UpdateCanceled As Boolean = False
    Private ModelsMissingInLibrary As Collection
    ''' <summary>
    ''' OLE colour value, turned into a Color by ColorTranslator.FromOle to highlight whichever
    ''' radio button is checked.
    ''' </summary>
    Private Const SelectedColor As Int32 = &H69D5F9
    ''' <summary>
    ''' True only when the second constructor is used; it makes Load skip the selection panel.
    ''' </summary>
    Private ItemsSelected As Boolean = False
    Private acdoc As Document
    ''' <summary>
    ''' Shared, so SetResourceManager must assign it before construction, because both constructors
    ''' call UpdateFromResourceFile on it.
    ''' </summary>
    Private Shared resManager As RenneRo.ResManager
    ''' <summary>
    ''' Message number of the list-box item-height message that Load sends to both checked lists.
    ''' </summary>
    Private Const lB_SETITEMHEIGHT = &H1A0
    ''' <summary>
    ''' InternalNames of the properties the user checked; ButtOK_Click fills them and PurgeModelData
    ''' and PurgeDesignData test against them.
    ''' </summary>
    Private ModelPropertiesToInclude As New List(Of String)
    Private DesignPropertiesToInclude As New List(Of String)
    Private oConProperty As HyDrawCAD_Connections.ConnectionProperties
    Private IncludeSubItems As Boolean = False
    ''' <summary>
    ''' Win32 SendMessage, used here only to set the row height of the two checked list boxes.
    ''' </summary>
    Private Declare Function SendMessageByNum Lib "user32" Alias "SendMessageA" _
(ByVal hwnd As IntPtr, ByVal wMsg As UInt32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
#End Region
    Enum SelectionType
        AllPages = 1
        ActivePage = 2
        ActiveSelection = 3
    End Enum
    ''' <summary>
    ''' Stores the shared resource manager that supplies every caption and message in the form; it
    ''' has to be called before New.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As RenneRo.ResManager)
        resManager = oResourceManager
    End Sub

#Region "New Sub"
    ''' <summary>
    ''' Wizard path: the form opens on the selection panel and the user picks the kinds of item to
    ''' include.
    ''' </summary>
    Public Sub New(ByVal SymbolsID As ObjectIdCollection)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        SelectedSymbolsID = SymbolsID
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub
    ''' <summary>
    ''' Preselected path: the four flags come from the caller, and ItemsSelected makes Load jump
    ''' straight to the property lists.
    ''' </summary>
    Public Sub New(ByVal SymbolsID As ObjectIdCollection, ByVal UpdateComponents As Boolean, ByVal UpdateCompAccessories As Boolean, ByVal UpdateSystemAccessories As Boolean, ByVal UpdateSubItems As Boolean)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        SelectedSymbolsID = SymbolsID
        IncludeComponents = UpdateComponents
        IncludeCompAccessories = UpdateCompAccessories
        IncludeSystemAccessories = UpdateSystemAccessories
        IncludeSubItems = UpdateSubItems
        ItemsSelected = True
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub
#End Region

#Region "Form Events"
    Private Sub frmRereshProperties_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        myInstance = Nothing
    End Sub
    ''' <summary>
    ''' Scales a pixel size designed at 96 DPI to the form's horizontal DPI. For example, at 144 DPI
    ''' the scale is 1.5, so a value of 10 becomes 15. With no form the value comes back unchanged.
    ''' Only AutoCAD runtime exceptions are caught, and in that case the function returns its
    ''' default of 0.
    ''' </summary>
    Public Shared Function ChangeDimValueAccordingToDPI(ByVal Value As Double, ByVal CurrentForm As Form) As Double
        Try
            If Not CurrentForm Is Nothing Then
                Dim oGraphics As Drawing.Graphics = CurrentForm.CreateGraphics
                Dim scale As Double
                scale = oGraphics.DpiX / 96
                ChangeDimValueAccordingToDPI = Value * scale
                oGraphics.Dispose()
            Else
                ChangeDimValueAccordingToDPI = Value
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Function

    Private Sub frmRereshProperties_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'let user select items on drawing
        If Not ItemsSelected Then
            ' Only the selection panel is shown, so the form is sized to that panel plus a
            ' DPI-scaled margin.
            Me.Width = PanelSelection.Width + ChangeDimValueAccordingToDPI(10, Me)
            Me.Height = PanelSelection.Height + ChangeDimValueAccordingToDPI(40, Me)
            Me.Text = resManager.GetString("PurgeProperties")
            RadActivePage.Checked = True
            CancelButton = ButtSelectCancel
            AcceptButton = ButtSelectNext
        Else
            Me.Text = resManager.GetString("PurgeProperties")
            ' Runs the Next step directly, so the constructor's flags are used and the property
            ' lists are built before the form first appears.
            ButtSelectNext_Click(ButtSelectNext, EventArgs.Empty)
        End If
        ' The row height is the font height plus 4 DPI-scaled pixels; it is sent with wParam 0 to
        ' both checked lists.
        Dim ListBoxheight As Int32 = Me.Font.Height + ChangeDimValueAccordingToDPI(4, Me)
        SendMessageByNum(ChkBoxModelData.Handle, &H1A0, 0, ListBoxheight)
        SendMessageByNum(ChkBoxDesignData.Handle, &H1A0, 0, ListBoxheight)
    End Sub
#End Region

#Region "On Selecting Radio Buttons"
    Private Sub RadSelect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadSelect.CheckedChanged
        If RadSelect.Checked Then
            ' The checked radio button gets the highlight colour; when it is unchecked, it goes
            ' back to the system control colour and the visual style background.
            RadSelect.BackColor = System.Drawing.ColorTranslator.FromOle(SelectedColor)
        Else
            RadSelect.BackColor = SystemColors.Control
            RadSelect.UseVisualStyleBackColor = True
        End If
    End Sub
    Private Sub RadActivePage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadActivePage.CheckedChanged
        If RadActivePage.Checked Then
            ' Same highlighting rule as RadSelect, for the active-page option.
            RadActivePage.BackColor = System.Drawing.ColorTranslator.FromOle(SelectedColor)
        Else
            RadActivePage.BackColor = SystemColors.Control
            RadActivePage.UseVisualStyleBackColor = True
        End If
    End Sub
#End Region

#Region "Select All Options"
    Private Sub BtnMAll1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMAll1.Click
        ' Each click applies the current Tag to every item (1 checks, 0 unchecks) and then flips
        ' the Tag, so the caption names what the next click will do.
        For i As Int32 = 0 To ChkBoxModelData.Items.Count - 1
            ChkBoxModelData.SetItemChecked(i, BtnMAll1.Tag)
        Next
        If BtnMAll1.Tag = 1 Then
            BtnMAll1.Tag = 0
            BtnMAll1.Text = resManager.GetString("None")
        Else
            BtnMAll1.Tag = 1
            BtnMAll1.Text = resManager.GetString("SelectAll")
        End If
    End Sub
#End Region

#Region "Reading the selected components"
    'This function provides all the details of selected component
    Private Sub ButtSelectNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtSelectNext.Click

        ' Captures the document that ReadDrawing, the purge and GetEntityFromHandle all work on.
        acdoc = AcadApp.DocumentManager.MdiActiveDocument

        ' Enter and Escape now map to the property panel's buttons instead of the selection
        ' panel's.
        AcceptButton = ButtOK
        CancelButton = ButtCancel
        ButtSelectNext.Enabled = False
        ButtSelectCancel.Enabled = False
        lblStatus.Visible = True
        Refresh()
        ' Flags are read from the checkboxes only on the wizard path; on the preselected path the
        ' constructor's values are kept.
        If Not ItemsSelected Then
            If chkComponents.Checked Then
                IncludeComponents = True
            Else
                IncludeComponents = False
            End If
            If chkCompAccessories.Checked Then
                IncludeCompAccessories = True
            Else
                IncludeCompAccessories = False
            End If
            If chkSystemAccessories.Checked Then
                IncludeSystemAccessories = True
            Else
                IncludeSystemAccessories = False
            End If
            If chkSubSystems.Checked Then
                IncludeSubItems = True
            Else
                IncludeSubItems = False
            End If
        End If
        ' A new system and new helpers are built each time, so going Back and then Next rereads
        ' the drawing instead of adding to the earlier result.
        If Not selHyDrawSystem Is Nothing Then selHyDrawSystem = Nothing
        If Not oSymbolProperty Is Nothing Then oSymbolProperty = Nothing
        selHyDrawSystem = New HyDrawSystem.HyDSystem
        oSymbolProperty = New HyDrawCAD_InsertSymbol.SymbolProperty(acdoc)
        oConProperty = New HyDrawCAD_Connections.ConnectionProperties(acdoc)
        ReadDrawing()
        ' Both lists are emptied first, because the duplicate check in PopulateModelProps and
        ' PopulateDesignProps only compares against items already listed.
        ChkBoxModelData.Items.Clear()
        ChkBoxDesignData.Items.Clear()
        propulateProperties()
        ' Swaps the selection panel for the property panel and resizes the form to fit it with the
        ' same DPI-scaled margins.
        PanelPurgeProperties.Visible = True
        PanelPurgeProperties.Left = 2
        Me.Width = PanelPurgeProperties.Width + ChangeDimValueAccordingToDPI(10, Me)
        Me.Height = PanelPurgeProperties.Height + ChangeDimValueAccordingToDPI(40, Me)
        PanelSelection.Visible = False
    End Sub
    ''' <summary>
    ''' Offers only the properties carried by included items, gated by the same flags the purge
    ''' uses. Model data comes from components, envelopes and every kind of accessory; design data
    ''' comes only from components and envelopes.
    ''' </summary>
    Private Sub propulateProperties()
        For Each oComponent As HyDrawSystem.Component In selHyDrawSystem.Components
            If IncludeComponents Or IncludeSubItems Then
                PopulateModelProps(oComponent.ModelData)
                PopulateDesignProps(oComponent.DesignData)
            End If
            If IncludeCompAccessories Then
                For Each oAccessory As HyDrawSystem.Accessory In oComponent.Accessories
                    PopulateModelProps(oAccessory.ModelData)
                Next
            End If
        Next
        For Each oenvelope As HyDrawSystem.Envelope In selHyDrawSystem.Envelopes
            If IncludeComponents Or IncludeSubItems Then
                PopulateModelProps(oenvelope.ModelData)
                PopulateDesignProps(oenvelope.DesignData)
            End If
            If IncludeCompAccessories Then
                For Each oAccessory As HyDrawSystem.Accessory In oenvelope.Accessories
                    PopulateModelProps(oAccessory.ModelData)
                Next
            End If
        Next

        ' Port accessories are listed only together with component accessories, which matches the
        ' gate in PurgeAccessories.
        If IncludeCompAccessories Then
            For Each oPort As HyDrawSystem.Port In selHyDrawSystem.Ports
                For Each oAccessory As HyDrawSystem.Accessory In oPort.Accessories
                    PopulateModelProps(oAccessory.ModelData)
                Next
            Next
        End If
        If IncludeSystemAccessories Then
            For Each oAccessory As HyDrawSystem.Accessory In selHyDrawSystem.Accessories
                PopulateModelProps(oAccessory.ModelData)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Adds each model property whose InternalName is not yet listed, and never lists ModelCode.
    ''' For example, items carrying {ModelCode, Size} and {Size, Pressure} give the list Size,
    ''' Pressure. The check scans the whole list for every property.
    ''' </summary>
    Private Sub PopulateModelProps(ByVal ModelData As HyDrawSystem.ModelData)
        For Each oModelProps As HyDrawSystem.PropertySpec In ModelData
            Dim Exists As Boolean = False
            If ChkBoxModelData.Items.Count > 0 Then
                For j As Int32 = 0 To ChkBoxModelData.Items.Count - 1
                    ' ModelCode is rejected here as well as in the empty-list branch, so it can
                    ' never become the first entry either.
                    If oModelProps.InternalName = "ModelCode" _
                       Or oModelProps.InternalName = ChkBoxModelData.Items(j).InternalName Then
                        Exists = True
                        Exit For
                    End If
                Next
            Else
                If oModelProps.InternalName = "ModelCode" Then Exists = True
            End If
            Dim index As Int32 = 0
            If Not Exists Then
                index = ChkBoxModelData.Items.Add(oModelProps)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Applies the same de-duplication and ModelCode exclusion to design data, using the design
    ''' list only.
    ''' </summary>
    Private Sub PopulateDesignProps(ByVal DesignData As HyDrawSystem.DesignData)
        For Each oDesignProps As HyDrawSystem.PropertySpec In DesignData
            Dim Exists As Boolean = False
            If ChkBoxDesignData.Items.Count > 0 Then
                For j As Int32 = 0 To ChkBoxDesignData.Items.Count - 1
                    If oDesignProps.InternalName = "ModelCode" _
                       Or oDesignProps.InternalName = ChkBoxDesignData.Items(j).InternalName Then
                        Exists = True
                        Exit For
                    End If
                Next
            Else
                If oDesignProps.InternalName = "ModelCode" Then Exists = True
            End If
            If Not Exists Then
                ChkBoxDesignData.Items.Add(oDesignProps)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds selHyDrawSystem from SelectedSymbolsID inside one transaction. Each symbol is first
    ''' looked up by handle in HyDrawObjectsManager.ActiveHydrawSystem, and only when that lookup
    ''' gives Nothing is a new item filled by oSymbolProperty.ReadData. An AutoCAD runtime exception
    ''' aborts the transaction; any other exception leaves the method after Finally disposes it.
    ''' </summary>
    Private Sub ReadDrawing()

        If SelectedSymbolsID.Count = 0 Then
            Exit Sub
        End If
        Dim acBlkRef As BlockReference
        Dim oComponent As HyDrawSystem.Component
        Dim acTrans As Transaction
        Dim acEnt As Entity
        acTrans = acdoc.Database.TransactionManager.StartTransaction
        Try
            ' The selected symbols are walked when components, their accessories or child items
            ' are included. Child items are collected only inside this branch.
            If IncludeComponents Or IncludeCompAccessories Or IncludeSubItems Then
                ' A subsystem block reference is added as a component, and with IncludeSubItems
                ' its definition's valid nested symbols are added too; any other valid selected
                ' symbol is sorted into a port, an envelope or a component.
                For Each acObjId As ObjectId In SelectedSymbolsID
                    acEnt = acTrans.GetObject(acObjId, OpenMode.ForRead)
                    If TypeOf acEnt Is BlockReference AndAlso oSymbolProperty.IsValidSubSystem(acEnt) Then
                        acBlkRef = acEnt
                        oComponent = New HyDrawSystem.Component
                        oComponent = HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(acObjId.Handle.Value)
                        If oComponent Is Nothing Then
                            oComponent = New HyDrawSystem.Component
                            oSymbolProperty.ReadData(acEnt, oComponent)
                        End If
                        If Not oComponent Is Nothing Then selHyDrawSystem.Components.Add(oComponent)
                        If IncludeSubItems Then
                            ' Nested entities come from the block definition, so they are looked
                            ' up by their own handles rather than by the selected reference's
                            ' handle.
                            Dim oBlocktableRecord As BlockTableRecord = acTrans.GetObject(acBlkRef.BlockTableRecord, OpenMode.ForRead)
                            For Each oObjectId As ObjectId In oBlocktableRecord
                                Dim oEntity As Entity = acTrans.GetObject(oObjectId, OpenMode.ForRead)
                                ' A port must be a block reference and an envelope must be a
                                ' polyline; any other valid symbol of either type is taken as a
                                ' component.
                                If TypeOf oEntity Is BlockReference Or TypeOf oEntity Is Polyline Then
                                    If oSymbolProperty.IsValidSymbol(oEntity) Then
                                        If TypeOf oEntity Is BlockReference AndAlso oSymbolProperty.IsPortSymbol(oEntity) Then
                                            Dim oPort As New HyDrawSystem.Port
                                            oPort = HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(oEntity.Handle.Value)
                                            If oPort Is Nothing Then
                                                oPort = New HyDrawSystem.Port
                                                oSymbolProperty.ReadData(oEntity, oPort)
                                            End If
                                            If Not oPort Is Nothing Then selHyDrawSystem.Ports.Add(oPort)
                                        ElseIf TypeOf oEntity Is Polyline AndAlso oSymbolProperty.IsEnvelope(oEntity) Then
                                            Dim oenvelope As New HyDrawSystem.Envelope
                                            oenvelope = HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(oEntity.Handle.Value)
                                            If oenvelope Is Nothing Then
                                                oenvelope = New HyDrawSystem.Envelope
                                                oSymbolProperty.ReadData(oEntity, oenvelope)
                                            End If
                                            If Not oenvelope Is Nothing Then selHyDrawSystem.Envelopes.Add(oenvelope)
                                        Else
                                            oComponent = New HyDrawSystem.Component
                                            oComponent = HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(oEntity.Handle.Value)
                                            If oComponent Is Nothing Then
                                                oComponent = New HyDrawSystem.Component
                                                oSymbolProperty.ReadData(oEntity, oComponent)
                                            End If
                                            If Not oComponent Is Nothing Then selHyDrawSystem.Components.Add(oComponent)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Else
                        ' Same three-way sorting for a directly selected symbol that is not a
                        ' subsystem, looked up by the selected ObjectId's handle.
                        If oSymbolProperty.IsValidSymbol(acEnt) Then
                            If TypeOf acEnt Is BlockReference AndAlso oSymbolProperty.IsPortSymbol(acEnt) Then
                                Dim oPort As New HyDrawSystem.Port
                                oPort = HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(acObjId.Handle.Value)
                                If oPort Is Nothing Then
                                    oPort = New HyDrawSystem.Port
                                    oSymbolProperty.ReadData(acEnt, oPort)
                                End If
                                If Not oPort Is Nothing Then selHyDrawSystem.Ports.Add(oPort)
                            ElseIf TypeOf acEnt Is Polyline AndAlso oSymbolProperty.IsEnvelope(acEnt) Then
                                Dim oenvelope As New HyDrawSystem.Envelope
                                oenvelope = HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(acObjId.Handle.Value)
                                If oenvelope Is Nothing Then
                                    oenvelope = New HyDrawSystem.Envelope
                                    oSymbolProperty.ReadData(acEnt, oenvelope)
                                End If
                                If Not oenvelope Is Nothing Then selHyDrawSystem.Envelopes.Add(oenvelope)
                            Else
                                oComponent = New HyDrawSystem.Component
                                oComponent = HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(acObjId.Handle.Value)
                                If oComponent Is Nothing Then
                                    oComponent = New HyDrawSystem.Component
                                    oSymbolProperty.ReadData(acEnt, oComponent)
                                End If
                                If Not oComponent Is Nothing Then selHyDrawSystem.Components.Add(oComponent)
                            End If
                        End If
                    End If
                Next
            End If
            ' System accessories do not depend on which symbols are selected, but they are read
            ' only when the selection is not empty, because of the early exit above.
            If IncludeSystemAccessories Then
                oSymbolProperty.ReadSystemAccessory(selHyDrawSystem)
            End If
            ' Nothing is written during this pass; the commit simply ends the transaction.
            acTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
    End Sub
#End Region

#Region "Cancel Updating"
    ''' <summary>
    ''' Only raises the flag; the purge running in ButtOK_Click sees it once CallDoEvents lets this
    ''' click through.
    ''' </summary>
    Private Sub buttCancelUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttCancelUpdate.Click
        UpdateCanceled = True
    End Sub
    Private Sub ButtSelectCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtSelectCancel.Click
        Me.Close()
    End Sub
#End Region

#Region "Update Properties"
    ''' <summary>
    ''' Checks that at least one property is ticked in either list and asks for confirmation. It
    ''' then records the ticked names, switches to the progress panel, runs PurgeProperties and
    ''' finishes with follow-up updates.
    ''' </summary>
    Private Sub ButtOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtOK.Click
        If ChkBoxModelData.CheckedItems.Count = 0 And ChkBoxDesignData.CheckedItems.Count = 0 Then
            MsgBox(resManager.GetString("SelectThePropertiesYouWantToUpdate"), , Me.Text)
            Exit Sub
        End If

        If MsgBox(resManager.GetString("SelectedDataWillBePermanentlyRemoved") & Environment.NewLine & resManager.GetString("ClickOKToContinue"), vbCritical + vbOKCancel, Me.Text) = MsgBoxResult.Cancel Then Exit Sub
        ' Names are stored rather than PropertySpec objects, so each item's own property with the
        ' same InternalName is matched during the purge.
        For Each oDesignProps As HyDrawSystem.PropertySpec In ChkBoxDesignData.CheckedItems
            DesignPropertiesToInclude.Add(oDesignProps.InternalName)
        Next
        For Each oModelProp As HyDrawSystem.PropertySpec In ChkBoxModelData.CheckedItems
            ModelPropertiesToInclude.Add(oModelProp.InternalName)
        Next
        AcceptButton = butUpdateOK
        CancelButton = buttCancelUpdate
        PanelUpdate.Left = 2
        PanelUpdate.Top = 2
        ' The progress panel uses a fixed height of 140 pixels, scaled for DPI.
        Me.Height = ChangeDimValueAccordingToDPI(140, Me)
        PanelPurgeProperties.Visible = False
        PanelUpdate.Visible = True
        ' Lets the progress panel paint before the long purge blocks the handler.
        CallDoEvents()

        Try
            PurgeProperties()
            ' After a cancel, the success text, the accessory and parts-list updates and the close
            ' are all skipped, and control falls through to re-enable the close button.
            If UpdateCanceled Then Exit Try
            lblUpdate.Text = resManager.GetString("SelectedDataRemovedSuccessfully")
            ' The purge has finished with these objects, so they are released before the follow-up
            ' updates.
            oSymbolProperty = Nothing
            selHyDrawSystem = Nothing
            If IncludeSystemAccessories Then
                HyDrawObjectsManager.UpdateSystsemAccessories()
            End If

            ' The parts list is refreshed only when a parts-list table is available, with the
            ' status text changed first and pumped so it shows.
            If HyDrawObjectsManager.IspartListTableAvailable() Then
                lblUpdate.Text = "Updating parts List"
                CallDoEvents()
                HyDrawObjectsManager.UpdatePartListTableforActiveSystem(SelectedSymbolsID, IncludeSystemAccessories)
            End If
            ' On success the form closes. On an error the message is shown and the form
            ' stays open with OK enabled.
            Me.Close()
        Catch ex As Exception
            MsgBox(resManager.GetString("FollowingErrorOccurredWhileUpdatingTheDrawing") & Environment.NewLine & ex.Message, , Me.Text)
        End Try
        ' Reached after a cancel or an error: the cancel button is disabled and only the close
        ' button stays usable.
        buttCancelUpdate.Enabled = False
        butUpdateOK.Enabled = True
    End Sub
    ''' <summary>
    ''' Runs the four purge steps in a fixed order over one transaction while the document is
    ''' locked. CountI is passed by reference, so the progress bar counts across all the steps
    ''' toward the sum of the four collection sizes. A cancel aborts the transaction; any exception
    ''' aborts it and is rethrown to ButtOK_Click.
    ''' </summary>
    Private Sub PurgeProperties()
        Dim CountI As Int32 = 0
        Dim ItemsToBeUpdated As Int32
        ItemsToBeUpdated = selHyDrawSystem.Components.Count + selHyDrawSystem.Ports.Count + selHyDrawSystem.Envelopes.Count + selHyDrawSystem.Accessories.Count
        Dim DocLock As DocumentLock = acdoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, "PurgeProps", "PurgeProps", False)
        Dim acTrans As Transaction
        acTrans = acdoc.TransactionManager.StartTransaction
        Try
            PurgeComponents(acTrans, CountI, ItemsToBeUpdated)
            PurgeEnvelope(acTrans, CountI, ItemsToBeUpdated)
            PurgeAccessories(acTrans, CountI, ItemsToBeUpdated)
            PurgeSystemAccessories(CountI, ItemsToBeUpdated)
            If UpdateCanceled Then
                acTrans.Abort()
            Else
                acTrans.Commit()
            End If
        Catch ex As Exception
            acTrans.Abort()
            Throw
        Finally
            DocLock.Dispose()
            acTrans.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Opens an entity from a handle string in a transaction of its own. If an AutoCAD runtime
    ''' exception occurs, the function returns Nothing.
    ''' </summary>
    Private Function GetEntityFromHandle(ByVal oHandle As String) As Entity
        Dim acTrans As Transaction = acdoc.TransactionManager.StartTransaction
        Dim bonOpen As Int32
        Try
            Dim ObjID As ObjectId = acdoc.Database.GetObjectId(False, New Handle(oHandle), bonOpen)
            GetEntityFromHandle = acTrans.GetObject(ObjID, OpenMode.ForRead)
            acTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Any exception is passed on, so a failure ends the purge and PurgeProperties aborts the
    ''' transaction.
    ''' </summary>
    Private Sub PurgeComponents(ByVal acTrans As Transaction, ByRef TotalItemsUpdated As Int32, ByVal TotalItemsToUpdate As Int32)
        ' For each component, the block reference is found from the Symbol.ShapeID handle string.
        ' Model and design data are emptied in memory and then written back, display texts are
        ' updated, accessories are purged, and the design note and linked data are optionally
        ' cleared.
        Try
            Dim bonOpen As Int32
            Dim oSettings As HyDrawCAD2021_Utility.Settings
            ' Settings are read once for all components and passed to every
            ' SaveAllSymbolProperties call.
            oSettings = CUtility.ReadData(acdoc)
            For i As Int32 = 0 To selHyDrawSystem.Components.Count - 1
                Dim oComponent As HyDrawSystem.Component = selHyDrawSystem.Components.Item(i)
                ' ShapeID is treated as a handle string; bonOpen starts at 0 and is passed to
                ' GetObjectId.
                Dim ObjID As ObjectId = acdoc.Database.GetObjectId(False, New Handle(oComponent.Symbol.ShapeID), bonOpen)
                Dim bBlkRef As BlockReference = acTrans.GetObject(ObjID, OpenMode.ForRead)
                ' Both collections are emptied first, so a single save writes the item's model and
                ' design data together.
                If IncludeComponents Or IncludeSubItems Then
                    PurgeModelData(oComponent.ModelData)
                    PurgeDesignData(oComponent.DesignData)
                    'The properties which were selected by user has been deleted from the item's model and design data
                    'The only two mandatory entries i.e. ModelCode and SystemName are still present
                    oSymbolProperty.SaveAllSymbolProperties(bBlkRef, oSettings, oComponent.ModelData, oComponent.DesignData)
                    ' The display properties are read back after the save, and UpdateDisplayText
                    ' is called for each of them with an empty string.
                    Dim DisplayProperties As HyDrawSystem.DisplayProperties = oSymbolProperty.ReadDisplayProperties(bBlkRef.ObjectId)
                    For Each oDisplayPropertySpec As HyDrawSystem.DisplayPropertySpec In DisplayProperties
                        oSymbolProperty.UpdateDisplayText(bBlkRef.ObjectId, oDisplayPropertySpec.DispalyName, oDisplayPropertySpec.InternalName, String.Empty)
                    Next
                End If

                If IncludeCompAccessories Then
                    ' Each accessory's links are set to Nothing whenever a link checkbox is
                    ' ticked, and then all of the component's accessories are saved in one call.
                    If oComponent.Accessories.Count > 0 Then
                        For j As Int32 = 0 To oComponent.Accessories.Count - 1
                            PurgeModelData(oComponent.Accessories.Item(j).ModelData)
                            If ChkLinkDocs.Checked Then
                                oComponent.Accessories.Item(j).LinkedData.LinkedDocuments = Nothing
                            End If
                            If ChkLinkCAD.Checked Then
                                oComponent.Accessories.Item(j).LinkedData.LinkedGeometries = Nothing
                            End If
                        Next
                        oSymbolProperty.SaveAccessories(bBlkRef, oComponent.Accessories)
                    End If
                End If
                TotalItemsUpdated += 1
                ' The progress value is a percentage of all items; with 3 items to update, the
                ' first gives 1/3*100 = 33.33, which becomes 33 when assigned. The count is taken
                ' before the design note and linked data of this component are handled.
                ProgressBarUpdate.Value = (TotalItemsUpdated / TotalItemsToUpdate) * 100
                ProgressBarUpdate.Refresh()


                If chkDesignNote.Checked Then
                    oSymbolProperty.SaveDesignNote(bBlkRef.ObjectId, String.Empty)
                End If

                ' A component's linked data is saved only if a ticked list actually held entries,
                ' so components without links are not rewritten.
                If ChkLinkCAD.Checked Or ChkLinkDocs.Checked Then
                    Dim oLinkedData As HyDrawSystem.LinkedData = oComponent.LinkedData
                    Dim boolSaveLinkedData As Boolean = False
                    If ChkLinkDocs.Checked Then
                        If Not oLinkedData.LinkedDocuments Is Nothing Then
                            If oLinkedData.LinkedDocuments.Count > 0 Then
                                oLinkedData.LinkedDocuments = Nothing
                                boolSaveLinkedData = True
                            End If
                        End If
                    End If
                    If ChkLinkCAD.Checked Then
                        If Not oLinkedData.LinkedGeometries Is Nothing Then
                            If oLinkedData.LinkedGeometries.Count > 0 Then
                                oLinkedData.LinkedGeometries = Nothing
                                boolSaveLinkedData = True
                            End If
                        End If
                    End If
                    If boolSaveLinkedData Then
                        oSymbolProperty.SavelinkedData(bBlkRef, oLinkedData)
                    End If
                End If
                ' Releases the block reference that was opened for this component before moving on
                ' to the next one.
                bBlkRef.Dispose()
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Envelopes are opened as plain entities, and only their model data is emptied. Display text
    ''' is cleared through UpdateEnvelopeDisplayText and accessories are saved through
    ''' SaveEnvelopeAccessories; the design note rule matches the one for components.
    ''' </summary>
    Private Sub PurgeEnvelope(ByVal acTrans As Transaction, ByRef TotalItemsUpdated As Int32, ByVal TotalItemsToUpdate As Int32)
        Try
            Dim bonOpen As Int32
            For i As Int32 = 0 To selHyDrawSystem.Envelopes.Count - 1
                Dim oenvelope As HyDrawSystem.Envelope = selHyDrawSystem.Envelopes.Item(i)
                Dim ObjID As ObjectId = acdoc.Database.GetObjectId(False, New Handle(oenvelope.Symbol.ShapeID), bonOpen)
                Dim bBlkRef As Entity = acTrans.GetObject(ObjID, OpenMode.ForRead)

                If IncludeComponents Or IncludeSubItems Then
                    PurgeModelData(oenvelope.ModelData)
                    oSymbolProperty.SaveEnvelopeModelProperties(bBlkRef, oenvelope.ModelData)
                    Dim DisplayProperties As HyDrawSystem.DisplayProperties = oSymbolProperty.ReadDisplayProperties(bBlkRef)
                    For Each oDisplayPropertySpec As HyDrawSystem.DisplayPropertySpec In DisplayProperties
                        oSymbolProperty.UpdateEnvelopeDisplayText(bBlkRef.ObjectId, oDisplayPropertySpec.InternalName, String.Empty)
                    Next
                End If

                If IncludeCompAccessories Then
                    If oenvelope.Accessories.Count > 0 Then
                        For j As Int32 = 0 To oenvelope.Accessories.Count - 1
                            PurgeModelData(oenvelope.Accessories.Item(j).ModelData)
                            If ChkLinkDocs.Checked Then
                                oenvelope.Accessories.Item(j).LinkedData.LinkedDocuments = Nothing
                            End If
                            If ChkLinkCAD.Checked Then
                                oenvelope.Accessories.Item(j).LinkedData.LinkedGeometries = Nothing
                            End If
                        Next
                        oSymbolProperty.SaveEnvelopeAccessories(bBlkRef, oenvelope.Accessories)
                    End If
                End If

                If chkDesignNote.Checked Then
                    oSymbolProperty.SaveDesignNote(bBlkRef.ObjectId, String.Empty)
                End If

                ' Each envelope adds one step to the shared progress count, worked out as in
                ' PurgeComponents.
                TotalItemsUpdated += 1
                ProgressBarUpdate.Value = (TotalItemsUpdated / TotalItemsToUpdate) * 100
                ProgressBarUpdate.Refresh()

                bBlkRef.Dispose()
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Accessories and Delivery Ports"

    ''' <summary>
    ''' Runs only when component accessories are included. Each port's accessories are emptied and
    ''' saved through its block reference, the design note is optionally cleared, and every port is
    ''' counted in the progress even when it has no accessories.
    ''' </summary>
    Private Sub PurgeAccessories(ByVal acTrans As Transaction, ByRef TotalItemsUpdated As Int32, ByVal TotalItemsToUpdate As Int32)
        If IncludeCompAccessories Then
            Try
                Dim bonOpen As Int32
                For i As Int32 = 0 To selHyDrawSystem.Ports.Count - 1
                    Dim oPort As HyDrawSystem.Port = selHyDrawSystem.Ports.Item(i)
                    Dim ObjID As ObjectId = acdoc.Database.GetObjectId(False, New Handle(oPort.Symbol.ShapeID), bonOpen)
                    Dim bBlkRef As BlockReference = acTrans.GetObject(ObjID, OpenMode.ForRead)

                    If oPort.Accessories.Count > 0 Then
                        For j As Int32 = 0 To oPort.Accessories.Count - 1
                            PurgeModelData(oPort.Accessories.Item(j).ModelData)
                            If ChkLinkDocs.Checked Then
                                oPort.Accessories.Item(j).LinkedData.LinkedDocuments = Nothing
                            End If
                            If ChkLinkCAD.Checked Then
                                oPort.Accessories.Item(j).LinkedData.LinkedGeometries = Nothing
                            End If
                        Next
                        oSymbolProperty.SaveAccessories(bBlkRef, oPort.Accessories)
                    End If

                    If chkDesignNote.Checked Then
                        oSymbolProperty.SaveDesignNote(bBlkRef.ObjectId, String.Empty)
                    End If
                    TotalItemsUpdated += 1
                    ProgressBarUpdate.Value = (TotalItemsUpdated / TotalItemsToUpdate) * 100
                    ProgressBarUpdate.Refresh()

                    bBlkRef.Dispose()
                Next
            Catch ex As Exception
                Throw
            End Try
        End If
    End Sub
    ''' <summary>
    ''' System accessories are emptied in memory one by one and saved together after the loop
    ''' through SaveSystemAccessory; acTrans is not passed to this step.
    ''' </summary>
    Private Sub PurgeSystemAccessories(ByRef TotalItemsUpdated As Int32, ByVal TotalItemsToUpdate As Int32)
        If Not IncludeSystemAccessories Then
            Exit Sub
        End If
        If selHyDrawSystem.Accessories.Count > 0 Then
            Try
                For j As Int32 = 0 To selHyDrawSystem.Accessories.Count - 1
                    PurgeModelData(selHyDrawSystem.Accessories.Item(j).ModelData)
                    If ChkLinkDocs.Checked Then
                        selHyDrawSystem.Accessories.Item(j).LinkedData.LinkedDocuments = Nothing
                    End If
                    If ChkLinkCAD.Checked Then
                        selHyDrawSystem.Accessories.Item(j).LinkedData.LinkedGeometries = Nothing
                    End If

                    TotalItemsUpdated += 1
                    ProgressBarUpdate.Value = (TotalItemsUpdated / TotalItemsToUpdate) * 100
                    ProgressBarUpdate.Refresh()
                Next
                oSymbolProperty.SaveSystemAccessory(selHyDrawSystem.Accessories)
            Catch ex As Exception
                Throw
            End Try
        End If
    End Sub
#End Region

#Region "Update Model and Design Data Functions"
    ''' <summary>
    ''' Empties the value of each property whose InternalName was ticked, leaving the entry itself
    ''' in the collection. Messages are pumped before the loop and for each property, so a cancel
    ''' stops the clearing midway and leaves the remaining values untouched.
    ''' </summary>
    Private Sub PurgeModelData(ByRef hydModelData As HyDrawSystem.ModelData)
        CallDoEvents()
        If UpdateCanceled Then
            Exit Sub
        End If
        For Each oModelProp As HyDrawSystem.PropertySpec In hydModelData
            CallDoEvents()
            If UpdateCanceled Then
                Exit For
            End If
            If ModelPropertiesToInclude.Contains(oModelProp.InternalName) Then
                hydModelData(oModelProp.InternalName).Value = String.Empty
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same clearing and cancel rule as PurgeModelData, matched against the ticked design property
    ''' names.
    ''' </summary>
    Private Sub PurgeDesignData(ByRef hydDesignData As HyDrawSystem.DesignData)
        CallDoEvents()
        If UpdateCanceled Then
            Exit Sub
        End If
        For Each oDesignProp As HyDrawSystem.PropertySpec In hydDesignData
            CallDoEvents()
            If UpdateCanceled Then
                Exit For
            End If
            If DesignPropertiesToInclude.Contains(oDesignProp.InternalName) Then
                hydDesignData(oDesignProp.InternalName).Value = String.Empty
            End If
        Next
    End Sub
#End Region

#Region "Property checked and Value Checked"
    ''' <summary>
    ''' Reports whether a property with this InternalName is ticked in the design list (when
    ''' DesignData is True) or in the model list, comparing names exactly.
    ''' </summary>
    Public Function IsPropertySelectedToUpdate(ByVal InternalName As String, ByVal DesignData As Boolean) As Boolean
        If DesignData Then
            For Each oProp As HyDrawSystem.PropertySpec In ChkBoxDesignData.CheckedItems
                If oProp.InternalName = InternalName Then
                    Return True
                End If
            Next
        Else
            For Each oProp As HyDrawSystem.PropertySpec In ChkBoxModelData.CheckedItems
                If oProp.InternalName = InternalName Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function
#End Region

    ''' <summary>
    ''' ItemCheck fires before the state changes, so CheckedItems still holds the old count. With
    ''' more than one item already ticked, one is sure to remain and OK stays enabled; otherwise the
    ''' new state decides. For example, unticking the only ticked item disables OK. Only the model
    ''' list drives this handler.
    ''' </summary>
    Private Sub ChkBoxModelData_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ChkBoxModelData.ItemCheck
        If ChkBoxModelData.CheckedItems.Count > 1 Then
            ButtOK.Enabled = True
        Else
            ButtOK.Enabled = e.NewValue
        End If
    End Sub

    Private Sub frmRereshProperties_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        Me.Focus()
    End Sub

    Private Sub buttCancelUpdate_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttCancelUpdate.MouseEnter
        buttCancelUpdate.Focus()
    End Sub

    Private Sub butUpdateOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butUpdateOK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns to the selection panel with its original size and buttons; pressing Next again
    ''' rebuilds the system and both property lists.
    ''' </summary>
    Private Sub ButtBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtBack.Click
        PanelPurgeProperties.Visible = False
        PanelSelection.Visible = True
        Me.Width = PanelSelection.Width + ChangeDimValueAccordingToDPI(10, Me)
        Me.Height = PanelSelection.Height + ChangeDimValueAccordingToDPI(40, Me)
        ButtSelectCancel.Enabled = True
        ButtSelectNext.Enabled = True
        lblStatus.Visible = False
    End Sub
#Region "DoEvent"
    ''' <summary>
    ''' Pumps pending window messages three times, so Cancel clicks, progress bar repaints and label
    ''' changes are handled during long loops on the UI thread.
    ''' </summary>
    Private Sub CallDoEvents()
        Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Shared by all four kind checkboxes: Next is enabled only while at least one of them is
    ''' ticked.
    ''' </summary>
    Private Sub chkComponents_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSystemAccessories.CheckedChanged, chkComponents.CheckedChanged, chkCompAccessories.CheckedChanged, chkSubSystems.CheckedChanged
        If chkComponents.Checked = True Or chkCompAccessories.Checked = True Or chkSystemAccessories.Checked = True Or chkSubSystems.Checked = True Then
            ButtSelectNext.Enabled = True
        Else
            ButtSelectNext.Enabled = False
        End If
    End Sub

#End Region

#Region "   Form Location as per screen   "
    ''' <summary>
    ''' Placement on screen is left to CUtility.GetFormLocationAsPerScreen once the form is first
    ''' displayed.
    ''' </summary>
    Private Sub frmRereshProperties_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        CUtility.GetFormLocationAsPerScreen(Me)
    End Sub

#End Region

    ''' <summary>
    ''' Same Tag toggle as BtnMAll1, applied to the design data list.
    ''' </summary>
    Private Sub BtnMAll2_Click(sender As Object, e As EventArgs) Handles BtnMAll2.Click
        For i As Int32 = 0 To ChkBoxDesignData.Items.Count - 1
            ChkBoxDesignData.SetItemChecked(i, BtnMAll2.Tag)
        Next
        If BtnMAll2.Tag = 1 Then
            BtnMAll2.Tag = 0
            BtnMAll2.Text = resManager.GetString("None")
        Else
            BtnMAll2.Tag = 1
            BtnMAll2.Text = resManager.GetString("SelectAll")
        End If
    End Sub

    Private Sub ButtCancel_Click(sender As Object, e As EventArgs) Handles ButtCancel.Click
        Me.Close()
    End Sub


End Class
