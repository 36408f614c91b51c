Imports Autodesk.AutoCAD.DatabaseServices

Namespace Global.HyDrawCAD_InsertSymbol

    ''' <summary>
    ''' What the connector list (008) asks of a symbol or a connection line: a property's value set
    ''' in its component XML.
    ''' </summary>
    Partial Public Class SymbolProperty

        ''' <summary>
        ''' Sets the property of the set (ModelData, DesignData) in the component XML, adding it when
        ''' missing.
        ''' </summary>
        Public Sub UpadatePropertyValueByInternalName(ByVal oEntity As Entity, ByVal oProp As HyDrawSystem.PropertySpec, ByVal SetName As String)
            Dim doc As XDocument = ReadComponentXml(oEntity)
            If doc Is Nothing Then Exit Sub
            SetXmlProperty(doc, SetName, oProp.InternalName, oProp.Value)
            SaveComponentXml(oEntity, doc)
        End Sub

        Public Sub UpadateInternalPropertyValue(ByVal oEntity As Entity, ByVal oProp As HyDrawSystem.PropertySpec)
            UpadatePropertyValueByInternalName(oEntity, oProp, "InternalProperties")
        End Sub

    End Class

End Namespace
