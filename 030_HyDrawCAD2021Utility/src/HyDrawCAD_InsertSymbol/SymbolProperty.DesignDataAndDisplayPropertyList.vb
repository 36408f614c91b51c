Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD2021_Utility

Namespace Global.HyDrawCAD_InsertSymbol

    ''' <summary>
    ''' What the property refresh, purge and update (024) ask of a symbol: its model and design data
    ''' saved, its linked documents and CAD files (the LinkedData element of its component XML), the
    ''' texts of its display properties, and its display-property list (the "DisplayProperty"
    ''' Xrecord) brought in line with the library's.
    ''' </summary>
    Partial Public Class SymbolProperty

        Public Sub SaveAllSymbolProperties(ByVal oEntity As Entity, ByVal oSettings As Settings, ByVal oModelData As HyDrawSystem.Properties, ByVal oDesignData As HyDrawSystem.Properties)
            SaveSymbolProperties(oEntity, oModelData, "ModelData")
            SaveSymbolProperties(oEntity, oDesignData, "DesignData")
        End Sub

        Public Sub SaveDesignProperties(ByVal oEntity As Entity, ByVal oDesignData As HyDrawSystem.Properties)
            SaveSymbolProperties(oEntity, oDesignData, "DesignData")
        End Sub

        Public Sub SaveEnvelopeDesignProperties(ByVal oEntity As Entity, ByVal oDesignData As HyDrawSystem.Properties)
            SaveSymbolProperties(oEntity, oDesignData, "DesignData")
        End Sub

        ''' <summary>
        ''' Keeps the documents and CAD files in the symbol's component XML, as the insert writes them
        ''' (LinkedDocuments and LinkedGeometries of LinkedDocument elements); Nothing keeps none.
        ''' </summary>
        Public Sub SavelinkedData(ByVal oEntity As Entity, ByVal oLinkedData As HyDrawSystem.LinkedData)
            Dim doc As XDocument = ReadComponentXml(oEntity)
            If doc Is Nothing Then Exit Sub
            doc.Root.Elements("LinkedData").Remove()
            Dim el As New XElement("LinkedData")
            For Each Kind As String In {"LinkedDocuments", "LinkedGeometries"}
                Dim Docs As HyDrawSystem.LinkedDocuments = If(Kind = "LinkedDocuments", oLinkedData.LinkedDocuments, oLinkedData.LinkedGeometries)
                Dim List As New XElement(Kind)
                For Each d As HyDrawSystem.LinkedDocument In If(Docs, New HyDrawSystem.LinkedDocuments)
                    List.Add(New XElement("LinkedDocument", New XAttribute("FileName", If(d.FileName, "")), New XAttribute("Description", If(d.Description, "")), New XAttribute("FolderPath", If(d.FolderPath, ""))))
                Next
                el.Add(List)
            Next
            doc.Root.Add(el)
            SaveComponentXml(oEntity, doc)
        End Sub

        Public Function ReadDisplayProperties(ByVal SymbolID As ObjectId) As HyDrawSystem.DisplayProperties
            Return Read(SymbolID, Function(e) ReadDisplayProperties(e))
        End Function

        ''' <summary>
        ''' Shows the value in the symbol's text for the property: its attribute, or an envelope's
        ''' display text.
        ''' </summary>
        Public Sub UpdateDisplayText(ByVal SymbolID As ObjectId, ByVal DisplayName As String, ByVal InternalName As String, ByVal Value As String)
            If IsEnvelope(SymbolID) Then
                UpdateEnvelopeDisplayText(SymbolID, InternalName, Value)
            Else
                Write(SymbolID, Sub(e, tr) UpdateEntityDisplayText(tr, e, DisplayName, InternalName, Value))
            End If
        End Sub

        ''' <summary>
        ''' Writes each display property's text from the object's model and design data.
        ''' </summary>
        Public Sub UpdateAllDisplayPropertyValue(ByVal oHyDrawObject As HyDrawSystem.ComponentBase, ByVal SymbolID As ObjectId)
            Dim Root As XElement = Read(SymbolID, Function(e) DisplayPropertyRoot(e))
            If Root Is Nothing Then Exit Sub
            For Each el As XElement In Root.Elements("DisplayProperty")
                UpdateDisplayText(SymbolID, CStr(el.Attribute("DisplayName")), CStr(el.Attribute("InternalName")), HyDrawSystem.DisplayPropertyXml.DisplayText(el, oHyDrawObject))
            Next
        End Sub

        ''' <summary>
        ''' Brings the symbol's display-property list in line with the library's (see
        ''' HyDrawSystem.DisplayPropertyXml.RefreshFromLibrary): a dropped property's text is erased, an added
        ''' one gets its text below the symbol.
        ''' </summary>
        Public Sub RefreshDisplayProperty(ByVal SymbolID As ObjectId, ByVal ComponentType As String, ByVal LibraryDisplayProperties As DataTable,
                                          ByVal AddNew As Boolean, ByVal UpdateDefinition As Boolean, ByVal DeleteUnused As Boolean)
            Dim Added As New List(Of XElement)
            Write(SymbolID, Sub(e, tr)
                                Dim Root As XElement = If(DisplayPropertyRoot(e), New XElement("DisplayProperties", New XAttribute("ComponentType", If(ComponentType, ""))))
                                Dim Before As List(Of XElement) = Root.Elements("DisplayProperty").ToList()
                                For Each Name As String In HyDrawSystem.DisplayPropertyXml.RefreshFromLibrary(Root, LibraryDisplayProperties, AddNew, UpdateDefinition, DeleteUnused)
                                    Dim att As AttributeReference = FindAttribute(e, Name)
                                    If att IsNot Nothing Then att.UpgradeOpen() : att.Erase()
                                Next
                                Added.AddRange(Root.Elements("DisplayProperty").Except(Before))
                                SaveDisplayPropertyRoot(e, tr, Root)
                            End Sub)
            If Added.Count = 0 OrElse IsEnvelope(SymbolID) Then Exit Sub
            Dim TextHeight As Double = CUtility.ReadData(acDocument).DisplayTextSize
            For Each el As XElement In Added
                AddDisplayProperties(SymbolID, CStr(el.Attribute("InternalName")), 0, ComponentType, TextHeight, TextHeight, CStr(el.Attribute("Visible")) = "true", "", False, False, False)
            Next
        End Sub

        ''' <summary>
        ''' The internal names of the properties that the symbol's display formats show.
        ''' </summary>
        Public Function GetDisplayPropLinkedProps(ByVal oEntity As Entity) As Collection
            Return HyDrawSystem.DisplayPropertyXml.LinkedProperties(DisplayPropertyRoot(oEntity))
        End Function

        Private Function DisplayPropertyRoot(ByVal oEntity As Entity) As XElement
            If oEntity.ExtensionDictionary.IsNull Then Return Nothing
            Dim dict As DBDictionary = oEntity.ExtensionDictionary.GetObject(OpenMode.ForRead)
            If Not dict.Contains("DisplayProperty") Then Return Nothing
            Dim doc As XDocument = ParseXml(GetStrFromBuffer(CType(dict.GetAt("DisplayProperty").GetObject(OpenMode.ForRead), Xrecord).Data))
            Return If(doc Is Nothing, Nothing, doc.Root)
        End Function

        Private Sub SaveDisplayPropertyRoot(ByVal oEntity As Entity, ByVal tr As Transaction, ByVal Root As XElement)
            If oEntity.ExtensionDictionary.IsNull Then oEntity.UpgradeOpen() : oEntity.CreateExtensionDictionary()
            Dim dict As DBDictionary = tr.GetObject(oEntity.ExtensionDictionary, OpenMode.ForWrite)
            Dim Data As ResultBuffer = GetBufferFromString(Root.ToString(SaveOptions.DisableFormatting), "DisplayProperty")
            If dict.Contains("DisplayProperty") Then
                CType(tr.GetObject(dict.GetAt("DisplayProperty"), OpenMode.ForWrite), Xrecord).Data = Data
            Else
                Dim rec As New Xrecord With {.Data = Data}
                dict.SetAt("DisplayProperty", rec)
                tr.AddNewlyCreatedDBObject(rec, True)
            End If
        End Sub

    End Class

End Namespace
