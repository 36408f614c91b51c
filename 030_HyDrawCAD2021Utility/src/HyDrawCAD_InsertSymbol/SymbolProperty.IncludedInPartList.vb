Imports Autodesk.AutoCAD.DatabaseServices

Namespace Global.HyDrawCAD_InsertSymbol

    ''' <summary>
    ''' What the lists (014's hoses, 017's nets) and the property palette (021) ask of a symbol: whether
    ''' it goes into the lists.
    ''' </summary>
    Partial Public Class SymbolProperty

        ''' <summary>
        ''' False only when the symbol's internal property IncludedinPartsList is False (the property
        ''' palette sets it so); the insert gives every component but a port that property True, and
        ''' ports, which have none, count.
        ''' </summary>
        Public Function IsIncludedinPartList(ByVal oEntity As Entity) As Boolean
            Return Not String.Equals(GetInternalProperty(oEntity, "IncludedinPartsList"), "False", StringComparison.OrdinalIgnoreCase)
        End Function

    End Class

End Namespace
