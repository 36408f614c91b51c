Imports Autodesk.AutoCAD.DatabaseServices

Namespace Global.HyDrawCAD_InsertSymbol

    ''' <summary>
    ''' What the manifold export (016) asks of a symbol: the documents and geometry files that the
    ''' insert linked to its model.
    ''' </summary>
    Partial Public Class SymbolProperty

        ''' <summary>
        ''' The LinkedData element of the symbol's component XML; empty lists when it has none.
        ''' </summary>
        Public Function ReadLinkedData(ByVal oEntity As Entity) As HyDrawSystem.LinkedData
            Dim oLinkedData As New HyDrawSystem.LinkedData
            Dim doc As XDocument = ReadComponentXml(oEntity)
            Dim el As XElement = If(doc Is Nothing, Nothing, doc.Root.Element("LinkedData"))
            If el Is Nothing Then Return oLinkedData
            For Each d As XElement In el.Elements("LinkedDocuments").Elements("LinkedDocument")
                oLinkedData.LinkedDocuments.Add(LinkedDocumentOf(d))
            Next
            For Each d As XElement In el.Elements("LinkedGeometries").Elements("LinkedDocument")
                oLinkedData.LinkedGeometries.Add(LinkedDocumentOf(d))
            Next
            Return oLinkedData
        End Function

        Private Shared Function LinkedDocumentOf(ByVal d As XElement) As HyDrawSystem.LinkedDocument
            Dim oDoc As New HyDrawSystem.LinkedDocument
            oDoc.FileName = CStr(d.Attribute("FileName"))
            oDoc.FolderPath = CStr(d.Attribute("FolderPath"))
            oDoc.Description = CStr(d.Attribute("Description"))
            Return oDoc
        End Function

    End Class

End Namespace
