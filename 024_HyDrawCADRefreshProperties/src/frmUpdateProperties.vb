Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices
''' <summary>
''' Switches between its stages by collapsing one half of SplitContainerUpdateProp and docking the
''' panel of the other half to fill it. While an update runs, PanelUpdate is shown in place of
''' PanelProperties.
''' </summary>
Public Class frmUpdateProperties
    Enum SelectionType
        AllPages = 1
        ActivePage = 2
        ActiveSelection = 3
    End Enum

    ''' <summary>
    ''' Reads and writes symbol data for acDoc. It is recreated on every pass through
    ''' ButtSelectNext_Click and set to Nothing when ButtUpdate_Click finishes, so a second update
    ''' must first go back through the selection stage.
    ''' </summary>
    Private oSymbolProperty As HyDrawCAD_InsertSymbol.SymbolProperty
    Private acDoc As Autodesk.AutoCAD.ApplicationServices.Document
    ''' <summary>
    ''' These five Include flags, together with IncludeSubItems, decide which items ReadDrawing
    ''' collects and which loops of UpdateProperty do any work. They are set either by the second
    ''' constructor or from the check boxes in ButtSelectNext_Click.
    ''' </summary>
    Private IncludeSystemAccessories As Boolean = False
    Private IncludeCompAccessories As Boolean = False
    Private IncludeComponents As Boolean = False
    Private IncludePorts As Boolean = False
    Private IncludeConnLines As Boolean = False
    ''' <summary>
    ''' In-memory model of the selection. ButtSelectNext_Click and ReadDrawing rebuild it,
    ''' UpdateProperty consumes it, and ButtUpdate_Click releases it.
    ''' </summary>
    Private selHyDrawSystem As HyDrawSystem.HyDSystem
    ''' <summary>
    ''' Set by ButCancelUpdate. The update loops read it after each DoEvents call, and when it is
    ''' True UpdateProperty aborts its transaction instead of committing.
    ''' </summary>
    Private UpdateCanceled As Boolean = False

    ''' <summary>
    ''' Result lists for the error log. Every entry is added with the key "Key" plus its name, so
    ''' the Contains checks stop duplicates, while the stored item is the bare name that PopulateLog
    ''' prints.
    ''' </summary>
    Private ComponentMissingInLibrary As Collection
    Private ComponentUnusedModelProp As Collection
    Private ComponentUnusedDesignProp As Collection
    Private ComponentDataTypeChanged As Collection
    Const SelectedColor As Integer = 6936057

    ''' <summary>
    ''' Error log dialog, created once per form; PopulateLog clears and refills it before each
    ''' showing.
    ''' </summary>
    Private ErrorLog As FErrorLog
    ''' <summary>
    ''' When True, stops the blinking loop in BackgroundWorker1_DoWork. It is set by the log button
    ''' and by FormClosing, and reset to False before the worker is started.
    ''' </summary>
    Private Logviewd As Boolean = False
    ''' <summary>
    ''' True after a completed update and False again after butBack_Click.
    ''' </summary>
    Private IsUpdateCompleted As Boolean = False

    'Added to store selected symbols\items and count in it.
    'If no item is selected, then the count is 0
    Private SelectedSymbolsID As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
    'Added to indicate if items are selected.
    Private ItemsSelected As Boolean = False

    'Added for localization
    Private Shared resManager As RenneRo.ResManager

    ''' <summary>
    ''' When True, ReadDrawing also reads the entities inside each selected sub system block
    ''' definition, and UpdateProperty refreshes components even with IncludeComponents off.
    ''' </summary>
    Private IncludeSubItems As Boolean = False
    ''' <summary>
    ''' Key of the Xrecord in an entity's extension dictionary, and also the registered application
    ''' name written at the head of its buffer; strXDataEnvAppName takes its place for envelopes.
    ''' </summary>
    Private strXDataAppName As String = "VESTHyDraw"
    Private strXDataEnvAppName As String = "VESTHyDrawEnv"

#Region " Constructors "

    ''' <summary>
    ''' Used when the dialog shows its own selection options. ItemsSelected stays False, so the
    ''' check boxes decide the Include flags when Next is pressed.
    ''' </summary>
    Public Sub New(ByVal SymbolsID As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' The document is captured once, so the form keeps working on the drawing that was active
        ' when it was created, even if another drawing becomes active later.
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        oSymbolProperty = New HyDrawCAD_InsertSymbol.SymbolProperty(acDoc)
        SelectedSymbolsID = SymbolsID
        'Add any initialization after the InitializeComponent() call.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)

        ' The same log dialog instance is reused for every showing during the life of the form.
        ErrorLog = New FErrorLog
    End Sub

    'Added new constructor which is used for updating items from context menu on symbol
    Public Sub New(ByVal SymbolsID As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection, ByVal UpdateComponents As Boolean, ByVal UpdateExternalPorts As Boolean, ByVal UpdateConnections As Boolean, _
                   ByVal UpdateCompAccessories As Boolean, ByVal UpdateSystemAccessories As Boolean, ByVal UpdateSubItems As Boolean)
        ' Used from the symbol context menu. The update options arrive as arguments and
        ' ItemsSelected is set, so Load goes straight on to read the drawing and show the property
        ' options without using the selection check boxes.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()
        SelectedSymbolsID = SymbolsID
        IncludeComponents = UpdateComponents
        IncludePorts = UpdateExternalPorts
        IncludeConnLines = UpdateConnections
        IncludeCompAccessories = UpdateCompAccessories
        IncludeSystemAccessories = UpdateSystemAccessories

        IncludeSubItems = UpdateSubItems


        'Set a flag which indicate to items are selected.
        ItemsSelected = True

        ' Same document capture and symbol reader setup as the first constructor; the reader is
        ' replaced again when ButtSelectNext_Click runs.
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        oSymbolProperty = New HyDrawCAD_InsertSymbol.SymbolProperty(acDoc)
        'Add any initialization after the InitializeComponent() call.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)

        ErrorLog = New FErrorLog
    End Sub

    ''' <summary>
    ''' Shared, so one call serves every instance of the form. Both constructors, the message boxes
    ''' and PopulateLog read their strings through it.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As RenneRo.ResManager)

        resManager = oResourceManager

    End Sub

#End Region

