Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Global.HyDrawCAD_InsertSymbol

    ''' <summary>
    ''' What the display formats (003) ask of a symbol: its stored properties, its display-property
    ''' list (the "DisplayProperty" Xrecord, as a connection line keeps it) and its display texts
    ''' (attributes tagged with the display name, an envelope's texts listed in its XData).
    ''' </summary>
    Partial Public Class SymbolProperty

        ''' <summary>
        ''' The Xrecord that holds the symbol's component XML, or Nothing.
        ''' </summary>
        Public Function GetXRecordData(ByVal oEntity As Entity) As ResultBuffer
            If oEntity.ExtensionDictionary.IsNull Then Return Nothing
            Dim dict As DBDictionary = oEntity.ExtensionDictionary.GetObject(OpenMode.ForRead)
            Dim key As String = If(IsEnvelope(oEntity), EnvXDataAppName, XDataAppName)
            If Not dict.Contains(key) Then Return Nothing
            Return CType(dict.GetAt(key).GetObject(OpenMode.ForRead), Xrecord).Data
        End Function

        ''' <summary>
        ''' A property of the symbol's XData (an envelope's internal properties), or empty.
        ''' </summary>
        Public Function GetPropertyStoredInXData(ByVal oEntity As Entity, ByVal InternalName As String) As String
            If IsEnvelope(oEntity) Then Return GetInternalProperty(oEntity, InternalName)
            Return GetXDataProperty(oEntity, InternalName)
        End Function

        ''' <summary>
        ''' The value of a property of the set (ModelData, DesignData...) in a component XML, or empty.
        ''' </summary>
        Public Function GetPropertyValueFromInternalName(ByVal ComponentXml As String, ByVal InternalName As String, ByVal SetName As String) As String
            Dim p As HyDrawSystem.PropertySpec = ReadProperties(ParseXml(ComponentXml), SetName)(InternalName)
            Return If(p Is Nothing, String.Empty, p.Value)
        End Function

        ''' <summary>
        ''' The display properties listed for the symbol; empty when it has none.
        ''' </summary>
        Public Function ReadDisplayProperties(ByVal oEntity As Entity) As HyDrawSystem.DisplayProperties
            Dim oDisplay As New HyDrawSystem.DisplayProperties
            If oEntity.ExtensionDictionary.IsNull Then Return oDisplay
            Dim dict As DBDictionary = oEntity.ExtensionDictionary.GetObject(OpenMode.ForRead)
            If Not dict.Contains("DisplayProperty") Then Return oDisplay
            Dim doc As XDocument = ParseXml(GetStrFromBuffer(CType(dict.GetAt("DisplayProperty").GetObject(OpenMode.ForRead), Xrecord).Data))
            If doc Is Nothing Then Return oDisplay
            For Each x As XElement In doc.Root.Elements("DisplayProperty")
                oDisplay.Add(New HyDrawSystem.DisplayPropertySpec(CStr(x.Attribute("InternalName")), CStr(x.Attribute("DisplayName")), String.Equals(CStr(x.Attribute("Visible")), "True", StringComparison.OrdinalIgnoreCase)))
            Next
            Return oDisplay
        End Function

        Public Function DisplayTextExist(ByVal SymbolID As ObjectId, ByVal InternalName As String) As Boolean
            Return Read(SymbolID, Function(e) FindAttribute(e, InternalName) IsNot Nothing)
        End Function

        Public Function EnvelopeDisplayTextExist(ByVal SymbolID As ObjectId, ByVal InternalName As String) As Boolean
            Return Read(SymbolID, Function(e) GetEnvDisplayTextHandle(e, InternalName) <> "")
        End Function

        ''' <summary>
        ''' Shows the text as the symbol's attribute tagged InternalName, TextGap below the symbol's
        ''' shape and its other texts, or sets that attribute's text when the symbol has it.
        ''' </summary>
        Public Sub AddDisplayPropertyTextEntity(ByVal SymbolID As ObjectId, ByVal InternalName As String, ByVal Text As String, ByVal TextHeight As Double,
                                                ByVal TextGap As Double, ByVal Visible As Boolean, ByVal IsEnvelopeText As Boolean, ByVal IsChild As Boolean)
            Write(SymbolID, Sub(e, tr)
                                Dim br As BlockReference = TryCast(e, BlockReference)
                                If br Is Nothing Then Exit Sub
                                Dim att As AttributeReference = FindAttribute(br, InternalName)
                                If att Is Nothing Then
                                    Dim Lowest As Double = ShapeExtents(tr, br).MinPoint.Y
                                    For Each id As ObjectId In br.AttributeCollection
                                        Lowest = Math.Min(Lowest, CType(tr.GetObject(id, OpenMode.ForRead), AttributeReference).Position.Y)
                                    Next
                                    att = New AttributeReference(New Point3d(ShapeExtents(tr, br).MinPoint.X, Lowest - TextGap, 0), Text, InternalName, acDocument.Database.Textstyle)
                                    att.Height = TextHeight
                                    att.Layer = "ISO_TEX_DES"
                                    br.AttributeCollection.AppendAttribute(att)
                                    tr.AddNewlyCreatedDBObject(att, True)
                                Else
                                    att.UpgradeOpen()
                                    att.TextString = Text
                                End If
                                att.Invisible = Not Visible
                            End Sub)
        End Sub

    End Class

End Namespace
