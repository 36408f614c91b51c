' Builds the whole dialog in code, with no designer file, and fills the list once in the
' constructor. The choices are copied into a new string-typed table, so the caller's PropertyTable
' is never bound or changed. OK, Cancel, Enter, Escape or a double-click on an item close the
' form, and the caller reads its DialogResult and ListBoxProperty.SelectedValue. The texts are
' localized only when SetResourceManager was called before the form is built; otherwise the
' English defaults stay.
Imports RenneRo

''' <summary>
''' Picks one accessory property for a search criterion from the property table of FAccessory
''' (PropertyID, DisplayName). The entry "None" has PropertyID 0; the properties that the other two
''' criteria hold are left out. ListBoxProperty.SelectedValue is the PropertyID as text.
''' </summary>
Public Class formSelectProperty
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared by every instance and read in the constructor, so it must be set before New runs.
    ''' </summary>
    Private Shared resManager As ResManager
    Friend WithEvents ListBoxProperty As New ListBox()
    Friend WithEvents OK_Button As New Button()
    Friend WithEvents Cancel_Button As New Button()

    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

    Public Sub New(ByVal PropertyTable As DataTable, ByVal UsedPropertyID1 As Integer, ByVal UsedPropertyID2 As Integer,
                   ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType)
        Me.Text = "Select Property"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(218, 295)
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        ListBoxProperty.Name = "ListBoxProperty"
        ListBoxProperty.SetBounds(7, 9, 204, 238)
        OK_Button.Name = "OK_Button"
        OK_Button.Text = "OK"
        OK_Button.SetBounds(33, 260, 75, 25)
        OK_Button.DialogResult = DialogResult.OK
        Cancel_Button.Name = "Cancel_Button"
        Cancel_Button.Text = "Cancel"
        Cancel_Button.SetBounds(114, 260, 75, 25)
        Cancel_Button.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {ListBoxProperty, OK_Button, Cancel_Button})
        Me.AcceptButton = OK_Button
        Me.CancelButton = Cancel_Button

        Dim choices As New DataTable()
        choices.Columns.Add("PropertyID", GetType(String))
        choices.Columns.Add("DisplayName", GetType(String))
        ' Added first, so "None" sits at index 0 and is the item selected once the list is bound.
        choices.Rows.Add("0", If(resManager Is Nothing, "None", resManager.GetString("None")))
        If PropertyTable IsNot Nothing Then
            For Each row As DataRow In PropertyTable.Rows
                ' CInt throws on a DBNull or non-numeric PropertyID, which ends the constructor.
                Dim id As Integer = CInt(row("PropertyID"))
                ' For example, with used IDs 4 and 7, rows 4 and 7 are dropped and every other row
                ' is kept.
                If id <> UsedPropertyID1 AndAlso id <> UsedPropertyID2 Then choices.Rows.Add(id.ToString(), row("DisplayName").ToString())
            Next
        End If
        ' Both members are set before DataSource, so the binding uses them from the first fill.
        ListBoxProperty.DisplayMember = "DisplayName"
        ListBoxProperty.ValueMember = "PropertyID"
        ListBoxProperty.DataSource = choices
        If resManager IsNot Nothing Then resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub

    Private Sub ListBoxProperty_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ListBoxProperty.DoubleClick
        ' A double-click that lands where no item is selected leaves the dialog open.
        If ListBoxProperty.SelectedIndex >= 0 Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub
End Class
