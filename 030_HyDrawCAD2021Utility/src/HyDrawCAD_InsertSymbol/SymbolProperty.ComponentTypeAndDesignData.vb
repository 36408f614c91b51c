Imports Autodesk.AutoCAD.DatabaseServices

Namespace Global.HyDrawCAD_InsertSymbol

    ''' <summary>
    ''' What the net list (017) asks of a symbol or a connection line: its kind and item ID within
    ''' an open transaction, and its design
    ''' properties (the design pressure that a net passes on).
    ''' </summary>
    Partial Public Class SymbolProperty

        Public Function GetComponentType(ByVal acTrans As Transaction, ByVal SymbolID As ObjectId) As String
            Return GetComponentType(CType(acTrans.GetObject(SymbolID, OpenMode.ForRead), Entity))
        End Function

        Public Function GetComponentTypeGroup(ByVal acTrans As Transaction, ByVal SymbolID As ObjectId) As String
            Return GetComponentTypeGroup(CType(acTrans.GetObject(SymbolID, OpenMode.ForRead), Entity))
        End Function

        Public Function GetItemID(ByVal oEntity As Entity, ByVal acTrans As Transaction) As String
            Return GetItemID(oEntity)
        End Function

        Public Function ReadDesignProperties(ByVal oEntity As Entity) As HyDrawSystem.Properties
            Return ReadSymbolProperties(oEntity, "DesignData")
        End Function

    End Class

End Namespace
