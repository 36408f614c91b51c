Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports RenneRo

''' <summary>
''' Started by 004's SolenoidList command: the solenoid actuation chart of the selected symbols in
''' FActuationChart, their solenoid IDs prefixed with the item IDs when the user asks for them.
''' </summary>
Public Class ActuationChart
    Dim oResManager As New ResManager

    Public Sub SolenoidActuationChart()
        Dim oLicence As New RenneRen.CLicenseCheck
        Dim strModule As String = String.Empty

        ' A failed licence check ends the command before the document is looked at.
        If oLicence.CheckLicenseOnCommandRun(strModule) = False Then
            Exit Sub
        End If

        If Application.DocumentManager.MdiActiveDocument Is Nothing Then
            Exit Sub
        End If

        Dim oSymbols As ObjectIdCollection = Nothing
        Dim UseItemID As Boolean = False
        If HyDrawCAD_CommonFunction.CCommand.SelectSymbolsAndUseItemID(Application.DocumentManager.MdiActiveDocument, oSymbols, UseItemID, False) = True Then
            FActuationChart.SetResourceManager(oResManager)
            Dim oChart As FActuationChart = FActuationChart.GetInstance(oSymbols, UseItemID)
            ' No dialog is shown while one is already open.
            If oChart Is Nothing Then
                Exit Sub
            End If
            Application.ShowModelessDialog(oChart)
        End If
    End Sub
End Class
