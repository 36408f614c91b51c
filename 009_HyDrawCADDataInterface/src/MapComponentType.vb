''' <summary>
''' Dialog showing a symbol's component type and offering the second-column values of a supplied
''' table as choices, reporting OK only through the map button.
''' </summary>
Public Class MapComponentType

    Public Sub New(ByVal SymbolCompType As String, ByVal FPTCompType As DataTable)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.TxtCompType.Text = SymbolCompType
        For I As Integer = 0 To FPTCompType.Rows.Count - 1
            Me.CombCompType.Items.Add(FPTCompType.Rows(I).Item(1))
        Next
        ' Setting index 0 on an empty list would throw, so a table with no rows leaves nothing
        ' selected.
        If Me.CombCompType.Items.Count > 0 Then
            Me.CombCompType.SelectedIndex = 0
        End If
    End Sub

    Private Sub BtnMap_Click(sender As System.Object, e As System.EventArgs) Handles BtnMap.Click
        ' On a modal form this also closes it and returns OK to ShowDialog.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub BtnCancel_Click(sender As System.Object, e As System.EventArgs) Handles BtnCancel.Click
        ' Closing a modal form this way returns Cancel.
        Me.Close()
    End Sub

    Private Sub MapComponentType_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load

    End Sub
End Class
