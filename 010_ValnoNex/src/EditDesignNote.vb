' Shows a design note in a dialog, lets the user unlock it for editing, and hands the result back
' through the ByRef argument. EditNote builds a fresh form, seeds its text and position, shows it
' modally, then keeps the original note on Cancel and takes the text box contents otherwise.
Imports RenneRo
Imports HyDrawCAD2021_Utility.CUtility

Public Class EditDesignNote
    Private Shared oResManager As ResManager = New ResManager
    ''' <summary>
    ''' Always returns True, so a caller can tell whether the note changed only by comparing
    ''' DesignNote.
    ''' </summary>
    Public Function EditNote(ByRef DesignNote As String, ByVal activeDoc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal opoint As Point) As Boolean
        Dim oForm As New EditDesignNote
        Dim sResult As String
        oForm.TextBox1.Text = DesignNote
        oForm.oMousePoint = opoint
        oForm.ShowDialog()
        ' Closing the window from its title bar also yields Cancel, so edits are discarded unless
        ' Save was pressed.
        If oForm.DialogResult = Windows.Forms.DialogResult.Cancel Then
            sResult = DesignNote
        Else
            sResult = oForm.TextBox1.Text
        End If
        ' ShowDialog leaves the form undisposed, so it is released here after its text is read.
        oForm.Dispose()
        EditNote = True
        DesignNote = sResult
    End Function
    Public oMousePoint As Point
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        oResManager.UpdateFromResourceFile(Controls, Text) 'Localize the UI
    End Sub
    Private Sub EditDesignNote_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' oMousePoint must be set before ShowDialog, as EditNote does, because Load reads it.
        Me.Location = New Point(oMousePoint.X, oMousePoint.Y)
    End Sub
    Private Sub EditDesignNote_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ToolStrip1.Focus()
        GetFormLocationAsPerScreen(Me)
    End Sub
    ''' <summary>
    ''' Cancel
    ''' </summary>
    Private Sub ToolStripButton1_Click_1(sender As Object, e As EventArgs) Handles ToolStripButton1.Click 'Cancel
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Edit
    ''' </summary>
    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click 'Edit
        ' Editing swaps the Edit button for Save and unlocks the text box.
        ToolStripButton2.Visible = True
        ToolStripButton3.Visible = False
        TextBox1.ReadOnly = False
        TextBox1.Focus()
    End Sub
    ''' <summary>
    ''' Save
    ''' </summary>
    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click 'Save
        ToolStripButton2.Visible = False
        ToolStripButton3.Visible = True
        TextBox1.ReadOnly = True
        ToolStrip1.Focus()
        ' Only Save returns OK, which is the one path where EditNote keeps the edited text.
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
