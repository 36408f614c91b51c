' Asks a yes/no question, writes the answer to the shared Settings object as ExcludeAccessories
' and returns it as the DialogResult. When the form closes, it saves whether to show this dialog
' again.
Imports HyDrawCAD2021_Utility
Imports RenneRo.ResManager

Public Class FExcludeAccessories
    Private DrgSettings As Settings
    Private Shared resManager As RenneRo.ResManager
    Public Sub New(ByVal oSetting As Settings)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        DrgSettings = oSetting

        ' SetResourceManager must run before the first instance is built, or resManager is Nothing
        ' and this call throws.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub
    Public Shared Sub SetResourceManager(ByVal oResourceManager As RenneRo.ResManager)
        resManager = oResourceManager
    End Sub
    Private Sub ButtonYes_Click(sender As Object, e As EventArgs) Handles ButtonYes.Click
        DrgSettings.ExcludeAccessories = True
        Me.DialogResult = DialogResult.Yes

        Me.Close()
    End Sub

    Private Sub ButtonNo_Click(sender As Object, e As EventArgs) Handles ButtonNo.Click
        DrgSettings.ExcludeAccessories = False
        Me.DialogResult = DialogResult.No


        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs on every close, whether from either button or the window's close box, so the checkbox
    ''' choice is always saved.
    ''' </summary>
    Private Sub FExcludeAccessories_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        DrgSettings.ShowExcludeAccDialog = Not (CheckBoxDontAskAgain.Checked)
    End Sub

End Class
