' Stand-in for the library explorer's commands (HyDrawCAD LibraryExplorer.dll, a plug-in outside the
' 32 parts that shows the symbol libraries in a palette). No part shows that palette, so there is no
' explorer to show a changed library again.
Namespace Global.HyDrawCAD_LibraryExplorer

    Public Class VESTCommands

        ''' <summary>
        ''' Called after a symbol of the library was saved, so that the library explorer shows the
        ''' library as it now is (Reload: read it again from its files).
        ''' </summary>
        Public Shared Sub UpdateLibraryExplorer(ByVal Reload As Boolean)
        End Sub

    End Class

End Namespace
