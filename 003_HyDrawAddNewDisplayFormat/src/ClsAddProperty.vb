Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Started by 004's commands: AddNewDispProps (a display format for the selected symbols,
''' envelopes and connection lines, as the form's own AddDisplayFormat1 does it) and
''' HyDrawLibraryAddDisplayFormat (a display format's text put into the library symbol being edited).
''' </summary>
Public Class ClsAddProperty

    Private oResManager As New RenneRo.ResManager

    Public Sub AddNewDisplayFormat()
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        If acDoc Is Nothing Then Exit Sub
        Dim SymbolIds As ObjectIdCollection = HyDrawCAD_CommonFunction.CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(acDoc, True, True, True, True, True, "")
        ' An empty or cancelled selection shows no dialog.
        If SymbolIds Is Nothing OrElse SymbolIds.Count = 0 Then Exit Sub
        FDisplayFormat.SetResource(oResManager)
        Application.ShowModalDialog(New FDisplayFormat(SymbolIds))
    End Sub

    ''' <summary>
    ''' The dialog stays open while the user picks where each text goes, so it is modeless.
    ''' </summary>
    Public Sub LibraryAddDisplayFormat(ByVal ComponentType As String, ByVal ItemType As ItemCheckedEnum)
        FDisplayFormat_Library.SetResource(oResManager)
        Dim oForm As FDisplayFormat_Library = FDisplayFormat_Library.GetInstance(ComponentType, ItemType)
        ' No second dialog while one is open.
        If oForm Is Nothing Then Exit Sub
        Application.ShowModelessDialog(oForm)
    End Sub

End Class
