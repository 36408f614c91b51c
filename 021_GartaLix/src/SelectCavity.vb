' A dialog for picking a cavity name, filtered by category. Load creates a ComponentData object
' and fills the category combo with an "all categories" entry plus each category from
' GetCavitiesDefinedBy. Selecting that entry raises SelectedIndexChanged, which fills the cavity
' list. OK stores the list text in SelectedItem and closes with DialogResult.OK, and closing
' disposes the data object. SetResourceManager must be called before the constructor, because New
' and both list fills read the shared manager.
Imports RenneRo

Public Class SelectCavity

    Private mvarComdata As ZalviNex_DataInterface.ComponentData
    Private mvarItemSelected As String
    ''' <summary>
    ''' Shared by every instance and Nothing until SetResourceManager runs, so building the form
    ''' earlier throws a NullReferenceException in New.
    ''' </summary>
    Private Shared resManager As ResManager

    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

    Public ReadOnly Property SelectedItem() As String
        Get
            Return mvarItemSelected
        End Get
    End Property

    Private Sub SelectCavity_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        mvarComdata.Dispose()
        mvarComdata = Nothing
    End Sub

    Private Sub SelectCavity_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mvarComdata = New ZalviNex_DataInterface.ComponentData()
        Call PopulateCategoryList()
    End Sub

    Private Sub populateCavityList()
        Dim strSelectedCategory As String
        Dim i As Integer
        Dim dtCavities As DataTable

        lsbValues.Items.Clear()

        ' The localized "all categories" text acts as a sentinel: it sends an empty category to
        ' GetCavities and disables the new-name box, while any other entry filters by its own
        ' text.
        If cmbCategory.SelectedItem <> resManager.GetString("AllCategories") Then
            strSelectedCategory = cmbCategory.Text
            txtCavityName.Enabled = True
        Else
            txtCavityName.Enabled = False
            strSelectedCategory = String.Empty
        End If

        dtCavities = mvarComdata.GetCavities(strSelectedCategory, String.Empty)
        If Not dtCavities Is Nothing Then
            If dtCavities.Rows.Count > 0 Then
                For i = 0 To dtCavities.Rows.Count - 1
                    ' Each row's CavityName value becomes one list entry; a Nothing or empty table
                    ' leaves the list empty after the Clear above.
                    lsbValues.Items.Add(dtCavities.Rows(i)("CavityName").ToString)
                Next
            End If
            dtCavities = Nothing
        End If

    End Sub

    Private Sub PopulateCategoryList()
        Dim i As Integer
        Dim dtCavlist As DataTable

        Try
            dtCavlist = mvarComdata.GetCavitiesDefinedBy()

            cmbCategory.Items.Clear()
            ' The sentinel is added first, so it sits at index 0 ahead of the stored categories.
            cmbCategory.Items.Add(resManager.GetString("AllCategories"))
            For i = 0 To dtCavlist.Rows.Count - 1
                cmbCategory.Items.Add(dtCavlist.Rows(i)("Category"))
            Next
            If cmbCategory.Items.Count > 0 Then
                ' Selecting the sentinel raises SelectedIndexChanged, which loads the unfiltered
                ' cavity list.
                cmbCategory.SelectedItem = resManager.GetString("AllCategories")
            End If
        Catch ex As Exception
            ' Errors are shown instead of propagated, which may leave the combo partly filled.
            Windows.Forms.MessageBox.Show(ex.Message, Me.Text, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)

        End Try
    End Sub

    Private Sub cmbCategory_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCategory.SelectedIndexChanged
        Call populateCavityList()

    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        ' The list box Text is the selected entry, and OK is only enabled while an item is
        ' selected.
        mvarItemSelected = lsbValues.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub txtCavityName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCavityName.TextChanged
        ' Whitespace-only input counts as empty, so Add New stays disabled for it.
        If txtCavityName.Text.Trim <> String.Empty Then
            butAddNew.Enabled = True
        Else
            butAddNew.Enabled = False
        End If
    End Sub

    Private Sub lsbItems_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lsbValues.SelectedIndexChanged
        If lsbValues.SelectedItem Is Nothing Then
            butOK.Enabled = False
        Else
            butOK.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Localizes the form's controls and caption through the shared manager right after designer
    ''' setup.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub

End Class
