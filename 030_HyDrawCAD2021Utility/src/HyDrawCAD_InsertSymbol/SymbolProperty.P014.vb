Imports Autodesk.AutoCAD.DatabaseServices

Namespace Global.HyDrawCAD_InsertSymbol

    ''' <summary>
    ''' What the hose list (014) and the property palette (021) ask of a symbol: whether it goes into
    ''' the lists.
    ''' </summary>
    Partial Public Class SymbolProperty

        ''' <summary>
        ''' The insert gives every component but a port the internal property IncludedinPartsList "True";
        ''' the property palette sets it False to leave the symbol out of the lists.
        ''' </summary>
        Public Function IsIncludedinPartList(ByVal oEntity As Entity) As Boolean
            Return GetInternalProperty(oEntity, "IncludedinPartsList").ToUpperInvariant = "TRUE"
        End Function

    End Class

End Namespace
