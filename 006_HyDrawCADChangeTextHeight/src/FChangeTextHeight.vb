' A modal dialog that asks for a new text height and for which kinds of text it applies to. The
' constructor fills the height box and localizes the controls through a shared resource manager,
' so SetResourceManager must be called before any instance is built. OK closes the dialog with
' DialogResult.OK only after the height passes the empty, numeric and positive checks. Each
' checkbox handler re-evaluates whether OK may be pressed.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports HyDrawCAD2021_Utility
Imports RenneRo
Friend Class FChangeTextHeight
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shared by every instance of the form and stays Nothing until SetResourceManager assigns it.
    ''' </summary>
    Private Shared resManager As ResManager
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        FChangeTextHeight.resManager = oResourceManager
    End Sub
    Public Sub New(ByVal ItemIDTextSize As String)
        MyBase.New()
        Me.InitializeComponent()
        Me.TxtHeight.Text = ItemIDTextSize
        ' Runs after InitializeComponent, so the controls it localizes already exist.
        FChangeTextHeight.resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The checks run in order and stop at the first failure. For example, "  " gives the empty
    ''' message, "abc" the numeric one, "0" or "-2" the zero one, and "2.5" is accepted.
    ''' </summary>
    Private Sub butOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles butOK.Click
        Dim ChkHeightvalue As Double
        If Me.TxtHeight.Text.Trim() = String.Empty Then
            MsgBox(FChangeTextHeight.resManager.GetString("EnterTextHeight"), , Me.Text)
            Me.TxtHeight.Focus()
        ElseIf Double.TryParse(Me.TxtHeight.Text, ChkHeightvalue) = False Then
            MsgBox(FChangeTextHeight.resManager.GetString("EnterNumericValue"), , Me.Text)
            Me.TxtHeight.Focus()
        ElseIf ChkHeightvalue <= 0 Then
            ' A height of zero or less is refused, as at the command-line prompt.
            MsgBox(FChangeTextHeight.resManager.GetString("TextSizeShouldNotBeZero"), , Me.Text)
            Me.TxtHeight.Focus()
        Else
            ' On any failed check this point is not reached, so the dialog stays open with focus
            ' back in the box.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub TxtHeight_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtHeight.GotFocus
        ' Selecting the prefilled value lets typing replace it outright.
        Me.TxtHeight.SelectAll()
    End Sub

    Private Sub TxtHeight_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtHeight.TextChanged
        Dim ChkHeightvalue As Double
        ' Only non-numeric text, including an empty box, turns red. Zero and negative values keep
        ' the normal colour and are caught by OK.
        If Double.TryParse(Me.TxtHeight.Text, ChkHeightvalue) = False Then
            Me.TxtHeight.ForeColor = Color.Red
        Else
            Me.TxtHeight.ForeColor = SystemColors.WindowText
        End If
    End Sub

    Private Sub chkItemID_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkItemID.CheckedChanged
        Call SetButtonState()
    End Sub

    Private Sub SetButtonState()
        ' OK stays enabled while at least one of the five checkboxes is ticked. This runs only on
        ' a checkbox change, not when the form opens.
        If Not chkItemID.Checked And Not ChkDisplay.Checked And Not ChkHoseID.Checked And Not chkSolenoidText.Checked And Not ChkPortName.Checked Then
            butOK.Enabled = False
        Else
            butOK.Enabled = True
        End If

    End Sub

    Private Sub ChkDisplay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkDisplay.CheckedChanged
        Call SetButtonState()
    End Sub

    Private Sub FChangeTextHeight_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The form is positioned before focus is given to the height box.
        Call CUtility.GetFormLocationAsPerScreen(Me)
        TxtHeight.Focus()
    End Sub

    Private Sub ChkHoseID_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkHoseID.CheckedChanged
        Call SetButtonState()
    End Sub

    Private Sub chkSolenoidText_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSolenoidText.CheckedChanged
        Call SetButtonState()
    End Sub

    Private Sub FChangeTextHeight_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub ChkPortName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkPortName.CheckedChanged
        Call SetButtonState()
    End Sub
End Class
