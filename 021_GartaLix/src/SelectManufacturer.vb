' Shows a dialog that lists the stored values of the "Manufacturer" model property and returns the
' one the user picks. Load creates a ComponentData and fills the list from it. OK copies the
' chosen text into SelectedItem and closes, and closing disposes the ComponentData.
' SetResourceManager must run before the first instance is built, because the constructor uses the
' shared manager.
Imports RenneRo
Imports ZalviNex_DataInterface
Public Class SelectManufacturer
    Private mvarPropertyInternalName As String = "Manufacturer"
    Private mvarComdata As ComponentData
    ''' <summary>
    ''' Stays Nothing unless OK was clicked.
    ''' </summary>
    Private mvarItemSelected As String
    'Resource manager
    Private Shared resManager As ResManager
    ''' <summary>
    ''' Assign ResourceManager instance from MainJalnoVik Application
    ''' </summary>
    ''' <param name="oResourceManager"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub
    Public ReadOnly Property SelectedItem() As String
        Get
            Return mvarItemSelected
        End Get
    End Property
    Private Sub SelectCavity_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Created in Load, so its lifetime matches the form's.
        mvarComdata.Dispose()
        mvarComdata = Nothing
    End Sub

    Private Sub SelectManufacturer_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        mvarComdata = New ComponentData
        populateManufacturer()
    End Sub
    Private Sub populateManufacturer()
        lsbValues.Items.Clear()
        Dim mTable As DataTable = mvarComdata.GetModelPropertyValues(mvarPropertyInternalName)
        lsbValues.Items.Clear()
        ' When the table is Nothing the list stays empty, so OK stays disabled.
        If mTable Is Nothing = False Then
            For i As Integer = 0 To mTable.Rows.Count - 1
                ' Only column 0 of each row is shown.
                lsbValues.Items.Add(mTable.Rows.Item(i)(0))
            Next
        End If
    End Sub

    Private Sub butAddNew_Click(sender As Object, e As EventArgs) Handles butAddNew.Click

    End Sub

    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        ' OK is enabled only while an item is selected.
        mvarItemSelected = lsbValues.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub txtCavityName_TextChanged(sender As Object, e As EventArgs) Handles txtPropertyName.TextChanged
        ' Text made only of whitespace counts as empty.
        If txtPropertyName.Text.Trim <> String.Empty Then
            butAddNew.Enabled = True
        Else
            butAddNew.Enabled = False
        End If
    End Sub


    Private Sub lsbItems_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lsbValues.SelectedIndexChanged
        If lsbValues.SelectedItem Is Nothing Then
            butOK.Enabled = False
        Else
            butOK.Enabled = True
        End If
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub
End Class
