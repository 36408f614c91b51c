''' <summary>
''' Form that shows the shared LogText string in RTBLog whenever the form loads.
''' </summary>
Public Class Log
    Public Shared LogText As String = ""
    Private Sub Log_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RTBLog.Text = LogText
    End Sub
End Class
