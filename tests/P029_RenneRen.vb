' Drives the licence check and the licence dialogs and asserts that each refuses while the
' settings dialog still checks its input and saves a network server. Tests that change the shared
' stand-alone flag on MLicenseCheck.oUtility set it back to True in Finally, so later tests start
' in stand-alone mode. Dialogs run through P009_HyDrawCADDataInterface.Answer. Its handler here
' fills controls found by name, and it counts and closes any form that is not the settings dialog.
Imports RenneRen
Imports HyDrawCAD2021_Utility

''' <summary>
''' The licensing library (lmgract.dll) is absent here, so every licence check refuses; the
''' dialogs still open and keep their settings.
''' </summary>
Public Class P029_RenneRen

    <Fact>
    Public Sub CommandLicenceCheckRefusesWithTheCodesMessage()
        Try
            ' Stand-alone, then network (which first points the job at the licence server).
            For Each standAlone As Boolean In {True, False}
                ' Each mode must fail the same way, with the message naming the library.
                MLicenseCheck.oUtility.LockIsStandAlone = standAlone
                Dim strMsg As String = String.Empty
                Assert.False(New CLicenseCheck().CheckLicenseOnCommandRun(strMsg))
                Assert.Contains("lmgract.dll", strMsg)
            Next
        Finally
            MLicenseCheck.oUtility.LockIsStandAlone = True
        End Try
    End Sub

    <Fact>
    Public Sub LicenceServerSetInTheSettingsDialogIsSavedAndShownAgain()
        Dim messages As Integer = 0
        Try
            P009_HyDrawCADDataInterface.Answer(Sub() Call New FLicenseSettings().ShowDialog(),
                   Sub(f)
                       If TypeOf f Is FLicenseSettings Then
                           ' Network must be selected for the server fields to count. The host is
                           ' given with spaces, and the saved value below comes back trimmed.
                           CType(Find(f, "RadioButtonNetwork"), RadioButton).Checked = True
                           Find(f, "TextBoxServerIPAddress").Text = " licsrv "
                           Find(f, "TextBoxServerPort").Text = "27k"
                           ' Refused with a message: the port is not a number.
                           CType(Find(f, "ButtonOk"), Button).PerformClick()
                           ' The port "27k" raised exactly one other form, and a fresh CUtility
                           ' still reads stand-alone, so an OK that is refused saves nothing.
                           Assert.Equal(1, messages)
                           Assert.True(New CUtility().LockIsStandAlone)
                           Find(f, "TextBoxServerPort").Text = "27000"
                           CType(Find(f, "ButtonOk"), Button).PerformClick()
                       Else
                           ' Any other form counts as a message and is closed, so the dialog can
                           ' carry on.
                           messages += 1
                           f.Close()
                       End If
                   End Sub)
            ' A new CUtility reads what the dialog saved: network mode, the trimmed host and the
            ' port as text.
            Dim saved As New CUtility()
            Assert.False(saved.LockIsStandAlone)
            Assert.Equal("licsrv", saved.LockComputerName)
            Assert.Equal("27000", saved.LockServerPort)

            ' Opened again it shows the server; the licences it asks the server for can't be had.
            Dim host As String = Nothing, port As String = Nothing
            P009_HyDrawCADDataInterface.Answer(Sub() Call New FLicenseSettings().ShowDialog(),
                   Sub(f)
                       If TypeOf f Is FLicenseSettings Then
                           host = Find(f, "TextBoxServerIPAddress").Text
                           port = Find(f, "TextBoxServerPort").Text
                           CType(Find(f, "ButtonCancel"), Button).PerformClick()
                       Else
                           messages += 1
                           f.Close()
                       End If
                   End Sub)
            Assert.Equal("licsrv", host)
            Assert.Equal("27000", port)
            ' The count carries over from the first dialog: one for the refused port there, and
            ' one when the dialog opens again.
            Assert.Equal(2, messages)
        Finally
            MLicenseCheck.oUtility.LockIsStandAlone = True
        End Try
    End Sub

    <Fact>
    Public Sub ActivationRequestCannotBeMadeAndTheAuthorizationIsRefused()
        Dim tryEnabled As Boolean = True, finish As Boolean = False, finishText As String = Nothing
        Dim strMsg As String = String.Empty
        Dim authorized As Boolean = True
        ' AuthorizationRequired runs inside Answer. The handler walks the wizard by clicking its
        ' buttons in order, filling the three-part serial number and then the contact fields
        ' before the request is sent.
        P009_HyDrawCADDataInterface.Answer(Sub() authorized = New CLicenseCheck().AuthorizationRequired(strMsg),
               Sub(f)
                   ' No trial can be activated without the licensing library.
                   tryEnabled = Find(f, "RunHyDraw").Enabled
                   CType(Find(f, "BtnNextFrameServer"), Button).PerformClick()
                   Find(f, "TextSerialNo1").Text = "12345"
                   Find(f, "TextSerialNo2").Text = "AB3CD"
                   Find(f, "TextSerialNo3").Text = "A1B2C"
                   CType(Find(f, "CommandNextSubmitAuthorize"), Button).PerformClick()
                   For Each field As String In {"TextName", "TextCompanyName", "TextCountry", "TextPhoneNumber"}
                       Find(f, field).Text = "x"
                   Next
                   Find(f, "TextEmailAddress").Text = "a@b.example"
                   CType(Find(f, "CommandSendEmail"), Button).PerformClick()
                   finish = Find(f, "FrameFinish").Visible
                   finishText = Find(f, "LblLable").Text
                   CType(Find(f, "CommandClosePayNow"), Button).PerformClick()
               End Sub)
        Assert.False(tryEnabled)
        ' The request could not be generated, so no file is named on the finish page.
        Assert.True(finish)
        ' The finish label and strMsg both stay empty, and the method returns False.
        Assert.Equal("", finishText)
        Assert.False(authorized)
        Assert.Equal("", strMsg)
    End Sub

    ''' <summary>
    ''' Searches nested containers too and takes the first match. A missing name throws
    ''' IndexOutOfRangeException, so the test fails at that step.
    ''' </summary>
    Private Shared Function Find(ByVal f As Form, ByVal name As String) As Control
        Return f.Controls.Find(name, True)(0)
    End Function

End Class
