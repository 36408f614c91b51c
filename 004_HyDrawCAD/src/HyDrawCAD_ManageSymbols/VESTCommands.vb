Namespace Global.HyDrawCAD_ManageSymbols

    ''' <summary>
    ''' The palette that managed the library's components. Its command ManageComponents is no longer used (its body
    ''' is empty), so nothing creates the palette: mypalete stays Nothing, and the add-in refreshes it
    ''' only when it exists.
    ''' </summary>
    Public Class VESTCommands

        Public Shared mypalete As Autodesk.AutoCAD.Windows.PaletteSet

        ''' <summary>
        ''' Shows the palette again after the library changed; without a palette there is nothing to show.
        ''' </summary>
        Public Shared Sub UpdateManageComponent()
            If mypalete IsNot Nothing Then mypalete.Visible = True
        End Sub

    End Class

End Namespace
