Imports Autodesk.AutoCAD.DatabaseServices

Namespace Global.GartaLix

    ''' <summary>
    ''' The property palette's entry point that the commands call. The palette itself (021's
    ''' PropertyManager) is a part above this one; this keeps the symbol whose properties it is
    ''' asked to show.
    ''' </summary>
    Public Class HyDrawPropertyManager

        Public Shared ReadOnly Property SymbolID As ObjectId

        Public Shared Sub ShowSymbolProperty(ByVal SymbolID As ObjectId)
            _SymbolID = SymbolID
        End Sub

    End Class

End Namespace
