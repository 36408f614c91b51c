' Refreshes HyDraw symbol properties in the active AutoCAD drawing with values looked up by model
' code, or purges (blanks) chosen properties, for a set of object ids handed to the form. The form
' steps through three panels: one where the user picks which groups to include, a checked list of
' property names gathered from those objects, and a progress panel. ButtSelectNext_Click reads the
' objects into a fresh HyDSystem through ReadDrawing and fills the list through
' propulateProperties. ButtOK_Click then runs RefreshProperties or PurgeProperties, which change
' the model data in memory, write it back to each entity in one transaction, and abort if the user
' cancelled. The Include flags, isPurgeProperties and the checked items of ChkProperties are state
' that every stage reads, and UpdateCanceled is set by the cancel button while CallDoEvents pumps
' messages during the long loops.
Imports HyDrawCAD2021_Utility
Imports HyDrawSystem
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD_InsertSymbol
Imports System.Runtime.InteropServices
Imports System.Text
Imports RenneRo
Imports HyDrawCAD_ObjectsManager

''' <summary>
''' Three-panel form: PanelSelection picks the groups to include, PanelRefreshProperties lists
''' property names to check, and PanelUpdate shows progress while the drawing is written.
''' </summary>
Public Class frmRereshProperties

#Region " Declarations "

    ''' <summary>
    ''' Reads and writes HyDraw data on drawing entities; a new one is built for acdoc each time
    ''' Next runs.
    ''' </summary>
    Private oSymbolProperty As SymbolProperty
    ''' <summary>
    ''' Object ids supplied by the caller; ReadDrawing reads only these entities, and the same
    ''' collection is passed on to HyDrawObjectsManager after an update.
    ''' </summary>
    Private SelectedSymbolsID As ObjectIdCollection
    Private selType As SelectionType
    ''' <summary>
    ''' The four Include flags decide which groups ReadDrawing reads, which model data feeds the
    ''' property list, and which entities the refresh or purge writes back.
    ''' </summary>
    Private IncludeSystemAccessories As Boolean = False
    Private IncludeCompAccessories As Boolean = False
    Private IncludeComponents As Boolean = False
    Private Shared myInstance As frmRereshProperties
    Private selHyDrawSystem As HyDSystem
    ''' <summary>
    ''' Switches the whole form between refreshing values from the library (False) and blanking the
    ''' checked values (True).
    ''' </summary>
    Private isPurgeProperties As Boolean = False
    ''' <summary>
    ''' Set only by buttCancelUpdate; the loops see it because CallDoEvents lets the click be
    ''' handled while they run.
    ''' </summary>
    Private UpdateCanceled As Boolean = False
    ''' <summary>
    ''' One-based VB Collection of model codes the library returned no properties for, keyed "Key"
    ''' plus the code; rebuilt for each refresh run.
    ''' </summary>
    Private ModelsMissingInLibrary As Collection
    ''' <summary>
    ''' OLE color applied as the background of whichever radio button is checked.
    ''' </summary>
    Private Const SelectedColor As Integer = 6936057
    ''' <summary>
    ''' True only when the six-argument constructor is used; the form then skips the selection panel
    ''' and keeps the flags passed in.
    ''' </summary>
    Private ItemsSelected As Boolean = False
    Private acdoc As Autodesk.AutoCAD.ApplicationServices.Document
    ''' <summary>
    ''' Shared, so SetResourceManager must run before either constructor, because both call
    ''' resMgr.UpdateFromResourceFile.
    ''' </summary>
    Private Shared resMgr As ResManager
    ''' <summary>
    ''' Win32 SendMessage, used here once to set the row height of the ChkProperties list box.
    ''' </summary>
    Private Declare Function SendMessageByNum Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As UInteger, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr

    ''' <summary>
    ''' Win32 list-box message that sets the item height.
    ''' </summary>
    Private Const lB_SETITEMHEIGHT As Integer = &H1A0
    Private IncludeSubItems As Boolean = False

    Enum SelectionType
        AllPages = 1
        ActivePage = 2
        ActiveSelection = 3
    End Enum


    ''' <summary>
    ''' Stores the resource manager used for all captions and messages in every instance of the
    ''' form.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)

        resMgr = oResourceManager

    End Sub

#End Region

