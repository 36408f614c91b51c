' Registers an AutoCAD command that passes two gating checks and then opens the status dialog that
' clears price data in the active drawing. The form's shared resource manager is set before the
' form is built, because its constructor reads it. The dialog is shown modally, so the command
' waits until it closes.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports RenneRo
Imports HyDrawCAD_ObjectsManager

Public Class RemovePriceInfo
    Dim oResManager As ResManager
    <CommandMethod("HyDrawPurgePrice")> _
    Public Sub RemovePrice()
        Dim sError As String = String.Empty
        Dim oLicense As New RenneRen.CLicenseCheck
        ' A failed check ends the command before any dialog is created.
        If oLicense.CheckLicenseOnCommandRun(sError) = False Then
            oLicense = Nothing
            Exit Sub
        End If
        oLicense = Nothing

        Dim oUtility As New HyDrawCAD2021_Utility.CUtility
        ' Ends the command when the utility reports the evaluation symbol limit exceeded for the
        ' active document.
        If oUtility.HyDrawEvalVersionSymbolsLimitExceeded(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument) = True Then
            oUtility = Nothing
            Exit Sub
        End If
        oUtility = Nothing

        If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument Is Nothing Then
            Exit Sub
        End If
        oResManager = New RenneRo.ResManager
        ' Must precede New FStatus, whose constructor uses this manager.
        FStatus.SetResourceManager(oResManager)
        Dim fRemoveprice As New FStatus
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(fRemoveprice)
        fRemoveprice = Nothing

    End Sub

End Class
