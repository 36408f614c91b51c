' Lets the user view and edit where component data, symbol library and subsystem folders live,
' either as one local set and one corporate set of folder paths or, in SQL mode, as server and
' library names. LoadDataPath fills the fields from CommonFunc.oUtility and picks the mode. The
' two radio buttons then decide which set of paths is editable. Every browse button shares
' FolderBrowserDialog1, and choosing a component data folder fills in sibling "Symbol Library" and
' "SubSystems" folders when they exist. DataChanged records edits to the two data-path boxes and
' is cleared after each load.
Imports RenneRo
Imports System.IO

Public Class DataPathCtl
    Private resManager As ResManager
    Private msgCaption As String
    ''' <summary>
    ''' Set to True only by the TextChanged handlers of TextCompDataPath and TextCorporateDataPath,
    ''' and reset to False by LoadDataPath. Edits to the library or subsystem boxes or the check
    ''' boxes do not set it.
    ''' </summary>
    Public DataChanged As Boolean = False

    ''' <summary>
    ''' Acts only when this button becomes checked, because unchecking it also raises
    ''' CheckedChanged. The corporate handler below is the exact mirror, so the local and corporate
    ''' path groups are never editable together.
    ''' </summary>
    Private Sub RBtnLocalLibrary_CheckedChanged(sender As Object, e As EventArgs) Handles RBtnLocalLibrary.CheckedChanged
        If RBtnLocalLibrary.Checked = True Then
            TextCompDataPath.Enabled = True
            TextLibraryDataPath.Enabled = True
            TextStackDataPath.Enabled = True
            CommandCompDataPathBrowse.Enabled = True
            CommandLibraryDataPathBrowse.Enabled = True
            CommandStackDataPathBrowse.Enabled = True
            ChkIsLocalDataAccess.Enabled = True

            TextCorporateDataPath.Enabled = False
            TextCorporateSymLibPath.Enabled = False
            TextCorporateSubSysPath.Enabled = False
            BtnCorporateData.Enabled = False
            BtnCorporateSymbolLibrary.Enabled = False
            BtnCorporateSubSystem.Enabled = False
            ChkIsCorporateDataAccess.Enabled = False
        End If
    End Sub

    Private Sub RBtnCorporateLibrary_CheckedChanged(sender As Object, e As EventArgs) Handles RBtnCorporateLibrary.CheckedChanged
        If RBtnCorporateLibrary.Checked = True Then
            TextCompDataPath.Enabled = False
            TextLibraryDataPath.Enabled = False
            TextStackDataPath.Enabled = False
            CommandCompDataPathBrowse.Enabled = False
            CommandLibraryDataPathBrowse.Enabled = False
            CommandStackDataPathBrowse.Enabled = False
            ChkIsLocalDataAccess.Enabled = False

            TextCorporateDataPath.Enabled = True
            TextCorporateSymLibPath.Enabled = True
            TextCorporateSubSysPath.Enabled = True
            BtnCorporateData.Enabled = True
            BtnCorporateSymbolLibrary.Enabled = True
            BtnCorporateSubSystem.Enabled = True
            ChkIsCorporateDataAccess.Enabled = True
        End If
    End Sub

    Private Sub CommandCompDataPathBrowse_Click(sender As Object, e As EventArgs) Handles CommandCompDataPathBrowse.Click
        FolderBrowserDialog1.Description = resManager.GetString("SelectComponentDataPath")

        ' The dialog opens at the current path only when the box is non-blank; otherwise it keeps
        ' whatever SelectedPath the shared dialog last held.
        If Not TextCompDataPath.Text = String.Empty Then FolderBrowserDialog1.SelectedPath = TextCompDataPath.Text
        FolderBrowserDialog1.ShowNewFolderButton = False
        If FolderBrowserDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        ' Clearing first makes TextChanged fire even when the same folder is picked again, so
        ' DataChanged becomes True after any confirmed choice.
        TextCompDataPath.Text = String.Empty
        TextCompDataPath.Text = FolderBrowserDialog1.SelectedPath

        Dim sLibraryFileFolder As String
        sLibraryFileFolder = FolderBrowserDialog1.SelectedPath
        ' Keeps the parent folder with its trailing backslash. For example, "C:\Data\Components"
        ' has its last backslash at index 7, so this yields "C:\Data\", and the checks below look
        ' for "C:\Data\Symbol Library" and "C:\Data\SubSystems". For a drive root such as "C:\",
        ' the result is "C:\" itself.
        sLibraryFileFolder = sLibraryFileFolder.Substring(0, sLibraryFileFolder.LastIndexOf("\") + 1)
        ' When a sibling folder is missing, the existing local path is left as it was. The
        ' corporate handler instead clears its box.
        If Directory.Exists(sLibraryFileFolder + "Symbol Library") = True Then TextLibraryDataPath.Text = sLibraryFileFolder + "Symbol Library"
        If Directory.Exists(sLibraryFileFolder + "SubSystems") = True Then TextStackDataPath.Text = sLibraryFileFolder + "SubSystems"
    End Sub

    Private Sub CommandLibraryDataPathBrowse_Click(sender As Object, e As EventArgs) Handles CommandLibraryDataPathBrowse.Click
        FolderBrowserDialog1.Description = resManager.GetString("SelectSymbolLibraryPath")

        FolderBrowserDialog1.ShowNewFolderButton = False
        ' Starts at the current symbol library path, or falls back to the component data path so
        ' the user begins near the related folders.
        If Not TextLibraryDataPath.Text = String.Empty Then
            FolderBrowserDialog1.SelectedPath = TextLibraryDataPath.Text
        ElseIf Not TextCompDataPath.Text = String.Empty Then
            FolderBrowserDialog1.SelectedPath = TextCompDataPath.Text
        End If
        If FolderBrowserDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        TextLibraryDataPath.Text = String.Empty
        TextLibraryDataPath.Text = FolderBrowserDialog1.SelectedPath
    End Sub

    Private Sub CommandStackDataPathBrowse_Click(sender As Object, e As EventArgs) Handles CommandStackDataPathBrowse.Click
        FolderBrowserDialog1.Description = resManager.GetString("SelectSubSystemsPath")

        FolderBrowserDialog1.ShowNewFolderButton = False
        If Not TextStackDataPath.Text = String.Empty Then
            FolderBrowserDialog1.SelectedPath = TextStackDataPath.Text
        ElseIf Not TextCompDataPath.Text = String.Empty Then
            FolderBrowserDialog1.SelectedPath = TextCompDataPath.Text
        End If
        If FolderBrowserDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        TextStackDataPath.Text = String.Empty
        TextStackDataPath.Text = FolderBrowserDialog1.SelectedPath
    End Sub

    ''' <summary>
    ''' Works like the local component data browse, but blanks the corporate symbol library and
    ''' subsystem boxes when no matching sibling folder exists. Their old values then cannot point
    ''' at a different data tree.
    ''' </summary>
    Private Sub BtnCorporateData_Click(sender As Object, e As EventArgs) Handles BtnCorporateData.Click
        FolderBrowserDialog1.Description = resManager.GetString("SelectComponentDataPath")

        If Not TextCorporateDataPath.Text = String.Empty Then FolderBrowserDialog1.SelectedPath = TextCorporateDataPath.Text
        FolderBrowserDialog1.ShowNewFolderButton = False
        If FolderBrowserDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        TextCorporateDataPath.Text = String.Empty
        TextCorporateDataPath.Text = FolderBrowserDialog1.SelectedPath

        Dim sLibraryFileFolder As String
        sLibraryFileFolder = FolderBrowserDialog1.SelectedPath
        sLibraryFileFolder = sLibraryFileFolder.Substring(0, sLibraryFileFolder.LastIndexOf("\") + 1)
        If Directory.Exists(sLibraryFileFolder + "Symbol Library") = True Then
            TextCorporateSymLibPath.Text = sLibraryFileFolder + "Symbol Library"
        Else
            TextCorporateSymLibPath.Text = String.Empty
        End If

        If Directory.Exists(sLibraryFileFolder + "SubSystems") = True Then
            TextCorporateSubSysPath.Text = sLibraryFileFolder + "SubSystems"
        Else
            TextCorporateSubSysPath.Text = String.Empty
        End If
    End Sub

    Private Sub BtnCorporateSymbolLibrary_Click(sender As Object, e As EventArgs) Handles BtnCorporateSymbolLibrary.Click
        FolderBrowserDialog1.Description = resManager.GetString("SelectSymbolLibraryPath")

        FolderBrowserDialog1.ShowNewFolderButton = False
        If Not TextCorporateSymLibPath.Text = String.Empty Then
            FolderBrowserDialog1.SelectedPath = TextCorporateSymLibPath.Text
        ElseIf Not TextCorporateDataPath.Text = String.Empty Then
            FolderBrowserDialog1.SelectedPath = TextCorporateDataPath.Text
        End If
        If FolderBrowserDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        TextCorporateSymLibPath.Text = String.Empty
        TextCorporateSymLibPath.Text = FolderBrowserDialog1.SelectedPath
    End Sub

    Private Sub BtnCorporateSubSystem_Click(sender As Object, e As EventArgs) Handles BtnCorporateSubSystem.Click
        FolderBrowserDialog1.Description = resManager.GetString("SelectSubSystemsPath")

        FolderBrowserDialog1.ShowNewFolderButton = False
        If Not TextCorporateSubSysPath.Text = String.Empty Then
            FolderBrowserDialog1.SelectedPath = TextCorporateSubSysPath.Text
        ElseIf Not TextCorporateDataPath.Text = String.Empty Then
            FolderBrowserDialog1.SelectedPath = TextCorporateDataPath.Text
        End If
        If FolderBrowserDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        TextCorporateSubSysPath.Text = String.Empty
        TextCorporateSubSysPath.Text = FolderBrowserDialog1.SelectedPath
    End Sub

    ''' <summary>
    ''' resManager must exist before any handler runs, because every browse handler and the error
    ''' path in LoadDataPath read strings from it.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        resManager = New ResManager
        resManager.UpdateFromResourceFile(Controls, Text)
        resManager.UpdateToolTipFromResourseFile(Controls, ToolTipSettings)
        ' Caption used for the error message box in LoadDataPath.
        msgCaption = resManager.GetString("HyDrawOption")
    End Sub

    ''' <summary>
    ''' Also fires when LoadDataPath fills the box, which is why LoadDataPath resets DataChanged
    ''' afterwards.
    ''' </summary>
    Private Sub TextCompDataPath_TextChanged(sender As Object, e As EventArgs) Handles TextCompDataPath.TextChanged
        DataChanged = True
    End Sub

    Private Sub TextCorporateDataPath_TextChanged(sender As Object, e As EventArgs) Handles TextCorporateDataPath.TextChanged
        DataChanged = True
    End Sub


    Public Sub LoadDataPath()
        Try
            ' SQL mode reuses the local fields for server and library names and hides every
            ' corporate control and both radio buttons. The radio handlers therefore cannot change
            ' the enabled states set here.
            If CommonFunc.oUtility.UseSQLLibrary = True Then
                LblLocalData.Text = "SQL Server"
                TextCompDataPath.Text = CommonFunc.oUtility.SQLServerName
                TextCompDataPath.Enabled = False
                TextLibraryDataPath.Text = CommonFunc.oUtility.SQLSymbolLibrary
                TextStackDataPath.Text = CommonFunc.oUtility.SQLSubSystemLibrary
                TextCorporateDataPath.Visible = False
                TextCorporateSymLibPath.Visible = False
                TextCorporateSubSysPath.Visible = False
                CommandCompDataPathBrowse.Visible = False

                ChkIsLocalDataAccess.Checked = CommonFunc.oUtility.SQLEnableLibraryModification
                ChkIsLocalDataAccess.Enabled = False
                ChkIsCorporateDataAccess.Visible = False
                RBtnLocalLibrary.Visible = False
                RBtnCorporateLibrary.Visible = False
                ' Assigning TextCompDataPath above raised TextChanged, so the flag is cleared to
                ' mark the loaded values as unedited.
                DataChanged = False

                ' When users may not configure SQL libraries, the library and subsystem names
                ' become read-only.
                If CommonFunc.oUtility.SQLUserConfigurable = False Then
                    TextLibraryDataPath.Enabled = False
                    TextStackDataPath.Enabled = False
                    CommandLibraryDataPathBrowse.Enabled = False
                    CommandStackDataPathBrowse.Enabled = False
                End If

                LblCorpData.Visible = False
                BtnCorporateData.Visible = False
                LblCorpSymbol.Visible = False
                BtnCorporateSymbolLibrary.Visible = False
                LblCorpSubSystem.Visible = False
                BtnCorporateSubSystem.Visible = False
            Else
                TextCompDataPath.Text = CommonFunc.oUtility.LocalDataPath
                TextLibraryDataPath.Text = CommonFunc.oUtility.LocalSymbolLibraryPath
                TextStackDataPath.Text = CommonFunc.oUtility.LocalSubSystemDataPath
                TextCorporateDataPath.Text = CommonFunc.oUtility.CorporateDataPath
                TextCorporateSymLibPath.Text = CommonFunc.oUtility.CorporateSymbolLibraryPath
                TextCorporateSubSysPath.Text = CommonFunc.oUtility.CorporateSubSystemDataPath
                ChkIsLocalDataAccess.Checked = CommonFunc.oUtility.IsLocalDataPermission
                ChkIsCorporateDataAccess.Checked = CommonFunc.oUtility.IsCorporateDataPermission
                ' Setting Checked raises CheckedChanged only when the value actually changes. In
                ' that case the matching handler above enables one path group and disables the
                ' other.
                If CommonFunc.oUtility.IsLocalData = True Then
                    RBtnLocalLibrary.Checked = True
                    RBtnCorporateLibrary.Checked = False
                Else
                    RBtnLocalLibrary.Checked = False
                    RBtnCorporateLibrary.Checked = True
                End If
                DataChanged = False
            End If
        Catch ex As Exception
            ' A failed load leaves the fields partly filled but not marked as edited. The error
            ' text is then shown with the resource caption.
            DataChanged = False
            Windows.Forms.MessageBox.Show(Me, ex.Message, msgCaption, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

End Class
