' Drives the license wizard form: Load reads the shared license type, status and mode fields, sets
' captions through the resource manager, and shows exactly one of five docked frames. The Next
' buttons then move between the authorize, submit, serial-number/server and send-mail frames,
' creating a license checker once. The close buttons set IsCLose, which FormClosed turns into
' Cancel or OK. GetLicenseType derives type and status from the product license specification, or
' tries a local trial activation when there is none. PopulateUserDetails fills the contact and key
' fields from a vendor dictionary for several of these steps.
Imports System.IO
Imports RenneRo
Imports RenneRen.FlextNet
Imports System.Security.Cryptography
Imports RenneRen.FlexNet
Imports System.Text
Imports System.Drawing.Drawing2D

Partial Public Class LicenseAuthorization
    Inherits System.Windows.Forms.Form

    Public WithEvents AuthorizeHyDraw As System.Windows.Forms.RadioButton
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents LabelNetwork As System.Windows.Forms.Label

    ''' <summary>
    ''' Load reads every caption through this shared manager, so it has to be set before the form
    ''' loads.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

    ''' <summary>
    ''' Returns True for a valid permanent license and False for any fulfillment id ending in
    ''' _TRIAL, in any case. For other valid licenses it reads the date in the id and needs it at
    ''' least 7 days ahead: 10 days ahead gives idt 10 and True, 3 days ahead gives False, and a
    ''' past date gives a negative idt and False. When the date is today, no branch returns, so the
    ''' property yields Boolean's default, False.
    ''' </summary>
    Friend ReadOnly Property HasValidPermanentLicense() As Boolean
        Get

            If licType = LicenseType.Permanent And IsTrusted = LicenseStatus.Valid Then
                Return True
            ElseIf FulFillmentID.ToUpper.EndsWith("_TRIAL") Then
                Return False
            ElseIf IsTrusted = LicenseStatus.Valid Then
                Dim dtSubscrption As Date = GetSubscrptionDate(FulFillmentID)
                ' DateDiff with DateInterval.Day counts calendar-day boundaries crossed, so times
                ' within the same day give 0.
                If DateDiff(DateInterval.Day, dtSubscrption, Now) <> 0 Then
                    Dim idt As Long = DateDiff(DateInterval.Day, Now, dtSubscrption)
                    If idt < 7 Then
                        Return False
                    Else
                        Return True
                    End If
                Else

                End If
            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>
    ''' Takes the text after the last underscore and converts it with CDate under the current
    ''' culture. For example, "X_Y_Z" yields "Z". The second split has no underscore left to split
    ''' on, so cd(0) is that same element. A blank id skips the conversion and returns the default
    ''' Date, while a last part that is not a date makes CDate throw.
    ''' </summary>
    Private Function GetSubscrptionDate(ByVal FulFillmentID As String) As Date
        If FulFillmentID.Trim <> "" Then
            Dim ab As String() = FulFillmentID.Split("_"c)
            Dim strlastelem As String = ab(ab.Length - 1)
            Dim cd As String() = strlastelem.Split("_"c)
            Return CDate(cd(0))
        Else

        End If
    End Function
    ''' <summary>
    ''' Scales the image by the screen's DPI relative to 96. At 144 DPI the scale is 1.5, so a
    ''' 100x50 image becomes 150x75. Any exception is swallowed and the function returns Nothing,
    ''' which Load then assigns to the picture box.
    ''' </summary>
    Private Function ScaleImage(ByVal image As Image) As Image
        Try

            Dim g As Graphics = Me.CreateGraphics()
            Dim scale As Single = g.DpiX / 96
            Dim newSize As Size = Me.ScaleSize(image.Size, scale)
            Dim bmp As New Bitmap(newSize.Width, newSize.Height)
            ' gBmp and interpolation are declared As Object, so InterpolationMode and DrawImage
            ' are late-bound calls resolved at run time.
            Using gBmp As Object = Graphics.FromImage(bmp)
                Dim interpolation As Object = InterpolationMode.HighQualityBicubic
                ' At 2x and above, nearest-neighbour keeps pixel edges hard instead of blurring
                ' them.
                If (scale >= 2) Then
                    interpolation = InterpolationMode.NearestNeighbor
                End If
                gBmp.InterpolationMode = interpolation
                gBmp.DrawImage(image, New Rectangle(New Point(), newSize))
            End Using
            Return bmp
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' CInt rounds half to even. A width of 35 at scale 1.5 gives 52.5, which becomes 52.
    ''' </summary>
    Private Function ScaleSize(ByVal size As Size, ByVal scale As Single) As Size
        Return New Size(CInt((size.Width * scale)), CInt((size.Height * scale)))
    End Function

    ''' <summary>
    ''' All five frames fill the same area, so only their Visible and Enabled flags decide which
    ''' step the user sees.
    ''' </summary>
    Private Sub LicenseAuthorization_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ActivationUtilityInst.SetStatusCallback(AddressOf MStatusCallback)
        FrameAuthorize.Dock = DockStyle.Fill
        FrameSubmitAuthorize.Dock = DockStyle.Fill
        FrameSerialNo.Dock = DockStyle.Fill
        FrameSendMail.Dock = DockStyle.Fill
        FrameFinish.Dock = DockStyle.Fill
        SplitContainer1.SplitterDistance = ChangeDimValueAccordingToDPI("160", Me)
        PictureBox1.Image = ScaleImage(PictureBox1.Image)

        RunHyDraw.Text = resManager.GetString("TryHydrawCAD2021")
        AuthorizeHyDraw.Text = resManager.GetString("AuthorizeHydrawCAD")

        AuthorizeNewtowkHyDraw.Visible = True
        LabelNetwork.Visible = True

        ' FileMode is only assigned for valid or broken permanent licenses and for trials.
        ' Subscriptions and other statuses keep whatever FileMode held before Load.
        Select Case licType
            Case LicenseType.Permanent
                RunHyDraw.Enabled = False
                If IsTrusted = LicenseStatus.Valid Then
                    FileMode = ActivityModes.RReturn
                ElseIf IsTrusted = LicenseStatus.Broken Then
                    LblDaysLeft.Text = resManager.GetString("YourLicenseIsBroken")
                    AuthorizeHyDraw.Text = resManager.GetString("ReauthorizeHyDrawCAD")
                    FileMode = ActivityModes.Repair
                End If
            Case LicenseType.Trial
                FileMode = ActivityModes.Activation
                If IsTrusted = LicenseStatus.Expired Then
                    RunHyDraw.Enabled = False
                    LblDaysLeft.Text = resManager.GetString("YourTrialPeriodHasExpired")
                ElseIf IsTrusted = LicenseStatus.Broken Then
                    RunHyDraw.Enabled = False
                    LblDaysLeft.Text = resManager.GetString("YourTrialLicenseIsBroken")
                    AuthorizeHyDraw.Text = resManager.GetString("AuthorizeHydrawCAD")
                ElseIf IsTrusted = LicenseStatus.Valid Then
                    LblDaysLeft.Text = resManager.GetString("Your") & " Trial " & resManager.GetString("LicenseWillExpireOn") & ": " & ActivationUtilityInst.Expiration
                End If
            Case LicenseType.Subscrption

                RunHyDraw.Text = resManager.GetString("ContinueHydrawCAD2021")
                AuthorizeHyDraw.Text = resManager.GetString("RenewHydrawCAD")

                If IsTrusted = LicenseStatus.Expired Then
                    RunHyDraw.Enabled = False
                    LblDaysLeft.Text = resManager.GetString("YourTermLicenseHasBeenExpired")
                ElseIf IsTrusted = LicenseStatus.Broken Then
                    RunHyDraw.Enabled = False
                    LblDaysLeft.Text = resManager.GetString("YourTermLicenseIsBroken")
                    AuthorizeHyDraw.Text = resManager.GetString("AuthorizeHydrawCAD")
                ElseIf IsTrusted = LicenseStatus.Valid Then
                    LblDaysLeft.Text = resManager.GetString("Your") & " Term " & resManager.GetString("LicenseWillExpireOn") & ": " & ActivationUtilityInst.Expiration
                End If
        End Select
        ' Preselects the stand-alone or network option from the stored lock setting.
        If oUtility.LockIsStandAlone = True Then
            AuthorizeHyDraw.Checked = True
        Else

            AuthorizeNewtowkHyDraw.Checked = True
        End If

        ' In RReturn the wizard opens directly on the send-mail frame with Back, the enter option,
        ' the file panel and the address panel hidden. Renew opens the submit frame with the
        ' serial boxes locked and forces stand-alone. Every other mode starts on the first
        ' authorize frame.
        If FileMode = ActivityModes.RReturn Then
            FrameAuthorize.Visible = False
            FrameAuthorize.Enabled = False
            FrameSubmitAuthorize.Visible = False
            FrameSubmitAuthorize.Enabled = False
            FrameSerialNo.Visible = False
            FrameSerialNo.Enabled = False
            FrameSendMail.Visible = True
            FrameSendMail.Enabled = True
            FrameFinish.Visible = False
            FrameFinish.Enabled = False

            RadEnter.Visible = False
            PanelAutorizeFile.Visible = False
            PanelAddressMail.Visible = False
            CommandBackSendMail.Visible = False
        ElseIf FileMode = ActivityModes.Renew Then
            Dim oDict As Dictionary(Of String, String) = New Dictionary(Of String, String)
            ActivationUtilityInst.GetVendorDictionary(oDict, True)
            PopulateUserDetails(oDict, True)
            FrameAuthorize.Visible = False
            FrameAuthorize.Enabled = False
            FrameSerialNo.Visible = False
            FrameSerialNo.Enabled = False
            FrameSubmitAuthorize.Visible = True
            FrameSubmitAuthorize.Enabled = True
            FrameSendMail.Visible = False
            FrameSendMail.Enabled = False
            FrameFinish.Visible = False
            FrameFinish.Enabled = False
            TextSerialNo1.Enabled = False
            TextSerialNo2.Enabled = False
            TextSerialNo3.Enabled = False
            oUtility.LockIsStandAlone = True
            CommandBackSubmitAuthorize.Visible = False
        Else
            FrameAuthorize.Visible = True
            FrameAuthorize.Enabled = True
            FrameSubmitAuthorize.Visible = False
            FrameSubmitAuthorize.Enabled = False
            FrameSerialNo.Visible = False
            FrameSerialNo.Enabled = False
            FrameSendMail.Visible = False
            FrameSendMail.Enabled = False
            FrameFinish.Visible = False
            FrameFinish.Enabled = False
        End If

        PanelLicenseKey.Enabled = True
        ' The dictionary indexer throws KeyNotFoundException when the vendor key is absent, and
        ' Load does not catch it. A key with fewer than two dashes makes ab(1) or ab(2) throw
        ' IndexOutOfRangeException. The key panel is then disabled so the transferred key cannot
        ' be edited.
        If FileMode = ActivityModes.RReturn Then
            Dim tempDict As Dictionary(Of String, String) = New Dictionary(Of String, String)
            ActivationUtilityInst.GetVendorDictionary(tempDict, True)

            LicenseKey = tempDict(My.Resources.VendorKey)
            RadSubmit.Text = resManager.GetString("GenerateTransferRequest")


            PopulateUserDetails(tempDict, False)

            LicenseKey = tempDict(My.Resources.VendorKey)
            ' And does not short-circuit, but VB string comparison treats Nothing as empty, so a
            ' missing key just skips the split instead of throwing.
            If Not (LicenseKey Is Nothing) And LicenseKey <> String.Empty Then
                Dim ab As String() = LicenseKey.Split("-"c)
                TextSerialNo1.Text = ab(0)
                TextSerialNo2.Text = ab(1)
                TextSerialNo3.Text = ab(2)
            End If
            PanelLicenseKey.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Both outputs start as None/Valid and are overwritten as the checks proceed. Any exception is
    ''' swallowed, leaving whatever had been assigned up to that point.
    ''' </summary>
    Private Sub GetLicenseType(ByRef mLicenseType As LicenseType, ByRef status As LicenseStatus)
        mLicenseType = LicenseType.None
        status = LicenseStatus.Valid

        Try

            Dim oFulfillmentInfo As ProductLicenseSpecification = ActivationUtilityInst.GetProductLicenseSpecification(False)
            Log("Before oForm.HasValidPermanentLicense")
            If Not (oFulfillmentInfo Is Nothing) Then

                Dim trustFlag As TrustFlags = oFulfillmentInfo.GetTrustFlags
                Dim oFulfillTypes As FulfillmentTypes = oFulfillmentInfo.GetFulfillmentType()
                ' For trial fulfillments, a trust flag other than fully trusted means Broken, and
                ' an expired license means Expired. The type becomes Subscrption unless the id
                ' ends in _TRIAL.
                If oFulfillTypes = FulfillmentTypes.trial Then
                    mLicenseType = LicenseType.Trial
                    If trustFlag <> TrustFlags.fullyTrusted Then
                        status = LicenseStatus.Broken
                    ElseIf oFulfillmentInfo.IsProductLicenseExpired = True Then
                        status = LicenseStatus.Expired
                    End If
                    ' Stored in the shared field that HasValidPermanentLicense later parses.
                    FulFillmentID = oFulfillmentInfo.GetFulfillmentId

                    If FulFillmentID.ToUpper.EndsWith("_TRIAL") Then
                        mLicenseType = LicenseType.Trial
                    Else
                        mLicenseType = LicenseType.Subscrption
                    End If
                ElseIf oFulfillTypes = FulfillmentTypes.publisherActivation Then
                    FulFillmentID = oFulfillmentInfo.GetFulfillmentId
                    mLicenseType = LicenseType.Permanent
                    If FulFillmentID.ToUpper.Contains("_TRIAL") Then
                        mLicenseType = LicenseType.Subscrption
                    Else
                        mLicenseType = LicenseType.Permanent
                    End If

                    If trustFlag <> TrustFlags.fullyTrusted Then
                        status = LicenseStatus.Broken
                    End If
                    Log("Permanent in GetLicenseType " & oFulfillmentInfo.GetFulfillmentId)
                Else
                    mLicenseType = LicenseType.None
                    status = LicenseStatus.Broken
                End If
            Else
                ' not installed then try to do a local trial activation so that trial license is not marked as Used 
                'this call may return  ActivateTrialLicException as the error, which indicates the trial is not allowed now (maybe over limits or already activated, or expired etc. Assume LicenseType.Trial in this case
                Try
                    ' Success means a trial can still run. An ActivateTrialLicException is read as
                    ' an expired trial rather than as an error.
                    ActivationUtilityInst.LocalActivate()
                    mLicenseType = LicenseType.Trial
                    status = LicenseStatus.Valid
                Catch ex As ActivateTrialLicException
                    mLicenseType = LicenseType.Trial
                    status = LicenseStatus.Expired
                End Try

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The run option closes the dialog with OK in stand-alone mode. Authorize goes to the submit
    ''' frame, and network goes to the server frame, prefilled from the stored computer name and
    ''' port.
    ''' </summary>
    Private Sub BtnNextFrameServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNextFrameServer.Click
        If RunHyDraw.Checked Then
            oUtility.LockIsStandAlone = True
            IsCLose = False
            Me.DialogResult = DialogResult.OK
        Else
            CommandBackSubmitAuthorize.Visible = True
            If AuthorizeHyDraw.Checked Then
                CommandNextSerialNo.Enabled = False
                FrameSubmitAuthorize.Visible = False
                FrameSubmitAuthorize.Enabled = False
                FrameSerialNo.Visible = False
                FrameSerialNo.Enabled = False
                FrameSubmitAuthorize.Visible = True
                FrameSubmitAuthorize.Enabled = True
                FrameFinish.Visible = False
                FrameFinish.Enabled = False
                If FileMode = ActivityModes.Renew Then
                    Dim oDict As Dictionary(Of String, String) = New Dictionary(Of String, String)
                    ActivationUtilityInst.GetVendorDictionary(oDict, True)
                    PopulateUserDetails(oDict, True)
                End If
                TextSerialNo1.Focus()
                oUtility.LockIsStandAlone = True
                CommandBackSubmitAuthorize.Visible = True
            ElseIf AuthorizeNewtowkHyDraw.Checked Then
                ' The borrow date can be picked from today through 30 days ahead, inclusive.
                DateTimePickerBorrow.MinDate = Date.Today
                DateTimePickerBorrow.MaxDate = Date.Today.AddDays(30)
                FrameAuthorize.Visible = False
                FrameAuthorize.Enabled = False
                FrameSerialNo.Visible = True
                FrameSerialNo.Enabled = True
                FrameSendMail.Visible = False
                FrameSendMail.Enabled = False
                FrameFinish.Visible = False
                FrameFinish.Enabled = False
                If FileMode = ActivityModes.RReturn Then
                    RadEnter.Enabled = False
                End If
                TextBoxServerIPAddress.Text = oUtility.LockComputerName.Trim
                TextBoxServerPort.Text = oUtility.LockServerPort.Trim
                oUtility.LockIsStandAlone = False
                CommandNextSubmitAuthorize.Focus()
                CommandNextSerialNo.Enabled = False
            End If
            ' The checker is created once and reused on later clicks. UseSharedJob is set before
            ' ClassInitialize runs.
            If (oLicenseCheck Is Nothing) Then
                oLicenseCheck = New CLicenseCheck()
                oLicenseCheck.UseSharedJob = False
                oLicenseCheck.ClassInitialize()

            End If
        End If
    End Sub


    ''' <summary>
    ''' One handler serves all five close buttons. While IsApply is set, closing is reported as OK
    ''' rather than Cancel.
    ''' </summary>
    Private Sub BtnCloseServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCloseServer.Click, CommandCloseSubmitAuthorize.Click, CommandCloseSerialNo.Click, CommandCloseSendMail.Click, CommandClosePayNow.Click

        If IsApply Then
            IsCLose = False

        Else

            IsCLose = True

        End If
        Me.Close()

    End Sub
    ''' <summary>
    ''' The title-bar close also comes here, using whatever IsCLose last held. This reassigns
    ''' DialogResult after the OK that BtnNextFrameServer set, so the flag has the final say.
    ''' </summary>
    Private Sub LicenseAuthorization_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Log("IsCLose = " & IsCLose)
        If IsCLose Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Log("DialogResult = Cancel")
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Log("DialogResult = OK")
        End If

    End Sub
    ''' <summary>
    ''' The submit option reloads user details first, except during activation. Repair passes False
    ''' instead of True so that the vendor lookup is not limited in the same way.
    ''' </summary>
    Private Sub CommandNextSubmitAuthorize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandNextSubmitAuthorize.Click
        If RadSubmit.Checked Then
            If (FileMode <> ActivityModes.Activation) Then
                Dim validOnlyCust As Boolean = True
                If (FileMode = ActivityModes.Repair) Then
                    validOnlyCust = False
                End If

                Dim vendorDict As Dictionary(Of String, String) = New Dictionary(Of String, String)
                ActivationUtilityInst.GetVendorDictionary(vendorDict, validOnlyCust)

                PopulateUserDetails(vendorDict, validOnlyCust)
            End If

            ' Checks the key only once the third box has text. The frame changes below happen
            ' whatever the result, and the result only sets whether this button is enabled.
            If TextSerialNo3.Text <> "" Then
                CommandNextSubmitAuthorize.Enabled = isValidLicenseKey()
            End If

            ' Joins the three boxes with dashes; "A", "B", "C" becomes "A-B-C".
            LicenseKey = TextSerialNo1.Text & "-" & TextSerialNo2.Text & "-" & TextSerialNo3.Text

            FrameSubmitAuthorize.Visible = False
            FrameSubmitAuthorize.Enabled = False
            FrameSendMail.Visible = True
            FrameSendMail.Enabled = True
            FrameSerialNo.Visible = False
            FrameSerialNo.Enabled = False
            FrameFinish.Visible = False
            FrameFinish.Enabled = False
            CommandNextSubmitAuthorize.Focus()
            CommandNextSerialNo.Focus()

        ElseIf RadEnter.Checked Then
            ' The enter option activates right away and then marks the lock as stand-alone.
            ActivateLicense()
            oUtility.LockIsStandAlone = True
        End If

    End Sub


    ''' <summary>
    ''' Each lookup uses the dictionary indexer, which throws KeyNotFoundException for a missing
    ''' key. The catch swallows it, so fields filled before the failure keep their new text, later
    ''' fields keep their old text, and LicenseKey is left unchanged.
    ''' </summary>
    Private Sub PopulateUserDetails(ByVal oVendorDict As Dictionary(Of String, String), ByVal ValidOnly As Boolean)
        Try
            TextCompanyName.Text = oVendorDict(My.Resources.Key_CompanyName)
            TextName.Text = oVendorDict(My.Resources.Key_UserName)
            TextAddressLine1.Text = oVendorDict(My.Resources.Key_AddressLine1)
            TextAddressLine2.Text = oVendorDict(My.Resources.Key_AddressLine2)
            TextCountry.Text = oVendorDict(My.Resources.Key_Country)
            TextPhoneNumber.Text = oVendorDict(My.Resources.Key_PhoneNumber)
            TextEmailAddress.Text = oVendorDict(My.Resources.Key_EmailAddress)

            Dim tempLicKey As String
            tempLicKey = oVendorDict(My.Resources.VendorKey)

            ' A key with only one dash, such as "AAA-BBB", fills the first two boxes and then
            ' throws at ab(2). The catch stops the method before LicenseKey is assigned.
            If Not (tempLicKey Is Nothing) And tempLicKey <> String.Empty Then
                Dim ab As String() = tempLicKey.Split("-"c)
                TextSerialNo1.Text = ab(0)
                TextSerialNo2.Text = ab(1)
                TextSerialNo3.Text = ab(2)
            End If
            LicenseKey = tempLicKey

        Catch ex As Exception

        End Try

    End Sub

End Class
