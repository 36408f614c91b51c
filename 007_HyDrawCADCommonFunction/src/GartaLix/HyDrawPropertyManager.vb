Imports Autodesk.AutoCAD.DatabaseServices

Namespace Global.GartaLix

    ''' <summary>
    ''' The property palette's entry point that the commands call. The palette itself (021's
    ''' PropertyManager in its PropertyPaletteClass) is a part above this one; it handles these
    ''' events once it is open: it shows the symbol asked for, and hides when another palette opens.
    ''' </summary>
    Public Class HyDrawPropertyManager

        Public Shared ReadOnly Property SymbolID As ObjectId

        Public Shared Event SymbolPropertyShown(ByVal SymbolID As ObjectId)
        Public Shared Event PaletteHidden()

        Public Shared Sub ShowSymbolProperty(ByVal SymbolID As ObjectId)
            _SymbolID = SymbolID
            RaiseEvent SymbolPropertyShown(SymbolID)
        End Sub

        Public Shared Sub PalleteHide()
            RaiseEvent PaletteHidden()
        End Sub

    End Class

End Namespace