#Region " Public Functions "

    ''' <summary>
    ''' Wizard mode: the include flags stay False until the user ticks the check boxes and presses
    ''' Next.
    ''' </summary>
    Public Sub New(ByVal PurgeData As Boolean, ByVal SymbolsID As ObjectIdCollection)

        ' Call for form initialization
        InitializeComponent()

        isPurgeProperties = PurgeData

        SelectedSymbolsID = SymbolsID

        ' Changing Control text as Per selected Language

        resMgr.UpdateFromResourceFile(Me.Controls, Text)

    End Sub

    ''' <summary>
    ''' Direct mode: the caller fixes all include flags, and ItemsSelected makes Load jump straight
    ''' to the property list.
    ''' </summary>
    Public Sub New(ByVal PurgeData As Boolean, ByVal SymbolsID As ObjectIdCollection, ByVal UpdateComponents As Boolean, ByVal UpdateCompAccessories As Boolean,
                   ByVal UpdateSystemAccessories As Boolean, ByVal UpdateSubItems As Boolean)

        ' Call for form initialization
        InitializeComponent()

        isPurgeProperties = PurgeData

        SelectedSymbolsID = SymbolsID

        IncludeComponents = UpdateComponents

        IncludeCompAccessories = UpdateCompAccessories

        IncludeSystemAccessories = UpdateSystemAccessories

        IncludeSubItems = UpdateSubItems

        ItemsSelected = True

        ' Changing Control text as Per selected Language
        resMgr.UpdateFromResourceFile(Me.Controls, Text)

    End Sub

    ''' <summary>
    ''' Clears the shared instance reference when the form closes.
    ''' </summary>
    Private Sub frmRereshProperties_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        myInstance = Nothing
    End Sub

    ''' <summary>
    ''' Sizes the form to the panel it starts on. In wizard mode the selection panel is shown, with
    ''' larger padding at 120 DPI; in direct mode Next is run at once so the property list is built
    ''' before the form appears.
    ''' </summary>
    Private Sub frmRereshProperties_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If (ItemsSelected = False) Then
            Dim graphic As System.Drawing.Graphics
            graphic = Me.CreateGraphics()
            ' At 120 DPI the padding of 20 is scaled by 120 / 96 = 1.25 to 25 pixels, while other
            ' settings use 15 and 40 scaled by their own factor.
            If (graphic.DpiX = 120) Then
                Me.Width = PanelSelection.Width + ChangeDimValueAccordingToDPI(20, Me)
                Me.Height = PanelSelection.Height + ChangeDimValueAccordingToDPI(45, Me)
            Else
                Me.Width = PanelSelection.Width + ChangeDimValueAccordingToDPI(15, Me)
                Me.Height = PanelSelection.Height + ChangeDimValueAccordingToDPI(40, Me)
            End If
            graphic.Dispose()
            If isPurgeProperties Then
                Me.Text = resMgr.GetString("PurgeProperties")
                Me.GroupLine2.Caption = " " & resMgr.GetString("SelectPropertiesToPurge")
            End If
            Me.RadActivePage.Checked = True
            Me.CancelButton = ButtSelectCancel
            Me.AcceptButton = ButtSelectNext
        Else
            Me.Width = PanelRefreshProperties.Width + ChangeDimValueAccordingToDPI(15, Me)
            Me.Height = PanelRefreshProperties.Height + ChangeDimValueAccordingToDPI(40, Me)
            If isPurgeProperties Then
                Me.Text = resMgr.GetString("PurgeProperties")
            End If
            ' Called as if Next were pressed; because ItemsSelected is True, the check-box states
            ' are ignored and the constructor flags stand.
            ButtSelectNext_Click(ButtSelectNext, EventArgs.Empty)
        End If
        ' Row height is the font height plus 4 scaled pixels; for a 13-pixel font at 96 DPI that
        ' gives 17.
        Dim lbHeight As Integer = Me.Font.Height + ChangeDimValueAccordingToDPI(4, Me)
        ' wParam 0 sets the height for the list's rows; the returned value is not used.
        Dim ret As IntPtr = SendMessageByNum(Me.ChkProperties.Handle, lB_SETITEMHEIGHT, 0, CType(lbHeight, IntPtr))

    End Sub


    ''' <summary>
    ''' Highlights the checked radio button with SelectedColor and restores the themed background
    ''' once it is unchecked.
    ''' </summary>
    Private Sub RadSelect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadSelect.CheckedChanged

        If RadSelect.Checked Then
            RadSelect.BackColor = ColorTranslator.FromOle(SelectedColor)
        Else
            RadSelect.BackColor = SystemColors.Control
            RadSelect.UseVisualStyleBackColor = True
        End If

    End Sub

    Private Sub RadActivePage_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadActivePage.CheckedChanged

        If RadActivePage.Checked Then
            RadActivePage.BackColor = ColorTranslator.FromOle(SelectedColor)
        Else
            RadActivePage.BackColor = SystemColors.Control
            RadActivePage.UseVisualStyleBackColor = True
        End If

    End Sub

    ''' <summary>
    ''' Toggle button that uses its Tag both as the check state to apply and as its own mode. With
    ''' Tag 1 every item is checked, the Tag flips to 0, the caption becomes None and OK is enabled;
    ''' with Tag 0 every item is unchecked and the reverse happens.
    ''' </summary>
    Private Sub BtnMAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnMAll.Click

        Dim i As Integer
        For i = 0 To ChkProperties.Items.Count - 1

            ' Tag is converted to Boolean, so 1 checks and 0 unchecks each item.
            ChkProperties.SetItemChecked(i, BtnMAll.Tag)

        Next i

        If BtnMAll.Tag = 1 Then
            BtnMAll.Tag = 0
            BtnMAll.Text = resMgr.GetString("None")
            ButtOK.Enabled = True
        Else
            BtnMAll.Tag = 1
            BtnMAll.Text = resMgr.GetString("SelectAll")
            ButtOK.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' Moves from the selection panel to the property list. It captures the active document, swaps
    ''' the Enter/Esc buttons to those of the next panel, and rebuilds the HyDSystem and
    ''' SymbolProperty so that going Back and pressing Next again reads the drawing from scratch.
    ''' </summary>
    Private Sub ButtSelectNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtSelectNext.Click

        acdoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Me.AcceptButton = ButtOK

        Me.CancelButton = ButtCancel

        ButtSelectNext.Enabled = False

        ButtSelectCancel.Enabled = False

        lblStatus.Visible = True

        ' Repaints now so the status label is visible during the drawing read, which can take a
        ' while.
        Me.Refresh()

        ' In direct mode the flags came from the constructor and must not be overwritten by the
        ' unticked check boxes.
        If (ItemsSelected = False) Then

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

        If Not selHyDrawSystem Is Nothing Then
            selHyDrawSystem = Nothing

        End If

        If Not oSymbolProperty Is Nothing Then
            oSymbolProperty = Nothing
        End If

        selHyDrawSystem = New HyDSystem

        oSymbolProperty = New SymbolProperty(acdoc)

        ' The drawing must be read before the list is cleared and filled, because
        ' propulateProperties walks the HyDSystem that ReadDrawing builds.
        ReadDrawing()
        ChkProperties.Items.Clear()
        Me.propulateProperties()
        PanelRefreshProperties.Visible = True
        PanelRefreshProperties.Left = 2
        Me.Width = PanelRefreshProperties.Width + ChangeDimValueAccordingToDPI(10, Me)
        Me.Height = PanelRefreshProperties.Height + ChangeDimValueAccordingToDPI(40, Me)
        PanelSelection.Visible = False

    End Sub

    ''' <summary>
    ''' Scales a pixel value by the form's horizontal DPI relative to 96; at 144 DPI the factor is
    ''' 1.5, so 40 becomes 60. With no form the value is returned unscaled.
    ''' </summary>
    Public Shared Function ChangeDimValueAccordingToDPI(ByVal [Value] As Double, ByVal CurrentForm As System.Windows.Forms.Form) As Double

        Try
            If CurrentForm IsNot Nothing Then
                ' Instantiate gc on desired form
                Dim gc As System.Drawing.Graphics
                gc = CurrentForm.CreateGraphics()
                ' Calculate Pixels Per Inch for display
                Dim intPpi As Double
                intPpi = gc.DpiX / 96
                ' Scale Value to SystemDisplay settings
                ChangeDimValueAccordingToDPI = [Value] * intPpi
                ' Dispose gc
                gc.Dispose()
            Else
                ChangeDimValueAccordingToDPI = [Value]
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try


    End Function

    ''' <summary>
    ''' Fills ChkProperties with the distinct property names found in the model data of the read
    ''' items. Components and envelopes contribute their own model data when IncludeComponents or
    ''' IncludeSubItems is set; accessories of components, envelopes, connections and ports
    ''' contribute when IncludeCompAccessories is set; system accessories contribute when
    ''' IncludeSystemAccessories is set.
    ''' </summary>
    Private Sub propulateProperties()

        For Each oComponent As Component In selHyDrawSystem.Components

            If (IncludeComponents = True Or IncludeSubItems = True) Then
                PopulateModelProps(oComponent.ModelData)
            End If


            If IncludeCompAccessories Then

                For Each oAccessoty As Accessory In oComponent.Accessories
                    PopulateModelProps(oAccessoty.ModelData)
                Next

            End If

        Next

        For Each oEnvelope As Envelope In selHyDrawSystem.Envelopes
            If (IncludeComponents = True Or IncludeSubItems = True) Then
                PopulateModelProps(oEnvelope.ModelData)
            End If

            If IncludeCompAccessories Then

                For Each oAccessoty As Accessory In oEnvelope.Accessories
                    PopulateModelProps(oAccessoty.ModelData)
                Next

            End If

        Next

        ' Connections and ports are listed only for their accessories, never for their own model
        ' data.
        If IncludeCompAccessories Then

            For Each oConnection As Connection In selHyDrawSystem.Connections
                For Each oAccessoty As Accessory In oConnection.Accessories
                    PopulateModelProps(oAccessoty.ModelData)
                Next
            Next

            For Each oPort As Port In selHyDrawSystem.Ports
                For Each oAccessoty As Accessory In oPort.Accessories
                    PopulateModelProps(oAccessoty.ModelData)
                Next
            Next
        End If

        If IncludeSystemAccessories Then

            For Each oAccessoty As Accessory In selHyDrawSystem.Accessories
                PopulateModelProps(oAccessoty.ModelData)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Adds each PropertySpec whose InternalName is not already in the list, so names repeated
    ''' across symbols appear once. ModelCode is left out in refresh mode, since it is the key used
    ''' to look up library values, but it is listed in purge mode.
    ''' </summary>
    Private Sub PopulateModelProps(ByVal ModelData As ModelData)
        For Each oPropertySpec As PropertySpec In ModelData

            Dim IsFound As Boolean = False

            If ChkProperties.Items.Count > 0 Then
                For i = 0 To ChkProperties.Items.Count - 1 Step 1
                    ' Example: in refresh mode a spec named ModelCode is skipped even when the
                    ' list is empty; in purge mode it is added once, and later copies match the
                    ' item already there.
                    If (oPropertySpec.InternalName = "ModelCode" And isPurgeProperties = False) Or (oPropertySpec.InternalName = ChkProperties.Items(i).InternalName) Then
                        IsFound = True
                        Exit For
                    End If
                Next
            Else

                If (oPropertySpec.InternalName = "ModelCode" And isPurgeProperties = False) Then
                    IsFound = True
                End If

            End If

            If IsFound = False Then
                ' The PropertySpec object itself is stored, so the list shows it and later code
                ' reads InternalName from the checked items.
                ChkProperties.Items.Add(oPropertySpec)
            End If


        Next

    End Sub

    ''' <summary>
    ''' Builds selHyDrawSystem from the selected ids inside a transaction that only reads. Each
    ''' entity is tested as a subsystem first, then as a symbol (port, envelope, otherwise
    ''' component), then as a connector; entities matching none of these are ignored.
    ''' </summary>
    Private Sub ReadDrawing()

        ' With an empty selection nothing is read, not even system accessories, so the property
        ' list stays empty.
        If SelectedSymbolsID.Count = 0 Then
            Exit Sub
        End If

        Dim acTrans As Transaction
        acTrans = acdoc.Database.TransactionManager.StartTransaction()

        Try
            ' Symbols are read when components, accessories or child items are included. With only
            ' system accessories checked, nothing is read from the selection.
            If IncludeComponents = True Or IncludeCompAccessories = True Or IncludeSubItems = True Then
#Region "Save to Components & Accessories"
                Dim oSymbolId As ObjectId
                Dim SymbolData As HyDrawSystem.Component
                Dim BlkRef As BlockReference
                For Each oSymbolId In SelectedSymbolsID
                    Dim oSymbol As Entity
                    oSymbol = acTrans.GetObject(oSymbolId, OpenMode.ForRead, False)
                    If oSymbolProperty.IsValidSubSystem(oSymbol) Then 'Valid HyDraw subsystem (ObjectVisibility = True)
                        ' The subsystem is kept as a BlockReference so its block definition can be
                        ' opened below.
                        BlkRef = oSymbol
                        SymbolData = New HyDrawSystem.Component
                        oSymbolProperty.ReadData(oSymbol, SymbolData)
                        selHyDrawSystem.Components.Add(SymbolData)
                        If IncludeSubItems Then
                            'Read Data of Sub System Items
                            Dim blockref2 As BlockTableRecord
                            ' Opens the definition of the subsystem block and reads each entity
                            ' inside it, classified the same way as a top-level symbol.
                            blockref2 = acTrans.GetObject(BlkRef.BlockTableRecord, OpenMode.ForRead, False)
                            For Each obj As ObjectId In blockref2
                                Dim oSubSymbol As Entity
                                oSubSymbol = acTrans.GetObject(obj, OpenMode.ForRead, False)
                                If oSymbolProperty.IsValidSymbol(oSubSymbol) Then
                                    If oSymbolProperty.IsPortSymbol(oSubSymbol) Then
                                        Dim portdata As Port = New Port
                                        oSymbolProperty.ReadData(oSubSymbol, portdata)
                                        selHyDrawSystem.Ports.Add(portdata)
                                    ElseIf oSymbolProperty.IsEnvelope(oSubSymbol) Then
                                        Dim envelopedata As Envelope = New Envelope
                                        oSymbolProperty.ReadData(oSubSymbol, envelopedata)
                                        selHyDrawSystem.Envelopes.Add(envelopedata)
                                    Else 'Component
                                        SymbolData = New HyDrawSystem.Component
                                        oSymbolProperty.ReadData(oSubSymbol, SymbolData)
                                        selHyDrawSystem.Components.Add(SymbolData)
                                    End If
                                ElseIf oSymbolProperty.IsHyDrawConnector(oSubSymbol) Then
                                    Dim connectionData As Connection = New Connection
                                    oSymbolProperty.ReadData(oSubSymbol, connectionData)
                                    selHyDrawSystem.Connections.Add(connectionData)
                                End If
                            Next
                        End If
                    ElseIf oSymbolProperty.IsValidSymbol(oSymbol) Then
                        If oSymbolProperty.IsPortSymbol(oSymbol) Then
                            Dim portdata As Port = New Port
                            oSymbolProperty.ReadData(oSymbol, portdata)
                            selHyDrawSystem.Ports.Add(portdata)
                        ElseIf oSymbolProperty.IsEnvelope(oSymbol) Then
                            Dim envelopedata As Envelope = New Envelope
                            oSymbolProperty.ReadData(oSymbol, envelopedata)
                            selHyDrawSystem.Envelopes.Add(envelopedata)
                        Else 'Component
                            SymbolData = New HyDrawSystem.Component
                            oSymbolProperty.ReadData(oSymbol, SymbolData)
                            selHyDrawSystem.Components.Add(SymbolData)
                        End If


                    ElseIf oSymbolProperty.IsHyDrawConnector(oSymbol) Then
                        Dim connectionData As Connection = New Connection
                        oSymbolProperty.ReadData(oSymbol, connectionData)
                        selHyDrawSystem.Connections.Add(connectionData)
                    End If
                Next
#End Region
            End If
            ' Runs after the selection loop and depends only on its flag, so it also runs when
            ' system accessories are the only group chosen.
            If IncludeSystemAccessories Then
                oSymbolProperty.ReadSystemAccessory(selHyDrawSystem)
            End If
            ' Nothing was opened for write, so committing just ends the transaction.
            acTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
            ' A failed read leaves an empty system, so the property list that follows shows no
            ' items.
            selHyDrawSystem = New HyDSystem
            MsgBox(resMgr.GetString("FollowingErrorOccurredWhileUpdatingTheDrawing") + Environment.NewLine + ex.Message, vbOKOnly, Me.Text)
        Finally
            acTrans.Dispose()
        End Try

    End Sub

    Private Sub ButtCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtCancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Only raises the flag; the running refresh or purge sees it during its next CallDoEvents and
    ''' stops.
    ''' </summary>
    Private Sub buttCancelUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttCancelUpdate.Click

        UpdateCanceled = True


    End Sub

    Private Sub ButtSelectCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtSelectCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs the refresh or purge on the checked properties. It refuses an empty selection and asks
    ''' for confirmation before purging, then shows the progress panel. On success it updates the
    ''' active system and part-list table and closes; on an AutoCAD error or a cancelled refresh the
    ''' form stays open with only the close button enabled.
    ''' </summary>
    Private Sub ButtOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtOK.Click

        If ChkProperties.CheckedItems.Count = 0 Then

            MsgBox(resMgr.GetString("SelectThePropertiesYouWantToUpdate"), vbOKOnly, Me.Text)
            Exit Sub

        ElseIf isPurgeProperties Then
            ' The critical OK/Cancel box stops the purge only when Cancel is chosen.
            If MsgBox(resMgr.GetString("SelectedDataWillBePermanentlyRemoved") + _
                            System.Environment.NewLine + resMgr.GetString("ClickOKToContinue"), _
                            vbOKCancel + MsgBoxStyle.Critical, Me.Text) = vbCancel Then
                Exit Sub
            End If
        End If

        AcceptButton = butUpdateOK
        CancelButton = buttCancelUpdate

        PanelUpdate.Left = 2
        PanelUpdate.Top = 2
        ' The progress panel needs a fixed height of 140 scaled pixels, not the size of a panel.
        Me.Height = ChangeDimValueAccordingToDPI(140, Me)
        PanelRefreshProperties.Visible = False
        PanelUpdate.Visible = True
        ' Lets the progress panel paint before the long update starts.
        CallDoEvents()

        Try

            If Not isPurgeProperties Then

                ' A new collection per run, so the message lists only the models missing in this
                ' run.
                ModelsMissingInLibrary = New Microsoft.VisualBasic.Collection
                RefreshProperties()
                ' Leaves the Try without the success text or the part-list update, falling through
                ' to re-enable the close button.
                If UpdateCanceled Then Exit Try
                lblUpdate.Text = resMgr.GetString("SelectedDataUpdatedSuccessfully")

                If ModelsMissingInLibrary.Count > 0 Then
                    'Show message
                    Dim message As String = String.Empty
                    ' Two or more missing codes are listed one per line under a heading; a single
                    ' code is quoted inside one sentence. The collection is one-based, hence
                    ' Item(1).
                    If ModelsMissingInLibrary.Count > 1 Then
                        message = resMgr.GetString("FollowingModelsCouldNotBeUpdatedBecause") + " " + resMgr.GetString("TheModelCodeDoesNotExistInTheLibrary")
                        For i = 1 To ModelsMissingInLibrary.Count
                            message = message + Environment.NewLine & ModelsMissingInLibrary.Item(i)
                        Next
                    Else
                        message = "'" & ModelsMissingInLibrary.Item(1) & "' " & resMgr.GetString("CouldNotBeUpdatedBecause") & Environment.NewLine & resMgr.GetString("TheModelCodeDoesNotExistInTheLibrary")
                    End If
                    MsgBox(message, vbOKOnly, Me.Text)
                End If

            Else

                PurgeProperties()
                lblUpdate.Text = resMgr.GetString("SelectedDataRemovedSuccessfully")

            End If

            'Update the PartList Table If exists on Drawing 
            HyDrawObjectsManager.UpdateActiveHyDrawSystem(SelectedSymbolsID, IncludeSystemAccessories)
            ' Both calls use the in-memory system, so they must run before selHyDrawSystem is
            ' released below.
            HyDrawObjectsManager.UpdatePartListTableforActiveSystem(selHyDrawSystem, IncludeSystemAccessories)
            oSymbolProperty = Nothing
            selHyDrawSystem = Nothing
            Me.Close()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(resMgr.GetString("FollowingErrorOccurredWhileUpdatingTheDrawing") + Environment.NewLine + ex.Message, vbOKOnly, Me.Text)
        End Try

        ' Reached only when the form did not close, that is after a cancel or an error, so only
        ' the button that closes the form is left active.
        buttCancelUpdate.Enabled = False
        butUpdateOK.Enabled = True
    End Sub

    ''' <summary>
    ''' Blanks the checked properties on every read item and writes the data back in one write
    ''' transaction under a document lock. Items are visited in the order components, envelopes,
    ''' connections, ports, system accessories, and the transaction is aborted if the user
    ''' cancelled, so a cancelled purge leaves the drawing unchanged.
    ''' </summary>
    Private Sub PurgeProperties()

        Dim currUnit As Settings.EnumUnitType = CUtility.ReadData(acdoc).DrawingUnit

        Dim Counter As Integer

        Dim TotalItems As Integer
        Counter = 0
        ' The progress total counts every read item, including groups that the current flags skip.
        TotalItems = selHyDrawSystem.Components.Count + selHyDrawSystem.Ports.Count + selHyDrawSystem.Connections.Count + selHyDrawSystem.Envelopes.Count + selHyDrawSystem.Accessories.Count
        Dim acTrans As Transaction
        acTrans = acdoc.Database.TransactionManager.StartTransaction()

        ' The lock and the transaction are both held until the Finally block releases them.
        Dim docLock As DocumentLock = acdoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            For i As Integer = 0 To selHyDrawSystem.Components.Count - 1

                ' Components whose type reads NONE in any case are neither written nor counted.
                If Not selHyDrawSystem.Components.Item(i).ComponentType.ToString().ToUpperInvariant() = "NONE" Then
                    ' ShapeID holds the entity handle; it is turned into an ObjectId for the
                    ' current database so the block can be opened for write.
                    Dim oObjID As ObjectId = acdoc.Database.GetObjectId(False, New Handle(CLng(selHyDrawSystem.Components.Item(i).Symbol.ShapeID)), 0)
                    Dim oBBKRef As BlockReference = acTrans.GetObject(oObjID, OpenMode.ForWrite, False)
                    If IncludeComponents = True Or IncludeSubItems Then
                        PurgeModelData(selHyDrawSystem.Components.Item(i).ModelData)
                        ' The purged model data is written back before the display texts are
                        ' blanked, so each display attribute of the block is set to an empty
                        ' string.
                        oSymbolProperty.SaveModelProperties(oBBKRef, selHyDrawSystem.Components.Item(i).ModelData)
                        Dim oDisplay As DisplayProperties = oSymbolProperty.ReadDisplayProperties(oBBKRef)
                        For Each display As DisplayPropertySpec In oDisplay
                            oSymbolProperty.UpdateDisplayText(oBBKRef.ObjectId, display.DispalyName, display.InternalName, String.Empty)
                        Next
                    End If

                    If IncludeCompAccessories Then
                        If selHyDrawSystem.Components.Item(i).Accessories.Count > 0 Then
                            For j = 0 To selHyDrawSystem.Components.Item(i).Accessories.Count - 1
                                PurgeModelData(selHyDrawSystem.Components.Item(i).Accessories.Item(j).ModelData)
                            Next
                            ' Accessories are blanked one by one and then saved together onto the
                            ' owning block.
                            oSymbolProperty.SaveAccessories(oBBKRef, selHyDrawSystem.Components.Item(i).Accessories)
                        End If
                    End If

                    Counter += 1
                    ' Percentage stored as an integer: with 8 items in all and 3 done, 3 / 8 * 100
                    ' = 37.5, which rounds to 38.
                    ProgressBarUpdate.Value = (Counter / TotalItems) * 100
                    ProgressBarUpdate.Refresh()
                End If
            Next

            For i As Integer = 0 To selHyDrawSystem.Envelopes.Count - 1
                Dim oObjID As ObjectId = acdoc.Database.GetObjectId(False, New Handle(CLng(selHyDrawSystem.Envelopes.Item(i).Symbol.ShapeID)), 0)
                ' Envelopes are opened as plain entities and use the envelope-specific save and
                ' display calls.
                Dim oBBKRef As Entity = acTrans.GetObject(oObjID, OpenMode.ForWrite, False)
                If IncludeComponents = True Or IncludeSubItems Then
                    PurgeModelData(selHyDrawSystem.Envelopes.Item(i).ModelData)
                    oSymbolProperty.SaveEnvelopeModelProperties(oBBKRef, selHyDrawSystem.Envelopes.Item(i).ModelData)
                    Dim oDisplay As DisplayProperties = oSymbolProperty.ReadDisplayProperties(oBBKRef)
                    For Each display As DisplayPropertySpec In oDisplay
                        oSymbolProperty.UpdateEnvelopeDisplayText(oBBKRef.ObjectId, display.InternalName, String.Empty)
                    Next
                End If

                If IncludeCompAccessories Then
                    If selHyDrawSystem.Envelopes.Item(i).Accessories.Count > 0 Then
                        For j = 0 To selHyDrawSystem.Envelopes.Item(i).Accessories.Count - 1
                            PurgeModelData(selHyDrawSystem.Envelopes.Item(i).Accessories.Item(j).ModelData)
                        Next
                        oSymbolProperty.SaveEnvelopeAccessories(oBBKRef, selHyDrawSystem.Envelopes.Item(i).Accessories)
                    End If
                End If

                Counter += 1
                ProgressBarUpdate.Value = (Counter / TotalItems) * 100
                ProgressBarUpdate.Refresh()

            Next

            ' Connections and ports have no model data of their own here, so they are touched only
            ' when component accessories are included.
            If IncludeCompAccessories Then
                For i As Integer = 0 To selHyDrawSystem.Connections.Count - 1
                    Dim oObjID As ObjectId = acdoc.Database.GetObjectId(False, New Handle(CLng(selHyDrawSystem.Connections.Item(i).Symbol.ShapeID)), 0)
                    Dim oBBKRef As Entity = acTrans.GetObject(oObjID, OpenMode.ForWrite, False)
                    If selHyDrawSystem.Connections.Item(i).Accessories.Count > 0 Then
                        For j = 0 To selHyDrawSystem.Connections.Item(i).Accessories.Count - 1
                            PurgeModelData(selHyDrawSystem.Connections.Item(i).Accessories.Item(j).ModelData)
                        Next
                        oSymbolProperty.SaveAccessories(oBBKRef, selHyDrawSystem.Connections.Item(i).Accessories)
                    End If
                    Counter += 1
                    ProgressBarUpdate.Value = (Counter / TotalItems) * 100
                    ProgressBarUpdate.Refresh()
                Next

                For i As Integer = 0 To selHyDrawSystem.Ports.Count - 1
                    Dim oObjID As ObjectId = acdoc.Database.GetObjectId(False, New Handle(CLng(selHyDrawSystem.Ports.Item(i).Symbol.ShapeID)), 0)
                    Dim oBBKRef As BlockReference = acTrans.GetObject(oObjID, OpenMode.ForWrite, False)
                    If selHyDrawSystem.Ports.Item(i).Accessories.Count > 0 Then
                        For j = 0 To selHyDrawSystem.Ports.Item(i).Accessories.Count - 1
                            PurgeModelData(selHyDrawSystem.Ports.Item(i).Accessories.Item(j).ModelData)
                        Next
                        oSymbolProperty.SaveAccessories(oBBKRef, selHyDrawSystem.Ports.Item(i).Accessories)
                    End If
                    Counter += 1
                    ProgressBarUpdate.Value = (Counter / TotalItems) * 100
                    ProgressBarUpdate.Refresh()
                Next
            End If

            If IncludeSystemAccessories Then
                If selHyDrawSystem.Accessories.Count > 0 Then
                    For j = 0 To selHyDrawSystem.Accessories.Count - 1
                        PurgeModelData(selHyDrawSystem.Accessories.Item(j).ModelData)
                        Counter += 1
                        ProgressBarUpdate.Value = (Counter / TotalItems) * 100
                        ProgressBarUpdate.Refresh()
                    Next
                    ' System accessories are not tied to one entity, so they are saved in a single
                    ' call after all are blanked.
                    oSymbolProperty.SaveSystemAccessory(selHyDrawSystem.Accessories)
                End If
            End If

            ' Aborting drops every write made in this run, so a cancel part-way leaves nothing
            ' half purged.
            If UpdateCanceled = True Then
                acTrans.Abort()
                Exit Sub
            Else
                acTrans.Commit()
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
            ' Rethrown after the abort so ButtOK_Click shows the error and keeps the form open.
            Throw
        Finally
            docLock.Dispose()
            acTrans.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Sets to an empty string the value of each property in the model data that is checked in
    ''' ChkProperties. It checks the cancel flag before starting and before each property, and stops
    ''' early when the flag is set.
    ''' </summary>
    Private Sub PurgeModelData(ByRef hydModelData As ModelData)

        CallDoEvents()

        If UpdateCanceled = True Then
            Exit Sub
        End If

        For Each oPropertySpec As PropertySpec In hydModelData

            CallDoEvents()
            If UpdateCanceled = True Then
                Exit For
            End If
            If IsPropertySelectedToUpdate(oPropertySpec.InternalName) Then
                ' The value is changed through a lookup by name on the same model data, so the
                ' caller's object holds the blanked values.
                hydModelData.Item(oPropertySpec.InternalName).Value = String.Empty
            End If

        Next

    End Sub

    ''' <summary>
    ''' Replaces the checked property values of each read item with values from the library for its
    ''' model code, then writes them back in one write transaction under a document lock. One
    ''' ComponentData serves every lookup and is disposed on both the success and error paths. A
    ''' cancel aborts the transaction, leaving the drawing as it was.
    ''' </summary>
    Private Sub RefreshProperties()

        'Declare variables and assign values to them
        Dim ocomponentdata As HyDrawCAD_DataInterface.ComponentData = New HyDrawCAD_DataInterface.ComponentData()

        ' The drawing unit is passed to each library lookup, so the values fetched match this
        ' drawing.
        Dim CurUnit As Settings.EnumUnitType = CUtility.ReadData(acdoc).DrawingUnit

        Dim Counter As Integer
        Dim TotalItems As Integer
        Counter = 0
        TotalItems = selHyDrawSystem.Components.Count + selHyDrawSystem.Ports.Count + selHyDrawSystem.Connections.Count + selHyDrawSystem.Envelopes.Count + selHyDrawSystem.Accessories.Count
        Dim acTrans As Transaction
        acTrans = acdoc.Database.TransactionManager.StartTransaction()
        Dim docLock As DocumentLock = acdoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Dim Id As ObjectId
            For i As Integer = 0 To selHyDrawSystem.Components.Count - 1
                ' Components whose type reads NONE are skipped and not counted in the progress.
                If Not selHyDrawSystem.Components.Item(i).ComponentType.ToString().ToUpperInvariant() = "NONE" Then
                    ' ShapeID holds the entity handle, converted here to an ObjectId so the block
                    ' can be opened for write.
                    Dim oObjID As ObjectId = acdoc.Database.GetObjectId(False, New Handle(CLng(selHyDrawSystem.Components.Item(i).Symbol.ShapeID)), 0)
                    Dim oBBKRef As BlockReference = acTrans.GetObject(oObjID, OpenMode.ForWrite, False)
                    If IncludeComponents = True Or IncludeSubItems Then
                        'Refresh attributes from library
                        RefreshModelData(selHyDrawSystem.Components.Item(i).ModelData, ocomponentdata, CurUnit)
                        'save attributes to drawing component symbol
                        oSymbolProperty.SaveModelProperties(oBBKRef, selHyDrawSystem.Components.Item(i).ModelData)
                        'save Display Propety values
                        oSymbolProperty.UpdateAllDisplayPropertyValue(selHyDrawSystem.Components.Item(i), oBBKRef.ObjectId)
                    End If

                    If IncludeCompAccessories Then
                        If selHyDrawSystem.Components.Item(i).Accessories.Count > 0 Then
                            For j = 0 To selHyDrawSystem.Components.Item(i).Accessories.Count - 1
                                'Refresh attributes from library
                                RefreshModelData(selHyDrawSystem.Components.Item(i).Accessories.Item(j).ModelData, ocomponentdata, CurUnit)
                            Next
                            oSymbolProperty.SaveAccessories(oBBKRef, selHyDrawSystem.Components.Item(i).Accessories)
                        End If
                    End If

                    Counter += 1
                    ProgressBarUpdate.Value = (Counter / TotalItems) * 100
                    ProgressBarUpdate.Refresh()
                End If

            Next

            ' Envelopes are opened only if at least one of the three flags that affect them is
            ' set; they do not advance the progress counter.
            If IncludeCompAccessories Or IncludeComponents Or IncludeSubItems Then
                For i As Integer = 0 To selHyDrawSystem.Envelopes.Count - 1

                    Dim oObjID As ObjectId = acdoc.Database.GetObjectId(False, New Handle(CLng(selHyDrawSystem.Envelopes.Item(i).Symbol.ShapeID)), 0)
                    Dim oBBKRef As Entity = acTrans.GetObject(oObjID, OpenMode.ForWrite, False)
                    If IncludeComponents = True Or IncludeSubItems Then
                        'Refresh attributes from library
                        RefreshModelData(selHyDrawSystem.Envelopes.Item(i).ModelData, ocomponentdata, CurUnit)
                        oSymbolProperty.SaveEnvelopeModelProperties(oBBKRef, selHyDrawSystem.Envelopes.Item(i).ModelData)
                    End If
                    ' AndAlso keeps the accessory count from being read when component accessories
                    ' are not included.
                    If IncludeCompAccessories AndAlso selHyDrawSystem.Envelopes.Item(i).Accessories.Count > 0 Then
                        For j = 0 To selHyDrawSystem.Envelopes.Item(i).Accessories.Count - 1
                            'Refresh attributes from library
                            RefreshModelData(selHyDrawSystem.Envelopes.Item(i).Accessories.Item(j).ModelData, ocomponentdata, CurUnit)
                        Next

                        oSymbolProperty.SaveEnvelopeAccessories(oBBKRef, selHyDrawSystem.Envelopes.Item(i).Accessories)
                    End If
                Next
            End If

            ' Connections and ports are updated only for their accessories.
            If IncludeCompAccessories Then
                For i As Integer = 0 To selHyDrawSystem.Connections.Count - 1
                    Dim oObjID As ObjectId = acdoc.Database.GetObjectId(False, New Handle(CLng(selHyDrawSystem.Connections.Item(i).Symbol.ShapeID)), 0)
                    Dim oBBKRef As Entity = acTrans.GetObject(oObjID, OpenMode.ForWrite, False)
                    If selHyDrawSystem.Connections.Item(i).Accessories.Count > 0 Then
                        For j = 0 To selHyDrawSystem.Connections.Item(i).Accessories.Count - 1
                            'Refresh attributes from library
                            RefreshModelData(selHyDrawSystem.Connections.Item(i).Accessories.Item(j).ModelData, ocomponentdata, CurUnit)
                        Next

                        oSymbolProperty.SaveAccessories(oBBKRef, selHyDrawSystem.Connections.Item(i).Accessories)
                    End If
                    Counter += 1
                    ProgressBarUpdate.Value = (Counter / TotalItems) * 100
                    ProgressBarUpdate.Refresh()
                Next

                For i As Integer = 0 To selHyDrawSystem.Ports.Count - 1
                    Dim oObjID As ObjectId = acdoc.Database.GetObjectId(False, New Handle(CLng(selHyDrawSystem.Ports.Item(i).Symbol.ShapeID)), 0)
                    Dim oBBKRef As BlockReference = acTrans.GetObject(oObjID, OpenMode.ForWrite, False)
                    If selHyDrawSystem.Ports.Item(i).Accessories.Count > 0 Then
                        For j = 0 To selHyDrawSystem.Ports.Item(i).Accessories.Count - 1
                            'Refresh attributes from library
                            RefreshModelData(selHyDrawSystem.Ports.Item(i).Accessories.Item(j).ModelData, ocomponentdata, CurUnit)
                        Next
                        oSymbolProperty.SaveAccessories(oBBKRef, selHyDrawSystem.Ports.Item(i).Accessories)
                    End If
                    Counter += 1
                    ProgressBarUpdate.Value = (Counter / TotalItems) * 100
                    ProgressBarUpdate.Refresh()
                Next
            End If

            ' Each system accessory advances the progress bar, and all of them are saved in one
            ' call after the loop.
            If IncludeSystemAccessories Then
                If selHyDrawSystem.Accessories.Count > 0 Then
                    For j = 0 To selHyDrawSystem.Accessories.Count - 1
                        'Refresh attributes from library
                        RefreshModelData(selHyDrawSystem.Accessories.Item(j).ModelData, ocomponentdata, CurUnit)
                        Counter += 1
                        ProgressBarUpdate.Value = (Counter / TotalItems) * 100
                        ProgressBarUpdate.Refresh()
                    Next
                    oSymbolProperty.SaveSystemAccessory(selHyDrawSystem.Accessories)
                End If
            End If

            ' Aborting on cancel drops every change of this run, so the drawing is not left half
            ' refreshed.
            If UpdateCanceled = True Then
                acTrans.Abort()
            Else
                acTrans.Commit()
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
            ' Disposed here because the Throw skips the disposal that follows the Try block.
            ocomponentdata.Dispose()
            Throw
        Finally
            docLock.Dispose()
            acTrans.Dispose()
        End Try

        ocomponentdata.Dispose()
        ocomponentdata = Nothing

    End Sub


    ''' <summary>
    ''' Looks up the item's ModelCode in the library and copies each returned value into the item's
    ''' model data when that value is not empty, its property is checked in ChkProperties, and the
    ''' model data already has a property with that name. Empty model codes are skipped, and a code
    ''' with no library properties is recorded for the report shown after the run.
    ''' </summary>
    Private Sub RefreshModelData(ByRef hydModelData As ModelData, ByVal oDataInterface As HyDrawCAD_DataInterface.ComponentData, ByVal CurUnit As Settings.EnumUnitType)

        CallDoEvents()

        If UpdateCanceled = True Then
            Exit Sub
        End If

        ' Assumes every model data passed in has a ModelCode entry.
        Dim sModelCode As String = hydModelData.Item("ModelCode").Value

        Dim CompProperties As HyDrawSystem.Properties
        Dim oPropertySpec As PropertySpec

        If sModelCode <> String.Empty Then

            CompProperties = oDataInterface.GetModelProperties(sModelCode, CurUnit)

            If CompProperties.Count > 0 Then

                For Each oPropertySpec In CompProperties

                    CallDoEvents()

                    If UpdateCanceled = True Then
                        Exit For
                    End If

                    ' An empty library value never overwrites the drawing, so refreshing cannot
                    ' blank a property; only purge does that.
                    If oPropertySpec.Value <> String.Empty And IsPropertySelectedToUpdate(oPropertySpec.InternalName) Then
                        If hydModelData.PropertyExists(oPropertySpec.InternalName) = True Then
                            hydModelData.Item(oPropertySpec.InternalName).Value = oPropertySpec.Value
                        End If
                    End If

                Next

            ElseIf Not ModelsMissingInLibrary.Contains("Key" + sModelCode) Then
                ' The "Key" prefix makes the code the collection key, so a model met many times is
                ' reported once; for example two accessories with the same missing code add a
                ' single entry.
                ModelsMissingInLibrary.Add(sModelCode, "Key" + sModelCode)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Linear search of the checked items by InternalName; called for every property of every item
    ''' during a refresh or purge.
    ''' </summary>
    Public Function IsPropertySelectedToUpdate(ByVal InternalName As String) As Boolean

        Dim CheckedProperty As PropertySpec
        For Each CheckedProperty In ChkProperties.CheckedItems
            If CheckedProperty.InternalName = InternalName Then
                Return True
            End If
        Next
        Return False

    End Function

