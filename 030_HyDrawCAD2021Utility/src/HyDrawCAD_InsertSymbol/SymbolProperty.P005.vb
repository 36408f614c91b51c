Imports Autodesk.AutoCAD.DatabaseServices

Namespace Global.HyDrawCAD_InsertSymbol

    ''' <summary>
    ''' What the symbol library's add-symbol dialog (005) asks of a selected object by its id.
    ''' </summary>
    Partial Public Class SymbolProperty

        Public Function IsValidSymbol(ByVal SymbolID As ObjectId) As Boolean
            Return Read(SymbolID, Function(e) IsValidSymbol(e))
        End Function

        ''' <summary>
        ''' The component type of the symbol, read in the caller's transaction.
        ''' </summary>
        Public Function GetComponentType(ByVal acTrans As Transaction, ByVal SymbolID As ObjectId) As String
            Return GetComponentType(CType(acTrans.GetObject(SymbolID, OpenMode.ForRead), Entity))
        End Function

    End Class

End Namespace
