''' <summary>
''' The update's error log (missing from the first commit): the lines that the update writes, shown
''' read-only in a dialog of their own.
''' </summary>
Public Class FErrorLog
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtLog As New System.Windows.Forms.TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .Name = "txtLog"}

    Public Sub New()
        Me.Text = "Error Log"
        Me.ClientSize = New System.Drawing.Size(420, 300)
        Me.Controls.Add(txtLog)
    End Sub

    Public Sub ClearLog()
        txtLog.Clear()
    End Sub

    Public Sub WriteErrorLog(ByVal sLine As String)
        txtLog.AppendText(sLine & vbCrLf)
    End Sub
End Class
