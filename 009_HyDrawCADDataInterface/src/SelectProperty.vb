' Shows a small modal list dialog: SelectProperty fills a new form's list with the given strings,
' shows it, and returns the chosen zero-based index, or -1 when the user does not confirm. The OK
' button is enabled once an item with non-empty text is selected. SetResourceManager must run
' before any instance is constructed, because the constructor applies the shared resources.
Imports RenneRo
Imports HyDrawCAD2021_Utility

Public Class SelectProperty

    Private Shared resManager As ResManager

    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)

        resManager = oResourceManager

    End Sub
#Region "Form Events"
    Private Sub OK_Button_Click( _
        ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click( _
        ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
#End Region


    ''' <summary>
    ''' Items are added in array order, so the returned index points into Properties; picking the
    ''' third string returns 2.
    ''' </summary>
    Public Function SelectProperty(ByVal Properties() As String) As Integer

        Dim frm As New SelectProperty()
        frm.ListBox1.Items.AddRange(Properties)
        If (frm.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            Return frm.ListBox1.SelectedIndex
        Else
            Return -1
        End If

    End Function

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged

        ' OK is never disabled again once it has been enabled.
        If Not (Me.ListBox1.Text = String.Empty) Then
            OK_Button.Enabled = True
        End If

    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)

    End Sub

    Private Sub SelectProperty_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        CUtility.GetFormLocationAsPerScreen(Me)
    End Sub

    Private Sub SelectProperty_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
