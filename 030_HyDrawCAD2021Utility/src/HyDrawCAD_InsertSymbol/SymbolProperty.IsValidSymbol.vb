Imports Autodesk.AutoCAD.DatabaseServices

Namespace Global.HyDrawCAD_InsertSymbol

    ''' <summary>
    ''' What the symbol library's add-symbol dialog (005) asks of a selected object by its id.
    ''' </summary>
    Partial Public Class SymbolProperty

        Public Function IsValidSymbol(ByVal SymbolID As ObjectId) As Boolean
            Return Read(SymbolID, Function(e) IsValidSymbol(e))
        End Function

    End Class

End Namespace
