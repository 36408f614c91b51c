' Handles the auto-connect ribbon toggle. It reads the active document's Settings with
' CUtility.ReadData, sets IsManualConnection from the button's checked state, saves them with
' SaveData, then cancels any running command. Buttons with other captions are ignored.
Imports Autodesk.Windows

Public Class AdskCommandHandlerChangeSettings
    Implements System.Windows.Input.ICommand

    Private oResManager As RenneRo.ResManager = New RenneRo.ResManager

    Public Event CanExecuteChanged As EventHandler Implements System.Windows.Input.ICommand.CanExecuteChanged

    Public Function CanExecute(ByVal parameter As Object) As Boolean Implements System.Windows.Input.ICommand.CanExecute
        Return True
    End Function

    Public Sub Execute(ByVal parameter As Object) Implements System.Windows.Input.ICommand.Execute

        Dim RibbonButton As RibbonButton = TryCast(parameter, RibbonButton)
        If Not RibbonButton Is Nothing Then
            ' The button is identified by its caption: the "Auto" and "Connect" resource strings
            ' joined by a newline.
            If RibbonButton.Text = oResManager.GetString("Auto") + System.Environment.NewLine + oResManager.GetString("Connect") Then
                Dim m_Setting As HyDrawCAD2021_Utility.Settings
                m_Setting = HyDrawCAD2021_Utility.CUtility.ReadData(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
                ' Checked means automatic, stored as IsManualConnection 0; unchecked stores 1.
                If RibbonButton.IsChecked Then
                    m_Setting.IsManualConnection = 0
                Else
                    m_Setting.IsManualConnection = 1
                End If

                HyDrawCAD2021_Utility.CUtility.SaveData(m_Setting, Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)

                m_Setting = Nothing

                ' Two cancel characters with echo off end any command in progress without printing
                ' it.
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.SendStringToExecute(Chr(3) & Chr(3), True, False, False)
            End If
        End If
    End Sub
End Class
