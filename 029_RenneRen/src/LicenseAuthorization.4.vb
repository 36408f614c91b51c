' Part of the license authorization form: it enables the apply button only while the server
' address or port text differs from the value stored in its Tag. It also opens the default mail
' client with a prefilled support message when the support link is clicked, and shows a localized
' message if the mail client cannot be launched.
Imports RenneRo


Imports System.Text

Partial Public Class LicenseAuthorization
    Inherits System.Windows.Forms.Form

    Private Sub SetApplyButton()
        If Me.TextBoxServerIPAddress.Text <> Me.TextBoxServerIPAddress.Tag Then
            Me.BtnApply.Enabled = True
        ElseIf Me.TextBoxServerPort.Text <> Me.TextBoxServerPort.Tag Then
            Me.BtnApply.Enabled = True
        Else
            Me.BtnApply.Enabled = False
        End If
    End Sub

    Private Sub LinkLabelSupport_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LblSupport.LinkClicked
        Try

            Call openNewMailclient()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub openNewMailclient()
        Dim str = New StringBuilder()
        str.Append("mailto:" & "support@vendor.example")
        str.Append("?subject=" + "vendor.example license")
        str.Append("&body=")
        ExecuteNewMail(str.ToString)
    End Sub

    Private Sub ExecuteNewMail(ByVal FileName As String)
        Try
            Dim oStartInfo = New Process()
            oStartInfo.StartInfo.FileName = FileName
            ' With UseShellExecute set to True, the shell resolves the mailto URI to the
            ' registered mail handler instead of treating it as an executable path.
            oStartInfo.StartInfo.UseShellExecute = True
            oStartInfo.StartInfo.RedirectStandardOutput = False
            oStartInfo.Start()
            oStartInfo.Dispose()
        Catch ex As Exception
            MsgBox(resManager.GetString("UnableToOpenMailClient"), MsgBoxStyle.OkOnly, Text)
        End Try
    End Sub


End Class
