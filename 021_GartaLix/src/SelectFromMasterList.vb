' Lets the user pick one value of a model property from a list and hands it back to the caller.
' New stores the property's internal name and applies resource strings through the shared resource
' manager, so SetResourceManager must run before any instance is constructed. Load opens a
' ComponentData, builds the title from the property's display name and fills the list from that
' property's values. OK copies the chosen entry into SelectedItem and returns DialogResult.OK,
' while closing by Cancel leaves SelectedItem unset. FormClosed disposes the ComponentData.
Imports HyDrawCAD_DataInterface

Public Class SelectFromMasterList
    Dim mvarComdata As ComponentData
    Dim mvarUpdatingList As Boolean = False
    Dim mvarPropertyInternalName As String
    Dim mvarPropertyName As String
    Dim mvarItemSelected As String
    ''' <summary>
    ''' Shared by every instance, so one SetResourceManager call serves all dialogs.
    ''' </summary>
    Private Shared resManager As RenneRo.ResManager


    Public Shared Sub SetResourceManager(ByVal oResourceManager As RenneRo.ResManager)
        resManager = oResourceManager
    End Sub
    ''' <summary>
    ''' Stays Nothing unless the dialog was closed with OK.
    ''' </summary>
    Public ReadOnly Property SelectedItem As String
        Get
            Return mvarItemSelected
        End Get
    End Property


    ''' <summary>
    ''' Clearing the field after Dispose stops the same object from being disposed twice.
    ''' </summary>
    Private Sub SelectFromMasterList_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If mvarComdata IsNot Nothing Then
            mvarComdata.Dispose()
            mvarComdata = Nothing
        End If
    End Sub


    Private Sub ManageCavities_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        mvarComdata = New ComponentData

        mvarPropertyName = mvarComdata.GetPropertyDisplayname(mvarPropertyInternalName)
        Me.Text = "  " & resManager.GetString("Select") & " " & mvarPropertyName

        Call PopulateCategoryList()

    End Sub

    Private Sub PopulateCategoryList()
        ' Only the first column of each row is shown, and a Nothing table leaves the list empty.
        Dim objValueList As DataTable = mvarComdata.GetModelPropertyValues(mvarPropertyInternalName)
        lsbValues.Items.Clear()

        Dim intRowIndex As Integer
        If objValueList IsNot Nothing Then
            For intRowIndex = 0 To objValueList.Rows.Count - 1
                Call lsbValues.Items.Add(objValueList.Rows(intRowIndex).Item(0))
            Next
        End If
    End Sub

    Sub New(ByVal PropertyInternalName As String)


        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mvarPropertyInternalName = PropertyInternalName
        ' Throws if SetResourceManager has not been called, because resManager is still Nothing.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub

    Private Sub lsbProperties_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lsbValues.SelectedIndexChanged
        ' OK is enabled only while an entry is selected.
        If lsbValues.SelectedItem Is Nothing Then
            butOK.Enabled = False
        Else
            butOK.Enabled = True
        End If
    End Sub

    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        ' The list box's Text is the string of the selected entry.
        mvarItemSelected = lsbValues.Text
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

    Private Sub txtPropertyName_TextChanged(sender As Object, e As EventArgs) Handles txtPropertyName.TextChanged
        ' Input made only of spaces counts as empty.
        If txtPropertyName.Text.Trim <> String.Empty Then
            butAddNew.Enabled = True
        Else
            butAddNew.Enabled = False
        End If
    End Sub
End Class
