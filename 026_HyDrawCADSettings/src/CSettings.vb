' Defines the AutoCAD command op, which opens the settings dialog on its first tab. showOptions
' runs the license check first and returns Cancel if it fails. Otherwise, only when a drawing is
' open, it hands a new resource manager to NewfSettings, builds the form, shows it modally through
' AutoCAD and returns the form's DialogResult. With no open drawing it returns None.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Public Class CSettings
    Dim oResManager As RenneRo.ResManager
    <CommandMethod("op")>
    Public Sub TestOptions()
        showOptions(0)
    End Sub

    Public Function showOptions(ByVal selectedTabIndex As Integer, Optional ByVal SettingName As String = "") As DialogResult 'Open A Window (if windowName is empty show all else only the required window
        Dim oLicenceCheck As New RenneRen.CLicenseCheck
        Dim errorMessage As String = String.Empty
        showOptions = DialogResult.Cancel

        Dim IsLicenseCheckOK As Boolean = oLicenceCheck.CheckLicenseOnCommandRun(errorMessage)
        If IsLicenseCheckOK = False Then
            oLicenceCheck = Nothing
            Return DialogResult.Cancel
        End If
        oLicenceCheck = Nothing

        If Not Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument Is Nothing Then
            oResManager = New RenneRo.ResManager
            Dim dlgres As DialogResult
            dlgres = DialogResult.Cancel
            Try

                ' The resource manager is set on the class before the form is constructed.
                NewfSettings.SetResourceManager(oResManager)
                Dim setting As NewfSettings

                setting = New NewfSettings(selectedTabIndex, SettingName)
                setting.ShowInTaskbar = False
                Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(setting)
                dlgres = setting.DialogResult
                setting.Dispose()
                setting = Nothing
            Catch myException As Autodesk.AutoCAD.Runtime.Exception
            End Try
            ' If AutoCAD throws its runtime exception while the form is built or shown, dlgres
            ' keeps its Cancel value.
            showOptions = dlgres
        Else
            Return DialogResult.None
        End If

    End Function
End Class