#End Region

#Region " Private Sub's & Functions "

    ''' <summary>
    ''' ItemCheck fires before the check state changes, so CheckedItems still holds the old count.
    ''' With two or more already checked, OK stays enabled whatever changes; with one or none, OK
    ''' follows the new state of the item being toggled.
    ''' </summary>
    Private Sub CheckedListBox1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ChkProperties.ItemCheck

        If ChkProperties.CheckedItems.Count > 1 Then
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

    Private Sub butUpdateOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butUpdateOK.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns to the selection panel and re-enables its buttons; pressing Next again re-reads the
    ''' drawing and rebuilds the list.
    ''' </summary>
    Private Sub butBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBack.Click

        PanelRefreshProperties.Visible = False
        PanelSelection.Visible = True
        Me.Width = PanelSelection.Width + ChangeDimValueAccordingToDPI(10, Me)
        Me.Height = PanelSelection.Height + ChangeDimValueAccordingToDPI(40, Me)
        ButtSelectCancel.Enabled = True
        ButtSelectNext.Enabled = True
        lblStatus.Visible = False

    End Sub

    ''' <summary>
    ''' Pumps the message queue so the progress bar repaints and a click on buttCancelUpdate is
    ''' handled while the update loops run; this is the only way UpdateCanceled can change mid-run.
    ''' </summary>
    Private Sub CallDoEvents()

        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Next stays enabled while any of the four boxes is checked.
    ''' </summary>
    Private Sub chkComponents_CheckedChanged(sender As Object, e As EventArgs) Handles chkComponents.CheckedChanged, chkSystemAccessories.CheckedChanged, chkCompAccessories.CheckedChanged, chkSubSystems.CheckedChanged
        If chkComponents.Checked Or chkCompAccessories.Checked Or chkSystemAccessories.Checked Or chkSubSystems.Checked Then
            ButtSelectNext.Enabled = True
        Else
            ButtSelectNext.Enabled = False
        End If
    End Sub

#End Region

    Private Sub frmRereshProperties_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        CUtility.GetFormLocationAsPerScreen(Me)
    End Sub

    Private Sub PanelPurgeProperties_Paint(sender As Object, e As PaintEventArgs)

    End Sub


End Class
