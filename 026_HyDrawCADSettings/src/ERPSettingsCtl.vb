' A settings control lets the user pick a local Excel file for ERP data, shows the stored ERP path
' and search mode, and checks whether a string can be turned into a URL. The constructor localizes
' the control and creates resManager, which the browse handler later needs for the dialog title.
' Choosing a file also saves a configuration XML path beside it in application settings.
' LoadERPSettings fills the text box and radio buttons from CommonFunc.oUtility.
Imports System.Globalization
Public Class ERPSettingsCtl

#Region "Private Variables"
    Dim resManager As RenneRo.ResManager
#End Region

    ' <summary>
    ' Open a dialog to select the local Excel file path
    ' </summary>
    ' <param name="sender">The sender object</param>
    ' <param name="e">The event arguments</param>
    Private Sub BtnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBrowse.Click
        OpenFileDialog1.Filter = "Excel File (*.xls;*.xlsx)|*.xls;*.xlsx"
        OpenFileDialog1.Title = resManager.GetString("SelectLocalExcelErpPath")
        OpenFileDialog1.FileName = String.Empty
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If OpenFileDialog1.FileName <> String.Empty Then
                TxtLocalERPPath.Text = OpenFileDialog1.FileName
                ' The selected file name in the full path is replaced, so C:\Data\erp.xlsx gives
                ' C:\Data\ERPServiceConfiguration.xml.
                Dim resFolderPath As String = OpenFileDialog1.FileName.Replace(OpenFileDialog1.SafeFileName, "ERPServiceConfiguration.xml")
                My.Settings.XMLPath = resFolderPath
                My.Settings.Save()
            End If
        End If
    End Sub

    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        resManager = New RenneRo.ResManager
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        ' Add any initialization after the InitializeComponent() call.
    End Sub

#Region "Drawingsetting"
    ' <summary>
    ' Loads the ERP settings into the control.
    ' </summary>
    Public Sub LoadERPSettings()
        ' Any exception is swallowed, leaving the controls filled only as far as loading got.
        Try
            Dim strXMLPath As String = String.Empty

            TxtLocalERPPath.Text = CommonFunc.oUtility.ERPPath


            If CommonFunc.oUtility.ERPSearchUsingModelCode Then
                RadModelCode.Checked = True
            Else
                RadPartNo.Checked = True
            End If

            Return
        Catch ex As Exception
            Return
        End Try
    End Sub

    Public Function CheckValidURL(ByVal path As String) As Boolean
        Dim myCultureInfo As New CultureInfo("en-US")
        If Not path.Contains("://") Then
            If path.Contains(":/") Then
                path = path.Replace(":/", "://")
            ElseIf path.Contains(":") AndAlso Not (path.IndexOf(":"c) + 1 < path.Length AndAlso Char.IsDigit(path, path.IndexOf(":"c) + 1)) Then
                path = path.Replace(":", "://")
            End If
        End If

        If path.Contains("://") Then
            Dim Comp() As String = path.Split(":"c)
            If Not Comp(0).ToUpper(myCultureInfo) = "http".ToUpper(myCultureInfo) And Not Comp(0).ToUpper(myCultureInfo) = "https".ToUpper(myCultureInfo) Then

                path = "http" & path.Substring(Comp(0).Length)

            End If
        Else
            path = "http://" & path
        End If

        path = path.Replace("\", "/")
        Dim MakeURL As Uri
        Try
            ' The path counts as valid only if Uri can parse it.
            MakeURL = New Uri(path)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
#End Region

End Class
