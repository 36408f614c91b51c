Imports Autodesk.AutoCAD.DatabaseServices

Namespace Global.HyDrawCAD_InsertSymbol

    ''' <summary>
    ''' What the design note list (011) asks of an envelope or a connection line: its item ID.
    ''' </summary>
    Partial Public Class SymbolProperty

        Public Function GetEnvelopeItemID(ByVal oEntity As Entity, ByVal acTrans As Transaction) As String
            Return GetEnvelopeText(oEntity, "ItemID")
        End Function

        ''' <summary>
        ''' A connection line keeps its item ID as the "ItemID" internal property of its XML.
        ''' </summary>
        Public Function GetConnectionItemID(ByVal oEntity As Entity, ByVal acTrans As Transaction) As String
            Return GetInternalProperty(oEntity, "ItemID")
        End Function

    End Class

End Namespace
