' Modal dialog that collects a new format name, which the caller reads from FormatName after an OK
' result. Typed characters are filtered on key press, and OK accepts only a name that is still
' non-empty after trimming. Localized texts come from a ResManager shared by all instances, and
' SetResourceManager must supply it before the first form is constructed.
Imports System.Windows.Forms
Imports RenneRo
Public Class FAddNewListFormat

    Private mvarFormatName As String = String.Empty
    Private Shared oResManager As ResManager

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The caption goes through a local so the resource update can supply a localized title,
        ' which is then written back to the form.
        Dim sCaption As String = Me.Text
        oResManager.UpdateFromResourceFile(Me.Controls, sCaption)
        Me.Text = sCaption

    End Sub

    Public Shared Sub SetResourceManager(ByVal oResMgr As ResManager)
        oResManager = oResMgr
    End Sub


    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        Dim sText As String = Me.TextBoxNodeName.Text.Trim
        ' A name of only spaces trims to empty, so it is refused like no input, and the dialog
        ' stays open for another try.
        If sText = "" Then
            MsgBox(oResManager.GetString("EnterFormatName"), MsgBoxStyle.OkOnly, Me.Text)
            Me.TextBoxNodeName.Focus()
        Else
            Me.FormatName = sText
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    Public Property FormatName() As String
        Get
            Return mvarFormatName
        End Get
        Set(ByVal Value As String)
            mvarFormatName = Value
        End Set
    End Property
    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    Private Sub TextBoxNodeName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxNodeName.KeyPress
        ' Marking the event handled discards the key, so a rejected character never reaches the
        ' text box.
        If Not Me.IsValidCharaterForFolderName(e.KeyChar) Then e.Handled = True
    End Sub

    Private Function IsValidCharaterForFolderName(ByVal kChar As Char) As Boolean
        Const vbDot As Char = "."c
        Const vbNegative As Char = "-"c
        Const vbUnderscore As Char = "_"c
        Const vbBack As Char = ControlChars.Back
        Const vbAnd As Char = "&"c
        Const vbOpenParentheses As Char = "("c
        Const vbCloseParentheses As Char = ")"c
        Const vbOpenSquareBrackets As Char = "["c
        Const vbCloseSquareBrackets As Char = "]"c
        Const vbOpenCurlyBrackets As Char = "{"c
        Const vbCloseCurlyBrackets As Char = "}"c

        ' Letters, digits and whitespace pass at once. Any other character is accepted only if it
        ' is backspace or one of the listed punctuation marks, so 'a' and '(' are accepted while
        ' '/' or '*' return False.
        If Not Char.IsLetterOrDigit(kChar) And Char.IsWhiteSpace(kChar) = False Then
            If vbNegative <> kChar And vbDot <> kChar And vbUnderscore <> kChar And vbBack <> kChar And vbAnd <> kChar And vbOpenParentheses <> kChar And vbCloseParentheses <> kChar And vbOpenSquareBrackets <> kChar And vbCloseSquareBrackets <> kChar And vbOpenCurlyBrackets <> kChar And vbCloseCurlyBrackets <> kChar Then
                Return False
            End If
        End If

        Return True
    End Function
End Class
