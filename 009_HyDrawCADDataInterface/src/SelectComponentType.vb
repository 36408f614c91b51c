' A modal dialog that builds its list box and two buttons in code, fills the list from a
' ComponentData table and then lets the shared resource manager replace the texts.
' SetResourceManager has to run before the dialog is constructed for that replacement to happen;
' otherwise the English texts set here stay. OK is enabled only while a list item is selected, and
' SelectedItem reads the list's current selection.
Imports RenneRo

''' <summary>
''' Picks a component type of the library (of the accessories when IsAccessory) in place of one
''' that the library lacks. SelectedItem is the chosen type's name.
''' </summary>
Public Class SelectComponentType
    Inherits System.Windows.Forms.Form

    Private Shared resManager As ResManager
    Friend WithEvents ListBoxComponentType As New ListBox()
    Friend WithEvents OK_Button As New Button()
    Friend WithEvents Cancel_Button As New Button()

    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

    Public Sub New(ByVal ApplicationID As Integer, ByVal IsAccessory As Boolean)
        Me.Text = "Select Component Type"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(218, 295)
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        ListBoxComponentType.Name = "ListBoxComponentType"
        ListBoxComponentType.SetBounds(7, 9, 204, 238)
        OK_Button.Name = "OK_Button"
        OK_Button.Text = "OK"
        OK_Button.SetBounds(33, 260, 75, 25)
        OK_Button.DialogResult = DialogResult.OK
        ' OK starts disabled because nothing is selected yet; the SelectedIndexChanged handler
        ' turns it on.
        OK_Button.Enabled = False
        Cancel_Button.Name = "Cancel_Button"
        Cancel_Button.Text = "Cancel"
        Cancel_Button.SetBounds(114, 260, 75, 25)
        Cancel_Button.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {ListBoxComponentType, OK_Button, Cancel_Button})
        Me.AcceptButton = OK_Button
        Me.CancelButton = Cancel_Button

        Dim oComponentData As New ComponentData
        Dim oTable As DataTable
        If IsAccessory Then
            oTable = oComponentData.GetComponentTypeAcce(ApplicationID)
        Else
            oTable = oComponentData.GetComponentTypes(ApplicationID, False)
        End If
        oComponentData.Dispose()
        ' A Nothing table leaves the list empty, so no item can be selected and OK is never
        ' enabled.
        If oTable IsNot Nothing Then
            For Each row As DataRow In oTable.Rows
                ' The second column of each row is listed, and that text is what SelectedItem
                ' later returns.
                ListBoxComponentType.Items.Add(row(1).ToString())
            Next
        End If
        ' Without a resource manager, the caption and button texts set above are kept.
        If resManager IsNot Nothing Then resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub

    Public ReadOnly Property SelectedItem As String
        Get
            Return If(ListBoxComponentType.SelectedItem Is Nothing, String.Empty, ListBoxComponentType.SelectedItem.ToString())
        End Get
    End Property

    Private Sub ListBoxComponentType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListBoxComponentType.SelectedIndexChanged
        ' SelectedIndex is -1 when the selection is cleared, which disables OK again.
        OK_Button.Enabled = ListBoxComponentType.SelectedIndex >= 0
    End Sub
End Class