#Region " Selection "

    ''' <summary>
    ''' Sizes are given in 96-DPI pixels and then scaled. At 144 DPI the width 351 becomes 526.5,
    ''' and assigning that Double to the Integer Width rounds half to even, giving 526.
    ''' </summary>
    Private Sub frmUpdateProperties_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Size form to screen
        Me.Width = ChangeDimValueAccordingToDPI(351, Me)
        Me.Height = ChangeDimValueAccordingToDPI(225, Me)

        ' Starts on the selection half; the property half stays collapsed until
        ' ButtSelectNext_Click has read the drawing.
        SplitContainerUpdateProp.Panel2Collapsed = True
        SplitContainerUpdateProp.Panel1Collapsed = False
        PanelSelection.Dock = DockStyle.Fill

        'Trigger the next\selection button click event, if items are selected. 
        If ItemsSelected = True Then
            ' Forms built from the context menu skip the selection step by calling the Next
            ' handler directly, which reads the drawing and shows the property options.
            ButtSelectNext_Click(ButtSelectNext, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Sets up the second stage: Enter now triggers ButtUpdate and Escape triggers ButtCancel. The
    ''' Include flags are then fixed and the drawing is read into a new model before the property
    ''' options are shown.
    ''' </summary>
    Private Sub ButtSelectNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtSelectNext.Click
        AcceptButton = ButtUpdate
        CancelButton = ButtCancel

        lblStatus.Visible = True
        ' Lets the status label paint before the synchronous drawing read blocks the message loop.
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()

        'If item are selected outside the dialog bec it is called from contex menu, then 
        'settings are already taken. So do not read the settings from dialog.
        If ItemsSelected = False Then
            ' Each flag mirrors its check box, so flags left from an earlier pass are overwritten
            ' every time the user comes back through butBack_Click.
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

            If chkExternalPorts.Checked Then
                IncludePorts = True
            Else
                IncludePorts = False
            End If

            If ChkConnLines.Checked Then
                IncludeConnLines = True
            Else
                IncludeConnLines = False
            End If

            If chkSubSystems.Checked Then
                IncludeSubItems = True
            Else
                IncludeSubItems = False
            End If
        End If

        ' Discards the model and reader of any earlier pass, so a repeated Next never adds items
        ' to an old list.
        If Not selHyDrawSystem Is Nothing Then
            selHyDrawSystem = Nothing
        End If
        If Not oSymbolProperty Is Nothing Then
            oSymbolProperty = Nothing
        End If
        selHyDrawSystem = New HyDrawSystem.HyDSystem
        ' The new reader is bound to acDoc, the document captured at construction.
        oSymbolProperty = New HyDrawCAD_InsertSymbol.SymbolProperty(acDoc)

        'Read the drawing
        ReadDrawing()

        ' The form moves to the property stage even if ReadDrawing failed. In that case the model
        ' is empty and UpdateProperty touches no entity.
        lblStatus.Visible = False
        SplitContainerUpdateProp.Panel2Collapsed = False
        SplitContainerUpdateProp.Panel1Collapsed = True
        PanelProperties.Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' Sorts each selected entity into one list of selHyDrawSystem, testing in a fixed order: sub
    ''' system block first, then symbol (as port, envelope or component), then polyline (as
    ''' connection). Entities that match none of these are skipped. An empty selection returns at
    ''' once and leaves the model empty.
    ''' </summary>
    Private Sub ReadDrawing()
        If SelectedSymbolsID.Count = 0 Then
            Exit Sub
        End If
        ' One transaction serves every read. It is committed only after all items, and the system
        ' accessories, have been read.
        Dim trans As Autodesk.AutoCAD.DatabaseServices.Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try
            For Each Selitem As Autodesk.AutoCAD.DatabaseServices.ObjectId In SelectedSymbolsID
                Dim oEnt As Autodesk.AutoCAD.DatabaseServices.Entity = trans.GetObject(Selitem, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                ' The sub system test comes before IsValidSymbol, so a block that passes both is
                ' stored only as a component, and its contents can be read below.
                If oSymbolProperty.IsValidSubSystem(oEnt) Then
                    'Read the data for this sub system block
                    Dim oBlockRef As Autodesk.AutoCAD.DatabaseServices.BlockReference = oEnt
                    Dim oComponent As New HyDrawSystem.Component
                    oComponent = New HyDrawSystem.Component
                    oSymbolProperty.ReadData(oEnt, oComponent)
                    selHyDrawSystem.Components.Add(oComponent)
                    ' Nested entities go into the same lists as top-level ones, so UpdateProperty
                    ' handles them alike. Only one level is read: entities inside the definition
                    ' are not tested with IsValidSubSystem or descended into.
                    If IncludeSubItems = True Then
                        'Read the components data
                        Dim oBlkTblRcrd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = trans.GetObject(oBlockRef.BlockTableRecord, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                        ' Iterating the block table record yields the ObjectIds of the entities in
                        ' the block definition.
                        For Each blkid As Autodesk.AutoCAD.DatabaseServices.ObjectId In oBlkTblRcrd
                            Dim oEnt1 As Autodesk.AutoCAD.DatabaseServices.Entity = trans.GetObject(blkid, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                            If oSymbolProperty.IsValidSymbol(oEnt1) Then
                                'Validate that entity is a part of the HyDraw system.
                                If oSymbolProperty.IsPortSymbol(oEnt1) Then
                                    Dim oPort As New HyDrawSystem.Port
                                    oSymbolProperty.ReadData(oEnt1, oPort)
                                    selHyDrawSystem.Ports.Add(oPort)
                                ElseIf oSymbolProperty.IsEnvelope(oEnt1) Then
                                    Dim oEnvelope As New HyDrawSystem.Envelope
                                    oSymbolProperty.ReadData(oEnt1, oEnvelope)
                                    selHyDrawSystem.Envelopes.Add(oEnvelope)
                                Else
                                    Dim oComp As New HyDrawSystem.Component
                                    oSymbolProperty.ReadData(oEnt1, oComp)
                                    selHyDrawSystem.Components.Add(oComp)
                                End If
                            ElseIf TypeOf oEnt1 Is Autodesk.AutoCAD.DatabaseServices.Polyline Then
                                Dim oConnLine As New HyDrawSystem.Connection
                                oSymbolProperty.ReadData(oEnt1, oConnLine)
                                selHyDrawSystem.Connections.Add(oConnLine)
                            End If
                        Next
                    End If
                ElseIf oSymbolProperty.IsValidSymbol(oEnt) Then

                    'Validate that entity is a part of the HyDraw system.
                    If oSymbolProperty.IsPortSymbol(oEnt) Then
                        Dim oPort As New HyDrawSystem.Port
                        oSymbolProperty.ReadData(oEnt, oPort)
                        selHyDrawSystem.Ports.Add(oPort)
                    ElseIf oSymbolProperty.IsEnvelope(oEnt) Then
                        Dim oEnvelope As New HyDrawSystem.Envelope
                        oSymbolProperty.ReadData(oEnt, oEnvelope)
                        selHyDrawSystem.Envelopes.Add(oEnvelope)
                    Else
                        Dim oComp As New HyDrawSystem.Component
                        oComp = New HyDrawSystem.Component
                        oSymbolProperty.ReadData(oEnt, oComp)
                        selHyDrawSystem.Components.Add(oComp)
                    End If
                ElseIf TypeOf oEnt Is Autodesk.AutoCAD.DatabaseServices.Polyline Then
                    Dim oConnLine As New HyDrawSystem.Connection
                    oSymbolProperty.ReadData(oEnt, oConnLine)
                    selHyDrawSystem.Connections.Add(oConnLine)
                End If
            Next
            ' System accessories belong to the drawing rather than to a selected entity. They are
            ' read once after the loop, inside the same transaction.
            If IncludeSystemAccessories = True Then
                oSymbolProperty.ReadSystemAccessory(selHyDrawSystem)
            End If
            trans.Commit()
        Catch ex As System.Exception
            ' A failure discards the items read so far and is reported.
            trans.Abort()
            selHyDrawSystem = New HyDrawSystem.HyDSystem
            MsgBox(resManager.GetString("FollowingErrorOccurredWhileUpdatingTheDrawing") + Environment.NewLine + ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        Finally
            ' Runs on both paths; after Commit or Abort it only releases the transaction.
            trans.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' ButtCancel is the Escape button of both the property stage and the result stage, so Escape
    ''' closes the form from either one.
    ''' </summary>
    Private Sub ButtCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only raises the flag. The running loop notices it at its next DoEvents check, so a few more
    ''' items may be processed before the transaction is aborted.
    ''' </summary>
    Private Sub ButtUpdateCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCancelUpdate.Click
        UpdateCanceled = True
    End Sub

    ''' <summary>
    ''' Closes from the selection stage, before anything has been read.
    ''' </summary>
    Private Sub ButtSelectCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtSelectCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Scales a size given at 96 DPI to the form's horizontal DPI. At 120 DPI the factor is 1.25,
    ''' so 225 becomes 281.25. With no form, the value is returned as given. If an exception is
    ''' raised, the empty Catch leaves the result at 0, the default of Double.
    ''' </summary>
    Public Shared Function ChangeDimValueAccordingToDPI(ByVal Value As Double, ByVal CurrentForm As System.Windows.Forms.Form) As Double
        Try
            Dim DvalueByScreenScaling As Double
            If Not CurrentForm Is Nothing Then
                ' The Graphics object is needed only for DpiX and is disposed right after use.
                Dim g As Graphics = CurrentForm.CreateGraphics()
                'Required factor depending on DPI.
                'Standard Dpi size is 96
                Dim fDpiFactor As Double = (g.DpiX / 96)
                DvalueByScreenScaling = Value * fDpiFactor
                g.Dispose()
            Else
                DvalueByScreenScaling = Value
            End If
            ChangeDimValueAccordingToDPI = DvalueByScreenScaling
        Catch ex As Exception
        End Try

    End Function

#End Region

#Region " Update Properties "
    ''' <summary>
    ''' Drives the update stage. It swaps in the progress panel, resets the log lists, runs
    ''' UpdateProperty and refreshes the manager's cached system and part list. It then either
    ''' closes or stays open with a blinking log button when library entries were missing.
    ''' </summary>
    Private Sub ButtUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtUpdate.Click
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()

        Try

            'Update Properties in Drawing
            PanelProperties.Visible = False
            ' PanelUpdate takes the place of the hidden property options in the same area of the
            ' form.
            PanelUpdate.Top = PanelSelectProp.Top
            PanelUpdate.Location = PanelSelectProp.Location
            PanelUpdate.Visible = True
            PanelUpdate.Dock = DockStyle.Fill
            ' Smaller 350 by 160 layout for the progress panel, scaled for DPI as in Load.
            Me.Height = ChangeDimValueAccordingToDPI(160, Me)
            Me.Width = ChangeDimValueAccordingToDPI(350, Me)
            lblUpdate.Text = resManager.GetString("UpdatingProperties")

            ' New lists are made for every run, so the log shows only this run. They must exist
            ' before UpdateProperty, because UpdateData and the other helpers add to them without
            ' checking for Nothing.
            ComponentMissingInLibrary = New Collection
            ComponentUnusedModelProp = New Collection
            ComponentUnusedDesignProp = New Collection
            ComponentDataTypeChanged = New Collection
            ' From here on, Enter triggers BtnOK, which closes the form.
            AcceptButton = BtnOK
            CancelButton = ButtCancel
            'Update the properties
            UpdateProperty()

            'Added call to recache the selected symbol if cahce is updated during update of properties.
            HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(SelectedSymbolsID, True)

            'Added call to cache \ Update  partlist table after update of selected component.
            HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdatePartListTableforActiveSystem(selHyDrawSystem, IncludeSystemAccessories)

            ' Blinking starts only when library entries were missing. CancelAsync is sent first,
            ' and the worker is started only when none is still running; Logviewd is cleared so
            ' that its loop can run.
            If ComponentMissingInLibrary.Count > 0 Then
                BackgroundWorker1.CancelAsync()
                If Not BackgroundWorker1.IsBusy Then
                    Logviewd = False
                    BackgroundWorker1.RunWorkerAsync()
                End If
            End If

            ' Both references are released, so this form instance can update again only after
            ' butBack_Click and a fresh Next.
            oSymbolProperty = Nothing
            selHyDrawSystem = Nothing
            lblUpdate.Text = resManager.GetString("UpdateCompleted")
            IsUpdateCompleted = True
            ' When entries were missing, the form stays open on the result panel so the log can be
            ' opened; otherwise it closes at once.
            If ComponentMissingInLibrary.Count = 0 Then
                Me.Close()
            End If
        Catch ex As Exception
            ' Exceptions rethrown by UpdateProperty end up here after its transaction has been
            ' aborted, so the drawing keeps its previous data. The cache and part list calls that
            ' follow UpdateProperty are skipped.
            MsgBox(resManager.GetString("FollowingErrorOccurredWhileUpdatingTheDrawing") + Environment.NewLine + ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the chosen updates to every item of selHyDrawSystem in this order: components,
    ''' envelopes, ports, connections, then system accessories. All writes share one transaction, so
    ''' they are committed together, or aborted together on cancel or on any exception. Each item is
    ''' found again through the handle held in its Symbol.ShapeID and opened for write.
    ''' </summary>
    Private Sub UpdateProperty()
        'Update the properties
        Dim ApplicationID As Integer
        ' One library reader serves components, envelopes and every accessory. It is disposed only
        ' after the transaction block ends normally.
        Dim oCompData As New HyDrawCAD_DataInterface.ComponentData
        Dim oUnit As HyDrawCAD2021_Utility.Settings = HyDrawCAD2021_Utility.CUtility.ReadData(acDoc)
        ' The drawing's unit setting selects the unit variant of every library property list
        ' fetched below.
        Dim UnitType As HyDrawCAD2021_Utility.Settings.EnumUnitType = oUnit.DrawingUnit
        Dim iTempSize As Double = oUnit.DisplayTextSizeMM
        Dim iTempSizeIN As Double = oUnit.DisplayTextSizeIN * 1.2
        Dim iCntr As Integer
        oUnit = Nothing
        iCntr = 0
        ' Define the variable with total count of items
        Dim TotalItemCount As Integer = selHyDrawSystem.Components.Count + selHyDrawSystem.Ports.Count _
           + selHyDrawSystem.Connections.Count + selHyDrawSystem.Accessories.Count + selHyDrawSystem.Envelopes.Count

        ' Declare the variables
        Dim oGenData As New HyDrawCAD_DataInterface.HyDrawGenData
        ' The document is locked for writing because entities are opened ForWrite from form event
        ' code. The Finally releases the lock before disposing the transaction.
        Dim oDBTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Dim acDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try

            ' Name of the application whose ID is held in ApplicationID. It is shared by all four
            ' loops, so GetApplicationID runs only when the application changes: components of
            ' applications A, A, B cause two lookups, not three.
            Dim strCurCompType As String = ""

            'Added code for update of selected component\envelope
            'First get all the symbol on the layout and update its property
            For i As Integer = 0 To selHyDrawSystem.Components.Count - 1
                ' Components whose type is NONE are skipped entirely, including the progress
                ' counter, so the bar can stop short of 100 when such items are present.
                If selHyDrawSystem.Components(i).ComponentType.ToString.ToUpperInvariant <> "NONE" Then
                    Dim vShapeID As Autodesk.AutoCAD.DatabaseServices.ObjectId = acDoc.Database.GetObjectId(False, New Autodesk.AutoCAD.DatabaseServices.Handle(selHyDrawSystem.Components(i).Symbol.ShapeID), 0)
                    Dim oEnt As Autodesk.AutoCAD.DatabaseServices.BlockReference = oDBTrans.GetObject(vShapeID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    ' Components are refreshed when either IncludeComponents or IncludeSubItems is
                    ' set, so sub system contents are updated even with the component option off.
                    If IncludeComponents Or IncludeSubItems Then
                        If strCurCompType <> selHyDrawSystem.Components(i).Application Then
                            strCurCompType = selHyDrawSystem.Components(i).Application
                            ApplicationID = oGenData.GetApplicationID(strCurCompType)
                        End If

                        'First we get the component type from the symbol block reference
                        Dim CompType As String = oSymbolProperty.GetComponentType(oEnt)
                        ' A type ID above 0 means the library knows this type. Otherwise the type
                        ' is only recorded as missing, and its properties, display format and
                        ' component code stay as they are.
                        Dim CompTypeID As Integer = oCompData.GetCompTypeIDFromCompType(CompType, ApplicationID)
                        If CompTypeID > 0 Then
                            'Get the port properties from database
                            Dim PortProp As HyDrawSystem.Properties = oCompData.GetPropertiesInsertSymbolByID(CompTypeID, ApplicationID, UnitType, "")
                            Dim PortDesignProp As HyDrawSystem.Properties = oCompData.GetComponentDesignPropertiesInsertSymbolByID(CompTypeID, ApplicationID, UnitType)
                            ' UpdateData changes ModelData and DesignData only in memory. The two
                            ' Save calls that follow are what write them to the block, so they
                            ' must stay after it.
                            UpdateData(selHyDrawSystem.Components(i), CompType, PortProp, PortDesignProp, UnitType, oEnt, oSymbolProperty)

                            oSymbolProperty.SaveModelProperties(oEnt, selHyDrawSystem.Components(i).ModelData)
                            oSymbolProperty.SaveDesignProperties(oEnt, selHyDrawSystem.Components(i).DesignData)

                            ' Update the display format for the new element
                            Dim dtCompDispProp As DataTable = oCompData.GetComponentDisplayProperties(CompTypeID)

                            ' The three check boxes decide whether display properties on the block
                            ' are added, redefined or deleted, matching the options applied to the
                            ' data.
                            oSymbolProperty.RefreshDisplayProperty(oEnt.ObjectId, CompType, dtCompDispProp, ChkAddNewDispProp.Checked, ChkUpdatePropDef.Checked, ChkDelUnUsedProp.Checked)

                            oSymbolProperty.UpdateAllDisplayPropertyValue(selHyDrawSystem.Components(i), oEnt.ObjectId)

                            ' The component code step reads the entity's Xrecord itself rather
                            ' than the in-memory component, and does nothing unless
                            ' ChkUpdateCompCode is checked.
                            UpdateComponentCode(selHyDrawSystem.Components(i), oSymbolProperty, oDBTrans, acDoc, oCompData, "InternalProperties", False)
                        Else
                            ' Keyed by "Key" plus the type, so a type missing on several items is
                            ' listed only once.
                            If Not ComponentMissingInLibrary.Contains(String.Concat("Key", CompType)) Then
                                ComponentMissingInLibrary.Add(CompType, String.Concat("Key", CompType))
                            End If
                        End If
                    End If

                    'added code to update the accessories
                    If IncludeCompAccessories = True Then
                        ' The application of the first accessory gives the ID used for all of this
                        ' item's accessories.
                        If selHyDrawSystem.Components(i).Accessories.Count > 0 Then
                            ApplicationID = oGenData.GetApplicationID(selHyDrawSystem.Components(i).Accessories(0).Application)
                            For Cnt As Integer = 0 To selHyDrawSystem.Components(i).Accessories.Count - 1
                                UpdateAccssoryData(selHyDrawSystem.Components(i).Accessories(Cnt), oCompData, UnitType, ApplicationID)
                            Next
                            ' The accessories' component codes are written to the Xrecord before
                            ' SaveAccessories stores the updated accessory list.
                            UpdateComponentCode(selHyDrawSystem.Components(i), oSymbolProperty, oDBTrans, acDoc, oCompData, "Accessories", False)
                            oSymbolProperty.SaveAccessories(oEnt, selHyDrawSystem.Components(i).Accessories)
                        End If
                    End If
                    iCntr = iCntr + 1
                    Try
                        ' Progress is the share of items done: after 3 of 8 items the value is
                        ' 37.5, stored as 38. Any exception from setting it is ignored, so the bar
                        ' cannot stop the update.
                        ProgressBarUpdate.Value = (iCntr / TotalItemCount) * 100
                    Catch ex As Exception
                    End Try

                    ' Pumping messages here is what lets a click on ButCancelUpdate be processed
                    ' while the loop runs.
                    System.Windows.Forms.Application.DoEvents()
                    System.Windows.Forms.Application.DoEvents()
                End If
            Next

            ' The unused-property lists start empty for the envelope pass, so the log shows only
            ' names gathered from this pass onward.
            ComponentUnusedModelProp = New Collection
            ComponentUnusedDesignProp = New Collection
            ' Envelopes have no NONE check, and each one is counted for progress whether or not an
            ' option applies to it.
            For i As Integer = 0 To selHyDrawSystem.Envelopes.Count - 1
                Dim vShapeID As Autodesk.AutoCAD.DatabaseServices.ObjectId = acDoc.Database.GetObjectId(False, New Autodesk.AutoCAD.DatabaseServices.Handle(selHyDrawSystem.Envelopes(i).Symbol.ShapeID), 0)
                Dim oEnt As Autodesk.AutoCAD.DatabaseServices.Entity = oDBTrans.GetObject(vShapeID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                ' Envelopes follow IncludeComponents only; IncludeSubItems does not reach them.
                If IncludeComponents Then
                    If strCurCompType <> selHyDrawSystem.Envelopes(i).Application Then
                        strCurCompType = selHyDrawSystem.Envelopes(i).Application
                        ApplicationID = oGenData.GetApplicationID(strCurCompType)
                    End If

                    'First we get the component type from the symbol block reference
                    Dim CompType As String = oSymbolProperty.GetComponentType(oEnt)
                    Dim CompTypeID As Integer = oCompData.GetCompTypeIDFromCompType(CompType, ApplicationID)
                    ' An unknown envelope type falls back to the Miscellaneous library type. If
                    ' that also has ID 0, the missing entry is recorded as Miscellaneous rather
                    ' than as the original type: if type X is unknown, CompType becomes
                    ' Miscellaneous and that is the name logged.
                    If CompTypeID = 0 Then
                        CompType = "Miscellaneous"
                        CompTypeID = oCompData.GetCompTypeIDFromCompType(CompType, ApplicationID)
                    End If
                    If CompTypeID > 0 Then
                        'Get the port properties from database
                        Dim PortProp As HyDrawSystem.Properties = oCompData.GetPropertiesInsertSymbolByID(CompTypeID, ApplicationID, UnitType, 34)
                        Dim PortDesignProp As HyDrawSystem.Properties = oCompData.GetComponentDesignPropertiesInsertSymbolByID(CompTypeID, ApplicationID, UnitType)
                        UpdateData(selHyDrawSystem.Envelopes(i), CompType, PortProp, PortDesignProp, UnitType, oEnt, oSymbolProperty)

                        ' Envelopes have their own save calls and, through isEnv being True, their
                        ' own Xrecord key.
                        oSymbolProperty.SaveEnvelopeModelProperties(oEnt, selHyDrawSystem.Envelopes(i).ModelData)
                        oSymbolProperty.SaveEnvelopeDesignProperties(oEnt, selHyDrawSystem.Envelopes(i).DesignData)

                        ' Update the display format for the new element
                        Dim dtCompDispProp As DataTable = oCompData.GetComponentDisplayProperties(CompTypeID)
                        oSymbolProperty.RefreshDisplayProperty(oEnt.ObjectId, CompType, dtCompDispProp, ChkAddNewDispProp.Checked, ChkUpdatePropDef.Checked, ChkDelUnUsedProp.Checked)
                        oSymbolProperty.UpdateAllDisplayPropertyValue(selHyDrawSystem.Envelopes(i), oEnt.ObjectId)

                        UpdateComponentCode(selHyDrawSystem.Envelopes(i), oSymbolProperty, oDBTrans, acDoc, oCompData, "InternalProperties", True)
                    Else
                        If Not ComponentMissingInLibrary.Contains(String.Concat("Key", CompType)) Then
                            ComponentMissingInLibrary.Add(CompType, String.Concat("Key", CompType))
                        End If
                    End If
                End If
                'added code to update the accessories
                If IncludeCompAccessories = True Then
                    If selHyDrawSystem.Envelopes(i).Accessories.Count > 0 Then
                        ApplicationID = oGenData.GetApplicationID(selHyDrawSystem.Envelopes(i).Accessories(0).Application)
                        For Cnt As Integer = 0 To selHyDrawSystem.Envelopes(i).Accessories.Count - 1
                            UpdateAccssoryData(selHyDrawSystem.Envelopes(i).Accessories(Cnt), oCompData, UnitType, ApplicationID)
                        Next
                        UpdateComponentCode(selHyDrawSystem.Envelopes(i), oSymbolProperty, oDBTrans, acDoc, oCompData, "Accessories", True)
                        oSymbolProperty.SaveEnvelopeAccessories(oEnt, selHyDrawSystem.Envelopes(i).Accessories)
                    End If
                End If
                iCntr = iCntr + 1
                Try
                    ProgressBarUpdate.Value = (iCntr / TotalItemCount) * 100
                Catch ex As Exception
                End Try
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
            Next

            ' Cleared again, so the ports pass also starts with empty unused-property lists.
            ComponentUnusedModelProp = New Collection
            ComponentUnusedDesignProp = New Collection
            'Added code to update the Ports
            Dim oExtPortData As New HyDrawCAD_DataInterface.ExternalPortData
            ' Port properties do not depend on a library type: every port uses the same list and
            ' the fixed type name PORT.
            For i As Integer = 0 To selHyDrawSystem.Ports.Count - 1
                Dim vShapeID As Autodesk.AutoCAD.DatabaseServices.ObjectId = acDoc.Database.GetObjectId(False, New Autodesk.AutoCAD.DatabaseServices.Handle(selHyDrawSystem.Ports(i).Symbol.ShapeID), 0)
                Dim oEnt As Autodesk.AutoCAD.DatabaseServices.BlockReference = oDBTrans.GetObject(vShapeID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

                If IncludePorts Then

                    If strCurCompType <> selHyDrawSystem.Ports(i).Application Then
                        strCurCompType = selHyDrawSystem.Ports(i).Application
                        ApplicationID = oGenData.GetApplicationID(strCurCompType)
                    End If

                    'Get the port properties from database
                    Dim PortProp As HyDrawSystem.Properties = oExtPortData.GetPortPropertiesInsertSymbol(UnitType)
                    Dim PortDesignProp As HyDrawSystem.Properties = oExtPortData.GetPortDesignPropertiesInsertSymbol(UnitType)
                    UpdateData(selHyDrawSystem.Ports(i), "PORT", PortProp, PortDesignProp, UnitType, oEnt, oSymbolProperty)

                    oSymbolProperty.SaveModelProperties(oEnt, selHyDrawSystem.Ports(i).ModelData)
                    oSymbolProperty.SaveDesignProperties(oEnt, selHyDrawSystem.Ports(i).DesignData)

                    ' Update the display format for the new element
                    Dim dtCompDispProp As DataTable = oExtPortData.GetDisplayProperties
                    oSymbolProperty.RefreshDisplayProperty(oEnt.ObjectId, "PORT", dtCompDispProp, ChkAddNewDispProp.Checked, ChkUpdatePropDef.Checked, ChkDelUnUsedProp.Checked)
                    oSymbolProperty.UpdateAllDisplayPropertyValue(selHyDrawSystem.Ports(i), oEnt.ObjectId)
                End If

                'added code to update the accessories
                If IncludeCompAccessories = True Then
                    If selHyDrawSystem.Ports(i).Accessories.Count > 0 Then
                        ApplicationID = oGenData.GetApplicationID(selHyDrawSystem.Ports(i).Accessories(0).Application)
                        For Cnt As Integer = 0 To selHyDrawSystem.Ports(i).Accessories.Count - 1
                            UpdateAccssoryData(selHyDrawSystem.Ports(i).Accessories(Cnt), oCompData, UnitType, ApplicationID)
                        Next
                        UpdateComponentCode(selHyDrawSystem.Ports(i), oSymbolProperty, oDBTrans, acDoc, oCompData, "Accessories", False)
                        oSymbolProperty.SaveAccessories(oEnt, selHyDrawSystem.Ports(i).Accessories)
                    End If
                End If
                iCntr = iCntr + 1
                Try
                    ProgressBarUpdate.Value = (iCntr / TotalItemCount) * 100
                Catch ex As Exception
                End Try
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
            Next
            ' Disposed as soon as the ports pass ends, since no later step uses it.
            oExtPortData.Dispose()
            oExtPortData = Nothing

            'Update all the connection lines
            Dim oConnProp As New HyDrawCAD_Connections.ConnectionProperties(acDoc)
            Dim oConnLineData As New HyDrawCAD_DataInterface.ConnectionLineData
            For i As Integer = 0 To selHyDrawSystem.Connections.Count - 1
                Dim vShapeID As Autodesk.AutoCAD.DatabaseServices.ObjectId = acDoc.Database.GetObjectId(False, New Autodesk.AutoCAD.DatabaseServices.Handle(selHyDrawSystem.Connections(i).Symbol.ShapeID), 0)
                Dim oEnt As Autodesk.AutoCAD.DatabaseServices.Polyline = oDBTrans.GetObject(vShapeID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                If IncludeConnLines = True Then
                    If strCurCompType <> selHyDrawSystem.Connections(i).Application Then
                        strCurCompType = selHyDrawSystem.Connections(i).Application
                        ApplicationID = oGenData.GetApplicationID(strCurCompType)
                    End If

                    'We need to take the linetype from the drawing. 
                    'if user has not yet updated connection type, then we will need to take it from the default linetype
                    Dim strLineType As String = selHyDrawSystem.Connections(i).InternalProperties("Connection").Value
                    Dim strConnectionType As String = selHyDrawSystem.Connections(i).InternalProperties("ConnectionType").Value
                    ' The stored line type is mapped to an internal connection name. When no
                    ' mapping exists the name falls back to Pressure, so a line type unknown to
                    ' the library is treated as a Pressure line.
                    Dim strConnection As String = oConnLineData.GetConnectionInternalName(strLineType)
                    If strConnection = "" Then strConnection = "Pressure"

                    ' The ConnectionType value, not the line type, selects the library property
                    ' lists inside UpdateConnectionData. strConnection only decides whether that
                    ' routine runs at all, and it is never empty here.
                    UpdateConnectionData(strConnection, selHyDrawSystem.Connections(i), UnitType, strConnectionType, oEnt, oConnProp)

                    oSymbolProperty.SaveModelProperties(oEnt, selHyDrawSystem.Connections(i).ModelData)
                    oSymbolProperty.SaveDesignProperties(oEnt, selHyDrawSystem.Connections(i).DesignData)

                    ' Update the display format for the new element
                    Dim intLineTypeID As Integer = oConnLineData.GetConnectionTypeID(strConnection)
                    ' The display definitions are also chosen by the ConnectionType value.
                    Dim dtCompDispProp As DataTable = oConnLineData.GetDisplayPropertiesForUpdateProperties(strConnectionType)
                    oConnProp.RefreshDisplayProperty(oEnt.ObjectId, dtCompDispProp, ChkAddNewDispProp.Checked, ChkUpdatePropDef.Checked, ChkDelUnUsedProp.Checked)
                    oConnProp.UpdateAllDisplayPropertyValue(selHyDrawSystem.Connections(i), oEnt.ObjectId)
                End If

                'added code to update the accessories
                If IncludeCompAccessories = True Then
                    ' Connection accessories have their library data refreshed and saved, but no
                    ' component code step runs for them.
                    If selHyDrawSystem.Connections(i).Accessories.Count > 0 Then
                        ApplicationID = oGenData.GetApplicationID(selHyDrawSystem.Connections(i).Accessories(0).Application)
                        For Cnt As Integer = 0 To selHyDrawSystem.Connections(i).Accessories.Count - 1
                            UpdateAccssoryData(selHyDrawSystem.Connections(i).Accessories(Cnt), oCompData, UnitType, ApplicationID)
                        Next
                        oSymbolProperty.SaveAccessories(oEnt, selHyDrawSystem.Connections(i).Accessories)
                    End If
                End If
                iCntr = iCntr + 1
                Try
                    ProgressBarUpdate.Value = (iCntr / TotalItemCount) * 100
                Catch ex As Exception
                End Try
                System.Windows.Forms.Application.DoEvents()
                System.Windows.Forms.Application.DoEvents()
            Next
            oConnProp = Nothing
            oConnLineData.Dispose()
            oConnLineData = Nothing
            ' Each system accessory counts as one progress step, and the whole list is saved once
            ' after all of them have been processed.
            If IncludeSystemAccessories = True Then
                If selHyDrawSystem.Accessories.Count > 0 Then
                    ApplicationID = oGenData.GetApplicationID(selHyDrawSystem.Accessories(0).Application)
                    For Cnt As Integer = 0 To selHyDrawSystem.Accessories.Count - 1
                        UpdateAccssoryData(selHyDrawSystem.Accessories(Cnt), oCompData, UnitType, ApplicationID)
                        iCntr = iCntr + 1
                        Try
                            ProgressBarUpdate.Value = (iCntr / TotalItemCount) * 100
                        Catch ex As Exception
                        End Try
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Application.DoEvents()
                    Next
                    oSymbolProperty.SaveSystemAccessory(selHyDrawSystem.Accessories)
                End If
            End If

            oGenData.Dispose()
            oGenData = Nothing
            ' On cancel, every change made so far is rolled back and the form closes;
            ' ButtUpdate_Click still runs its remaining steps after this returns.
            If UpdateCanceled = True Then
                oDBTrans.Abort()
                Me.Close()
            Else
                oDBTrans.Commit()
            End If

        Catch ex As System.Exception
            ' Any exception rolls back the whole run and is passed on to ButtUpdate_Click.
            oDBTrans.Abort()
            ' Throw without an argument keeps the original stack trace; ButtUpdate_Click shows the
            ' message.
            Throw
        Finally
            ' The lock is released before the transaction is disposed, after Commit or Abort has
            ' already run.
            acDocLock.Dispose()
            oDBTrans.Dispose()
        End Try

        ' Reached only when no exception escaped, since the rethrow above skips these lines.
        oCompData.Dispose()
        oCompData = Nothing
        ' The cancel button is disabled once the run has finished, because cancelling can no
        ' longer roll anything back.
        ButCancelUpdate.Enabled = False
    End Sub

    ''' <summary>
    ''' Update the Properties
    ''' </summary>
    ''' <param name="hydComponent">Instance of the Component\Port for which properties needs to be updated</param>
    ''' <param name="CompType">Component type name</param>
    ''' <param name="PropsFromLibrary">Properties from design library. This is used to get updated properties</param>
    ''' <param name="DesignPropsFromLibrary">Design properties from design library. This is used to get updated properties</param>
    ''' <param name="CurUnit">Current unit</param>
    Private Sub UpdateData(ByRef hydComponent As Object, ByVal CompType As String, ByVal PropsFromLibrary As HyDrawSystem.Properties, _
        ByVal DesignPropsFromLibrary As HyDrawSystem.Properties, ByVal CurUnit As HyDrawCAD2021_Utility.Settings.EnumUnitType, ByVal oEntity As Object, ByVal oSymProp As HyDrawCAD_InsertSymbol.SymbolProperty)
        ' Merges library specs into one item in up to three passes, each enabled by a check box:
        ' add missing properties, update names and data types, and delete unused ones.
        ' hydComponent is typed Object and its members are bound at run time, so the same routine
        ' serves components, envelopes and ports. Each pass pumps messages and stops early once
        ' UpdateCanceled is set.
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        If UpdateCanceled = True Then Exit Sub
        ' An empty type name leaves the item unchanged.
        If CompType <> String.Empty Then
            If ChkAddNewModelProp.Checked Then               ' Add New Model Properties

                ' An empty library list means the type has no library data, so the type is
                ' recorded as missing instead of anything being added.
                If PropsFromLibrary.Count > 0 Then
                    For Each inp As HyDrawSystem.PropertySpec In PropsFromLibrary
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Application.DoEvents()
                        If UpdateCanceled = True Then Exit For
                        ' A property is added only when its internal name is absent, so values
                        ' already in the drawing are never replaced by library defaults.
                        If hydComponent.ModelData.PropertyExists(inp.InternalName) = False Then
                            hydComponent.ModelData.AddProperty(inp)
                        End If

                    Next
                Else
                    If ComponentMissingInLibrary.Contains(String.Concat("Key", CompType)) Then
                    Else
                        ComponentMissingInLibrary.Add(CompType, String.Concat("Key", CompType))
                    End If
                End If

                ' Design lists may be Nothing and are skipped in that case; model lists are used
                ' without that check.
                If Not DesignPropsFromLibrary Is Nothing Then
                    If DesignPropsFromLibrary.Count > 0 Then
                        For Each inp As HyDrawSystem.PropertySpec In DesignPropsFromLibrary
                            System.Windows.Forms.Application.DoEvents()
                            System.Windows.Forms.Application.DoEvents()
                            If UpdateCanceled = True Then Exit For
                            If hydComponent.DesignData.PropertyExists(inp.InternalName) = False Then
                                hydComponent.DesignData.AddProperty(inp)
                            End If
                        Next
                    Else
                        If ComponentMissingInLibrary.Contains(String.Concat("Key", CompType)) Then
                        Else
                            ComponentMissingInLibrary.Add(CompType, String.Concat("Key", CompType))
                        End If
                    End If
                End If

            End If
            If ChkUpdatePropDef.Checked Then
                If PropsFromLibrary.Count > 0 Then
                    For Each inp As HyDrawSystem.PropertySpec In PropsFromLibrary
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Application.DoEvents()
                        If UpdateCanceled = True Then Exit For
                        ' The display name is always taken from the library. The data type changes
                        ' only when the stored value is empty or fits the new type: a value of 12
                        ' moving from Text to IntegerNumerical changes, a value of abc does not.
                        ' Only the changes that actually happen are logged, by property name.
                        If hydComponent.ModelData.PropertyExists(inp.InternalName) = True Then
                            hydComponent.ModelData.Item(inp.InternalName).name = inp.Name
                            If hydComponent.ModelData.Item(inp.InternalName).Datatype <> inp.Datatype Then
                                If hydComponent.ModelData.Item(inp.InternalName).Value Is String.Empty Then
                                    hydComponent.ModelData.Item(inp.InternalName).Datatype = inp.Datatype
                                    If Not ComponentDataTypeChanged.Contains(String.Concat("Key", inp.Name)) Then
                                        ComponentDataTypeChanged.Add(inp.Name, String.Concat("Key", inp.Name))
                                    End If
                                Else
                                    If IsValidValueForDatatype(hydComponent.ModelData.Item(inp.InternalName).Value, inp.Datatype) Then
                                        hydComponent.ModelData.Item(inp.InternalName).Datatype = inp.Datatype

                                        If Not ComponentDataTypeChanged.Contains(String.Concat("Key", inp.Name)) Then
                                            ComponentDataTypeChanged.Add(inp.Name, String.Concat("Key", inp.Name))
                                        End If
                                    End If
                                End If

                            End If
                        End If
                    Next

                End If
                If Not DesignPropsFromLibrary Is Nothing Then
                    If DesignPropsFromLibrary.PropertyCount > 0 Then
                        For Each inp As HyDrawSystem.PropertySpec In DesignPropsFromLibrary
                            'Updated name and data type
                            If hydComponent.DesignData.PropertyExists(inp.InternalName) = True Then
                                hydComponent.DesignData.Item(inp.InternalName).Name = inp.Name
                                If hydComponent.DesignData.Item(inp.InternalName).Datatype <> inp.Datatype Then
                                    If hydComponent.DesignData.Item(inp.InternalName).Value Is String.Empty Then
                                        hydComponent.DesignData.Item(inp.InternalName).Datatype = inp.Datatype
                                        If Not ComponentDataTypeChanged.Contains(String.Concat("Key", inp.Name)) Then
                                            ComponentDataTypeChanged.Add(inp.Name, String.Concat("Key", inp.Name))
                                        End If
                                    Else
                                        If IsValidValueForDatatype(hydComponent.DesignData.Item(inp.InternalName).Value, inp.Datatype) Then
                                            hydComponent.DesignData.Item(inp.InternalName).Datatype = inp.Datatype
                                            If Not ComponentDataTypeChanged.Contains(String.Concat("Key", inp.Name)) Then
                                                ComponentDataTypeChanged.Add(inp.Name, String.Concat("Key", inp.Name))
                                            End If

                                        End If
                                    End If
                                End If
                            End If
                        Next

                    End If
                End If
            End If
            'Delete unused properties
            If ChkDelUnUsedProp.Checked = True Then                 ' Delete Unused properties
                ' A model property is deleted only when three things hold: the library lacks it,
                ' its value is empty or Nothing, and no display format on the entity uses it.
                ' Names are gathered first and removed afterwards, because removing inside the
                ' index loop would shift the remaining items.
                Dim inp As HyDrawSystem.PropertySpec
                Dim ItemUnusedModelProp As New Collection
                For cntr As Integer = 0 To hydComponent.ModelData.Count - 1
                    inp = hydComponent.ModelData.Item(cntr)
                    'This code identifies the list of properties to remove.
                    If PropsFromLibrary.PropertyExists(inp.InternalName) = False Then
                        If inp.Value Is Nothing Or inp.Value = String.Empty Then
                            If IsPropertyLinkedToDisplayFormat(oEntity, inp.InternalName, oSymProp) = False Then
                                If Not ItemUnusedModelProp.Contains(String.Concat("Key", inp.InternalName)) Then
                                    ItemUnusedModelProp.Add(inp.InternalName, String.Concat("Key", inp.InternalName))
                                End If
                                ' This list collects names from every item of the current pass for
                                ' the log, while ItemUnusedModelProp is the removal list for this
                                ' item only.
                                If Not ComponentUnusedModelProp.Contains(String.Concat("Key", inp.InternalName)) Then
                                    ComponentUnusedModelProp.Add(inp.InternalName, String.Concat("Key", inp.InternalName))
                                End If
                            End If
                        End If
                    End If

                Next
                If ItemUnusedModelProp.Count > 0 Then
                    ' Collection indexes start at 1.
                    For i As Integer = 1 To ItemUnusedModelProp.Count
                        If hydComponent.ModelData.PropertyExists(ItemUnusedModelProp.Item(i)) = True Then
                            hydComponent.ModelData.Removeproperty(ItemUnusedModelProp.Item(i))
                        End If
                    Next
                End If
                'Delete unused properties
                Dim inp1 As HyDrawSystem.PropertySpec
                ' The design list is recreated for each item and serves as that item's removal
                ' list.
                ComponentUnusedDesignProp = New Collection
                For cntr As Integer = 0 To hydComponent.DesignData.Count - 1
                    inp1 = hydComponent.DesignData.Item(cntr)
                    'This code identifies the list of properties to remove.
                    If DesignPropsFromLibrary.PropertyExists(inp1.InternalName) = False Then
                        If inp1.Value Is Nothing Or inp1.Value = String.Empty Then
                            If IsPropertyLinkedToDisplayFormat(oEntity, inp1.InternalName, oSymProp) = False Then
                                If Not ComponentUnusedDesignProp.Contains(String.Concat("Key", inp1.InternalName)) Then
                                    ComponentUnusedDesignProp.Add(inp1.InternalName, String.Concat("Key", inp1.InternalName))
                                End If
                            End If
                        End If
                    End If
                Next
                If ComponentUnusedDesignProp.Count > 0 Then
                    For i As Integer = 1 To ComponentUnusedDesignProp.Count
                        If hydComponent.DesignData.PropertyExists(ComponentUnusedDesignProp.Item(i)) = True Then
                            hydComponent.DesignData.Removeproperty(ComponentUnusedDesignProp.Item(i))
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks the connection handler when ConnProp is given, and otherwise the symbol reader, for the
    ''' properties that display formats use on ent. Collection.Contains tests keys, so a match
    ''' requires the returned collection to be keyed by internal name.
    ''' </summary>
    Private Function IsPropertyLinkedToDisplayFormat(ByVal ent As Object, ByVal internalName As String, ByVal SymProp As HyDrawCAD_InsertSymbol.SymbolProperty, Optional ByVal ConnProp As HyDrawCAD_Connections.ConnectionProperties = Nothing) As Boolean
        Dim PropList As New Collection

        If Not ConnProp Is Nothing Then
            PropList = ConnProp.GetDisplayPropLinkedProps(ent)
        Else
            PropList = SymProp.GetDisplayPropLinkedProps(ent)
        End If

        If PropList.Count > 0 Then
            If PropList.Contains(internalName) Then Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Connection counterpart of UpdateData, with these differences. Library lists are looked up by
    ''' oLineType, which is the ConnectionType value. The connectiontype property is never added.
    ''' Missing entries are recorded under hydConnection.ComponentType. Design lists are used
    ''' without a Nothing check. Model display names are updated only when the data type changes
    ''' too. connType only has to be non-empty.
    ''' </summary>
    Private Sub UpdateConnectionData(ByVal connType As String, ByRef hydConnection As HyDrawSystem.Connection, ByVal CurUnit As HyDrawCAD2021_Utility.Settings.EnumUnitType, ByVal oLineType As String, ByVal oEntity As Object, ByVal oConnProp As HyDrawCAD_Connections.ConnectionProperties)
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        'Following code needs to add in customer specific as needed.

        If UpdateCanceled = True Then Exit Sub
        If connType <> String.Empty Then
            ' A separate library reader is opened here and disposed as soon as both lists have
            ' been fetched.
            Dim oConnData As New HyDrawCAD_DataInterface.ConnectionLineData
            Dim PropsFromLibrary As HyDrawSystem.Properties = oConnData.GetModelPropertiesForUpdateProperties(CurUnit, oLineType)
            Dim DesignPropsFromLibrary As HyDrawSystem.Properties = oConnData.GetDesignPropertiesForUpdateProperties(CurUnit, oLineType)
            oConnData.Dispose()
            oConnData = Nothing
            'Add New Model properties
            If ChkAddNewModelProp.Checked = True Then
                If PropsFromLibrary.Count > 0 Then
                    For Each inp As HyDrawSystem.PropertySpec In PropsFromLibrary
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Application.DoEvents()
                        If UpdateCanceled = True Then Exit For
                        ' Compared case-insensitively, so the library's ConnectionType property is
                        ' never added to a connection by this pass.
                        If inp.InternalName.ToLowerInvariant <> "connectiontype" Then
                            If hydConnection.ModelData.PropertyExists(inp.InternalName) = False Then
                                hydConnection.ModelData.AddProperty(inp)
                            End If
                        End If
                    Next
                Else
                    If ComponentMissingInLibrary.Contains(String.Concat("Key", hydConnection.ComponentType)) Then
                    Else
                        ComponentMissingInLibrary.Add(hydConnection.ComponentType, String.Concat("Key", hydConnection.ComponentType))
                    End If
                End If

                If DesignPropsFromLibrary.Count > 0 Then
                    For Each inp As HyDrawSystem.PropertySpec In DesignPropsFromLibrary
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Application.DoEvents()
                        If UpdateCanceled = True Then Exit For
                        If hydConnection.DesignData.PropertyExists(inp.InternalName) = False Then
                            hydConnection.DesignData.AddProperty(inp)
                        End If
                    Next
                Else
                    If ComponentMissingInLibrary.Contains(String.Concat("Key", hydConnection.ComponentType)) Then
                    Else
                        ComponentMissingInLibrary.Add(hydConnection.ComponentType, String.Concat("Key", hydConnection.ComponentType))
                    End If
                End If
            End If

            'Update model properties
            If ChkUpdatePropDef.Checked = True Then
                If PropsFromLibrary.Count > 0 Then
                    For Each inp As HyDrawSystem.PropertySpec In PropsFromLibrary
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Application.DoEvents()
                        If UpdateCanceled = True Then Exit For
                        If hydConnection.ModelData.PropertyExists(inp.InternalName) = True Then
                            ' Unlike the design pass below, the model name is copied only inside
                            ' the data type branch, so a renamed library property whose type is
                            ' unchanged keeps its old name here.
                            If hydConnection.ModelData.Item(inp.InternalName).Datatype <> inp.Datatype Then
                                If hydConnection.ModelData.Item(inp.InternalName).Value Is String.Empty Then
                                    hydConnection.ModelData.Item(inp.InternalName).Datatype = inp.Datatype
                                    hydConnection.ModelData.Item(inp.InternalName).Name = inp.Name
                                    If Not ComponentDataTypeChanged.Contains(String.Concat("Key", inp.Name)) Then
                                        ComponentDataTypeChanged.Add(inp.Name, String.Concat("Key", inp.Name))
                                    End If
                                Else
                                    If IsValidValueForDatatype(hydConnection.ModelData.Item(inp.InternalName).Value, inp.Datatype) Then
                                        hydConnection.ModelData.Item(inp.InternalName).Datatype = inp.Datatype
                                        hydConnection.ModelData.Item(inp.InternalName).Name = inp.Name
                                        If Not ComponentDataTypeChanged.Contains(String.Concat("Key", inp.Name)) Then
                                            ComponentDataTypeChanged.Add(inp.Name, String.Concat("Key", inp.Name))
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    Next
                End If
                If DesignPropsFromLibrary.Count > 0 Then
                    For Each inp As HyDrawSystem.PropertySpec In DesignPropsFromLibrary
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Application.DoEvents()
                        If UpdateCanceled = True Then Exit For
                        If hydConnection.DesignData.PropertyExists(inp.InternalName) = True Then
                            hydConnection.DesignData.Item(inp.InternalName).Name = inp.Name
                            ''Updated data type
                            If hydConnection.DesignData.Item(inp.InternalName).Datatype <> inp.Datatype Then
                                If hydConnection.DesignData.Item(inp.InternalName).Value Is String.Empty Then
                                    hydConnection.DesignData.Item(inp.InternalName).Datatype = inp.Datatype
                                    If Not ComponentDataTypeChanged.Contains(String.Concat("Key", inp.Name)) Then
                                        ComponentDataTypeChanged.Add(inp.Name, String.Concat("Key", inp.Name))
                                    End If
                                Else
                                    If IsValidValueForDatatype(hydConnection.DesignData.Item(inp.InternalName).Value, inp.Datatype) Then
                                        hydConnection.DesignData.Item(inp.InternalName).Datatype = inp.Datatype
                                        If Not ComponentDataTypeChanged.Contains(String.Concat("Key", inp.Name)) Then
                                            ComponentDataTypeChanged.Add(inp.Name, String.Concat("Key", inp.Name))
                                        End If
                                    End If
                                End If
                            End If

                        End If
                    Next
                End If
            End If

            If ChkDelUnUsedProp.Checked = True Then
                'Delete unused properties
                Dim ItemUnusedModelProp As New Collection
                For cntr As Integer = 0 To hydConnection.ModelData.Count - 1
                    Dim inp As HyDrawSystem.PropertySpec = hydConnection.ModelData(cntr)
                    If PropsFromLibrary.PropertyExists(inp.InternalName) = False Then
                        If inp.Value Is Nothing Or inp.Value = String.Empty Then
                            ' Passing oConnProp makes the lookup ask the connection handler, since
                            ' oEntity is a polyline.
                            If IsPropertyLinkedToDisplayFormat(oEntity, inp.InternalName, oSymbolProperty, oConnProp) = False Then
                                If Not ItemUnusedModelProp.Contains(String.Concat("Key", inp.InternalName)) Then
                                    ItemUnusedModelProp.Add(inp.InternalName, String.Concat("Key", inp.InternalName))
                                End If
                                If Not ComponentUnusedModelProp.Contains(String.Concat("Key", inp.InternalName)) Then
                                    ComponentUnusedModelProp.Add(inp.InternalName, String.Concat("Key", inp.InternalName))
                                End If
                            End If
                        End If
                    End If
                Next
                If ItemUnusedModelProp.Count > 0 Then
                    For i As Integer = 1 To ItemUnusedModelProp.Count
                        If hydConnection.ModelData.PropertyExists(ItemUnusedModelProp.Item(i)) = True Then
                            hydConnection.ModelData.RemoveProperty(ItemUnusedModelProp.Item(i))
                        End If
                    Next
                End If

                'Delete unused properties
                ComponentUnusedDesignProp = New Collection
                For cntr As Integer = 0 To hydConnection.DesignData.Count - 1
                    Dim inp As HyDrawSystem.PropertySpec = hydConnection.DesignData(cntr)
                    If DesignPropsFromLibrary.PropertyExists(inp.InternalName) = False Then
                        If inp.Value Is Nothing Or inp.Value = String.Empty Then
                            If IsPropertyLinkedToDisplayFormat(oEntity, inp.InternalName, oSymbolProperty, oConnProp) = False Then
                                If Not ComponentUnusedDesignProp.Contains(String.Concat("Key", inp.InternalName)) Then
                                    ComponentUnusedDesignProp.Add(inp.InternalName, String.Concat("Key", inp.InternalName))
                                End If
                            End If
                        End If
                    End If
                Next
                If ComponentUnusedDesignProp.Count > 0 Then
                    For i As Integer = 1 To ComponentUnusedDesignProp.Count
                        If hydConnection.DesignData.PropertyExists(ComponentUnusedDesignProp.Item(i)) = True Then
                            hydConnection.DesignData.RemoveProperty(ComponentUnusedDesignProp.Item(i))
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refreshes one accessory from the library, using the ApplicationID chosen by the caller. Any
    ''' type other than PORT with no library ID is recorded as missing. The add and update passes
    ''' work like those of UpdateData, but deletion here is broader.
    ''' </summary>
    Private Sub UpdateAccssoryData(ByRef hydAccesory As HyDrawSystem.Accessory, ByVal oDataInterface As HyDrawCAD_DataInterface.ComponentData, ByVal CurUnit As HyDrawCAD2021_Utility.Settings.EnumUnitType, ByVal ApplicationID As Integer)
        Dim InsertUnit As HyDrawCAD2021_Utility.Settings.EnumUnitType
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        If UpdateCanceled = True Then Exit Sub

        'If Connection Line
        Dim CompType As String = hydAccesory.ComponentType
        ' The comparison ignores case; PORT accessories are never recorded as missing by this
        ' check.
        If CompType.ToUpperInvariant <> "PORT" Then
            Dim CompTypeID As Integer = oDataInterface.GetCompTypeIDFromCompType(CompType, ApplicationID)
            If CompTypeID = 0 Then
                If Not ComponentMissingInLibrary.Contains(String.Concat("Key", CompType)) Then
                    ComponentMissingInLibrary.Add(CompType, String.Concat("Key", CompType))
                End If
            End If
        End If

        'Added code for updating the properties.
        If CompType <> String.Empty Then
            Dim iCntr As Integer = 1
            ' The ID is looked up again here, so for a missing type the property query below runs
            ' with ID 0.
            Dim CompTypeID As Integer = oDataInterface.GetCompTypeIDFromCompType(CompType, ApplicationID)
            Dim componentInternalProperties As HyDrawSystem.Properties = oDataInterface.GetPropertiesInsertSymbolByID(CompTypeID, ApplicationID, CurUnit, "")

            'Add New Model properties
            If ChkAddNewModelProp.Checked = True Then
                'Properties Updated or to be added. No properties deleted at present
                'The code only ensures the Component Properties have the latest property set. They may also be model or design properties
                If componentInternalProperties.Count > 0 Then
                    For Each inp As HyDrawSystem.PropertySpec In componentInternalProperties
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Application.DoEvents()
                        If UpdateCanceled = True Then Exit For
                        'Purpose: Lot of properties with same value created problem for instance selection. In drawing we found instances with same value hence property changes were not identified by instance selection
                        'Solution: The code checks if property exists before adding. This code was added because user may add new properties or update existing properties from master.
                        If hydAccesory.ModelData.PropertyExists(inp.InternalName) = False Then
                            hydAccesory.ModelData.AddProperty(inp)
                        End If
                    Next
                Else
                    ' Recorded under the accessory's ComponentType, which is the same text as
                    ' CompType.
                    If Not ComponentMissingInLibrary.Contains(String.Concat("Key", hydAccesory.ComponentType)) Then
                        ComponentMissingInLibrary.Add(hydAccesory.ComponentType, String.Concat("Key", hydAccesory.ComponentType))
                    End If
                End If
            End If
            'adding updated Display properties
            If ChkAddNewDispProp.Checked = True Then
            End If

            'Update model properties
            If ChkUpdatePropDef.Checked = True Then
                'Update properties to accomodate new property values
                If componentInternalProperties.Count > 0 Then
                    For Each inp As HyDrawSystem.PropertySpec In componentInternalProperties
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Application.DoEvents()
                        If UpdateCanceled = True Then Exit For
                        ' Same rules as in UpdateData: the name is always copied, and the data
                        ' type only when the value is empty or fits the new type.
                        If hydAccesory.ModelData.PropertyExists(inp.InternalName) = True Then
                            hydAccesory.ModelData.Item(inp.InternalName).Name = inp.Name
                            If hydAccesory.ModelData.Item(inp.InternalName).Datatype <> inp.Datatype Then
                                If hydAccesory.ModelData.Item(inp.InternalName).Value Is String.Empty Then
                                    hydAccesory.ModelData.Item(inp.InternalName).Datatype = inp.Datatype
                                    If Not ComponentDataTypeChanged.Contains(String.Concat("Key", inp.Name)) Then
                                        ComponentDataTypeChanged.Add(inp.Name, String.Concat("Key", inp.Name))
                                    End If
                                Else
                                    If IsValidValueForDatatype(hydAccesory.ModelData.Item(inp.InternalName).Value, inp.Datatype) Then
                                        hydAccesory.ModelData.Item(inp.InternalName).Datatype = inp.Datatype
                                        If Not ComponentDataTypeChanged.Contains(String.Concat("Key", inp.Name)) Then
                                            ComponentDataTypeChanged.Add(inp.Name, String.Concat("Key", inp.Name))
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            End If

            'Delete unused properties
            If ChkDelUnUsedProp.Checked = True Then
                'Properties in drawing minus Properties in Master\library properties = Unused properties. We need to delete them
                Dim ItemUnusedModelProp As New Collection
                ' Here a property is deleted whenever the library lacks it. Unlike UpdateData,
                ' there is no test for an empty value or a display format link, so properties
                ' holding values are removed too.
                For cntr As Integer = 0 To hydAccesory.ModelData.Count - 1
                    Dim inp As HyDrawSystem.PropertySpec = hydAccesory.ModelData(cntr)
                    'The list of properties to remove is completed before they are deleted.
                    If componentInternalProperties.PropertyExists(inp.InternalName) = False Then
                        If Not ItemUnusedModelProp.Contains(String.Concat("Key", inp.InternalName)) Then
                            ItemUnusedModelProp.Add(inp.InternalName, String.Concat("Key", inp.InternalName))
                        End If
                        If Not ComponentUnusedModelProp.Contains(String.Concat("Key", inp.InternalName)) Then
                            ComponentUnusedModelProp.Add(inp.InternalName, String.Concat("Key", inp.InternalName))
                        End If
                    End If
                Next
                Dim i As Int32
                i = 0
                If ItemUnusedModelProp.Count > 0 Then
                    ' Removal runs after the scan, for the same index-shifting reason as in
                    ' UpdateData.
                    For idx As Integer = 1 To ItemUnusedModelProp.Count
                        If hydAccesory.ModelData.PropertyExists(ItemUnusedModelProp.Item(idx)) = True Then
                            hydAccesory.ModelData.RemoveProperty(ItemUnusedModelProp.Item(idx))
                        End If
                    Next
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Checks the value with the current datatype and returns if the change is possible
    ''' </summary>
    Private Function IsValidValueForDatatype(ByVal oValue As String, ByVal oDataType As HyDrawSystem.PropertySpec.EnumDataType) As Boolean
        'Code Check if value is numeric
        If oDataType = HyDrawSystem.PropertySpec.EnumDataType.YesNo Then
            ' YES and NO are accepted in any letter case; any other value keeps the old type.
            If oValue.ToUpperInvariant = "YES" Or oValue.ToUpperInvariant = "NO" Then
                Return True
            End If
        ElseIf oDataType = HyDrawSystem.PropertySpec.EnumDataType.Numerical Then
            Dim strValue() As String
            Try
                ' Needs a dot followed by at least one character: "2.5" and "2.50" pass, while
                ' "25" fails. The characters are not checked to be digits.
                If oValue.Contains(".") Then
                    strValue = oValue.Split("."c)
                    If strValue(1).Length > 0 Then
                        Return True
                    End If
                End If
            Catch ex As Exception
                ' An exception during the check counts as not valid.
                Return False
            End Try
        ElseIf oDataType = HyDrawSystem.PropertySpec.EnumDataType.IntegerNumerical Then
            ' IsNumeric accepts any text that converts to a number, so 2.5 passes as well as 25.
            If IsNumeric(oValue) Then
                Return True
            End If
        ElseIf oDataType = HyDrawSystem.PropertySpec.EnumDataType.Text Then
            ' Text accepts only values that are not numeric: abc passes, 12 does not.
            If IsNumeric(oValue) = False Then
                Return True
            End If
        End If

        ' Data types not handled above, and values that fail their test, return False.
        Return False

    End Function

#End Region

    Private Sub frmUpdateProperties_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        ' Takes focus as soon as the pointer enters the form.
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Returns to the selection half for a new pass. This uses a wider 460 by 240 layout than
    ''' Load's 351 by 225. The Include flags are read again when Next is pressed.
    ''' </summary>
    Private Sub butBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBack.Click
        SplitContainerUpdateProp.Panel2Collapsed = True
        SplitContainerUpdateProp.Panel1Collapsed = False
        IsUpdateCompleted = False
        Me.Width = ChangeDimValueAccordingToDPI(460, Me)
        Me.Height = ChangeDimValueAccordingToDPI(240, Me)
        lblStatus.Visible = False

    End Sub

    ''' <summary>
    ''' One handler for all six option boxes: Next stays enabled while at least one of them is
    ''' checked.
    ''' </summary>
    Private Sub chkComponents_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSystemAccessories.CheckedChanged, chkComponents.CheckedChanged, chkCompAccessories.CheckedChanged, chkExternalPorts.CheckedChanged, ChkConnLines.CheckedChanged, chkSubSystems.CheckedChanged
        If chkComponents.Checked = True Or chkCompAccessories.Checked = True Or chkSystemAccessories.Checked = True Or chkExternalPorts.Checked = True Or ChkConnLines.Checked = True Or chkSubSystems.Checked = True Then
            ButtSelectNext.Enabled = True
        Else
            ButtSelectNext.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Setting Logviewd ends the blinking loop, and the button colours are reset before the log is
    ''' shown modally. Clearing Logviewd afterwards does not restart the blinking; only
    ''' ButtUpdate_Click starts the worker.
    ''' </summary>
    Private Sub BtnErrorLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnErrorLog.Click
        BackgroundWorker1.CancelAsync()
        Logviewd = True
        PopulateLog()
        BtnErrorLog.BackColor = SystemColors.Control
        BtnErrorLog.UseVisualStyleBackColor = True
        BtnErrorLog.ForeColor = SystemColors.ControlText

        ErrorLog.ShowDialog()
        Logviewd = False
    End Sub

    ''' <summary>
    ''' Rebuilds the log text from the result collections in this order: missing library types,
    ''' changed data types, then deleted unused model properties. Each section is preceded by a
    ''' blank line and a heading. Sections whose collection is Nothing or empty are left out, and
    ''' unused design properties are not written.
    ''' </summary>
    Private Sub PopulateLog()
        Dim i, i1, i2 As Integer
        ErrorLog.ClearLog()

        If Not ComponentMissingInLibrary Is Nothing Then
            'write the missing error log
            If ComponentMissingInLibrary.Count > 0 Then
                ErrorLog.WriteErrorLog(String.Empty)

                If ComponentMissingInLibrary.Count = 1 Then
                    ErrorLog.WriteErrorLog(resManager.GetString("FollowingComponentTypeDoesNotExistInTheHyDrawLibrary"))
                Else
                    ErrorLog.WriteErrorLog(resManager.GetString("FollowingComponentTypeDoesNotExistInTheHyDrawLibrary"))
                End If

                ' Items are printed in the order they were added.
                For i = 1 To ComponentMissingInLibrary.Count
                    ErrorLog.WriteErrorLog(ComponentMissingInLibrary.Item(i))
                Next
            End If
        End If

        If Not ComponentDataTypeChanged Is Nothing Then
            If ComponentDataTypeChanged.Count > 0 Then
                ErrorLog.WriteErrorLog(String.Empty)
                If ComponentMissingInLibrary.Count = 1 Then
                    ErrorLog.WriteErrorLog(resManager.GetString("FollowingPropertyDataTypesChanges"))
                Else
                    ErrorLog.WriteErrorLog(resManager.GetString("FollowingPropertyDataTypesChanges"))
                End If

                For i1 = 1 To ComponentDataTypeChanged.Count
                    ErrorLog.WriteErrorLog(ComponentDataTypeChanged.Item(i1))
                Next
            End If
        End If

        If Not ComponentUnusedModelProp Is Nothing Then
            If ComponentUnusedModelProp.Count > 0 Then
                ErrorLog.WriteErrorLog(String.Empty)
                ErrorLog.WriteErrorLog(resManager.GetString("FollowingUnusedPropertiesAreDeleted"))

                ' Unused model properties are listed with the most recently added first.
                For i2 = ComponentUnusedModelProp.Count To 1 Step -1
                    ErrorLog.WriteErrorLog(ComponentUnusedModelProp.Item(i2))
                Next
            End If
        End If


    End Sub

    ''' <summary>
    ''' Toggles the log button colour every 0.8 s. The loop ends when Logviewd is set to True, by
    ''' BtnErrorLog_Click or when the form closes.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' Runs on a worker thread and polls the clock without sleeping; the UI controls are
        ' touched only through Invoke.
        Dim startTime As TimeSpan = Now.TimeOfDay()

        'Keep blinking the button until the log has been viewed
        While Logviewd = False

            'Toggle the color once 0.8 seconds have elapsed
            If Now.TimeOfDay().TotalSeconds - startTime.TotalSeconds > 0.8 Then
                ' Invoke runs the toggle on the UI thread and waits until it has finished.
                Me.Invoke(New System.Windows.Forms.MethodInvoker(AddressOf ToggleErrorLogColor))

                'Reset the start time:
                startTime = Now.TimeOfDay()
            End If

        End While

    End Sub

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        Me.Close()
    End Sub

    Private Sub ToggleErrorLogColor()
        ' Logviewd is checked again here because it may have become True after the worker's check
        ' but before this call ran on the UI thread. The colour alternates between Highlight and
        ' the form's own background.
        If Logviewd Then Exit Sub
        If BtnErrorLog.BackColor = SystemColors.Highlight Then
            BtnErrorLog.BackColor = Me.BackColor
        Else
            BtnErrorLog.BackColor = SystemColors.Highlight
        End If
    End Sub

    Private Sub frmUpdateProperties_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Ends the blinking loop so the worker stops invoking onto the form once it closes.
        Logviewd = True
    End Sub

    Private Sub frmUpdateProperties_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        'Shift Form to show on active screen
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub

#Region "Update Component Code"
    ''' <summary>
    ''' When ChkUpdateCompCode is checked, writes the component code into the XML kept in the
    ''' entity's Xrecord. The binary chunks are joined and decoded to text, changed for the given
    ''' section, split again under the app name of a symbol or an envelope, and stored. Any
    ''' exception is swallowed, so an Xrecord that cannot be processed does not stop the main
    ''' update.
    ''' </summary>
    Private Sub UpdateComponentCode(ByVal comp As Object, ByVal SymbolProp As HyDrawCAD_InsertSymbol.SymbolProperty, ByVal oTrans As Autodesk.AutoCAD.DatabaseServices.Transaction, _
                                    ByVal oDoc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal compData As HyDrawCAD_DataInterface.ComponentData, ByVal section As String, ByVal isEnv As Boolean)
        If ChkUpdateCompCode.Checked Then
            Dim UpdatedStr As String = String.Empty

            Try
                Dim vShapeID As Autodesk.AutoCAD.DatabaseServices.ObjectId = oDoc.Database.GetObjectId(False, New Autodesk.AutoCAD.DatabaseServices.Handle(comp.Symbol.ShapeID), 0)
                ' Opened for read; AddXRecordData upgrades it only around its own writes.
                Dim oEnt As Autodesk.AutoCAD.DatabaseServices.Entity = oTrans.GetObject(vShapeID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                Dim Buffer As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = SymbolProp.GetXRecordData(oEnt)
                Dim InfoBuffer As String = GetStrFromBuffer(Buffer)

                ' Section names are compared case-insensitively. Callers pass only these two; any
                ' other name would leave UpdatedStr empty, and the buffer written back would then
                ' hold only the app name.
                If section.ToUpperInvariant = "InternalProperties".ToUpperInvariant Then
                    UpdatedStr = AddCompCodeForComponent(oEnt, SymbolProp, InfoBuffer, compData)
                ElseIf section.ToUpperInvariant = "Accessories".ToUpperInvariant Then
                    UpdatedStr = AddCompCodeForAccessory(oEnt, SymbolProp, InfoBuffer, compData)
                End If

                If isEnv Then
                    Buffer = GetBufferFromString(UpdatedStr, strXDataEnvAppName)
                Else
                    Buffer = GetBufferFromString(UpdatedStr, strXDataAppName)
                End If

                AddXRecordData(oTrans, oEnt, Buffer, isEnv)
            Catch ex As Exception
            Finally

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Expects the first child of the XML document to hold a section whose child nodes are Property
    ''' elements with InternalName and Value attributes; only the first such section is scanned. The
    ''' ComponentCode value is set from the library code of the ComponentType found before it, so
    ''' ComponentType must come earlier in node order; if it comes later, the lookup runs with an
    ''' empty type. When no ComponentCode node exists, a new one is appended.
    ''' </summary>
    Private Function AddCompCodeForComponent(ByVal oEntity As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal SymbolProp As HyDrawCAD_InsertSymbol.SymbolProperty, ByVal StrBuff As String, ByVal oCompData As HyDrawCAD_DataInterface.ComponentData) As String
        Dim strUpdatedStr As String
        Dim xmlDoc As New System.Xml.XmlDocument()
        Dim compType As String = String.Empty
        Dim CompCodeAdded As Boolean = False

        Dim NewNode As String = String.Empty

        Try
            xmlDoc.LoadXml(StrBuff)
            ' A document with no child under its first node is returned as it was loaded.
            If xmlDoc.ChildNodes.Item(0).ChildNodes.Count > 0 Then
                For Each InterNode As System.Xml.XmlNode In xmlDoc.ChildNodes.Item(0).ChildNodes.Item(0).ChildNodes
                    If InterNode.Attributes.GetNamedItem("InternalName").Value.ToUpperInvariant = "ComponentType".ToUpperInvariant Then
                        compType = InterNode.Attributes.GetNamedItem("Value").Value
                    End If

                    If InterNode.Attributes.GetNamedItem("InternalName").Value.ToUpperInvariant = "ComponentCode".ToUpperInvariant Then
                        CompCodeAdded = True
                        InterNode.Attributes.GetNamedItem("Value").Value = oCompData.GetComponentCodeFromComponentType(compType)
                        Exit For
                    End If
                Next

                If Not CompCodeAdded Then
                    ' The new node is built as text. A code containing characters such as & or a
                    ' double quote makes the fragment fail to parse, and the Catch then returns
                    ' StrBuff unchanged.
                    NewNode += "<Property"
                    NewNode += " InternalName = ""ComponentCode"""
                    NewNode += " DisplayName = ""Component Code"""
                    NewNode &= " Value = """ & oCompData.GetComponentCodeFromComponentType(compType) & """"
                    NewNode += " SortKey = """ + String.Empty + """"
                    NewNode += " DataType = """ + String.Empty + """"
                    NewNode += "></Property>"

                    Dim fragment As Xml.XmlDocumentFragment = xmlDoc.CreateDocumentFragment()
                    fragment.InnerXml = NewNode
                    xmlDoc.ChildNodes.Item(0).ChildNodes.Item(0).AppendChild(fragment)
                End If
            End If

            strUpdatedStr = xmlDoc.InnerXml.ToString

        Catch ex As Exception
            ' On any parse or attribute error the original text is returned, so
            ' UpdateComponentCode writes back the same data.
            strUpdatedStr = StrBuff
        End Try

        Return strUpdatedStr

    End Function

    ''' <summary>
    ''' Finds every section under the first node named Accessories, in any letter case, and gives
    ''' each child a ComponentCode attribute taken from the library code of its Comptype attribute.
    ''' The attribute is added when absent and overwritten otherwise. A child without Comptype
    ''' raises an exception, and the whole text is then returned unchanged.
    ''' </summary>
    Private Function AddCompCodeForAccessory(ByVal oEntity As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal SymbolProp As HyDrawCAD_InsertSymbol.SymbolProperty, ByVal StrBuff As String, ByVal oCompData As HyDrawCAD_DataInterface.ComponentData) As String
        Dim strUpdatedStr As String
        Dim xmlDoc As New System.Xml.XmlDocument()

        Dim compType As String = String.Empty

        Try
            xmlDoc.LoadXml(StrBuff)

            For i As Integer = 0 To xmlDoc.ChildNodes.Item(0).ChildNodes.Count - 1
                If xmlDoc.ChildNodes.Item(0).ChildNodes.Item(i).Name.ToUpperInvariant = "Accessories".ToUpperInvariant Then
                    For Each InterNode As System.Xml.XmlNode In xmlDoc.ChildNodes.Item(0).ChildNodes.Item(i).ChildNodes
                        compType = InterNode.Attributes.GetNamedItem("Comptype").Value
                        If InterNode.Attributes.GetNamedItem("ComponentCode") Is Nothing Then
                            InterNode.Attributes.Append(xmlDoc.CreateAttribute("ComponentCode"))
                            InterNode.Attributes.GetNamedItem("ComponentCode").Value = oCompData.GetComponentCodeFromComponentType(compType)
                        Else
                            InterNode.Attributes.GetNamedItem("ComponentCode").Value = oCompData.GetComponentCodeFromComponentType(compType)
                        End If
                    Next
                End If
            Next

            strUpdatedStr = xmlDoc.InnerXml.ToString

        Catch ex As Exception
            strUpdatedStr = StrBuff
        End Try

        Return strUpdatedStr

    End Function

#Region "XRecord Data Functions"
    ''' <summary>
    ''' Joins the bytes of all ExtendedDataBinaryChunk values in order and decodes them as UTF-8;
    ''' other typed values, such as the app name, are ignored. Example: chunks of 127 and 40 bytes
    ''' give upper bounds of 126 and then 127 + 40 - 1 = 166, so bytes ends up holding 167 bytes.
    ''' Nothing, or a buffer without chunks, gives an empty string.
    ''' </summary>
    Private Function GetStrFromBuffer(ByVal myResBuffer As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As String
        Dim bytes() As Byte
        Dim count As Integer
        Dim arrcount As Integer
        Dim oldarrcount As Integer
        Dim arr3() As Byte
        If myResBuffer Is Nothing Then Return String.Empty
        count = 1
        Dim result As String = String.Empty
        For Each tv As Autodesk.AutoCAD.DatabaseServices.TypedValue In myResBuffer
            Try
                If tv.TypeCode = Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataBinaryChunk Then
                    arr3 = CType(tv.Value, Byte())
                    ' count only tells the first chunk apart from later ones, whose offset is the
                    ' current array length.
                    If count = 1 Then
                        oldarrcount = 0
                        count = 2
                    Else
                        oldarrcount = bytes.Length()
                        count = count + 1
                    End If
                    arrcount = oldarrcount + arr3.Length - 1

                    ' ReDim takes the new upper bound, not a length, hence the minus 1 above.
                    ReDim Preserve bytes(arrcount)
                    arr3.CopyTo(bytes, oldarrcount)
                End If
            Catch ex As System.Exception
            End Try
        Next
        If Not IsNothing(bytes) Then
            Dim myUTF8Encoder As New System.Text.UTF8Encoding
            result = myUTF8Encoder.GetString(bytes)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Packs Str as UTF-8 after an ExtendedDataRegAppName entry, in binary chunks of at most 127
    ''' bytes. The loop bound uses floating division rounded to an Integer, and the ElseIf branch
    ''' takes whatever remains. Example: 300 bytes give 299/127 = 2.35, rounded to 2, so three
    ''' rounds add 127, 127 and 46 bytes. An empty string adds no chunk.
    ''' </summary>
    Private Function GetBufferFromString(ByVal Str As String, ByVal AppName As String) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataRegAppName, AppName))
        Dim myUTF8Encoder As New System.Text.UTF8Encoding
        Dim arr1(126) As Byte
        Dim last As Integer = 0
        Dim arr2() As Byte = myUTF8Encoder.GetBytes(Str)
        Dim actSize As Integer
        Dim i As Integer
        For i = 0 To (arr2.Length - 1) / 127
            If last < arr2.Length - 127 Then
                Array.Copy(arr2, last, arr1, 0, 127)
                buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataBinaryChunk, arr1))
                last += 127
            ElseIf last < arr2.Length Then
                actSize = arr2.Length - last
                ' The final chunk gets an array of exactly the remaining size.
                ReDim arr1(actSize - 1)
                Array.Copy(arr2, last, arr1, 0, actSize)
                buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataBinaryChunk, arr1))
                last += 127
            End If
        Next
        Return buf
    End Function

    ''' <summary>
    ''' Stores BufferIn as the data of the Xrecord keyed by the app name of a symbol or an envelope
    ''' in acEntity's extension dictionary, creating the dictionary and the Xrecord when they are
    ''' missing. Objects are opened for read and upgraded only around each write. Any exception is
    ''' ignored.
    ''' </summary>
    Private Sub AddXRecordData(ByVal acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction, _
                               ByVal acEntity As Autodesk.AutoCAD.DatabaseServices.Entity, ByVal BufferIn As Autodesk.AutoCAD.DatabaseServices.ResultBuffer, ByVal isEnvelope As Boolean)
        Try
            ' Check if an extension dictionary exists and, if not, add one
            Dim objExtID As Autodesk.AutoCAD.DatabaseServices.ObjectId = acEntity.ExtensionDictionary
            If objExtID.IsNull Then
                ' The entity arrives opened for read, so it is upgraded only to create the
                ' dictionary and then downgraded again.
                acEntity.UpgradeOpen()
                acEntity.CreateExtensionDictionary()
                acEntity.DowngradeOpen()
            End If
            Dim acXDict As Autodesk.AutoCAD.DatabaseServices.DBDictionary = acTrans.GetObject(acEntity.ExtensionDictionary, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            Dim acXRec As Autodesk.AutoCAD.DatabaseServices.Xrecord
            Dim idxrec As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Try
                If isEnvelope Then
                    idxrec = acXDict.GetAt(strXDataEnvAppName)
                Else
                    idxrec = acXDict.GetAt(strXDataAppName)
                End If
                acXRec = acTrans.GetObject(idxrec, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                acXRec.UpgradeOpen()
                acXRec.Data = BufferIn
                acXRec.DowngradeOpen()
            Catch
                ' Reached when the lookup or open fails, for example because the key is absent. A
                ' new Xrecord is added under the key and registered with the transaction, so it is
                ' committed along with everything else.
                acXRec = New Autodesk.AutoCAD.DatabaseServices.Xrecord
                acXRec.Data = BufferIn
                acXDict.UpgradeOpen()
                If isEnvelope Then
                    acXDict.SetAt(strXDataEnvAppName, acXRec)
                Else
                    acXDict.SetAt(strXDataAppName, acXRec)
                End If

                acXDict.DowngradeOpen()
                acTrans.AddNewlyCreatedDBObject(acXRec, True)
            End Try

        Catch ex As Exception
        End Try
    End Sub

#End Region

#End Region

End Class
