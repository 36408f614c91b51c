' Drives a multi-page license wizard form by switching which frame panel is visible and enabled,
' so only one step is active at a time. A request is built from the entered contact fields and
' license key through the activation utility and saved as an XML file the user chooses. A response
' file is read and handed back to the same utility to authorize or transfer the license. Network
' mode sets a server "port@host" attribute on the license check's job handle, then checks out a
' feature. A successful checkout saves the server details and enables borrowing up to 30 days
' ahead. The FileMode chosen in the constructor decides which request is built and which messages
' are shown.
Imports RenneRo
Imports HyDrawControls
Imports System.Xml
Imports System.IO
Imports HyDrawCAD2021_UTILITY.CUtility
Imports RenneRen.FlexNet

Partial Public Class LicenseAuthorization
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns to the authorize/server page by showing FrameAuthorize and hiding every other frame,
    ''' then puts focus on its Next button.
    ''' </summary>
    Private Sub CommandBackSerialNo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CommandBackSerialNo.Click
        FrameAuthorize.Visible = True
        FrameAuthorize.Enabled = True
        FrameSubmitAuthorize.Visible = False
        FrameSubmitAuthorize.Enabled = False
        FrameSendMail.Visible = False
        FrameSendMail.Enabled = False
        FrameFinish.Visible = False
        FrameFinish.Enabled = False
        FrameSerialNo.Visible = False
        FrameSerialNo.Enabled = False
        BtnNextFrameServer.Focus()
    End Sub

    ''' <summary>
    ''' Accepts the typed server as the network lock (not stand-alone) and keeps the current texts
    ''' in the boxes' Tag properties. It then releases the license check object before the form
    ''' closes. oLicenseCheck is Nothing afterwards, so nothing on this form may use it once this
    ''' has run.
    ''' </summary>
    Private Sub CommandNextSerialNo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CommandNextSerialNo.Click
        oUtility.LockIsStandAlone = False
        oUtility.LockComputerName = TextBoxServerIPAddress.Text.Trim
        oUtility.LockServerPort = TextBoxServerPort.Text.Trim
        TextBoxServerPort.Tag = TextBoxServerPort.Text
        TextBoxServerIPAddress.Tag = TextBoxServerIPAddress.Text
        oLicenseCheck.ClassUnInitialize()
        oLicenseCheck = Nothing
        Me.Close()
    End Sub

