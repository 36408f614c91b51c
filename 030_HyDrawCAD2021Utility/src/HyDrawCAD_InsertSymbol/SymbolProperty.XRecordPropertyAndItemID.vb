Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Global.HyDrawCAD_InsertSymbol

    ''' <summary>
    ''' What the hose IDs (022) ask of a symbol: a property of its component XML whatever set holds
    ''' it, its application (the symbol type the insert gave it) and a new item ID.
    ''' </summary>
    Partial Public Class SymbolProperty

        ''' <summary>
        ''' The value of the first property of that name in the component XML, or empty.
        ''' </summary>
        Public Function GetPropertyStoredInXRecord(ByVal oEntity As Entity, ByVal InternalName As String) As String
            Dim doc As XDocument = ReadComponentXml(oEntity)
            Dim p As XElement = If(doc Is Nothing, Nothing, doc.Root.Elements().Elements("Property").FirstOrDefault(Function(x) CStr(x.Attribute("InternalName")) = InternalName))
            Return If(p Is Nothing, String.Empty, If(CStr(p.Attribute("Value")), ""))
        End Function

        Public Function GetPropertyStoredInXRecord(ByVal SymbolID As ObjectId, ByVal InternalName As String) As String
            Return Read(SymbolID, Function(e) GetPropertyStoredInXRecord(e, InternalName))
        End Function

        Public Function GetApplicationType(ByVal acTrans As Transaction, ByVal SymbolID As ObjectId) As String
            Return GetXDataProperty(acTrans.GetObject(SymbolID, OpenMode.ForRead), "SymbolType")
        End Function

        Public Shared Sub UpadateItemID(ByVal SymbolID As ObjectId, ByVal ItemID As String, ByVal acDoc As Document)
            Call New SymbolProperty(acDoc).UpadateItemID(SymbolID, ItemID)
        End Sub

    End Class

End Namespace
