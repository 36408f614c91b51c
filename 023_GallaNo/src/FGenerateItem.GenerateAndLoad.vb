' Validates the item-ID options on this form, copies them into shared fields, and then numbers the
' components, accessories and system accessories of the active drawing before refreshing its parts
' list. The Load handler fills the checkboxes, panels and balloon radio groups from My.Settings
' and oHyDwSetting. The Generate click reads those controls back into fields such as
' NumberStartAt, ItemIdStartAt, circuitNumber and the four balloon styles, which the Assign
' routines then use. The click runs in a fixed order: read data, assign IDs, save the last ID,
' regenerate subsystems, then update the parts list. A successful run saves settings and closes
' the form, while Disposed and FormClosed clear myInstance and acDoc.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD2021_Utility.CUtility
Imports HyDrawCAD2021_Utility.Settings
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_ObjectsManager
Imports HyDrawControls
Imports HyDrawSystem
Imports RenneRo

Partial Public Class FGenerateItem
    Inherits Form

#Region "Controls"
    ''' <summary>
    ''' Both buttons are declared WithEvents so the Handles clauses below can bind their click
    ''' handlers.
    ''' </summary>
    Public WithEvents CommandGenerateItem As Button
    Public WithEvents CommandCancel As Button
#End Region

    ''' <summary>
    ''' Every validation failure exits before the buttons are disabled, so the form stays usable for
    ''' a correction. Once processing starts, any exception is caught, and the buttons and status
    ''' label are restored.
    ''' </summary>
    Private Sub CommandGenerateItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _
        CommandGenerateItem.Click

        ' Used only as the loop variable over SymbolObjIds when subsystem child assembly IDs are
        ' updated.
        Dim oObjid As ObjectId
        Try
            ' These checkbox states are written to My.Settings here but only reach disk through
            ' Save, either at the end of a successful run or in the Disposed handler.
            My.Settings.UseCurrentBalloon = ChkUseCurntBalloonType.Checked
            My.Settings.IncludeChildItems = ChkIncludeChild.Checked
            ' Reset on every run, so an ISO run starts from zero and an alphabetic start leaves it
            ' at zero. A numeric start overwrites it through TryParse.
            NumberStartAt = 0
            ' The ISO style needs a circuit number, while the installation number is optional.
            If OnamingStyle = EnumNamingStyle.kISOStyle Then 'Circuit number and Installation Number & ItemNumber
                If TxtCircuit.Text = String.Empty Then
                    MsgBox(resManager.GetString("EnterCircuitNumber"), MsgBoxStyle.OkOnly, Text)
                    Exit Sub
                End If
                circuitNumber = TxtCircuit.Text
                ' Whitespace-only text becomes empty; any other text is kept as typed, without
                ' trimming.
                If TxtInstallation.Text.Trim() = String.Empty Then
                    installationNumber = String.Empty
                Else
                    installationNumber = TxtInstallation.Text
                End If

                If installationNumber <> String.Empty Then
                    installationNumber = installationNumber
                End If
                ' The medium code is read from the combo that the Load handler fills only for the
                ' ISO style.
                MediumCode = GetMediumCode()

                ' The subsystem flag comes from the ISO-specific checkbox here and from
                ' ChkIncludeChild in the other branch.
                IsSubsystem = ChkIncludeChildISO.CheckState
            Else
                ' A start value outside ISO style must be either a positive whole number or purely
                ' alphabetic.
                If txtStartWith.Text = "" Then
                    MsgBox(resManager.GetString("PleaseEnterTheStartingItemID"), MsgBoxStyle.OkOnly, Text)
                    txtStartWith.Focus()
                    Exit Sub
                End If
                ' IsNumeric also accepts text that Integer.TryParse rejects, such as a value with
                ' a decimal part. That text falls through to the EnterAValidNumber message.
                If IsNumeric(txtStartWith.Text) Then
                    If Integer.TryParse(txtStartWith.Text, NumberStartAt) Then
                        ' Zero and negative numbers are refused; for example, "0" parses to 0 and
                        ' "-3" parses to -3, and both show the greater-than-zero message.
                        If NumberStartAt <= 0 Then
                            MsgBox(resManager.GetString("ItemIDShouldStartWithANumberGreaterThanZero"), MsgBoxStyle.OkOnly,
                                   Text)
                            txtStartWith.SelectAll()
                            txtStartWith.Focus()
                            Exit Sub
                        End If
                    Else
                        MsgBox(resManager.GetString("EnterAValidNumber"), MsgBoxStyle.OkOnly, Text)
                        txtStartWith.SelectAll()
                        txtStartWith.Focus()
                        Exit Sub
                    End If
                Else
                    ' Letters are allowed only with sequential naming and no grouping by component
                    ' code. In that case ItemIdStartAt holds the text and NumberStartAt stays 0.
                    If IsAlphabetic(txtStartWith.Text) = True Then
                        If OnamingStyle = EnumNamingStyle.kOptionSequential And oHyDwSetting.GroupByComponentCode = False Then
                            ItemIdStartAt = txtStartWith.Text
                        Else
                            MsgBox(
                                resManager.GetString("GroupingOfItemsIsSelectedInHydrawOptionsItemIdShouldBeNumeric"),
                                MsgBoxStyle.OkOnly, Text)
                            txtStartWith.SelectAll()
                            txtStartWith.Focus()
                            Exit Sub
                        End If
                    Else
                        MsgBox(resManager.GetString("ItemIdShouldBeEitherNumericOrAlphabetic"),
                               MsgBoxStyle.OkOnly, Text)
                        txtStartWith.SelectAll()
                        txtStartWith.Focus()
                        Exit Sub
                    End If
                End If
                IsSubsystem = ChkIncludeChild.CheckState
            End If


            ' Both buttons stay disabled until the parts list has been updated or the run fails.
            CommandCancel.Enabled = False
            CommandGenerateItem.Enabled = False
            ' Each radio group maps to an EnumBalloonType. If no button in a group is checked, the
            ' field keeps the value the Load handler read from oHyDwSetting.
            If CompBalloonCtrl.RbtnCircle.Checked Then
                BalloonStyle = EnumBalloonType.kCircle
            ElseIf CompBalloonCtrl.RbtnOval.Checked Then
                BalloonStyle = EnumBalloonType.kOval
            ElseIf CompBalloonCtrl.RbtnRectangle.Checked Then
                BalloonStyle = EnumBalloonType.kRectangle
            ElseIf CompBalloonCtrl.RbtnRoundedRectangle.Checked Then
                BalloonStyle = EnumBalloonType.kRoundedRectangle
            ElseIf CompBalloonCtrl.RbtnHexagon.Checked Then
                BalloonStyle = EnumBalloonType.kHexagon
            ElseIf CompBalloonCtrl.RbtnNone.Checked Then
                BalloonStyle = EnumBalloonType.kNone
            End If
            If SubSystemBalloonCtrl.RbtnCircle.Checked Then
                SubsystemBalloonStyle = EnumBalloonType.kCircle
            ElseIf SubSystemBalloonCtrl.RbtnOval.Checked Then
                SubsystemBalloonStyle = EnumBalloonType.kOval
            ElseIf SubSystemBalloonCtrl.RbtnRectangle.Checked Then
                SubsystemBalloonStyle = EnumBalloonType.kRectangle
            ElseIf SubSystemBalloonCtrl.RbtnRoundedRectangle.Checked Then
                SubsystemBalloonStyle = EnumBalloonType.kRoundedRectangle
            ElseIf SubSystemBalloonCtrl.RbtnHexagon.Checked Then
                SubsystemBalloonStyle = EnumBalloonType.kHexagon
            ElseIf SubSystemBalloonCtrl.RbtnNone.Checked Then
                SubsystemBalloonStyle = EnumBalloonType.kNone
            End If
            If AccessoryBalloonCtrl.RbtnCircle.Checked Then
                AccessoryBalloonStyle = EnumBalloonType.kCircle
            ElseIf AccessoryBalloonCtrl.RbtnOval.Checked Then
                AccessoryBalloonStyle = EnumBalloonType.kOval
            ElseIf AccessoryBalloonCtrl.RbtnRectangle.Checked Then
                AccessoryBalloonStyle = EnumBalloonType.kRectangle
            ElseIf AccessoryBalloonCtrl.RbtnRoundedRectangle.Checked Then
                AccessoryBalloonStyle = EnumBalloonType.kRoundedRectangle
            ElseIf AccessoryBalloonCtrl.RbtnHexagon.Checked Then
                AccessoryBalloonStyle = EnumBalloonType.kHexagon
            ElseIf AccessoryBalloonCtrl.RbtnNone.Checked Then
                AccessoryBalloonStyle = EnumBalloonType.kNone
            End If
            If HoseBalloonControl.RbtnCircle.Checked Then
                HoseBalloonStyle = EnumBalloonType.kCircle
            ElseIf HoseBalloonControl.RbtnOval.Checked Then
                HoseBalloonStyle = EnumBalloonType.kOval
            ElseIf HoseBalloonControl.RbtnRectangle.Checked Then
                HoseBalloonStyle = EnumBalloonType.kRectangle
            ElseIf HoseBalloonControl.RbtnRoundedRectangle.Checked Then
                HoseBalloonStyle = EnumBalloonType.kRoundedRectangle
            ElseIf HoseBalloonControl.RbtnHexagon.Checked Then
                HoseBalloonStyle = EnumBalloonType.kHexagon
            ElseIf HoseBalloonControl.RbtnNone.Checked Then
                HoseBalloonStyle = EnumBalloonType.kNone
            End If
            ' Dash gives "-" and Dot gives ".", and any other setting gives an empty separator.
            ' The separator is passed to AssignComponentAccessoryIDAsPerComp.
            If oHyDwSetting.ItemIDSeparator = EnumItemIDSeparator.kDash Then
                ItemIdSeparator = "-"
            ElseIf oHyDwSetting.ItemIDSeparator = EnumItemIDSeparator.kDot Then
                ItemIdSeparator = "."
            Else
                ItemIdSeparator = String.Empty
            End If
            ' This flag is also passed to the per-component accessory assignment.
            If oHyDwSetting.AccessoryItemIDCount = EnumItemIDCount.kNumeric Then
                IsAccerySubIDNumeric = True
            Else
                IsAccerySubIDNumeric = False
            End If
            'Assign ItemID for Component
            lblStatus.Text = resManager.GetString("ReadingComponents")
            ' Runs before any Assign step below, on every run, whichever checkboxes are set.
            Call ReadComponentAndAccessoryData()
            ' A new Collection is made on each run, so entries from an earlier run are not carried
            ' into this one.
            ISOItemCodeIndexColl = New Collection
            If chkComponents.Checked Then
                AssignComponentID()
            End If

            ' Each symbol in SymbolObjIds has its subsystem child assembly ID updated, whether or
            ' not components were numbered above.
            If SubsystemWithNoChildSelected Then
                For Each oObjid In SymbolObjIds
                    oSymbolProperty.UpadateSubSystemChildAssemblyID(oObjid)
                Next
            End If

            If chkCompAccessories.Checked Then

                lblStatus.Text = resManager.GetString("ReadingComponents")
                ' DoEvents lets the status label repaint before the long accessory work blocks the
                ' UI thread.
                System.Windows.Forms.Application.DoEvents()
                'Check for the Accessory Sub ID as per Component
                If oHyDwSetting.DisplayAccessoryItemIDAsPerComponent = False Then
                    Call SortComponentAccessory()
                    AssignComponentAccessoryID()
                Else
                    AssignComponentAccessoryIDAsPerComp(ItemIdSeparator, IsAccerySubIDNumeric)
                    RemoveComponentAccessories()
                    AssignComponentAccessoryID()
                End If
            End If
            If chkSystemAccessories.Checked Then
                AssignSystemAccessoriesID()
            End If

            If Not oHyDwSetting.GroupByComponentCode Then
                ' The last used ID is stored as NumberStartAt minus one, as text, so a value of 11
                ' is saved as "10". When grouping by component code, nothing is saved.
                Call SaveLastItemIDUsed(CStr(NumberStartAt - 1), acDoc)
            End If
            ' Subsystems are regenerated after all IDs are assigned and before the parts list is
            ' refreshed, so the table reads the updated drawing.
            RegenSubSystems()
            If chkSystemAccessories.Checked Then
                HyDrawObjectsManager.UpdateSystsemAccessories()
            End If
            lblStatus.Text = "Updating parts list"
            System.Windows.Forms.Application.DoEvents()
            ' The parts list of the active system is refreshed for the collected symbols, with the
            ' flag set to True.
            HyDrawObjectsManager.UpdatePartListTableforActiveSystem(SymbolObjIds, True)
            CommandCancel.Enabled = True
            CommandGenerateItem.Enabled = True
            lblStatus.Text = String.Empty
            If OnamingStyle <> EnumNamingStyle.kISOStyle Then
                If oHyDwSetting.GroupByComponentCode = False Then
                    Call SaveLastItemIDUsed(CStr(NumberStartAt - 1), acDoc)
                End If
                ' The start text as entered, numeric or alphabetic, is stored in My.Settings.
                My.Settings.ItemIDStartWith = txtStartWith.Text
            Else
                Dim Num As Integer
                ' Only a whole-number circuit is advanced; for example, "7" becomes "8", and a
                ' non-integer circuit text is left unchanged.
                If Integer.TryParse(circuitNumber, Num) Then TxtCircuit.Text = CStr(CDbl(Num.ToString()) + 1)
                CommandCancel.Text = resManager.GetString("Close")
            End If
            ' Save writes every My.Settings value assigned above, including the two checkbox
            ' states from the start of the run.
            My.Settings.HoseChecked = ChkHoses.CheckState
            My.Settings.Save()
            Me.Close()
        Catch ex As Exception
            CommandCancel.Enabled = True
            CommandGenerateItem.Enabled = True
            lblStatus.Text = String.Empty
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Text)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the component, subsystem and accessory balloon types into oHyDwSetting and stores
    ''' them in the current document through SaveData. The hose balloon type is not written.
    ''' </summary>
    Private Sub SaveBalloonStyles(ByVal BalloonType As EnumBalloonType, ByVal SubSystemBalloonType As EnumBalloonType, ByVal AccessoryBalloonType As EnumBalloonType)
        oHyDwSetting.BalloonType = BalloonType
        oHyDwSetting.SubSystemBalloonType = SubSystemBalloonType
        oHyDwSetting.AccessoryBalloonType = AccessoryBalloonType
        Call CUtility.SaveData(oHyDwSetting, acDoc)
    End Sub

    ''' <summary>
    ''' Clears myInstance when the form is disposed and saves My.Settings even if no run completed.
    ''' </summary>
    Private Sub FGenerateItem_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
        My.Settings.Save()
        myInstance = Nothing
    End Sub


    ''' <summary>
    ''' Drops the document reference when the form closes; the Load handler sets it again.
    ''' </summary>
    Private Sub FGenerateItem_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        acDoc = Nothing
    End Sub

    ''' <summary>
    ''' acDoc is captured before SymbolProperty is constructed with it. OnamingStyle decides whether
    ''' the ISO panel or the general panel is shown.
    ''' </summary>
    Private Sub FGenerateItem_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        ChkUseCurntBalloonType.Checked = My.Settings.UseCurrentBalloon
        ChkIncludeChild.Checked = My.Settings.IncludeChildItems
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        OnamingStyle = oHyDwSetting.NamingStyle

        ' The string "196" is converted to Double for the call and scaled by screen DPI; at 144
        ' DPI the splitter is placed at 294.
        SplitContainerItemID.SplitterDistance = ChangeDimValueAccordingToDPI("196", Me)
        If OnamingStyle = EnumNamingStyle.kISOStyle Then
            FillMediumCodeCombo()
            SplitContainerItemIDOptions.Panel1Collapsed = False
            SplitContainerItemIDOptions.Panel2Collapsed = True
            PanelISO.Visible = True
            PanelGen.Visible = False
        Else
            SplitContainerItemIDOptions.Panel1Collapsed = True
            SplitContainerItemIDOptions.Panel2Collapsed = False
            PanelISO.Visible = False
            PanelGen.Visible = True
        End If
        Dim oReadSetting As Settings
        ' Settings are read with Nothing as the document, and only the component start-with text
        ' is taken from them.
        oReadSetting = ReadData(Nothing)
        txtStartWith.Text = oReadSetting.CompItemIDStartWith
        oReadSetting = Nothing
        oSymbolProperty = New SymbolProperty(acDoc)
        ChkHoses.Checked = My.Settings.HoseChecked
        ' While accessory IDs follow their component, the component-accessory checkbox cannot be
        ' changed.
        If oHyDwSetting.DisplayAccessoryItemIDAsPerComponent Then chkCompAccessories.Enabled = False
        ' The four balloon fields are seeded from document settings; LoadControl then pushes them
        ' into the radio controls.
        AccessoryBalloonStyle = oHyDwSetting.AccessoryBalloonType
        BalloonStyle = oHyDwSetting.BalloonType
        SubsystemBalloonStyle = oHyDwSetting.SubSystemBalloonType
        HoseBalloonStyle = oHyDwSetting.HoseBalloonType

        LoadControl()

    End Sub

    ''' <summary>
    ''' Multiplies the value by DpiX/96, so 96 DPI leaves it unchanged and 120 DPI turns 196 into
    ''' 245. A Nothing control returns the value as given. If CreateGraphics throws, the exception
    ''' is swallowed and the function returns 0, the default Double.
    ''' </summary>
    Public Shared Function ChangeDimValueAccordingToDPI(ByVal Value As Double, ByVal oControl As Control) As Double
        Dim OneInchEqualTo As Double
        Try
            If Not oControl Is Nothing Then
                Dim g1 As Graphics = oControl.CreateGraphics()
                ' 96 DPI is the base scale of 1.0.
                OneInchEqualTo = g1.DpiX / 96.0F
                ChangeDimValueAccordingToDPI = Value * OneInchEqualTo
                g1.Dispose()
            Else
                ChangeDimValueAccordingToDPI = Value
            End If


        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Selects the stored style in each of the four balloon controls through StateChanged. A value
    ''' outside the six handled cases leaves that control as it was. Only the component and
    ''' accessory controls are brought to front, and all four are rescaled.
    ''' </summary>
    Private Sub LoadControl()
        If BalloonStyle = EnumBalloonType.kCircle Then
            CompBalloonCtrl.StateChanged(EnumBalloonType.kCircle)
        ElseIf BalloonStyle = EnumBalloonType.kHexagon Then
            CompBalloonCtrl.StateChanged(EnumBalloonType.kHexagon)
        ElseIf BalloonStyle = EnumBalloonType.kNone Then
            CompBalloonCtrl.StateChanged(EnumBalloonType.kNone)
        ElseIf BalloonStyle = EnumBalloonType.kOval Then
            CompBalloonCtrl.StateChanged(EnumBalloonType.kOval)
        ElseIf BalloonStyle = EnumBalloonType.kRectangle Then
            CompBalloonCtrl.StateChanged(EnumBalloonType.kRectangle)
        ElseIf BalloonStyle = EnumBalloonType.kRoundedRectangle Then
            CompBalloonCtrl.StateChanged(EnumBalloonType.kRoundedRectangle)
        End If
        CompBalloonCtrl.BringToFront()
        CompBalloonCtrl.ScaleControls()
        If AccessoryBalloonStyle = EnumBalloonType.kCircle Then
            AccessoryBalloonCtrl.StateChanged(EnumBalloonType.kCircle)
        ElseIf AccessoryBalloonStyle = EnumBalloonType.kHexagon Then
            AccessoryBalloonCtrl.StateChanged(EnumBalloonType.kHexagon)
        ElseIf AccessoryBalloonStyle = EnumBalloonType.kNone Then
            AccessoryBalloonCtrl.StateChanged(EnumBalloonType.kNone)
        ElseIf AccessoryBalloonStyle = EnumBalloonType.kOval Then
            AccessoryBalloonCtrl.StateChanged(EnumBalloonType.kOval)
        ElseIf AccessoryBalloonStyle = EnumBalloonType.kRectangle Then
            AccessoryBalloonCtrl.StateChanged(EnumBalloonType.kRectangle)
        ElseIf AccessoryBalloonStyle = EnumBalloonType.kRoundedRectangle Then
            AccessoryBalloonCtrl.StateChanged(EnumBalloonType.kRoundedRectangle)
        End If
        AccessoryBalloonCtrl.BringToFront()
        AccessoryBalloonCtrl.ScaleControls()
        If SubsystemBalloonStyle = EnumBalloonType.kCircle Then
            SubSystemBalloonCtrl.StateChanged(EnumBalloonType.kCircle)
        ElseIf SubsystemBalloonStyle = EnumBalloonType.kHexagon Then
            SubSystemBalloonCtrl.StateChanged(EnumBalloonType.kHexagon)
        ElseIf SubsystemBalloonStyle = EnumBalloonType.kNone Then
            SubSystemBalloonCtrl.StateChanged(EnumBalloonType.kNone)
        ElseIf SubsystemBalloonStyle = EnumBalloonType.kOval Then
            SubSystemBalloonCtrl.StateChanged(EnumBalloonType.kOval)
        ElseIf SubsystemBalloonStyle = EnumBalloonType.kRectangle Then
            SubSystemBalloonCtrl.StateChanged(EnumBalloonType.kRectangle)
        ElseIf SubsystemBalloonStyle = EnumBalloonType.kRoundedRectangle Then
            SubSystemBalloonCtrl.StateChanged(EnumBalloonType.kRoundedRectangle)
        End If
        SubSystemBalloonCtrl.ScaleControls()
        If HoseBalloonStyle = EnumBalloonType.kCircle Then
            HoseBalloonControl.StateChanged(EnumBalloonType.kCircle)
        ElseIf HoseBalloonStyle = EnumBalloonType.kHexagon Then
            HoseBalloonControl.StateChanged(EnumBalloonType.kHexagon)
        ElseIf HoseBalloonStyle = EnumBalloonType.kNone Then
            HoseBalloonControl.StateChanged(EnumBalloonType.kNone)
        ElseIf HoseBalloonStyle = EnumBalloonType.kOval Then
            HoseBalloonControl.StateChanged(EnumBalloonType.kOval)
        ElseIf HoseBalloonStyle = EnumBalloonType.kRectangle Then
            HoseBalloonControl.StateChanged(EnumBalloonType.kRectangle)
        ElseIf HoseBalloonStyle = EnumBalloonType.kRoundedRectangle Then
            HoseBalloonControl.StateChanged(EnumBalloonType.kRoundedRectangle)
        End If
        HoseBalloonControl.ScaleControls()
    End Sub

    ''' <summary>
    ''' Returns the existing item from the active system when there is one. Otherwise it builds a
    ''' Port or Component for a block reference, depending on IsPortSymbol, or an Envelope for a
    ''' lightweight polyline that IsEnvelope accepts, and fills it from the symbol's data. Other
    ''' entity types and non-envelope polylines yield Nothing. A newly built object is not added to
    ''' the system here.
    ''' </summary>
    Private Function GetCompObject(ByVal symbolid As ObjectId) As Object
        Dim oAccessory As Object = Nothing

        ' The lookup key is the numeric value of the entity handle, converted to a decimal string.
        oAccessory = HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(symbolid.Handle.Value.ToString)
        If oAccessory Is Nothing Then
            ' The DXF class name is upper-cased before comparison, so the match does not depend on
            ' case.
            If symbolid.ObjectClass.DxfName.ToUpper.Equals("INSERT") Then

                If oSymbolProperty.IsPortSymbol(symbolid) Then
                    oAccessory = New Port
                Else
                    oAccessory = New Component
                End If
            ElseIf symbolid.ObjectClass.DxfName.ToUpper.Equals("LWPOLYLINE") Then
                If oSymbolProperty.IsEnvelope(symbolid) Then
                    oAccessory = New Envelope
                End If
            End If
            If oAccessory IsNot Nothing Then
                oSymbolProperty.ReadData(symbolid, oAccessory)
            End If
        End If
        Return oAccessory
    End Function

End Class
