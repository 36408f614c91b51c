' Handles the dialog's buttons and navigation. OK runs a chain of validators and stops at the
' first failure; only if all pass does it save, set an OK result and close. Moving to the second
' tab is blocked until the proxy fields are valid. Help reads a manual location from the
' configuration file of the data-interface assembly beside this one and opens it. Port check boxes
' are joined into a semicolon list that refreshes the gauge port page whenever the ports change.
Imports System.Windows.Forms
Imports HyDrawCAD_DataInterface
Imports System.Text
Imports System.IO
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports System.Collections.Generic
Imports System.Xml.XPath
Imports HyDrawCAD_Settings.CommonControls
Imports System.Xml.Serialization
Imports System.Configuration
Imports System.Diagnostics
Imports HyDrawCAD_LicenseCheck
Imports System.Reflection

Partial Public Class NewfSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' With the proxy option chosen, a blank host or port (after trimming) shows a message, focuses
    ''' that box and returns False. With any other option nothing is checked and the result is True.
    ''' </summary>
    Private Function ValidateProxyData() As Boolean
        Dim isSuccess As Boolean = True
        If InternetSettingCtl1.RadProxy.Checked = True Then
            If InternetSettingCtl1.TxtHost.Text.Trim = "" Then
                MsgBox(CommonFunc.resManager.GetString("EnterHost"), MsgBoxStyle.OkOnly, CommonFunc.msgCaption)
                InternetSettingCtl1.TxtHost.Focus()
                Return False
            End If
            If InternetSettingCtl1.TxtPort.Text.Trim = "" Then
                MsgBox(CommonFunc.resManager.GetString("EnterHost"), MsgBoxStyle.OkOnly, CommonFunc.msgCaption)
                InternetSettingCtl1.TxtPort.Focus()
                Return False
            End If
        End If

        Return isSuccess
    End Function
    ''' <summary>
    ''' Shows only the page whose Tag matches SelectedNode, ignoring case and surrounding spaces,
    ''' and hides the rest of the chosen set, so no match hides them all. Settings "Document" picks
    ''' the document pages and any other value picks the application pages. Every page needs a
    ''' non-null Tag, because ToString is called on it.
    ''' </summary>
    Private Sub DisplaySelectedControl(ByVal SelectedNode As String, ByVal Settings As String)
        Dim currControls() As Control = Nothing
        If Settings.Equals("Document") Then
            currControls = New Control() {ApplicationCtl1, ItemIDCtl1, BallloonCtl1, UnitsCtl1, ConnectionDocCtl1, MiscDocClt1}
        Else
            currControls = New Control() {ConnectionAppCtl1, ExtrnalPortCtl1, DataPathCtl1, MiscAppCtl1, InternetSettingCtl1, ErpSettingsCtl1, GaugePortCtl1, ListsCtl1, PropertyDisplayCtl1, DrawingTemplateCtl1, SearchCriteriaCtl1, MdToolsLibraryCtl1}
        End If
        For Each ctrl As Control In currControls
            ' For example, Tag " Units " and node "units" both become "UNITS" and match.
            If ctrl.Tag.ToString.Trim.ToUpperInvariant = SelectedNode.Trim.ToUpperInvariant Then
                ctrl.Visible = True
                ctrl.Dock = DockStyle.Fill
                ctrl.BackColor = Color.White
            Else
                ctrl.Visible = False
            End If
        Next

    End Sub
    ''' <summary>
    ''' Selecting index 1 runs the proxy check first. On failure the tab is forced back to 0 and the
    ''' tree node keyed "InternetSettings" is selected.
    ''' </summary>
    Private Sub TabHyDrawOption_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabHyDrawOption.SelectedIndexChanged
        If TabHyDrawOption.SelectedIndex = 1 Then
            Dim result As Boolean = Me.ValidateProxyData()
            If result = False Then
                TabHyDrawOption.SelectedIndex = 0
                Me.TreeAppSetting.SelectedNode = Me.TreeAppSetting.Nodes("InternetSettings")

            End If
        End If
    End Sub
 
    ''' <summary>
    ''' The validators run in this fixed order. The first one that returns False ends the click, so
    ''' the dialog stays open and nothing is saved.
    ''' </summary>
    Private Sub BtnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnOK.Click
        If Not ValidateMiscData() Then
            Exit Sub
        End If
        If Not ValidateConnData() Then
            Exit Sub
        End If

        If Not ValidateData() Then
            Exit Sub
        End If
        
        If Not ValidateListsData() Then
            Exit Sub
        End If

        If Not validateConnSettinsData() Then
            Exit Sub
        End If

        If Not ValidateERPSettings() Then
            Exit Sub
        End If

        If Not ValidateItemIDTabSettings() Then
            Exit Sub
        End If

        If Not ValidateExternalPortSettings() Then
            Exit Sub
        End If

        If Not ValidateMDToolsData() Then
            Exit Sub
        End If

        If Not ValidateDrawingTemplate() Then
            Exit Sub
        End If

        ' If saving throws, its message is shown and the dialog stays open with no result set.
        Try
            SaveSettings()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, CommonFunc.msgCaption)
            Exit Sub
        End Try
        ' The result is set before Close so that the caller's ShowDialog returns OK.
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' An empty link does nothing and shows no message. Any failure while reading the link or
    ''' starting the process is reported with a localized prefix.
    ''' </summary>
    Private Sub BtnHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnHelp.Click
        Try
            Dim HelpLink As String = String.Empty
            Me.GetUserManualFromConfigurationFile(HelpLink)
            If HelpLink <> "" Then
                Process.Start(HelpLink)
            End If
        Catch ex As Exception
            MsgBox(CommonFunc.resManager.GetString("FollowingErrorInUserManual") + Environment.NewLine + ex.Message, MsgBoxStyle.OkOnly, CommonFunc.msgCaption)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the configuration of the data-interface assembly in this assembly's folder and reads
    ''' its "UserManual" app setting into HelpLink. If the .config file is missing it returns False
    ''' and leaves HelpLink unchanged. If reading the key fails, HelpLink is cleared and it returns
    ''' False.
    ''' </summary>
    Private Function GetUserManualFromConfigurationFile(ByRef HelpLink As String) As Boolean

        Dim strAppConfigFile As String = String.Empty
        Dim strAppPath As String = System.Reflection.Assembly.GetExecutingAssembly.CodeBase()
        strAppPath = New Uri(strAppPath).LocalPath
        ' Lowercasing the path first lets the lowercase Replace match whatever the file's real
        ' casing. For example, "...\HyDrawCAD Settings.dll" becomes "...\HyDrawCAD
        ' DataInterface.dll", with the rest of the path left lowercase.
        strAppPath = strAppPath.ToString.ToLowerInvariant()
        strAppPath = strAppPath.Replace("hydrawcad settings.dll", "HyDrawCAD DataInterface.dll")
        Dim oConfiguration As System.Configuration.Configuration = System.Configuration.ConfigurationManager.OpenExeConfiguration(strAppPath)
        strAppConfigFile = strAppPath & ".config"
        If Not File.Exists(strAppConfigFile) Then Return False
        Try
            HelpLink = oConfiguration.AppSettings.Settings.Item("UserManual").Value
        Catch ex As Exception
            HelpLink = String.Empty
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Joins the checked port types in a fixed order: Circle, Oval, Rectangle, Square, DoubleLine,
    ''' Custom. For example, Oval and Square checked gives "Oval;Square". With nothing checked the
    ''' result is an empty string.
    ''' </summary>
    Private Function GetCheckedPortTypes() As String
        Dim ports As String = String.Empty

        Try
            If ExtrnalPortCtl1.chkCircle.Checked Then
                ports = "Circle"
            End If
            If ExtrnalPortCtl1.chkOval.Checked Then
                If ports <> String.Empty Then
                    ports += ";" & "Oval"
                Else
                    ports = "Oval"
                End If
            End If

            If ExtrnalPortCtl1.ChkRectangle.Checked Then
                If ports <> String.Empty Then
                    ports += ";" & "Rectangle"
                Else
                    ports = "Rectangle"
                End If
            End If
            If ExtrnalPortCtl1.ChkSquare.Checked Then
                If ports <> String.Empty Then
                    ports += ";" & "Square"
                Else
                    ports = "Square"
                End If
            End If
            If ExtrnalPortCtl1.ChkDline.Checked Then
                If ports <> String.Empty Then
                    ports += ";" & "DoubleLine"
                Else
                    ports = "DoubleLine"
                End If
            End If
            If ExtrnalPortCtl1.ChkCustom.Checked Then
                If ports <> String.Empty Then
                    ports += ";" & "Custom"
                Else
                    ports = "Custom"
                End If
            End If
        Catch ex As Exception

        End Try
        Return ports
    End Function

    ''' <summary>
    ''' Each port change reloads the gauge port page from the current checked list, passing False as
    ''' the second argument.
    ''' </summary>
    Private Sub ExtrnalPortCtl1_PortChanged() Handles ExtrnalPortCtl1.PortChanged
        GaugePortCtl1.LoadGaugePortSettings(GetCheckedPortTypes(), False)
    End Sub
    ''' <summary>
    ''' Placement runs on Shown, after the form is first displayed.
    ''' </summary>
    Private Sub NewfSettings_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub
End Class
