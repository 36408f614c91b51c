Imports Autodesk.AutoCAD.Windows

''' <summary>
''' What 004's ExportToMDTools command starts: the cavity browser of the manifold picked, read from
''' the drawing and shown in its palette, ready to export to the manifold design program.
''' </summary>
Public Class ClsExportToMDTools

    Private Shared ExportPalette As PaletteSet
    Private Shared Browser As CavityBrowser

    ''' <summary>
    ''' Reads the manifold picked into a new browser; the palette shows it only when the drawing
    ''' gave one, and keeps the browser it showed before otherwise.
    ''' </summary>
    Public Sub LoadExportTOMDTools()
        CavityBrowser.SetResourceManager(New RenneRo.ResManager)
        Dim oBrowser As New CavityBrowser
        If Not oBrowser.ShowExportToMDTools() Then
            oBrowser.Dispose()
            Exit Sub
        End If
        If ExportPalette Is Nothing Then ExportPalette = New PaletteSet(PublicFunctions.msgboxCaption)
        If Browser IsNot Nothing Then Browser.Dispose()
        Browser = oBrowser
        ExportPalette.Add("Cavity Browser", Browser)
        ExportPalette.Visible = True
    End Sub

    Public Shared Sub PalleteHide()
        If ExportPalette IsNot Nothing Then ExportPalette.Visible = False
    End Sub

End Class
