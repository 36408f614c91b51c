' Collects three folder paths (component data, symbol library and subsystems), checks them and
' saves them through CUtility. On load the text boxes are filled from previously saved paths that
' still exist. Each browse button fills one box, and the data-path browse also fills the other two
' from sibling folders. OK saves only after ValidateData passes, while Cancel closes without
' saving. SetResourceManager must be called before any instance is built, because the constructor
' and every message read the shared resManager.
Option Strict Off
Option Explicit On
Imports Autodesk.AutoCAD.ApplicationServices

Public Class fSetLibrary
    ''' <summary>
    ''' Shared by all instances and empty until SetResourceManager assigns it.
    ''' </summary>
    Private Shared resManager As RenneRo.ResManager

    Public Shared Sub SetResourceManager(ByVal oResourceManager As RenneRo.ResManager)
        resManager = oResourceManager
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: blank boxes first, then folder existence, then each folder's
    ''' expected content. The first failure shows its message, puts focus on that box and returns
    ''' False, so only one problem is reported per click.
    ''' </summary>
    Private Function ValidateData() As Boolean
        'If user have not specified data path
        If TextCompDataPath.Text.Trim = String.Empty Then
            MsgBox(resManager.GetString("ComponentDataPathIsBlank"), vbOKOnly, Text)
            TextCompDataPath.Focus()
            Return False
        End If

        'If user have not specified symbol library location
        If TextLibraryDataPath.Text.Trim = String.Empty Then
            MsgBox(resManager.GetString("SymbolLibraryPathIsEmpty"), vbOKOnly, Text)
            TextLibraryDataPath.Focus()
            Return False
        End If

        'If user have not specified subsystems path
        If TextStackDataPath.Text.Trim = String.Empty Then
            MsgBox(resManager.GetString("SubSystemsPathIsEmpty"), vbOKOnly, Text)
            TextStackDataPath.Focus()
            Return False
        End If

        If Not IO.Directory.Exists(TextCompDataPath.Text.Trim) Then
            MsgBox(resManager.GetString("DataFolderDoesNotExist"), vbOKOnly, Text)
            TextCompDataPath.Focus()
            Return False
        End If

        If Not IO.Directory.Exists(TextLibraryDataPath.Text.Trim) Then
            MsgBox(resManager.GetString("LibraryDataFolderDoesNotExist"), vbOKOnly, Text)
            TextLibraryDataPath.Focus()
            Return False
        End If

        If Not IO.Directory.Exists(TextStackDataPath.Text.Trim) Then
            MsgBox(resManager.GetString("SubSystemsFolderDoesNotExist"), vbOKOnly, Text)
            TextStackDataPath.Focus()
            Return False
        End If

        ' Each folder must also hold a known file or subfolder, built by appending a fixed
        ' relative path to the trimmed text.
        If Not IO.File.Exists(TextCompDataPath.Text.Trim & "\HyDrawData.mdb") Then
            MsgBox(resManager.GetString("InvalidDataLibraryFolderDataFileDoesNotExist"), vbOKOnly, Text)
            TextCompDataPath.Focus()
            Return False
        End If

        If Not IO.Directory.Exists(TextLibraryDataPath.Text.Trim & "\Miscellaneous Symbols") Then
            MsgBox(resManager.GetString("InvalidSymbolLibraryFolderHyDrawSymbolsFolderDoesNotExist"), vbOKOnly, Text)
            TextLibraryDataPath.Focus()
            Return False
        End If

        If Not IO.File.Exists(TextStackDataPath.Text.Trim & "\MenuData\SubsystemData.mdb") Then
            MsgBox(resManager.GetString("InvalidSubSystemsFolderSubSystemDataDoesNotExist"), vbOKOnly, Text)
            TextStackDataPath.Focus()
            Return False
        End If

        Return True
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Not ValidateData() Then Exit Sub
        ' Every path is written twice, to the regular and the Local property, using the same
        ' trimmed text that passed validation, and the local-data flag is then set.
        With New HyDrawCAD2021_Utility.CUtility
            .DataPath = Trim(TextCompDataPath.Text)
            .SymbolLibraryPath = Trim(TextLibraryDataPath.Text)
            .SubSystemDataPath = Trim(TextStackDataPath.Text)
            .LocalDataPath = Trim(TextCompDataPath.Text)
            .LocalSymbolLibraryPath = Trim(TextLibraryDataPath.Text)
            .LocalSubSystemDataPath = Trim(TextStackDataPath.Text)
            .IsLocalData = True
        End With
        ' The caller of ShowDialog reads this value to tell a save from a cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub CommandCompDataPathBrowse_Click(sender As Object, e As EventArgs) Handles CommandCompDataPathBrowse.Click
        FolderBrowserDialog1.Description = resManager.GetString("SelectDataLibraryPath")
        If FolderBrowserDialog1.ShowDialog(Me) = DialogResult.Cancel Then Exit Sub
        TextCompDataPath.Text = FolderBrowserDialog1.SelectedPath
        Dim sFolder As String = FolderBrowserDialog1.SelectedPath
        ' Keeps the parent folder with its trailing backslash, so "C:\HyDraw\Data" becomes
        ' "C:\HyDraw\". The sibling folders "Symbol Library" and "SubSystems" are then probed
        ' there and replace the other boxes' text only when they exist.
        sFolder = sFolder.Substring(0, sFolder.LastIndexOf("\") + 1)
        If IO.Directory.Exists(sFolder & "Symbol Library") Then
            TextLibraryDataPath.Text = sFolder & "Symbol Library"
        End If
        If IO.Directory.Exists(sFolder & "SubSystems") Then
            TextStackDataPath.Text = sFolder & "SubSystems"
        End If
    End Sub

    Private Sub CommandLibraryDataPathBrowse_Click(sender As Object, e As EventArgs) Handles CommandLibraryDataPathBrowse.Click
        FolderBrowserDialog1.Description = resManager.GetString("SelectSymbolLibraryPath")
        If FolderBrowserDialog1.ShowDialog(Me) = DialogResult.Cancel Then Exit Sub
        TextLibraryDataPath.Text = FolderBrowserDialog1.SelectedPath
    End Sub

    Private Sub CommandStackDataPathBrowse_Click(sender As Object, e As EventArgs) Handles CommandStackDataPathBrowse.Click
        FolderBrowserDialog1.Description = resManager.GetString("SelectSubSystemsPath")
        If FolderBrowserDialog1.ShowDialog(Me) = DialogResult.Cancel Then Exit Sub
        TextStackDataPath.Text = FolderBrowserDialog1.SelectedPath
    End Sub


    ''' <summary>
    ''' A saved path that no longer exists is skipped, so its box keeps its designer value and
    ''' validation will stop the user.
    ''' </summary>
    Private Sub fOptions_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        With New HyDrawCAD2021_Utility.CUtility
            'Load previously saved paths
            If IO.Directory.Exists(.DataPath) Then TextCompDataPath.Text = .DataPath
            If IO.Directory.Exists(.SubSystemDataPath) Then TextStackDataPath.Text = .SubSystemDataPath
            If IO.Directory.Exists(.SymbolLibraryPath) Then TextLibraryDataPath.Text = .SymbolLibraryPath
        End With
    End Sub

    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()
        ' Runs after InitializeComponent because it updates the controls and title that call
        ' creates, and it needs resManager already set.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)

    End Sub

    Private Sub fSetLibrary_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Placement happens on Shown rather than Load, after the form is first displayed.
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub
End Class