#Region "Activate License"
    ''' <summary>
    ''' Processes the chosen authorization file and always ends on the Finish frame, whatever the
    ''' outcome; only the label text tells success from failure.
    ''' </summary>
    Private Sub ActivateLicense()
        Dim strLicenseCodeFile As String
        Dim bResult As Boolean
        Dim sMsg As String

        strLicenseCodeFile = Trim(TextLicenseCode.Text)
        ' An empty path is caught here because ProcessResponse treats an empty name as success
        ' without reading anything.
        If strLicenseCodeFile = "" Then
            MsgBox(resManager.GetString("InvalidFile"), MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If
        sMsg = String.Empty
        bResult = ProcessResponse(strLicenseCodeFile, sMsg)
        LblSupport.Visible = False
        LblJALRIVIOReplay.Visible = False
        If (bResult = True) Then
            ' A successful response in return mode completes a transfer; in every other mode it
            ' means the installation was authorized.
            If FileMode = ActivityModes.RReturn Then
                LblLable.Text = Environment.NewLine & Environment.NewLine & Environment.NewLine & resManager.GetString("LicenseTransferCompletedSuccessfully")
            Else
                LblLable.Text = Environment.NewLine & Environment.NewLine & Environment.NewLine & resManager.GetString("YourHydrawInstallationHasBeenAuthorizedSuccessfully")
            End If
        Else
            ' The error detail comes back through sMsg, either from the activation utility or from
            ' an exception message such as a missing file.
            LblLable.Text = resManager.GetString("FollowingErrorOccurredWhileProcessingTheAuthorizationFile") & Environment.NewLine & "{" & sMsg & "}"
        End If
        FrameSubmitAuthorize.Visible = False
        FrameSubmitAuthorize.Enabled = False
        FrameSerialNo.Visible = False
        FrameSerialNo.Enabled = False
        FrameSendMail.Visible = False
        FrameSendMail.Enabled = False
        FrameFinish.Visible = True
        FrameFinish.Enabled = True
    End Sub

#End Region

    Private Sub CommandCloseEnterAuthCode_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()

    End Sub
    ''' <summary>
    ''' Goes back from the contact-details page to the key/file page by showing FrameSubmitAuthorize
    ''' and hiding the rest.
    ''' </summary>
    Private Sub CommandBackSendMail_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CommandBackSendMail.Click
        FrameSubmitAuthorize.Visible = True
        FrameSubmitAuthorize.Enabled = True
        FrameSerialNo.Visible = False
        FrameSendMail.Enabled = False
        FrameSendMail.Visible = False
        FrameSendMail.Enabled = False
        FrameFinish.Visible = False
        FrameFinish.Enabled = False
        CommandNextSubmitAuthorize.Focus()
    End Sub

    ''' <summary>
    ''' Checks the required contact fields in a fixed order and stops at the first empty one,
    ''' showing its message and focusing that box. The two address lines are optional.
    ''' </summary>
    Private Sub CommandSendEmail_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CommandSendEmail.Click
        Dim strURLmailto As String = String.Empty
        Dim bIsValidFlag As Boolean

        If Trim(TextName.Text) = "" Then
            MsgBox(resManager.GetString("EnterName"), MsgBoxStyle.OkOnly, Me.Text)
            TextName.Focus()
            Return
        ElseIf Trim(TextCompanyName.Text) = "" Then
            MsgBox(resManager.GetString("EnterCompanyName"), MsgBoxStyle.OkOnly, Me.Text)
            TextCompanyName.Focus()
            Return
        ElseIf Trim(TextCountry.Text) = "" Then
            MsgBox(resManager.GetString("EnterCountry"), MsgBoxStyle.OkOnly, Me.Text)
            TextCountry.Focus()
            Return
        ElseIf Trim(TextPhoneNumber.Text) = "" Then
            MsgBox(resManager.GetString("EnterPhoneNumber"), MsgBoxStyle.OkOnly, Me.Text)
            TextPhoneNumber.Focus()
            Return
        ElseIf Trim(TextEmailAddress.Text) = "" Then
            MsgBox(resManager.GetString("EnterEmailAddress"), MsgBoxStyle.OkOnly, Me.Text)
            TextEmailAddress.Focus()
            Return

        ElseIf InStr(Trim(TextEmailAddress.Text), "@") > 0 And InStr(Trim(TextEmailAddress.Text), ".") > 0 Then
            GenerateRequest()
        Else
            MsgBox(resManager.GetString("EnterCorrectEmailAddress"), MsgBoxStyle.OkOnly, Me.Text)
            TextEmailAddress.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Builds the request, asks where to save it and reports the result on the Finish frame.
    ''' </summary>
    Private Sub GenerateRequest()
        Dim StrRS As String
        Dim Response As Integer
        ' A return request disables the local license, so the user must confirm before anything
        ' else happens.
        If FileMode = ActivityModes.RReturn Then
            Response = MsgBox(resManager.GetString("YourLicenseWillBeDisabledWhenYouGenerateTransferRequest") & Environment.NewLine & resManager.GetString("AreYouSureYouWantToTransferTheLicense"), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, Me.Text)
            If Response = MsgBoxResult.No Then
                Exit Sub
            End If
        End If
        ' The transfer flag is set and the Back, Send and Close buttons are disabled before the
        ' request is built, whether or not it then succeeds.
        LicenseTransferred = True
        CommandBackSendMail.Enabled = False
        CommandSendEmail.Enabled = False
        CommandCloseSendMail.Enabled = False
        LblJALRIVIOReplay.Visible = True
        Dim strResponseName As String = String.Empty
        StrRS = GenerateRequest(strResponseName)
        ' An empty file name comes back when generation failed, when the request was empty, or
        ' when the save dialog was not confirmed; all three show the error text.
        If StrRS <> "" Then
            Dim wordIndex = LblSupport.Text.IndexOf("@")
            ' The link starts 7 characters before the "@" in the support text and spans 19
            ' characters. For example, with "@" at index 20 the link covers characters 13 to 31.
            LblSupport.LinkArea = New LinkArea(wordIndex - 7, 19)
            If FileMode = ActivityModes.RReturn Then
                LblLable.Text = resManager.GetString("TheTransferRequestHasBeenCreatedAndSavedInTheFile") & StrRS
                LblJALRIVIOReplay.Visible = False
            Else
                LblLable.Text = resManager.GetString("TheActivationRequestHasBeenCreatedAndSavedInTheFile") & StrRS & "'"
            End If
            LblLable.Visible = True
        Else
            LblLable.Text = String.Empty
            LblSupport.Text = resManager.GetString("ErrorOccurredWhileGeneratingTheRequest")

            LblJALRIVIOReplay.Visible = False
            LblSupport.Visible = True
        End If
        FrameSubmitAuthorize.Visible = False
        FrameSubmitAuthorize.Enabled = False
        FrameSendMail.Visible = False
        FrameSendMail.Enabled = False
        FrameFinish.Visible = True
        FrameFinish.Enabled = True
    End Sub

    ''' <summary>
    ''' Reads the whole response file and passes its text to the activation utility, returning True
    ''' on success. Any exception, such as an unreadable file, returns False with its message in
    ''' strmsg. An empty file name returns True without doing anything.
    ''' </summary>
    Private Function ProcessResponse(ByVal LicenseCodeFileName As String, ByRef strmsg As String) As Boolean

        Cursor.Current = Cursors.WaitCursor
        If LicenseCodeFileName <> "" Then
            Try
                Dim file As New StreamReader(LicenseCodeFileName)
                Dim strFFileContents As String
                strFFileContents = file.ReadToEnd()
                file.Close()
                file = Nothing
                Dim Result As Boolean
                Result = ActivationUtilityInst.ProcessResponse(strFFileContents, strmsg)
                ' The trial and older-version fulfilment records are removed only after the new
                ' response has been processed successfully.
                If Result Then
                    ActivationUtilityInst.DeleteTrialAndOldVersionFulfilmentRecords()
                    Return True
                Else
                    Return False
                End If

            Catch ex As Exception
                strmsg = ex.Message
                Return False
            End Try
        Else
            Cursor.Current = Cursors.Default
            Return True
        End If
    End Function


    ''' <summary>
    ''' Builds the request text for the current FileMode, lets the user save it, and returns the
    ''' saved path, or an empty string if nothing was saved. On an exception the failure text is put
    ''' in str instead.
    ''' </summary>
    Private Function GenerateRequest(ByRef str As String) As String
        Cursor.Current = Cursors.WaitCursor
        Dim Request As String = String.Empty
        Dim strFileName As String = String.Empty
        Dim VendorDict As New Dictionary(Of String, String)
        Try
            ' Adding the contact fields can throw if two resource keys are the same; that
            ' exception falls into the Catch below.
            PopulateVendorDictionary(VendorDict)
            Select Case FileMode
                Case ActivityModes.Activation
                    Request = ActivationUtilityInst.GenerateActivationRequest(VendorDict)

                ' Repair mode produces its own request type.
                Case ActivityModes.Repair
                    Request = ActivationUtilityInst.GenerateRepairRequest(VendorDict)

                ' In return mode the local fulfilment record is deleted as soon as the return
                ' request exists, before the user has saved the file.
                Case ActivityModes.RReturn
                    Request = ActivationUtilityInst.GenerateReturnRequest(VendorDict)
                    ActivationUtilityInst.DeleteFulfilmentRecord()

                ' Upgrade uses the same activation request as a first activation.
                Case ActivityModes.Upgrade
                    Request = ActivationUtilityInst.GenerateActivationRequest(VendorDict)

            End Select

            ' The default save name differs between transfer and activation requests, and only XML
            ' files are offered.
            If Request IsNot String.Empty Then
                If FileMode = ActivityModes.RReturn Then
                    SaveFileDialog1.Title = resManager.GetString("SaveTransferRequest")
                    SaveFileDialog1.FileName = "ContosoTransferRequest.xml"
                Else
                    SaveFileDialog1.Title = resManager.GetString("SaveActivationRequest")
                    SaveFileDialog1.FileName = "ContosoActivationRequest.xml"
                End If

                SaveFileDialog1.Filter = "Xml Documents (*.xml)|*.xml"

                ' The request is written only when the dialog is confirmed; otherwise strFileName
                ' stays empty.
                If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
                    strFileName = SaveFileDialog1.FileName
                    File.WriteAllText(SaveFileDialog1.FileName, Request)
                End If
            End If

        Catch ex As Exception
            str = resManager.GetString("RequestGenerationFailed")
        End Try
        Cursor.Current = Cursors.Default
        Return strFileName

    End Function

    ''' <summary>
    ''' Goes back from the key/file page to the authorize page, hiding all later frames.
    ''' </summary>
    Private Sub CommandBackSubmitAuthorize_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CommandBackSubmitAuthorize.Click
        FrameAuthorize.Visible = True
        FrameAuthorize.Enabled = True
        FrameSubmitAuthorize.Visible = False
        FrameSubmitAuthorize.Enabled = False
        FrameSendMail.Visible = False
        FrameSendMail.Enabled = False
        FrameFinish.Visible = False
        FrameFinish.Enabled = False
        BtnNextFrameServer.Focus()
    End Sub

    ''' <summary>
    ''' Lets the user pick the authorization XML, starting from the root of C:. Next is enabled only
    ''' when the dialog returns OK.
    ''' </summary>
    Private Sub CommandBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CommandBrowse.Click
        CommonDialog1Open.Title = resManager.GetString("SelectFile")
        CommonDialog1Open.Filter = "Xml Documents (*.xml)|*.xml"
        CommonDialog1Open.FileName = "ContosoAuthorization.xml"
        CommonDialog1Open.InitialDirectory = "C:\"
        If CommonDialog1Open.ShowDialog = DialogResult.OK Then
            CommandNextSubmitAuthorize.Enabled = True
        End If
        ' The text box always receives the dialog's FileName, which is the preset default name
        ' unless the user picked a file.
        TextLicenseCode.Text = Trim(CommonDialog1Open.FileName)
    End Sub

#Region "Key Validation"
    ''' <summary>
    ''' Each serial box revalidates its own segment on every keystroke. When the segment is valid,
    ''' Next is enabled only if the whole key is valid, and focus ends on the Next button.
    ''' </summary>
    Private Sub TextSerialNo1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextSerialNo1.TextChanged
        If Not ValidateProductID() Then
            CommandNextSubmitAuthorize.Enabled = False
        Else
            TextSerialNo2.Focus()
            CommandNextSubmitAuthorize.Enabled = isValidLicenseKey()
            CommandNextSubmitAuthorize.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Replaces the caller's dictionary with a new one, so any dictionary passed in is discarded.
    ''' The keys come from resources: the seven contact fields plus the license key, each value
    ''' trimmed except the key.
    ''' </summary>
    Private Sub PopulateVendorDictionary(ByRef oVendorDict As Dictionary(Of String, String))
        oVendorDict = New Dictionary(Of String, String)
        oVendorDict.Clear()
        oVendorDict.Add(My.Resources.Key_CompanyName, Trim(TextCompanyName.Text))
        oVendorDict.Add(My.Resources.Key_UserName, Trim(TextName.Text))
        oVendorDict.Add(My.Resources.Key_AddressLine1, Trim(TextAddressLine1.Text))
        oVendorDict.Add(My.Resources.Key_AddressLine2, Trim(TextAddressLine2.Text))
        oVendorDict.Add(My.Resources.Key_Country, Trim(TextCountry.Text))
        oVendorDict.Add(My.Resources.Key_PhoneNumber, Trim(TextPhoneNumber.Text))
        oVendorDict.Add(My.Resources.Key_EmailAddress, Trim(TextEmailAddress.Text))
        oVendorDict.Add(My.Resources.VendorKey, LicenseKey)
    End Sub

    Private Sub TextSerialNo2_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextSerialNo2.TextChanged
        If Not ValidateRandomStringPartOne() Then
            CommandNextSubmitAuthorize.Enabled = False
        Else
            TextSerialNo3.Focus()
            CommandNextSubmitAuthorize.Enabled = isValidLicenseKey()
            CommandNextSubmitAuthorize.Focus()
        End If
    End Sub

    Private Sub TextSerialNo3_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextSerialNo3.TextChanged
        If Not ValidateRandomStringPartTwo() Then
            CommandNextSubmitAuthorize.Enabled = False
        Else
            CommandNextSubmitAuthorize.Enabled = isValidLicenseKey()
            CommandNextSubmitAuthorize.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Combines all three segment checks; the key is valid only when each segment passes.
    ''' </summary>
    Private Function isValidLicenseKey() As Boolean
        If Not ValidateProductID() Then
            Return False
        ElseIf Not TextSerialNo1.Text.Trim() = [String].Empty And TextSerialNo1.Text.Length < 5 Then
            TextSerialNo1.ForeColor = SystemColors.WindowText
            Return False
        ElseIf Not ValidateRandomStringPartOne() Then
            Return False
        ElseIf Not ValidateRandomStringPartTwo() Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' The first segment must be numeric, at least 5 characters long, and must not equal one
    ''' specific value. Red marks wrong content, while empty or still-too-short input keeps the
    ''' normal colour so typing is not flagged early.
    ''' </summary>
    Private Function ValidateProductID() As Boolean
        If TextSerialNo1.Text.Trim() <> [String].Empty Then
            If Not IsNumeric(TextSerialNo1.Text.Trim()) Then
                TextSerialNo1.ForeColor = Color.Red
                Return False
            ElseIf TextSerialNo1.Text.Length < 5 Then
                TextSerialNo1.ForeColor = SystemColors.WindowText
                Return False
            ElseIf CType(TextSerialNo1.Text, Double) = 22823 Then
                TextSerialNo1.ForeColor = Color.Red
                Return False
            End If
        Else
            TextSerialNo1.ForeColor = SystemColors.WindowText
            Return False
        End If
        TextSerialNo1.ForeColor = SystemColors.WindowText
        Return True
    End Function

    ''' <summary>
    ''' The second segment needs at least 5 characters, exactly one of them a digit. For example
    ''' "AB3CD" passes while "AB34D" turns red.
    ''' </summary>
    Private Function ValidateRandomStringPartOne() As Boolean
        If TextSerialNo2.Text.Trim() <> [String].Empty Then
            If TextSerialNo2.Text.Length < 5 Then
                TextSerialNo2.ForeColor = SystemColors.WindowText
                Return False
            ElseIf Not CheckforInteger(1, TextSerialNo2.Text) Then
                TextSerialNo2.ForeColor = Color.Red
                Return False
            End If

        Else
            TextSerialNo2.ForeColor = SystemColors.WindowText
            Return False
        End If
        TextSerialNo2.ForeColor = SystemColors.WindowText
        Return True
    End Function

    ''' <summary>
    ''' The third segment needs at least 5 characters, exactly two of them digits. For example
    ''' "A1B2C" passes while "A1BCD" turns red.
    ''' </summary>
    Private Function ValidateRandomStringPartTwo() As Boolean
        If TextSerialNo3.Text.Trim() <> [String].Empty Then
            If TextSerialNo3.Text.Length < 5 Then
                TextSerialNo3.ForeColor = SystemColors.WindowText
                Return False
            ElseIf Not CheckforInteger(2, TextSerialNo3.Text) Then
                TextSerialNo3.ForeColor = Color.Red
                Return False
            End If
        Else
            TextSerialNo3.ForeColor = SystemColors.WindowText
            Return False
        End If
        TextSerialNo3.ForeColor = SystemColors.WindowText
        Return True
    End Function

    ''' <summary>
    ''' Counts the digit characters one at a time and succeeds only on an exact match. Fewer or more
    ''' digits than NoOfInt both fail, and an empty word has a count of zero.
    ''' </summary>
    Private Function CheckforInteger(ByVal NoOfInt As Integer, ByVal word As String) As Boolean
        Dim Noint As Integer = 0
        For i = 0 To word.Length - 1
            If IsNumeric(word.Substring(i, 1)) Then Noint += 1
        Next
        If Noint = NoOfInt Then Return True Else Return False
    End Function


#End Region

    ''' <summary>
    ''' InitializeComponent must run first because the later steps resize the form and localize its
    ''' controls. The 520 by 340 size is scaled for the current DPI. A new activation utility and an
    ''' empty fulfilment ID are set up before the license type is read.
    ''' </summary>
    Public Sub New(ByVal activity As ActivityModes, ByVal IsLicenseChecked As Boolean)
        InitializeComponent()
        FileMode = activity
        mIsLicenseChecked = IsLicenseChecked
        Me.Width = CInt(ChangeDimValueAccordingToDPI(520, Me))
        Me.Height = CInt(ChangeDimValueAccordingToDPI(340, Me))
        Application.EnableVisualStyles()
        ActivationUtilityInst = New FlexNet.ActivationUtility()
        FulFillmentID = String.Empty
        GetLicenseType(licType, IsTrusted)
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub

    Private Sub LicenseAuthorization_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub

    ''' <summary>
    ''' Only a change to checked does anything here: the server fields and Apply are disabled for
    ''' the stand-alone choice. AuthorizeNewtowkHyDraw_CheckedChanged does the reverse.
    ''' </summary>
    Private Sub RunHyDraw_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RunHyDraw.CheckedChanged
        If RunHyDraw.Checked Then
            TextBoxServerIPAddress.Enabled = False
            LabelServerPort.Enabled = False
            TextBoxServerPort.Enabled = False
            BtnApply.Enabled = False
        End If
    End Sub

    Private Sub AuthorizeNewtowkHyDraw_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AuthorizeNewtowkHyDraw.CheckedChanged
        If AuthorizeNewtowkHyDraw.Checked Then
            TextBoxServerIPAddress.Enabled = True
            LabelServerPort.Enabled = True
            TextBoxServerPort.Enabled = True
            BtnApply.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Validates the server name and a numeric port, then tries to check out one seat of the
    ''' product feature from "port@host". Any exception during setup or checkout is treated as a
    ''' failed checkout.
    ''' </summary>
    Private Sub BtnApply_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnApply.Click
        Dim strMessage As String
        Dim hFeature As IntPtr
        Dim eReturn As Feature.ReturnValues
        Dim strPort As String
        Dim strError As String

        If TextBoxServerIPAddress.Text = "" Then
            MsgBox(resManager.GetString("EnterServerName"), MsgBoxStyle.OkOnly, Me.Text)
            TextBoxServerIPAddress.Focus()
        Else
            strPort = TextBoxServerPort.Text.Trim()
            If strPort = "" Then
                MsgBox(resManager.GetString("EnterValidPortNumberEG8085"), MsgBoxStyle.OkOnly, Me.Text)
                TextBoxServerPort.Focus()
            ElseIf Not IsNumeric(strPort) Then
                MsgBox(resManager.GetString("EnterValidPortNumberEG8085"), MsgBoxStyle.OkOnly, Me.Text)
                TextBoxServerPort.Focus()
            Else
                ActivationUtilityInst.CommunicationType = CommunicationTypes.licenseServer
                Try
                ' The server attribute goes onto the job handle before CheckOut, so the checkout
                ' is directed at the typed server.
                Feature.SetAttribute(oLicenseCheck.JobHandle, TextBoxServerPort.Text.Trim() & "@" & TextBoxServerIPAddress.Text.Trim())
                ActivationUtilityInst.ActivationServer = TextBoxServerPort.Text.Trim() & "@" & TextBoxServerIPAddress.Text.Trim()
                strMessage = String.Empty
                hFeature = IntPtr.Zero
                    eReturn = Feature.CheckOut(oLicenseCheck.JobHandle, My.Resources.ProductID, My.Resources.ProductLicenseVersion, 1, hFeature)
                Catch ex As Exception
                    eReturn = Feature.ReturnValues.failed
                End Try
                ' On failure borrowing is disabled and Apply stays available for another try. The
                ' message uses the job's error string, or the return value's enum description when
                ' that string is empty.
                If eReturn <> Feature.ReturnValues.success Then
                    BtnBorrow.Enabled = False
                    BtnApply.Enabled = True
                    DateTimePickerBorrow.Enabled = False
                    IsApply = False
                    strError = Feature.GetErrorString(oLicenseCheck.JobHandle)
                    strMessage = My.Resources.ProductID & "  " & resManager.GetString("LicenseCheckoutFailed")
                    If strError.Length > 0 Then
                        strMessage = strMessage & Environment.NewLine & resManager.GetString("Errors") & strError
                    Else
                        strMessage = strMessage & Environment.NewLine & resManager.GetString("Errors") & CommonLibrary.GetDescriptionForEnum(eReturn)
                    End If
                    MsgBox(strMessage, MsgBoxStyle.OkOnly, Me.Text)
                Else
                    ' On success the server becomes the lock settings and the Tags, just as in
                    ' CommandNextSerialNo_Click, and borrowing with its date picker becomes
                    ' available.
                    IsApply = True
                    IsCLose = False
                    BtnApply.Enabled = False
                    BtnBorrow.Enabled = True
                    DateTimePickerBorrow.Enabled = True
                    oUtility.LockIsStandAlone = False
                    oUtility.LockComputerName = TextBoxServerIPAddress.Text.Trim
                    oUtility.LockServerPort = TextBoxServerPort.Text.Trim
                    TextBoxServerPort.Tag = TextBoxServerPort.Text
                    TextBoxServerIPAddress.Tag = TextBoxServerIPAddress.Text
                End If
            End If
        End If
    End Sub

    Private Sub RadSubmit_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadSubmit.CheckedChanged
        CheckChange()
    End Sub

    Private Sub RadEnter_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadEnter.CheckedChanged
        CheckChange()
    End Sub

    ''' <summary>
    ''' Switches between entering a key (label "Next") and applying an authorization file (label
    ''' "Activate"), enabling only the matching panel. Next is re-enabled from the key validity or
    ''' from whether a file path is present.
    ''' </summary>
    Private Sub CheckChange()
        If RadSubmit.Checked Then
            PanelLicenseKey.Enabled = True
            PanelAutorizeFile.Enabled = False
            CommandNextSubmitAuthorize.Text = "Next"
            CommandNextSubmitAuthorize.Enabled = isValidLicenseKey()
        Else
            PanelAutorizeFile.Enabled = True
            PanelLicenseKey.Enabled = False
            CommandNextSubmitAuthorize.Text = "Activate"
            If TextLicenseCode.Text.Trim() <> "" Then
                CommandNextSubmitAuthorize.Enabled = True
            Else
                CommandNextSubmitAuthorize.Enabled = False
            End If
        End If
    End Sub

    Private Sub BtnBorrow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnBorrow.Click
        LicenseBorrow()
    End Sub

    ''' <summary>
    ''' Borrowing is refused when the server license is not permanent. The chosen date may be today
    ''' or up to 30 days ahead.
    ''' </summary>
    Private Sub LicenseBorrow()
        Dim dtBorrow As DateTime
        Dim iMaxBorrowDays As Integer
        Dim strError As String
        Dim strVersion As String

        If Not oLicenseCheck.isPermanentNetworkLicense() Then
            MsgBox(resManager.GetString("TrialLicenseIsActivatedOnTheServerYouCannotBorrowATrialLicense"), MsgBoxStyle.Information, Me.Text)
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        iMaxBorrowDays = 30
        Me.Cursor = Cursors.WaitCursor
        dtBorrow = DateTimePickerBorrow.Value
        ' Now.Date is midnight today, so any time on today's date counts as not past. The day
        ' count drops partial days: a date 30 days and 5 hours ahead gives 30 and is allowed.
        If DateTime.Compare(dtBorrow, Now.Date) >= 0 Then
            If (dtBorrow - Now.Date).Days <= iMaxBorrowDays Then
                strError = String.Empty
                strVersion = oLicenseCheck.GetAvailableVersionForBorrowing()
                ' If the server offers a different version from the product's own, the user must
                ' confirm borrowing that version; Cancel stops the borrow.
                If strVersion <> My.Resources.ProductLicenseVersion Then
                    If MsgBox("HyDraw CAD" & My.Resources.ProductLicenseVersion & " " & resManager.GetString("LicenseIsNotAvailable") & vbCrLf & resManager.GetString("AreYouSureYouWantToBorrowHyDrawCAD") & strVersion & " " & resManager.GetString("LicenseMsg"), MsgBoxStyle.OkCancel, Me.Text) = MsgBoxResult.Cancel Then
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If
                End If
                ' Borrow is disabled after the attempt whatever the error text says.
                ActivationUtilityInst.BorrowLicense(dtBorrow.Date, strVersion, strError)
                BtnBorrow.Enabled = False
            Else
                MsgBox(resManager.GetString("MaximumBorrowPeriod") & iMaxBorrowDays & " " & resManager.GetString("DaysExceeded"), MsgBoxStyle.Information, Me.Text)
            End If
        Else
            MsgBox(resManager.GetString("YouMustSelectAFutureDate"), MsgBoxStyle.Information, Me.Text)
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub TextBoxServerIPAddress_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBoxServerIPAddress.TextChanged
        CheckValidServer()
    End Sub

    Private Sub TextBoxServerPort_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBoxServerPort.TextChanged
        CheckValidServer()
    End Sub

    ''' <summary>
    ''' Enables the server page's Next button once both the server name and the port are non-empty.
    ''' This method only enables it and does not disable it again; it then defers to SetApplyButton.
    ''' </summary>
    Private Function CheckValidServer() As Boolean
        Dim strServerName As String
        Dim strServerPort As String = TextBoxServerPort.Text.Trim()
        strServerName = TextBoxServerIPAddress.Text.Trim()
        If strServerName.Trim() <> "" And strServerPort.Trim() <> "" Then CommandNextSerialNo.Enabled = True
        SetApplyButton()
    End Function

End Class
