' Checks the license, lets the user select connection lines in the active drawing, and shows the
' connector list for them in a modeless dialog, unless nothing was selected or a list dialog is
' already open.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Started by 004's ConnectorList command: the connector list of the selected connection lines.
''' </summary>
Public Class ConnectorList
    Dim oResManager As New RenneRo.ResManager

    Public Sub CreateConnectorList()
        Dim oLicence As New RenneRen.CLicenseCheck
        Dim strModule As String = String.Empty

        ' The license is checked before anything else, so a failed check ends the command before
        ' any selection is asked for.
        If oLicence.CheckLicenseOnCommandRun(strModule) = False Then
            oLicence = Nothing
            Exit Sub
        End If
        oLicence = Nothing

        If Application.DocumentManager.MdiActiveDocument Is Nothing Then
            Exit Sub
        End If

        Dim oConnectors As ObjectIdCollection = Nothing
        ' A False result ends the command without a message; True with an empty collection gets
        ' the message below.
        If HyDrawCAD_CommonFunction.CCommand.SelectConnectionLines(Application.DocumentManager.MdiActiveDocument, oConnectors) = True Then
            If oConnectors.Count = 0 Then
                MsgBox(oResManager.GetString("ThereIsNoConnectorInTheSpecifiedSelection"), MsgBoxStyle.OkOnly, oResManager.GetString("ConnectorsList"))
                Exit Sub
            End If
            FConnectorList.SetResourceManager(oResManager)
            Dim oConnectorList As FConnectorList = FConnectorList.GetInstance(oConnectors)
            ' No dialog is shown while one is already open.
            If oConnectorList Is Nothing Then
                Exit Sub
            End If
            ' The dialog is modeless, so the drawing stays usable while the list is open.
            Application.ShowModelessDialog(oConnectorList)
            oConnectorList = Nothing
        End If
    End Sub
End Class
