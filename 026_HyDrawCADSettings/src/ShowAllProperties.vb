' Shows a table of model properties as a checklist labelled by DisplayName and valued by
' InternalName, and pre-checks rows that match a non-empty InternalName in the given array. The
' constructor localizes the controls through a shared ResManager, so SetResource affects only
' dialogs built after it is called. Load binds the table and checks the matching rows, while OK
' and Cancel only set DialogResult and close.
Imports HyDrawCAD2021_Utility.CADInteraction
Imports RenneRo
Public Class ShowAllProperties
    Private ModelProps As DataTable
    Private selColumns As oPropertyy()
    ''' <summary>
    ''' One instance is shared by every dialog, and SetResource replaces it.
    ''' </summary>
    Private Shared ResManager As New ResManager
    Public Sub New(ByVal MdlProps As DataTable, ByVal oDisPropertyy() As oPropertyy)
        MyBase.New
        ' This call is required by the designer.
        InitializeComponent()
        ResManager.UpdateFromResourceFile(Me.Controls, Me.Text)

        ' Add any initialization after the InitializeComponent() call.
        ModelProps = MdlProps
        selColumns = oDisPropertyy
    End Sub
    Public Shared Sub SetResource(ByVal oresmanager As ResManager)
        ResManager = oresmanager
    End Sub
    Private Sub ShowAllProperties_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim j As Integer
        Try
            chkListProps.DataSource = ModelProps
            chkListProps.DisplayMember = "DisplayName"
            chkListProps.ValueMember = "InternalName"
            ' Without an array, no row is pre-checked.
            If selColumns Is Nothing = False Then
                For i = 0 To ModelProps.Rows.Count - 1
                    For j = 0 To selColumns.Length - 1
                        If selColumns(j).InternalName <> String.Empty Then
                            ' Item(1) is the bound row's second column, so row 3 holding "Layer"
                            ' is checked once any entry's InternalName is "Layer", and Exit For
                            ' skips the remaining entries.
                            If chkListProps.Items(i).Item(1).ToString = selColumns(j).InternalName Then
                                chkListProps.SetItemChecked(i, True)
                                Exit For
                            End If
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Prop_Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Prop_Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub Prop_OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Prop_OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
