' Modal dialog for renaming a format. The constructor shows the current name and keeps it in the
' text box Tag, and the OK handler compares the edited text against that Tag. FormatName is set
' only when the text changed, so an OK result with an empty FormatName means no new name was
' given. Key filtering and the empty-name check work as in the add-format dialog, and
' SetResourceManager must be called before construction.
Imports System.Windows.Forms
Imports RenneRo
Public Class FEditListFormatName

    Private mvarFormatName As String = String.Empty
    Private Shared oResManager As ResManager

    Public Sub New(ByVal FolderName As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.TextBoxName.Text = FolderName
        ' Tag keeps the original name for the change test in ButtonOK_Click.
        Me.TextBoxName.Tag = FolderName

        Dim sCaption As String = Me.Text
        oResManager.UpdateFromResourceFile(Me.Controls, sCaption)
        Me.Text = sCaption

    End Sub


    Public Property FormatName() As String
        Get
            Return mvarFormatName
        End Get
        Set(ByVal Value As String)
            mvarFormatName = Value
        End Set
    End Property

    Public Shared Sub SetResourceManager(ByVal oResMgr As ResManager)
        oResManager = oResMgr
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    Private Sub FEditUserMenuItem_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Gives the name box focus when the form opens, so the user can edit right away.
        Me.TextBoxName.Select()
    End Sub

    Private Sub TextBoxName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxName.KeyPress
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

        If Not Char.IsLetterOrDigit(kChar) And Char.IsWhiteSpace(kChar) = False Then
            ' Same rule as the add dialog: characters that are not letters, digits or whitespace
            ' are rejected unless they are backspace or one of the listed punctuation marks.
            If vbNegative <> kChar And vbDot <> kChar And vbUnderscore <> kChar And vbBack <> kChar And vbAnd <> kChar And vbOpenParentheses <> kChar And vbCloseParentheses <> kChar And vbOpenSquareBrackets <> kChar And vbCloseSquareBrackets <> kChar And vbOpenCurlyBrackets <> kChar And vbCloseCurlyBrackets <> kChar Then
                Return False
            End If
        End If

        Return True
    End Function

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Dim NewFolderName As String = Me.TextBoxName.Text.Trim
        If NewFolderName = "" Then
            MsgBox(oResManager.GetString("EnterFormatName"), MsgBoxStyle.OkOnly, Me.Text)
            Me.TextBoxName.Focus()
        Else
            ' The test uses the untrimmed text. Keeping 'Pipes' unchanged leaves FormatName empty,
            ' while 'Pipes ' with a trailing space differs from the Tag and stores the trimmed
            ' 'Pipes'.
            If Me.TextBoxName.Text <> Me.TextBoxName.Tag Then Me.FormatName = NewFolderName
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

End Class
