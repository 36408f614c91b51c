' Shows the product's license state in a dialog and lets the user activate, renew, repair, borrow
' or return a license. On Load the form chooses between a standalone and a network license server
' setup. It fetches the license detail text, sets SelectedActivity through CheckedActivation, and
' then fills the text boxes in PopulateLicense. The button handlers open LicenseAuthorization
' dialogs according to SelectedActivity, or run the borrow/return flow, and then refresh the
' state. The form is reached through a shared single instance that is cleared when the form
' closes.
Imports System.Windows.Forms
Imports System.Linq
Imports RenneRo.LocalizationHelper
Imports System
Imports System.Text
Imports RenneRen
Imports RenneRen.FlexNet

Partial Public Class FLicenseDetails
    ''' <summary>
    ''' Gives Load its ClassInitialize call, the serial number lookup, and the check-in,
    ''' permanent-license and borrow calls used by the Borrow button.
    ''' </summary>
    Private oLicenseCheck As New RenneRen.CLicenseCheck
    ''' <summary>
    ''' Created in Load before any other use; every status query (trial, repair, activated,
    ''' borrowed) and the detail text come from this object.
    ''' </summary>
    Private ActivationUtilityInst As RenneRen.FlexNet.ActivationUtility
    ''' <summary>
    ''' Passed to GetBorrowedProduct when the borrowed-license grid is filled.
    ''' </summary>
    Private BorrowedFULID As String = String.Empty
    ''' <summary>
    ''' Chooses which LicenseAuthorization mode BtnActivate opens. CheckedActivation rewrites it,
    ''' and PopulateLicense reads it, so CheckedActivation has to run first.
    ''' </summary>
    Private SelectedActivity As RenneRen.MLicenseCheck.ActivityModes = RenneRen.MLicenseCheck.ActivityModes.Activation
    ''' <summary>
    ''' Upper bound in days for the borrow date picker, counted from today.
    ''' </summary>
    Private Const MaxBorrowPeriod As Integer = 30
    Public oUtility As New HyDrawCAD2021_Utility.CUtility
    ''' <summary>
    ''' Its upper-cased value is tested for a "_TRIAL" suffix to tell a trial from a term license;
    ''' an empty value fails that test.
    ''' </summary>
    Dim FulfillmentID As String = String.Empty
    ''' <summary>
    ''' Detail text whose lines are read by index: 0 license type, 1 status, 4 expiry, 5 license key
    ''' ("NONE" means no value).
    ''' </summary>
    Dim StrTSData As String = String.Empty
    ''' <summary>
    ''' Holds the single open form; GetInstance creates it on demand and FormClosed clears it.
    ''' </summary>
    Friend Shared myInstance As FLicenseDetails
    ''' <summary>
    ''' Shared by all instances and also handed to the LicenseAuthorization and LicenseAgreement
    ''' dialogs before they are built.
    ''' </summary>
    Private Shared resManager As RenneRo.ResManager = New RenneRo.ResManager


    Private Sub AddSymbol_FormClosed(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.FormClosedEventArgs) _
        Handles Me.FormClosed
        ' Clearing the reference makes the next GetInstance call build a new form instead of
        ' returning this closed one.
        myInstance = Nothing
    End Sub

    Friend Overloads Shared Function GetInstance() As FLicenseDetails

        ' Only one dialog exists at a time; repeated calls return the same form until it is
        ' closed.
        If myInstance Is Nothing Then myInstance = New FLicenseDetails()
        Return myInstance

    End Function
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Localizes the control captions first, then replaces the title with the localized dialog
        ' name.
        resManager.UpdateFromResourceFile(Me.Controls, Text)
        Text = resManager.GetString("HyDrawCADLicenseDetails")
    End Sub

    Private Sub FLicenseDetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim errstr As String = String.Empty


        ' errstr is never filled here, so a failed initialization shows the message box with
        ' whatever errstr holds.
        If oLicenseCheck.ClassInitialize() <> True Then
            MsgBox(errstr)
        End If
        ActivationUtilityInst = New RenneRen.FlexNet.ActivationUtility()
        ' Network setup: the host box ends up holding the server port, or empty text when the port
        ' is "0". Its Tag keeps that value.
        If oUtility.LockIsStandAlone = False Then
            TxtHostName.Text = oUtility.LockComputerName.Trim()
            TxtHostName.Tag = TxtHostName.Text

            If oUtility.LockServerPort.Trim() <> "0" Then

                TxtHostName.Text = oUtility.LockServerPort.Trim()
            Else
                TxtHostName.Text = String.Empty
            End If

            TxtHostName.Tag = TxtHostName.Text
            ' The server address is built as port@host, for example "27000@LICSRV" for port 27000
            ' on host LICSRV.
            ActivationUtilityInst.ActivationServer = oUtility.LockServerPort & "@" & oUtility.LockComputerName
            ActivationUtilityInst.CommunicationType = CommunicationTypes.licenseServer

            ' Borrowing can end no earlier than today and no later than MaxBorrowPeriod days
            ' ahead, so with 30 the range is today through today plus 30 days.
            DateTimePickerBorrow.MinDate = DateTime.Today
            DateTimePickerBorrow.MaxDate = DateTime.Today.AddDays(MaxBorrowPeriod)

            ' Called only after the host box is filled, because PopulateBorrowedProduct does
            ' nothing while that box is empty.
            PopulateBorrowedProduct()
            PanelBorrow.Enabled = True
            BtnActivate.Enabled = False
        Else
            PanelBorrow.Enabled = False
            BtnActivate.Enabled = True

        End If
        ' Fetches the detail text with FulfillmentID before either method below reads them.
        ' CheckedActivation sets SelectedActivity, and PopulateLicense then reads it and may
        ' override the captions CheckedActivation set.
        StrTSData = ActivationUtilityInst.GetLicensDetails(FulfillmentID)

        CheckedActivation()
        PopulateLicense()
    End Sub

    ''' <summary>
    ''' Fills the product, version, type, status, expiry and key boxes from StrTSData and the
    ''' standalone/network setting. The outer Try swallows any error, including an index past the
    ''' end of DetailLine, so the boxes keep whatever was set before the failing line.
    ''' </summary>
    Private Sub PopulateLicense()
        Try

            Dim DetailLine() As String
            DetailLine = StrTSData.Split(Environment.NewLine)
            Dim BuildVersion As String = ""
            Dim ProductID As String = ""
            Dim ProductName As String = ""
            ' Product name, ID and build version come from GetProductDetails rather than from the
            ' detail lines. The name gets a 64-bit or 32-bit suffix based on the operating system.
            Call GetProductDetails(BuildVersion, ProductID, ProductName)
            Label2.Text = ProductID
            TxtProductName.Text = ProductName
            If System.Environment.Is64BitOperatingSystem Then
                TxtProductName.Text = ProductName + " " + "64-bit"
            Else
                TxtProductName.Text = ProductName + " " + "32-bit"
            End If

            TxtProductVersion.Text = BuildVersion
            DateTimePickerBorrow.Enabled = False

            If DetailLine(0).Trim.ToUpperInvariant = "UNKNOWN" Then
                DateTimePickerBorrow.Enabled = False
            End If


            ' For empty data, Split yields a single empty element, so reading index 1 raises an
            ' exception caught by the outer Catch.
            If StrTSData <> "" Then

                If DetailLine(0).Trim.ToUpperInvariant = "TRIAL".ToUpperInvariant Then
                    TxtLineType.Text = resManager.GetString("Trial")
                ElseIf DetailLine(0).Trim.ToUpperInvariant = "UNKNOWN" Then
                    TxtLineType.Text = resManager.GetString("Borrowed")
                Else
                    TxtLineType.Text = DetailLine(0)

                End If
                TxtLineType.Text = DetailLine(0)


                ' Status "ACTIVE" is shown with the localized ActivateAction text; any other
                ' status is shown as it stands.
                If DetailLine(1).Trim.ToUpperInvariant.Equals("ACTIVE".ToUpperInvariant) Then
                    TxtLicenseStatus.Text = resManager.GetString("ActivateAction")
                Else
                    TxtLicenseStatus.Text = DetailLine(1)
                End If

                If DetailLine(4).Trim.ToUpperInvariant.Equals("NONE") Then
                    TxtExpireDate.Text = resManager.GetString("None")
                Else
                    TxtExpireDate.Text = DetailLine(4)
                End If
                If DetailLine(5).Trim.ToUpperInvariant.Equals("NONE") Then
                    TxtLicenseKey.Text = resManager.GetString("None")
                Else
                    TxtLicenseKey.Text = DetailLine(5)
                End If

            
            Else

                TxtLineType.Text = DetailLine(0)
                If DetailLine(1).Trim.ToUpperInvariant.Equals("ACTIVE") Then
                    TxtLicenseStatus.Text = resManager.GetString("ActivateAction")
                ElseIf DetailLine(1).Trim.ToUpperInvariant.Equals("RE-ACTIVATE") Then
                    TxtLicenseStatus.Text = resManager.GetString("ReActivate")
                ElseIf DetailLine(1).Trim.ToUpperInvariant.Equals("TRANSFER") Then
                    TxtLicenseStatus.Text = resManager.GetString("Transfer")
                End If

                If DetailLine(4).Trim.ToUpperInvariant.Equals("NONE") Then
                    TxtExpireDate.Text = resManager.GetString("None")
                Else
                    TxtExpireDate.Text = DetailLine(4)
                End If
                If DetailLine(5).Trim.ToUpperInvariant.Equals("NONE") Then
                    TxtLicenseKey.Text = resManager.GetString("None")
                Else
                    TxtLicenseKey.Text = DetailLine(5)
                End If

                TxtLineType.Text = String.Empty
                TxtLicenseStatus.Text = String.Empty
                TxtExpireDate.Text = String.Empty
                TxtLicenseKey.Text = String.Empty

            End If

            ' Standalone: a trial line type with a non-"_TRIAL" FulfillmentID is shown as a term
            ' license and enables Activate and Renew; any other non-empty type is shown as
            ' Standalone.
            If oUtility.LockIsStandAlone = True Then
                If DetailLine(0).Trim.ToUpperInvariant = "TRIAL" Then
                    TxtLineType.Text = resManager.GetString("TrialMsg")
                    BtnActivate.Enabled = False
                    BtnRenew.Enabled = False
                    If FulfillmentID <> "" Then
                        If FulfillmentID.ToUpperInvariant.EndsWith("_TRIAL") Then
                            TxtLineType.Text = resManager.GetString("TrialMsg")
                            BtnActivate.Enabled = False
                        Else
                            TxtLineType.Text = resManager.GetString("TermLicense")
                            BtnActivate.Enabled = True
                            BtnRenew.Enabled = True
                        End If
                    End If
                ElseIf DetailLine(0).Trim <> "" Then
                    TxtLineType.Text = resManager.GetString("Standalone")
                    BtnActivate.Enabled = True
                End If

                ' Only in Activation mode: no detail data means the status shows ReturnAction and
                ' Activate is disabled; non-trial data enables Activate.
                If SelectedActivity = MLicenseCheck.ActivityModes.Activation Then
                    If StrTSData = "" Then
                        TxtLicenseStatus.Text = resManager.GetString("ReturnAction")
                        BtnActivate.Enabled = False
                    Else
                        If Not (DetailLine(0).Trim.ToUpperInvariant = "TRIAL") Then
                            TxtLicenseStatus.Text = resManager.GetString("ActivateAction")
                            BtnActivate.Enabled = True
                        End If
                    End If
                End If
                TxtHostName.Enabled = False
                LblSerName.Enabled = False
                Dim isBorrowed As Boolean = False
                ' When no key was read from the data, the serial number from the license check is
                ' used instead; an empty serial leaves "None" and disables Activate.
                If TxtLicenseKey.Text.Trim() = String.Empty Or TxtLicenseKey.Text.Trim() = resManager.GetString("None") Then
                    Dim serialNumber As String = oLicenseCheck.LicenseSerialNumber(isBorrowed)
                    If serialNumber.Trim = String.Empty Then
                        TxtLicenseKey.Text = resManager.GetString("None")
                        BtnActivate.Enabled = False
                    Else
                        TxtLicenseKey.Text = serialNumber
                    End If
                End If
            Else
                ' Network: the line type is literal "Borrowed" for UNKNOWN, term license for
                ' TRIAL, and Network otherwise. Activate and Renew are then disabled and borrowing
                ' is enabled.
                If DetailLine(0).Trim.ToUpperInvariant = "UNKNOWN" Then
                    TxtLineType.Text = "Borrowed"
                Else
                    If DetailLine(0).Trim.ToUpperInvariant = "TRIAL" Then
                        TxtLineType.Text = resManager.GetString("TermLicense")
                        TxtHostName.Text = ""
                    Else
                        TxtLineType.Text = resManager.GetString("Network")
                    End If

                End If
                BtnBorrow.Enabled = True
                TxtHostName.Text = oUtility.LockComputerName

                LblSerName.Enabled = True
                TxtExpireDate.Text = resManager.GetString("None")

                TxtLicenseKey.Text = resManager.GetString("None")
                TxtLicenseStatus.Text = resManager.GetString("Activate")
                DateTimePickerBorrow.Enabled = True

                BtnActivate.Enabled = False
                BtnRenew.Enabled = False
                ' The key box was just set to "None", so this serial lookup always runs in network
                ' mode.
                If TxtLicenseKey.Text.Trim() = String.Empty Or TxtLicenseKey.Text.Trim() = resManager.GetString("None") Then
                    Dim isBorrowed As Boolean = False
                    Dim serialNumber As String = oLicenseCheck.LicenseSerialNumber(isBorrowed)
                    If serialNumber.Trim = String.Empty Then
                        TxtLicenseKey.Text = resManager.GetString("None")
                        BtnActivate.Enabled = False
                    Else
                        TxtLicenseKey.Text = serialNumber
                    End If
                    If isBorrowed Then
                        TxtLineType.Text = resManager.GetString("TermLicense")
                        TxtExpireDate.Text = ""
                        TxtLicenseStatus.Text = resManager.GetString("Activate")
                    End If

                End If
                Try
                    If TxtExpireDate.Text = resManager.GetString("None") Then
                        TxtLineType.Text = resManager.GetString("Network")
                    Else
                        TxtExpireDate.Text = DetailLine(4)
                    End If

                Catch ex As Exception
                End Try


            End If


        Catch ex As Exception

        End Try

    End Sub


    Private Sub PopulateTS()
        Dim TSData As String
        Try
            TSData = ActivationUtilityInst.TrustedStorageContents()
            Dim DetailLine() As String
            DetailLine = TSData.Split(Environment.NewLine)
            If TSData <> "" Then

                If DetailLine(0).Trim.ToUpperInvariant = resManager.GetString("TrialMsg").ToUpperInvariant Then
                    TxtLineType.Text = resManager.GetString("Standalone")
                Else
                    TxtLineType.Text = DetailLine(0)
                End If
                TxtLineType.Text = DetailLine(0)

                TxtLicenseStatus.Text = DetailLine(1)
                TxtProductName.Text = RenneRen.MLicenseCheck.GetProductDisplayName(DetailLine(2).ToString)
                TxtProductVersion.Text = DetailLine(3)
                TxtExpireDate.Text = DetailLine(4)
                TxtLicenseKey.Text = DetailLine(5)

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
    ''' Sets SelectedActivity and the Activate/Renew buttons from the license state.
    ''' OLicenseTransfer keeps Activate disabled after an upgrade dialog reported a transfer.
    ''' </summary>
    Private Sub CheckedActivation(Optional ByVal OLicenseTransfer As Boolean = False)

        If ActivationUtilityInst.IsTrialLicense() Then


            ' For example, FulfillmentID "abc_trial" becomes "ABC_TRIAL", so it is treated as a
            ' trial with nothing to activate or renew. Any other ID is treated as a term license
            ' that can be upgraded or renewed.
            If FulfillmentID.ToUpperInvariant.EndsWith("_TRIAL") Then
                TxtLineType.Text = resManager.GetString("TrialMsg")
                BtnActivate.Enabled = False
                BtnRenew.Enabled = False
                SelectedActivity = MLicenseCheck.ActivityModes.Activation
            Else
                TxtLineType.Text = resManager.GetString("TermLicense")
                BtnRenew.Enabled = True
                SelectedActivity = MLicenseCheck.ActivityModes.Upgrade
                If OLicenseTransfer = True Then
                    BtnActivate.Enabled = False
                Else
                    BtnActivate.Enabled = True
                End If

            End If
        Else

            ' A newer-version standalone license leaves the mode and buttons exactly as they were.
            If ActivationUtilityInst.IsNewerVersionSALicense Then
                Exit Sub
            End If
            ' Repair takes priority over the activated check; it sets Repair mode but disables
            ' Activate.
            If ActivationUtilityInst.IsRepairNeeded() = True Then
                SelectedActivity = MLicenseCheck.ActivityModes.Repair
                TxtLineType.Text = resManager.GetString("RepairNeeded")
                BtnActivate.Enabled = False

            ElseIf ActivationUtilityInst.IsProductActivated Then
                SelectedActivity = MLicenseCheck.ActivityModes.Upgrade
                TxtLineType.Text = resManager.GetString("Standalone")
            Else    'Product not yet activated
                If FulfillmentID.ToUpperInvariant.EndsWith("_TRIAL") Then
                    TxtLineType.Text = resManager.GetString("TrialMsg")
                    BtnActivate.Enabled = False
                    BtnRenew.Enabled = False
                    SelectedActivity = MLicenseCheck.ActivityModes.Activation
                Else
                    TxtLineType.Text = resManager.GetString("TermLicense")
                    BtnRenew.Enabled = True
                    SelectedActivity = MLicenseCheck.ActivityModes.Upgrade
                    If OLicenseTransfer = True Then
                        BtnActivate.Enabled = False
                    Else
                        BtnActivate.Enabled = True
                    End If

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the borrowed-license grid only when a host is shown, that is in network setups.
    ''' The grid is cleared first, so a failed lookup leaves it empty.
    ''' </summary>
    Private Sub PopulateBorrowedProduct()
        Dim sVersion As String


        If TxtHostName.Text <> String.Empty And TxtHostName.Text <> String.Empty Then

            Dim borrowedDate As String = String.Empty


            DGVBorrowedLicense.Rows.Clear()
            If ActivationUtilityInst.GetBorrowedProduct(BorrowedFULID, borrowedDate, My.Resources.ProductLicenseVersion) Then
                PopulateReturnGridView(borrowedDate, sVersion)
            End If
        End If
    End Sub

    Private Sub ButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOk.Click
        Me.Close()
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The button caption doubles as state: the localized "Borrow" text starts a borrow, and any
    ''' other caption runs the return.
    ''' </summary>
    Private Sub BtnBorrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBorrow.Click
        Me.Cursor = Cursors.WaitCursor
        Dim errstr As String = String.Empty
        If BtnBorrow.Text.Trim.ToUpperInvariant = resManager.GetString("Borrow").ToUpperInvariant Then
            If oLicenseCheck.LicenseCheckIn() <> True Then
                MsgBox(errstr)
            End If
            ' Only a permanent network license can be borrowed; a term license stops here and
            ' restores the cursor.
            If oLicenseCheck.isPermanentNetworkLicense() <> True Then
                MsgBox(resManager.GetString("TermLicenseIsActivatedOnTheServerAndCannotBeBorrowed"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Me.Text)
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            ' Borrows until the picked date. The caption switches to Return only if the refreshed
            ' grid shows a borrowed row.
            If oLicenseCheck.DoBorrow(DateTimePickerBorrow.Value) Then
                PopulateBorrowedProduct()
                If DGVBorrowedLicense.Rows.Count > 0 Then
                    BtnBorrow.Text = resManager.GetString("Return")

                End If
            End If
        Else
            Try
                ' Starts the separate return program from the application folder without waiting
                ' for it to finish. After a one-second pause the grid and caption are reset,
                ' whatever the program's outcome.
                System.Diagnostics.Process.Start(My.Application.Info.DirectoryPath & "\" & "HyDrawCAD LicenseReturn.exe")
                Threading.Thread.Sleep(1000)
                If DGVBorrowedLicense.Rows.Count > 0 Then

                    DGVBorrowedLicense.Rows.Clear()
                    BtnBorrow.Text = resManager.GetString("Borrow")
                End If
            Catch ex As Exception

            End Try
        End If
        Me.Cursor = Cursors.Default
    End Sub


    Private Sub ClearForBorrow()
        Try
            ' Any exception from the check-in is shown in a message box titled with the method
            ' name instead of propagating.
            oLicenseCheck.LicenseCheckIn()
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "ClearForBorrow")
        End Try
    End Sub

    ''' <summary>
    ''' Shows at most one row, holding the product display name plus version and the borrowed date.
    ''' An empty date leaves the grid empty and the Borrow button unchanged.
    ''' </summary>
    Private Sub PopulateReturnGridView(ByVal BorrowedDate As String, ByVal BorrowedVersion As String)
        DGVBorrowedLicense.Rows.Clear()
        If BorrowedDate <> String.Empty Then
            BtnBorrow.Enabled = True

            BtnBorrow.Text = resManager.GetString("Return")
            DGVBorrowedLicense.Rows.Add()
            DGVBorrowedLicense.Rows(0).Cells(0).Value = RenneRen.MLicenseCheck.GetProductDisplayName(My.Resources.ProductID) & " " & BorrowedVersion
            DGVBorrowedLicense.Rows(0).Cells(1).Value = BorrowedDate

        End If
    End Sub

    Private Sub BtnActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnActivate.Click
        Dim OLicenseTransferred As Boolean = False
        ' Each case sets the shared resource manager before constructing the dialog. Any other
        ' SelectedActivity value opens nothing but still reaches the re-check below.
        Select Case SelectedActivity
            Case MLicenseCheck.ActivityModes.Activation
                LicenseAuthorization.SetResourceManager(resManager)
                Dim NewLicAuth As New LicenseAuthorization(MLicenseCheck.ActivityModes.Activation, True)
                NewLicAuth.ShowDialog()
                NewLicAuth = Nothing
            Case MLicenseCheck.ActivityModes.Repair
                LicenseAuthorization.SetResourceManager(resManager)
                Dim NewLicAuth As New LicenseAuthorization(MLicenseCheck.ActivityModes.Repair, True)
                NewLicAuth.ShowDialog()
                NewLicAuth = Nothing
            Case MLicenseCheck.ActivityModes.Upgrade
                LicenseAuthorization.SetResourceManager(resManager)
                Dim NewLicAuth As New LicenseAuthorization(MLicenseCheck.ActivityModes.Upgrade, True)
                ' Upgrade gets the displayed key and reports back whether the license was
                ' transferred.
                NewLicAuth.LicenseKey = TxtLicenseKey.Text
                NewLicAuth.ShowDialog()
                If NewLicAuth.LicenseTransferred Then
                    OLicenseTransferred = True
                End If
                NewLicAuth = Nothing
        End Select

        ' Re-evaluates the license after the dialog, so a transfer leaves Activate disabled.
        CheckedActivation(OLicenseTransferred)
    End Sub


    Private Sub BtnLicenseAgreement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLicenseAgreement.Click
        LicenseAgreement.SetResourceManager(resManager)
        Dim AgreementForm As LicenseAgreement
        AgreementForm = New LicenseAgreement()
        AgreementForm.ShowDialog()
        AgreementForm = Nothing

    End Sub

    Private Sub DateTimePickerBorrow_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePickerBorrow.ValueChanged

    End Sub

    ''' <summary>
    ''' Opens the authorization dialog in Renew mode with the displayed key. Unlike Activate, it
    ''' does not re-check the license state afterwards.
    ''' </summary>
    Private Sub BtnRenew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRenew.Click

        LicenseAuthorization.SetResourceManager(resManager)
        Dim NewLicAuth As New LicenseAuthorization(MLicenseCheck.ActivityModes.Renew, True)
        NewLicAuth.LicenseKey = TxtLicenseKey.Text
        NewLicAuth.ShowDialog()
        NewLicAuth = Nothing

    End Sub
End Class
