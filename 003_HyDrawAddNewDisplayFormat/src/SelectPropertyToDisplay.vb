Imports HyDrawSystem

''' <summary>
''' Picks one of the selected objects' common properties for a place of a display format. The
''' properties already chosen for the other two places are not offered; the second and third
''' places also offer "None", which clears the place.
''' </summary>
Public Class SelectPropertyToDisplay
    Inherits System.Windows.Forms.Form

    Private Shared resManager As RenneRo.ResManager
    Private ListedProperties As New List(Of PropertySpec)
    Private IsFirstProperty As Boolean

    Friend WithEvents lstProperties As New ListBox
    Friend WithEvents BtnOK As New Button
    Friend WithEvents BtnCancel As New Button

    Public SelcectedName As String = String.Empty
    Public SelcectedInternalName As String = String.Empty
    Public SelcectedPropDataType As PropertySpec.EnumDataType

    Public Shared Sub SetResourceManager(ByVal oResManager As RenneRo.ResManager)
        resManager = oResManager
    End Sub

    Public Sub New(ByVal ComProperties As Properties, ByVal IsFirst As Boolean, ByVal Current As String, ByVal OtherProperty1 As String, ByVal OtherProperty2 As String)
        IsFirstProperty = IsFirst
        Me.Name = "SelectPropertyToDisplay"
        Me.Text = "Select Property"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ClientSize = New Size(300, 290)
        lstProperties.Name = "lstProperties"
        lstProperties.SetBounds(10, 10, 280, 230)
        BtnOK.Name = "BtnOK"
        BtnOK.Text = "OK"
        BtnOK.SetBounds(130, 250, 75, 28)
        BtnCancel.Name = "BtnCancel"
        BtnCancel.Text = "Cancel"
        BtnCancel.SetBounds(215, 250, 75, 28)
        BtnCancel.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange({lstProperties, BtnOK, BtnCancel})
        Me.AcceptButton = BtnOK
        Me.CancelButton = BtnCancel
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)

        If IsFirstProperty = False Then lstProperties.Items.Add(resManager.GetString("None"))
        For Each Prop As PropertySpec In ComProperties
            If Prop.Name <> OtherProperty1 And Prop.Name <> OtherProperty2 Then
                ListedProperties.Add(Prop)
                lstProperties.Items.Add(Prop.Name)
            End If
        Next
        lstProperties.SelectedItem = Current
    End Sub

    Private Sub BtnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnOK.Click
        If lstProperties.SelectedIndex < 0 Then Exit Sub
        SelcectedName = CStr(lstProperties.SelectedItem)
        ' The "None" entry comes before the properties in the second and third places.
        Dim Index As Integer = lstProperties.SelectedIndex - If(IsFirstProperty, 0, 1)
        If Index >= 0 Then
            SelcectedInternalName = ListedProperties(Index).InternalName
            SelcectedPropDataType = ListedProperties(Index).Datatype
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
