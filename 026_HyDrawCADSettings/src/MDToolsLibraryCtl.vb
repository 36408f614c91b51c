''' <summary>
''' Shows where the MD tools library comes from, reading its values from CommonFunc.oUtility: either
''' a SQL Server name with three database names shown locked, or a folder path that a browse dialog
''' can replace. LoadMDToolPath must run to fill the fields, and the browse handler only changes the
''' text box.
''' </summary>
Public Class MDToolsLibraryCtl

    Public Sub LoadMDToolPath()
        If CommonFunc.oUtility.UseMDToolsSQLLibrary = True Then
            LblMDLib.Text = "SQL Server"
            TextMDToolPath.Text = CommonFunc.oUtility.SQLServerName
            MDToolPathBrowse.Visible = False
            TextMDInch.Text = CommonFunc.oUtility.SQLInchMDToolDatabase
            TextMDMM.Text = CommonFunc.oUtility.SQLMMMDToolDatabase
            TextMDCommon.Text = CommonFunc.oUtility.SQLCommonMDToolDatabase
            ' In SQL mode these fields are locked and the browse button is hidden, so the values
            ' can only be viewed here.
            TextMDToolPath.Enabled = False
            TextMDInch.Enabled = False
            TextMDMM.Enabled = False
            TextMDCommon.Enabled = False
            PanelSQLMDTools.Visible = True
        Else
            LblMDLib.Text = CommonFunc.resManager.GetString("LibraryPath")
            TextMDToolPath.Text = CommonFunc.oUtility.MDToolLibraryPath
            MDToolPathBrowse.Visible = True
            PanelSQLMDTools.Visible = False
        End If
    End Sub

    Private Sub MDToolPathBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MDToolPathBrowse.Click
        FolderBrowserDialog1.Description = CommonFunc.resManager.GetString("SelectMdtoolsLibraryPath")
        ' With an empty box, the dialog keeps its own starting folder.
        If TextMDToolPath.Text <> String.Empty Then
            FolderBrowserDialog1.SelectedPath = TextMDToolPath.Text
        End If
        FolderBrowserDialog1.ShowNewFolderButton = False
        ' Cancel returns early, leaving the previous path in the box.
        If FolderBrowserDialog1.ShowDialog(Me) = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
        TextMDToolPath.Text = String.Empty
        TextMDToolPath.Text = FolderBrowserDialog1.SelectedPath
    End Sub
End Class
