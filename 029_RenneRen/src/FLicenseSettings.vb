' Windows Forms dialog for choosing standalone or license-server licensing, activating, repairing
' or returning a local license, and borrowing or returning a license from a server. Load starts
' the license-check job and the activation utility, then reads the saved mode, server and port
' from MLicenseCheck.oUtility. CheckedActivation picks SelectedActivity, which the Activate button
' then carries out. PopulateAvailableGrid fills TotalLicense and LicenseUsed, and those two values
' decide whether Borrow is enabled; an existing borrow locks the network settings. OK and Apply
' write the choices back to oUtility, and closing the form saves application settings.
Imports RenneRo
Public Class FLicenseSettings
    ''' <summary>
    ''' Owns the license-check job whose JobHandle is passed to every FlexNet.Feature call below;
    ''' Load sets UseSharedJob and calls ClassInitialize on it before anything uses the handle.
    ''' </summary>
    Private oLicenseCheck As New CLicenseCheck()
    Private oError As String = String.Empty
    ''' <summary>
    ''' Filled by GetBorrowedProduct when a borrow exists and later handed to ReturnBorrowLicense;
    ''' while it is blank, BtnReturn_Click does nothing.
    ''' </summary>
    Private BorrowedFULID As String = String.Empty
    ''' <summary>
    ''' LicenseUsed and TotalLicense are filled by FetchLicenseInfoOfVersion in
    ''' PopulateAvailableGrid; Borrow is enabled only while the total is greater than the used
    ''' count, e.g. 5 total and 3 used enables it, 5 and 5 does not.
    ''' </summary>
    Private LicenseUsed As Integer = 0
    Private TotalLicense As Integer = 0

    ''' <summary>
    ''' Set by CheckedActivation and read by BtnActivate_Click to decide which LicenseAuthorization
    ''' mode to open.
    ''' </summary>
    Private SelectedActivity As MLicenseCheck.ActivityModes = MLicenseCheck.ActivityModes.Activation
    Private IsTrusted As LicenseStatus = LicenseStatus.Valid
    ''' <summary>
    ''' Read by GetVersionCount and GetAvailableVersionForBorrowing as "~"-separated entries, each
    ''' made of at least three "|"-separated fields.
    ''' </summary>
    Private LicenseVersionsDetails As String = String.Empty
    Private ActivationUtilityInst As FlexNet.ActivationUtility
    ''' <summary>
    ''' Upper limit in days for a borrow; it bounds the date picker and is checked again on Borrow
    ''' and whenever the picked date changes.
    ''' </summary>
    Private Const MaxBorrowPeriod As Integer = 30
    Private FulfillmentID As String = String.Empty
    Private StrTSData As String = String.Empty
    ''' <summary>
    ''' Shared by all instances of the form and also handed to LicenseAuthorization, so control
    ''' captions and messages come from the same resources.
    ''' </summary>
    Private Shared resManager As New ResManager

    Public Sub New()
        InitializeComponent()
        Application.EnableVisualStyles()
        ' Runs after InitializeComponent because it updates the controls that the designer code
        ' creates.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub

    Private Sub FLicenseSettings_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Runs on every close, including Cancel, so changes already written to settings by Apply
        ' are kept even if OK is not pressed.
        My.Settings.Save()
    End Sub

    Private Sub FormLicenseSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Base size 625 x 475 is scaled for the current DPI so the layout keeps its proportions on
        ' high-DPI screens.
        Me.Width = ChangeDimValueAccordingToDPI(625, Me)
        Me.Height = ChangeDimValueAccordingToDPI(475, Me)

        ' UseSharedJob must be set before ClassInitialize, because JobHandle, which every later
        ' call uses, comes from that initialization.
        oLicenseCheck.UseSharedJob = False
        oLicenseCheck.ClassInitialize()

        ' Initiate FlexUtility class to activate and get information about the license.
        ActivationUtilityInst = New FlexNet.ActivationUtility

        If MLicenseCheck.oUtility.LockIsStandAlone = False Then
            TextBoxServerIPAddress.Text = MLicenseCheck.oUtility.LockComputerName.Trim
            ' Each Tag holds the last applied value; SetApplyButton compares Text with Tag to tell
            ' whether the user has unapplied edits.
            TextBoxServerIPAddress.Tag = TextBoxServerIPAddress.Text
            ' A saved port of "0" is shown as an empty box rather than as the number.
            If MLicenseCheck.oUtility.LockServerPort.Trim <> "0" Then
                TextBoxServerPort.Text = MLicenseCheck.oUtility.LockServerPort.Trim
            Else
                TextBoxServerPort.Text = String.Empty
            End If
            TextBoxServerPort.Tag = TextBoxServerPort.Text

            ' The utility expects the server as "port@host", e.g. port 27000 on host srv01 gives
            ' "27000@srv01"; it must be set before the grids are filled, since they query that
            ' server.
            ActivationUtilityInst.ActivationServer = TextBoxServerPort.Text & "@" & TextBoxServerIPAddress.Text
            ActivationUtilityInst.CommunicationType = FlexNet.CommunicationTypes.licenseServer
            ' If this changes the radio state, CheckedChanged runs SetLicenseOptions, which adds
            ' or removes the matching tab pages.
            RadioButtonNetwork.Checked = True
            PopulateBorrowedProduct()
            PopulateAvailableGrid()
        Else 'Standalone 
            ActivationUtilityInst.CommunicationType = FlexNet.CommunicationTypes.none
            RadioButtonStandAlone.Checked = True
        End If
        ' The picker allows only today up to MaxBorrowPeriod days ahead; BtnBorrow_Click and
        ' DateTimePickerBorrow_ValueChanged check the same range again.
        DateTimePickerBorrow.MinDate = System.DateTime.Today
        DateTimePickerBorrow.MaxDate = System.DateTime.Today.AddDays(MaxBorrowPeriod)
        ' Runs before CheckedActivation, which reads FulfillmentID to choose between trial and
        ' term wording.
        StrTSData = ActivationUtilityInst.GetLicensDetails(FulfillmentID)
        CheckedActivation()
        ' Borrow starts disabled and is turned on only when the server reported free seats in
        ' PopulateAvailableGrid.
        If TotalLicense > LicenseUsed Then
            BtnBorrow.Enabled = True
        End If
        SetApplyButton()

    End Sub

    Private Sub RadioButtonStandAlone_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonStandAlone.CheckedChanged
        SetLicenseOptions()
    End Sub

    Private Sub RadioButtonNetwork_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonNetwork.CheckedChanged
        SetLicenseOptions()
    End Sub

    ''' <summary>
    ''' Switches the dialog between modes: standalone disables the server fields, shows the
    ''' license-storage tab and reloads local license details, while network restores the saved
    ''' server and port, shows the borrow tab and disables Activate. It also records the mode in the
    ''' feature attributes and, for standalone only, in oUtility.
    ''' </summary>
    Public Sub SetLicenseOptions()
        If RadioButtonStandAlone.Checked = True Then
            LabelServerIPAddress.Enabled = False
            TextBoxServerIPAddress.Enabled = False
            LabelServerPort.Enabled = False
            TextBoxServerPort.Enabled = False
            BtnActivate.Enabled = True
            BtnApply.Enabled = False
            FlexNet.Feature.SetAttrForLicenseType(oLicenseCheck.JobHandle, False, False, ActivationUtilityInst)
            MLicenseCheck.oUtility.LockIsStandAlone = True

            ' The tabs are swapped rather than hidden, so only the page that fits the current mode
            ' is in TabPages; the Contains checks keep repeated calls from adding a page twice.
            If Not TabLicenseOption.TabPages.Contains(TabPageLicenseStorage) Then
                TabLicenseOption.TabPages.Add(TabPageLicenseStorage)
            End If
            If TabLicenseOption.TabPages.Contains(TabPageBorrow) Then
                TabLicenseOption.TabPages.Remove(TabPageBorrow)
            End If
            TabLicenseOption.Refresh()
            ' Refreshes the license details before CheckedActivation and PopulateTS, because both
            ' read the state they depend on.
            StrTSData = ActivationUtilityInst.GetLicensDetails(FulfillmentID)
            CheckedActivation()
            PopulateTS()
        Else
            LabelServerIPAddress.Enabled = True
            TextBoxServerIPAddress.Enabled = True
            TextBoxServerIPAddress.Text = MLicenseCheck.oUtility.LockComputerName.Trim
            TextBoxServerIPAddress.Tag = TextBoxServerIPAddress.Text
            TextBoxServerPort.Text = MLicenseCheck.oUtility.LockServerPort.Trim
            LabelServerPort.Enabled = True
            TextBoxServerPort.Enabled = True
            BtnActivate.Enabled = False
            FlexNet.Feature.SetAttrForLicenseType(oLicenseCheck.JobHandle, True, False, ActivationUtilityInst)
            If Not TabLicenseOption.TabPages.Contains(TabPageBorrow) Then
                TabLicenseOption.TabPages.Add(TabPageBorrow)
            End If
            If TabLicenseOption.TabPages.Contains(TabPageLicenseStorage) Then
                TabLicenseOption.TabPages.Remove(TabPageLicenseStorage)
            End If
            TabLicenseOption.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Sets the Activate button caption and SelectedActivity from the activation utility's license
    ''' state, tested in a fixed order: trial, newer-version license, repair needed, already
    ''' activated, and finally plain activation. For a trial it also sets IsTrusted from the product
    ''' license's trust flags and expiry.
    ''' </summary>
    Private Sub CheckedActivation()
        If ActivationUtilityInst.IsTrialLicense = True Then
            Dim oPLS As FlexNet.ProductLicenseSpecification
            oPLS = ActivationUtilityInst.GetProductLicenseSpecification(False)
            If Not oPLS Is Nothing Then
                ' A license whose trust flags are not fully trusted counts as broken; the expiry
                ' check runs only when the flags are fully trusted.
                Dim trustCheck As FlexNet.TrustFlags = oPLS.GetTrustFlags()
                IsTrusted = LicenseStatus.Broken
                If Not trustCheck = FlexNet.TrustFlags.fullyTrusted Then
                    IsTrusted = LicenseStatus.Broken
                ElseIf oPLS.IsProductLicenseExpired Then
                    IsTrusted = LicenseStatus.Expired
                End If
            End If
            ' A fulfillment ID ending in "_TRIAL", in any letter case, or a blank one means there
            ' is no term license yet, so the only action offered is activation.
            If FulfillmentID.ToUpperInvariant.EndsWith("_TRIAL") Or FulfillmentID.Trim = "" Then
                'New Version of the product does not have license yet
                TxtLineType.Text = resManager.GetString("TrialMsg")
                BtnActivate.Text = resManager.GetString("ActivateAction")
                SelectedActivity = MLicenseCheck.ActivityModes.Activation
            Else
                TxtLineType.Text = resManager.GetString("TermLicense")
                BtnActivate.Text = resManager.GetString("Transfer")
                ' An expired term license is offered activation again instead of a transfer.
                If IsTrusted = LicenseStatus.Expired Then
                    BtnActivate.Text = resManager.GetString("ActivateAction")
                    SelectedActivity = MLicenseCheck.ActivityModes.Activation
                Else
                    SelectedActivity = MLicenseCheck.ActivityModes.RReturn
                End If
            End If
        ElseIf ActivationUtilityInst.IsNewerVersionSALicense = True Then
            BtnActivate.Text = resManager.GetString("ActivateAction")
            ' For a newer-version license the button is disabled and SelectedActivity is left
            ' unchanged.
            BtnActivate.Enabled = False
        ElseIf ActivationUtilityInst.IsRepairNeeded = -1 Then
            BtnActivate.Text = resManager.GetString("ReActivate")
            SelectedActivity = MLicenseCheck.ActivityModes.Repair
        ElseIf ActivationUtilityInst.IsProductActivated = True Then
            BtnActivate.Text = resManager.GetString("Transfer")
            SelectedActivity = MLicenseCheck.ActivityModes.RReturn
        Else
            BtnActivate.Text = resManager.GetString("ActivateAction")
            SelectedActivity = MLicenseCheck.ActivityModes.Activation
        End If
    End Sub

    ''' <summary>
    ''' Reloads the borrowed-license grid, but only when both a server and a port are entered; if
    ''' the utility reports a borrow, BorrowedFULID is filled and the row is drawn.
    ''' </summary>
    Private Sub PopulateBorrowedProduct()
        If Not TextBoxServerIPAddress.Text = String.Empty And Not TextBoxServerPort.Text = String.Empty Then
            Dim BorrowedDate As String = String.Empty
            Dim BorrowedVersion As String
            ' The grid is cleared first, so a failed lookup leaves it empty and
            ' PopulateAvailableGrid may then show available seats.
            DGVBorrowedLicense.Rows.Clear()
            If ActivationUtilityInst.GetBorrowedProduct(BorrowedFULID, BorrowedDate, BorrowedVersion) Then
                PopulateReturnGridView(BorrowedDate, BorrowedVersion)
            End If
        End If
    End Sub

' ****************************************************************************
#Region "Events"
    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Standalone needs no validation. Network mode requires a non-empty server and a numeric port,
    ''' and on a failed check it returns with focus on the bad field and the form left open.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOk.Click

        If RadioButtonStandAlone.Checked = True Then
            MLicenseCheck.oUtility.LockIsStandAlone = True
        Else
            Dim StrServerPort As String
            If TextBoxServerIPAddress.Text = "" Then
                MsgBox(resManager.GetString("EnterServerName"), MsgBoxStyle.OkOnly, Me.Text)
                TextBoxServerIPAddress.Focus()
                Exit Sub
            End If
            StrServerPort = TextBoxServerPort.Text.Trim
            If StrServerPort = "" Then
                MsgBox(resManager.GetString("EnterValidPortNumberEG8085"), MsgBoxStyle.OkOnly, Me.Text)
                TextBoxServerPort.Focus()
                Exit Sub
            End If
            If IsNumeric(StrServerPort) = False Then
                MsgBox(resManager.GetString("EnterValidPortNumberEG8085"), MsgBoxStyle.OkOnly, Me.Text)
                TextBoxServerPort.Focus()
                Exit Sub
            End If
            MLicenseCheck.oUtility.LockIsStandAlone = False
            MLicenseCheck.oUtility.LockComputerName = TextBoxServerIPAddress.Text.Trim
            MLicenseCheck.oUtility.LockServerPort = StrServerPort
        End If
        Me.Close()

    End Sub

    Private Sub BtnActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnActivate.Click

        'Call Activation
        Select Case SelectedActivity
            ' Each mode opens the same authorization dialog modally with the matching activity;
            ' the resource manager is set beforehand so that the dialog's text comes from the same
            ' resources.
            Case MLicenseCheck.ActivityModes.Activation
                LicenseAuthorization.SetResourceManager(resManager)
                With New LicenseAuthorization(MLicenseCheck.ActivityModes.Activation, True)
                    .ShowDialog()
                End With
            Case MLicenseCheck.ActivityModes.Repair
                LicenseAuthorization.SetResourceManager(resManager)
                With New LicenseAuthorization(MLicenseCheck.ActivityModes.Repair, True)
                    .ShowDialog()
                End With
            Case MLicenseCheck.ActivityModes.RReturn
                LicenseAuthorization.SetResourceManager(resManager)
                With New LicenseAuthorization(MLicenseCheck.ActivityModes.RReturn, True)
                    .ShowDialog()
                End With
        End Select
        ' Runs after the modal dialog closes, so the caption and next action reflect whatever that
        ' dialog changed.
        CheckedActivation()

    End Sub

    Private Sub BtnRefreshTS_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnRefreshTS.Click
        PopulateTS()
    End Sub

    Private Sub PopulateTS()
        Dim strContents As String
        Try
            strContents = ActivationUtilityInst.TrustedStorageContents()
            Dim lData() As String = strContents.Split(Environment.NewLine)
            ' Empty contents clear every field instead of indexing into the split result.
            If Not strContents = "" Then
                TxtLineType.Text = resManager.GetString("Standalone")
                ' A trial line type is refined by FulfillmentID in the same way as
                ' CheckedActivation, and the Activate button is enabled or disabled here as well.
                If lData(0).Trim.ToUpperInvariant = "TRIAL" Then
                    'Upgrade License will be activated then it be a Standalone license. 
                    TxtLineType.Text = resManager.GetString("TrialMsg")
                    If Not FulfillmentID = "" Then
                        If FulfillmentID.ToUpperInvariant.EndsWith("_TRIAL") Then
                            'New Version of the product does not have license yet
                            TxtLineType.Text = resManager.GetString("TrialMsg")
                            BtnActivate.Text = resManager.GetString("ActivateAction")
                            BtnActivate.Enabled = False
                        Else 'UL
                            TxtLineType.Text = resManager.GetString("TermLicense")
                            BtnActivate.Text = resManager.GetString("Transfer")
                            If IsTrusted = LicenseStatus.Expired Then
                                BtnActivate.Text = resManager.GetString("ActivateAction")
                                SelectedActivity = MLicenseCheck.ActivityModes.Activation
                            Else
                                SelectedActivity = MLicenseCheck.ActivityModes.RReturn
                            End If

                            BtnActivate.Enabled = True
                        End If
                    ElseIf FulfillmentID = "" Then
                        BtnActivate.Enabled = True
                        BtnActivate.Text = resManager.GetString("ActivateAction")
                    End If
                Else
                    TxtLineType.Text = lData(0)
                End If

                ' "ACTIVE" and "NONE" are swapped for localized text; any other value is shown as
                ' read.
                If lData(1).Trim.ToUpperInvariant.Equals("ACTIVE".ToUpperInvariant) Then
                    TxtLicenseStatus.Text = resManager.GetString("ActivateAction")
                Else
                    TxtLicenseStatus.Text = lData(1)
                End If

                TxtProductName.Text = GetProductDisplayName(lData(2).ToString)
                TxtProductVersion.Text = lData(3)

                If lData(4).Trim.ToUpperInvariant.Equals("NONE") Then
                    TxtExpireDate.Text = resManager.GetString("None")
                Else
                    TxtExpireDate.Text = lData(4)
                End If

                If lData(5).Trim.ToUpperInvariant.Equals("NONE") Then
                    TxtLicenseKey.Text = resManager.GetString("None")
                Else
                    TxtLicenseKey.Text = lData(5)
                End If
            Else
                TxtLineType.Text = String.Empty
                TxtLicenseStatus.Text = String.Empty
                TxtProductName.Text = String.Empty
                TxtProductVersion.Text = String.Empty
                TxtExpireDate.Text = String.Empty
                TxtLicenseKey.Text = String.Empty
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' On the second tab, network mode points the utility at the server as "port@host" and reloads
    ''' both grids, while standalone mode switches the utility off the server and rereads local
    ''' storage.
    ''' </summary>
    Private Sub TabLicenseOption_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabLicenseOption.SelectedIndexChanged
        If TabLicenseOption.SelectedIndex = 1 Then
            If RadioButtonNetwork.Checked Then
                ActivationUtilityInst.CommunicationType = FlexNet.CommunicationTypes.licenseServer
                ActivationUtilityInst.ActivationServer = TextBoxServerPort.Text & "@" & TextBoxServerIPAddress.Text
                PopulateBorrowedProduct()
                PopulateAvailableGrid()
            Else
                ActivationUtilityInst.CommunicationType = FlexNet.CommunicationTypes.none
                PopulateTS()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies a new server and port without closing the form, using the same checks as OK. It
    ''' updates the utility, oUtility and the feature attribute, then reloads the grids from the new
    ''' server.
    ''' </summary>
    Private Sub BtnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnApply.Click

        If TextBoxServerIPAddress.Text = "" Then
            MsgBox(resManager.GetString("EnterServerName"), MsgBoxStyle.OkOnly, Me.Text)
            TextBoxServerIPAddress.Focus()
            Exit Sub
        End If
        Dim StrServerPort As String
        StrServerPort = TextBoxServerPort.Text.Trim
        If StrServerPort = "" Then
            MsgBox(resManager.GetString("EnterValidPortNumberEG8085"), MsgBoxStyle.OkOnly, Me.Text)
            TextBoxServerPort.Focus()
            Exit Sub
        End If
        If IsNumeric(StrServerPort) = False Then
            MsgBox(resManager.GetString("EnterValidPortNumberEG8085"), MsgBoxStyle.OkOnly, Me.Text)
            TextBoxServerPort.Focus()
            Exit Sub
        End If
        ActivationUtilityInst.ActivationServer = TextBoxServerPort.Text.Trim & "@" & TextBoxServerIPAddress.Text.Trim
        ActivationUtilityInst.CommunicationType = FlexNet.CommunicationTypes.licenseServer
        MLicenseCheck.oUtility.LockIsStandAlone = False
        MLicenseCheck.oUtility.LockComputerName = TextBoxServerIPAddress.Text.Trim
        MLicenseCheck.oUtility.LockServerPort = TextBoxServerPort.Text.Trim
        ' Moving the Tags to the applied values means a later edit is measured against this server
        ' and port.
        TextBoxServerPort.Tag = TextBoxServerPort.Text
        TextBoxServerIPAddress.Tag = TextBoxServerIPAddress.Text

        ' Set license server in license attribute.
        Try
            ' A failure to set the attribute is ignored; the grids below are refreshed either way.
            FlexNet.Feature.SetAttribute(oLicenseCheck.JobHandle, ActivationUtilityInst.ActivationServer)
        Catch ex As Exception
        End Try

        PopulateAvailableGrid()
        PopulateBorrowedProduct()
        ' Apply stays enabled when no license row came back, so the user can correct the server
        ' and try again.
        If Not DGVAvailableLicense.RowCount = 0 Then
            BtnApply.Enabled = False
        End If
        If TotalLicense > LicenseUsed Then
            BtnBorrow.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Shows the seats for this product's license version, but only when no borrow is listed; it
    ''' also fills TotalLicense and LicenseUsed, which gate the Borrow button.
    ''' </summary>
    Private Sub PopulateAvailableGrid()
        DGVAvailableLicense.Rows.Clear()
        If DGVBorrowedLicense.RowCount = 0 Then
            Dim ProdLicenseVersion As String = String.Empty

            Dim Mproduct As String = My.Resources.ProductID
            Dim MProductVersion As String = My.Resources.ProductLicenseVersion.Trim

            If FlexNet.Feature.FetchLicenseInfoOfVersion _
                (oLicenseCheck.JobHandle, Mproduct, MProductVersion, LicenseUsed, TotalLicense) Then
                DGVAvailableLicense.Rows.Add()
                ' With more than one license version the product name is shown alone; otherwise
                ' the version is appended to it.
                If GetVersionCount() > 1 Then
                    DGVAvailableLicense.Rows(0).Cells(0).Value = GetProductDisplayName(Mproduct)
                Else
                    DGVAvailableLicense.Rows(0).Cells(0).Value = GetProductDisplayName(Mproduct) & MProductVersion
                End If

                DGVAvailableLicense.Rows(0).Cells(1).Value = TotalLicense
                DGVAvailableLicense.Rows(0).Cells(2).Value = LicenseUsed
            End If
        End If
    End Sub

    ''' <summary>
    ''' Borrows a license until the picked date after three checks: the server license must be
    ''' permanent, the date must be no earlier than today, and it must be no more than
    ''' MaxBorrowPeriod days ahead. Each early exit restores the default cursor.
    ''' </summary>
    Private Sub BtnBorrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBorrow.Click
        If Not oLicenseCheck.isPermanentNetworkLicense Then
            MsgBox(resManager.GetString("TermLicenseIsActivatedOnTheServerAndCannotBeBorrowed"), MsgBoxStyle.Information, Me.Text)
            Cursor = Cursors.Default
            Exit Sub
        End If

        Cursor = Cursors.WaitCursor
        Dim BorrowUntillDate As Date = DateTimePickerBorrow.Value
        If BorrowUntillDate >= Now.Date Then
            ' Only whole days count: a date 30 days ahead passes and 31 days is refused.
            Dim daysCount As System.TimeSpan = BorrowUntillDate - Now.Date
            If daysCount.Days <= MaxBorrowPeriod Then
                Dim ErrorMessage As String = String.Empty
                Dim AvailableVersion As String = GetAvailableVersionForBorrowing()
                ' If the free version differs from the product's own license version, the user
                ' must confirm borrowing that version instead; Cancel stops with no change.
                If Not AvailableVersion = My.Resources.ProductLicenseVersion Then
                    If MsgBox("HyDraw CAD" & My.Resources.ProductLicenseVersion & " " & resManager.GetString("LicenseIsNotAvailable") _
                        & vbCrLf & resManager.GetString("AreYouSureYouWantToBorrowHyDrawCAD") & AvailableVersion & " " & resManager.GetString("LicenseMsg"), MsgBoxStyle.OkCancel, Me.Text) = MsgBoxResult.Cancel Then
                        Cursor = Cursors.Default
                        Exit Sub
                    End If
                End If
                ' After a successful borrow the borrowed row is reloaded and Borrow is disabled,
                ' so only one borrow is held at a time.
                If ActivationUtilityInst.BorrowLicense(BorrowUntillDate.Date, AvailableVersion, ErrorMessage) Then
                    PopulateAvailableGrid()
                    Dim BorrowedDate As String = String.Empty
                    Dim BorrowedVersion As String = String.Empty
                    If ActivationUtilityInst.GetBorrowedProduct(BorrowedFULID, BorrowedDate, BorrowedVersion) Then
                        PopulateReturnGridView(BorrowedDate, BorrowedVersion)
                    End If
                    BtnBorrow.Enabled = False
                Else
                    MsgBox(resManager.GetString("Errors") & Environment.NewLine & ErrorMessage, MsgBoxStyle.Critical, Me.Text)
                End If
            Else
                MsgBox(resManager.GetString("MaximumBorrowPeriod") & MaxBorrowPeriod & " " & resManager.GetString("DaysExceeded"), MsgBoxStyle.Information, Me.Text)
            End If
        Else
            MsgBox(resManager.GetString("YouMustSelectAFutureDate"), MsgBoxStyle.Information, Me.Text)
        End If
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns the borrow held under BorrowedFULID. On success it clears the borrowed grid, unlocks
    ''' the controls that PopulateReturnGridView disabled and reloads the available seats; on
    ''' failure it shows the utility's message, or a general one if that message is empty.
    ''' </summary>
    Private Sub BtnReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnReturn.Click
        Cursor = Cursors.WaitCursor
        BtnReturn.Enabled = True
        If Not BorrowedFULID = "" Then
            Dim ErrorMessage As String = String.Empty
            If ActivationUtilityInst.ReturnBorrowLicense(BorrowedFULID, ErrorMessage) Then
                BtnReturn.Enabled = False
                DGVBorrowedLicense.Rows.Clear()
                RadioButtonStandAlone.Enabled = True
                TextBoxServerIPAddress.Enabled = True
                TextBoxServerPort.Enabled = True
                PopulateAvailableGrid()
            Else
                If Not ErrorMessage = String.Empty Then
                    MsgBox(resManager.GetString("Error") & " " & ErrorMessage, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Me.Text)
                Else
                    MsgBox(resManager.GetString("ErrorOccurredWhileReturningTheLicense"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, Me.Text)
                End If
            End If
        End If
        If TotalLicense > LicenseUsed Then
            BtnBorrow.Enabled = True
        End If
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' An empty BorrowedDate means there is no borrow, so Return stays disabled. When a row is
    ''' shown, standalone mode and the server fields are locked, so the settings cannot change while
    ''' a license is out.
    ''' </summary>
    Private Sub PopulateReturnGridView(ByVal BorrowedDate As String, ByVal BorrowedVersion As String)
        DGVBorrowedLicense.Rows.Clear()
        BtnReturn.Enabled = False
        If Not BorrowedDate = String.Empty Then
            BtnReturn.Enabled = True
            DGVBorrowedLicense.Rows.Add()
            DGVBorrowedLicense.Rows(0).Cells(0).Value = GetProductDisplayName(My.Resources.ProductID) & " " & BorrowedVersion
            DGVBorrowedLicense.Rows(0).Cells(1).Value = BorrowedDate
        End If
        If Not DGVBorrowedLicense.RowCount = 0 Then
            RadioButtonStandAlone.Enabled = False
            TextBoxServerIPAddress.Enabled = False
            TextBoxServerPort.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Checks the borrow button again on every date change. Past the period it is disabled with a
    ''' message; otherwise it is set from the free seats, with a used count above the total leaving
    ''' it as it was. An existing borrow always disables it.
    ''' </summary>
    Private Sub DateTimePickerBorrow_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePickerBorrow.ValueChanged
        Dim BorrowUntillDate As Date = DateTimePickerBorrow.Value
        Dim daysCount As System.TimeSpan = BorrowUntillDate - Now.Date
        If daysCount.Days > MaxBorrowPeriod Then
            MsgBox(resManager.GetString("MaximumBorrowPeriod") & MaxBorrowPeriod & " " & resManager.GetString("DaysExceeded"), MsgBoxStyle.Information, Me.Text)
            BtnBorrow.Enabled = False
        Else
            If TotalLicense > LicenseUsed Then
                BtnBorrow.Enabled = True
            ElseIf TotalLicense = LicenseUsed Then
                BtnBorrow.Enabled = False
            End If
        End If
        If Not DGVBorrowedLicense.RowCount = 0 Then
            BtnBorrow.Enabled = False
        End If
        Cursor = Cursors.Default
    End Sub

    Private Sub BtnBorrowRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBorrowRefresh.Click
        PopulateAvailableGrid()
        PopulateBorrowedProduct()
    End Sub

    Private Sub TextBoxServerIPAddress_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxServerIPAddress.TextChanged
        SetApplyButton()
    End Sub

    ''' <summary>
    ''' Apply is enabled while either box differs from its Tag, i.e. from the last loaded or applied
    ''' value: a Tag of "27000" with the text "27001" enables it, and typing "27000" back disables
    ''' it.
    ''' </summary>
    Private Sub SetApplyButton()
        If TextBoxServerIPAddress.Text <> TextBoxServerIPAddress.Tag Then
            BtnApply.Enabled = True
        ElseIf TextBoxServerPort.Text <> TextBoxServerPort.Tag Then
            BtnApply.Enabled = True
        Else
            BtnApply.Enabled = False
        End If
    End Sub

    Private Sub TextBoxServerPort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxServerPort.TextChanged
        SetApplyButton()
    End Sub

    ''' <summary>
    ''' Counts the version entries in LicenseVersionsDetails and returns them as a string. An empty
    ''' last segment (fewer than three fields) is not counted: "21|5|5~22|4|1~" splits into three
    ''' segments, the last one empty, so it returns 2. With no details it returns 1.
    ''' </summary>
    Private Function GetVersionCount() As String
        If Not LicenseVersionsDetails Is String.Empty Then
            Dim LicenseVersionDetailsArray() As String = LicenseVersionsDetails.Split("~")
            Dim LicenseCheck() As String = LicenseVersionDetailsArray(LicenseVersionDetailsArray.Length - 1).Split("|")
            If LicenseCheck.Length >= 3 Then
                Return LicenseVersionDetailsArray.Length
            Else
                Return LicenseVersionDetailsArray.Length - 1
            End If
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' Picks the version to borrow: among entries with at least three fields whose second field is
    ''' greater than the third, it keeps the smallest first field, compared as text. For
    ''' "21|5|5~22|4|1" only 22 qualifies, so "22" is returned. If none qualifies, the product's own
    ''' license version is returned.
    ''' </summary>
    Private Function GetAvailableVersionForBorrowing() As String
        Dim NewVersion As String = My.Resources.ProductLicenseVersion
        Dim FirstVersion As Boolean = True
        If Not LicenseVersionsDetails Is String.Empty Then
            Dim LicenseVersionDetailsArray() As String = LicenseVersionsDetails.Split("~")
            Dim i As Integer

            For i = 0 To LicenseVersionDetailsArray.Length - 1
                If Not LicenseVersionDetailsArray(i) Is String.Empty Then
                    Dim LicenseCheck() As String = LicenseVersionDetailsArray(i).Split("|")
                    If LicenseCheck.Length >= 3 Then
                        If CInt(LicenseCheck(1)) > CInt(LicenseCheck(2)) Then
                            If FirstVersion = True Then
                                NewVersion = LicenseCheck(0)
                                FirstVersion = False
                            Else
                                If NewVersion > LicenseCheck(0) Then
                                    NewVersion = LicenseCheck(0)
                                End If
                            End If
                        End If
                    End If
                End If
            Next i
            Return NewVersion
        Else
            Return NewVersion
        End If
    End Function

    Private Sub FLicenseSettings_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Runs on Shown rather than Load, so the form is placed by the shared utility's screen
        ' helper once its size is final.
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub

#End Region

End Class
