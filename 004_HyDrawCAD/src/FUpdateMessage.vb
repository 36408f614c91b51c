' Asks the user whether to update a drawing made in an earlier version, filling all texts from
' resources when the form loads. Yes closes the form and then runs the port update. No only closes
' the form.
Imports HyDrawCAD2021_Utility.CUtility
Imports RenneRo
Imports HyDrawCAD_UpdateDrawing
Public Class FUpdateMessage
    ''' <summary>
    ''' Supplies the caption and every label text through resource keys.
    ''' </summary>
    Private oResManager As New ResManager
    Private Sub FUpdateMessage_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = oResManager.GetString("UpdateDrawing")
        LblMessage.Text = oResManager.GetString("TheDrawingYouHaveOpenedWasCreatedInAPreviousVersionOfHydraw") & _
                          Environment.NewLine & oResManager.GetString("DoYouWantToUpdateTheDrawing")
        LblWarningTitle.Text = oResManager.GetString("WarningTitle")
        LblWarning.Text = oResManager.GetString("OnceTheDrawingIsUpdatedAndTheChangesAreSavedItCannotBeUndone") & _
                          Environment.NewLine & oResManager.GetString("IfRequiredMakeACopyOfTheDrawingBeforeUpdating")

    End Sub

    Private Sub BtnNo_Click(sender As Object, e As EventArgs) Handles BtnNo.Click
        Me.Close()
    End Sub

    Private Sub BtnYes_Click(sender As Object, e As EventArgs) Handles BtnYes.Click
        ' Close is called before the update starts.
        Me.Close()
        Dim objClsUpdateDrawing As New ClsUpdateDrawing
        objClsUpdateDrawing.UpdateDrawingPorts()
        objClsUpdateDrawing = Nothing
    End Sub

    Private Sub FUpdateMessage_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Positions the form once it is shown rather than during Load.
        GetFormLocationAsPerScreen(Me)
    End Sub
End Class
