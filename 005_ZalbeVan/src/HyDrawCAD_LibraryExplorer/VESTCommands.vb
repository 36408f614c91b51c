' Stand-in for the library explorer's commands (HyDrawCAD LibraryExplorer.dll, a plug-in outside the
' 32 parts that shows the symbol libraries in a palette, opened by its command LibraryExplorer). No part
' shows that palette, so there is no explorer to show a changed library again or to hide.
Namespace Global.HyDrawCAD_LibraryExplorer

    Public Class VESTCommands

        ''' <summary>
        ''' The explorer's palette once its command showed it (the add-in refreshes it only then).
        ''' </summary>
        Public Shared LibraryExplorerPaletteSet As Autodesk.AutoCAD.Windows.PaletteSet

        ''' <summary>
        ''' Called after a symbol of the library was saved, so that the library explorer shows the
        ''' library as it now is (Reload: read it again from its files).
        ''' </summary>
        Public Shared Sub UpdateLibraryExplorer(ByVal Reload As Boolean)
        End Sub

        ''' <summary>
        ''' Hides the explorer's palette, as the add-in unloads.
        ''' </summary>
        Public Shared Sub PalleteHide()
            If LibraryExplorerPaletteSet IsNot Nothing Then LibraryExplorerPaletteSet.Visible = False
        End Sub

    End Class

End Namespace
