Imports RenneRo

''' <summary>
''' The licence agreement window that the licence details open: the agreement's title, the text of
''' "License Agreement.txt" beside the add-in when it is installed there, and OK.
''' </summary>
Public Class LicenseAgreement
    Inherits System.Windows.Forms.Form

    Private Shared resManager As New ResManager
    Friend WithEvents TxtAgreement As New TextBox With {.Name = "TxtAgreement", .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill}
    Friend WithEvents ButtonOk As New Button With {.Name = "ButtonOk", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}

    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

    Public Sub New()
        Text = resManager.GetString("HydrawLicenseAgreement")
        ButtonOk.Text = resManager.GetString("OK")
        Size = New Size(520, 400)
        StartPosition = FormStartPosition.CenterParent
        Controls.Add(TxtAgreement)
        Controls.Add(ButtonOk)
        AcceptButton = ButtonOk
        Dim AgreementFile As String = IO.Path.Combine(My.Application.Info.DirectoryPath, "License Agreement.txt")
        If IO.File.Exists(AgreementFile) Then TxtAgreement.Text = IO.File.ReadAllText(AgreementFile)
    End Sub

End Class
