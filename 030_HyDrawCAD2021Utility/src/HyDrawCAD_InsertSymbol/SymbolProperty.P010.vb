Imports Autodesk.AutoCAD.DatabaseServices

Namespace Global.HyDrawCAD_InsertSymbol

    Partial Public Class SymbolProperty

#Region "Design notes"

        ''' <summary>
        ''' The design note of a symbol, envelope or connection line: the "DesignNote" property of the
        ''' DesignData in its component XML, or empty.
        ''' </summary>
        Public Function ReadDesignNote(ByVal oEntity As Entity) As String
            If oEntity Is Nothing Then Return String.Empty
            Dim doc As XDocument = ReadComponentXml(oEntity)
            If doc Is Nothing OrElse doc.Root.Element("DesignData") Is Nothing Then Return String.Empty
            Dim p As XElement = doc.Root.Element("DesignData").Elements("Property").FirstOrDefault(Function(x) CStr(x.Attribute("InternalName")) = "DesignNote")
            Return If(p Is Nothing, String.Empty, CStr(p.Attribute("Value")))
        End Function

        Public Sub SaveDesignNote(ByVal SymbolID As ObjectId, ByVal DesignNote As String)
            Write(SymbolID, Sub(e, tr)
                                Dim doc As XDocument = If(ReadComponentXml(e), New XDocument(New XElement("Component")))
                                SetXmlProperty(doc, "DesignData", "DesignNote", DesignNote)
                                SaveComponentXml(e, doc)
                            End Sub)
        End Sub

#End Region

#Region "Item IDs of envelopes and connection lines"

        ''' <summary>
        ''' The handle (decimal text) of the envelope's display text for this property, the name
        ''' matched in any case; empty when it has none.
        ''' </summary>
        Public Function GetEnvDisplayTextHandle(ByVal oEntity As Entity, ByVal InternalName As String) As String
            Dim dt As XElement = EnvDisplayTextElement(oEntity)
            If dt Is Nothing Then Return String.Empty
            Dim a As XAttribute = dt.Attributes.FirstOrDefault(Function(x) x.Name.LocalName.ToUpperInvariant = InternalName.ToUpperInvariant)
            Return If(a Is Nothing, String.Empty, a.Value)
        End Function

        Public Function GetEnvelopeItemID(ByVal oEntity As Entity, ByVal acTrans As Transaction) As String
            Return GetEnvelopeText(oEntity, "ItemID")
        End Function

        ''' <summary>
        ''' A connection line keeps its item ID as the "ItemID" internal property of its XML.
        ''' </summary>
        Public Function GetConnectionItemID(ByVal oEntity As Entity, ByVal acTrans As Transaction) As String
            Return GetInternalProperty(oEntity, "ItemID")
        End Function

#End Region

    End Class

End Namespace
