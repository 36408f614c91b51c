''' <summary>
''' Shows a message of the online data service (such as the licences a user holds) in a text
''' box that can be read and copied.
''' </summary>
Public Class UserOnlineMsgBox
    Inherits System.Windows.Forms.Form

    Friend WithEvents TxtMessage As New TextBox()
    Friend WithEvents OK_Button As New Button()

    Public Sub New(ByVal Message As String)
        Me.Text = "HyDraw CAD"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(360, 220)
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        TxtMessage.Name = "TxtMessage"
        TxtMessage.Multiline = True
        TxtMessage.ReadOnly = True
        TxtMessage.ScrollBars = ScrollBars.Vertical
        TxtMessage.SetBounds(8, 8, 344, 170)
        TxtMessage.Text = Message
        OK_Button.Name = "OK_Button"
        OK_Button.Text = "OK"
        OK_Button.SetBounds(142, 186, 75, 25)
        OK_Button.DialogResult = DialogResult.OK
        Me.Controls.AddRange(New Control() {TxtMessage, OK_Button})
        Me.AcceptButton = OK_Button
    End Sub
End Class
