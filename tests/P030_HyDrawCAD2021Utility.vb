' Exercises the utility library against new drawings from NewDrawing. It covers settings and item
' IDs kept in a drawing as against the user's own, connection-line properties, layer data, layer
' colours and unit categories. Connection lines and units are also kept as XML files under
' LocalSettingsPath, so the tests that write them delete the file in Finally and the next test
' starts from the defaults. AddLayer and LayerColour each open the layer table in their own
' transaction: the first commits a new layer with an ACI colour, the second reads a layer's colour
' index back.
Imports HyDrawCAD2021_Utility
Imports OpenMode = Autodesk.AutoCAD.DatabaseServices.OpenMode

Public Class P030_HyDrawCAD2021Utility

    <Fact>
    Public Sub SettingsSavedToTheDrawingReadBack()
        Dim doc As Document = NewDrawing()
        Dim settings As Settings = CUtility.ReadData(doc)
        settings.JumperRadius = 7.5
        settings.EnvelopeLineLayer = "HÜLLE"
        ' Saving with doc writes the drawing's copy, which ReadData(doc) returns later.
        CUtility.SaveData(settings, doc)
        ' The user's settings file changes alone; the drawing keeps its own copy.
        settings.JumperRadius = 1.25
        CUtility.SaveData(settings, Nothing)
        ' 7.5 and the non-ASCII layer name come from the drawing, while ReadData(Nothing) gives
        ' the 1.25 saved without a document.
        Assert.Equal(7.5, CUtility.ReadData(doc).JumperRadius)
        Assert.Equal("HÜLLE", CUtility.ReadData(doc).EnvelopeLineLayer)
        Assert.Equal(1.25, CUtility.ReadData(Nothing).JumperRadius)
    End Sub

    <Fact>
    Public Sub NextItemIDFollowsTheLastOneSaved()
        Dim doc As Document = NewDrawing()
        ' A new drawing has no last ID, so the first one is "1".
        Assert.Equal("1", CUtility.GetNewItemID(doc))
        CUtility.SaveLastItemIDUsed("A9", doc)
        ' The ID steps on from its end: "A9" gives "A10". Letters carry like digits, so "AA" gives
        ' "AB" and "AZ" gives "BA".
        Assert.Equal("A10", CUtility.GetNewItemID(doc))
        Assert.Equal("AB", CUtility.GetNewItemID("AA"))
        Assert.Equal("BA", CUtility.GetNewItemID("AZ"))
        ' A component code may hold an ampersand.
        CUtility.SaveLastComponentCodeItemIDUsed(doc, "Hose Fitting", "A&B-12", "3")
        ' The last ID is kept for each component type and code, so "3" saved for this pair yields
        ' "4" for it.
        Assert.Equal("4", CUtility.GetNewItemIDComponentCode(doc, "Hose Fitting", "A&B-12"))
    End Sub

    <Fact>
    Public Sub ConnectionLinePropertiesReadWithTheirColourAndLinetype()
        Dim doc As Document = NewDrawing()
        Dim lines As ConnectionConfig.Connections = New ConnectionConfig().ConnectionLines
        ' The six built-in connection types, in this order.
        Assert.Equal({"Pressure", "Tank", "Pilot", "Drain", "Suction", "Working"}, New ConnectionConfig().ConnectionLinesLst)
        ' Reading a pattern loads it into the drawing; the colour is an OLE number, red in the low byte.
        Assert.Equal("DASHED", lines.ConnectionType("Pilot").LinePattern)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Assert.True(CType(tr.GetObject(doc.Database.LinetypeTableId, OpenMode.ForRead), LinetypeTable).Has("DASHED"))
        End Using
        Assert.Equal(1, lines.ConnectionType("Pressure").LineColor)
        Assert.Equal(5, lines.ConnectionType("Tank").LineColor)
        ' The upper-case "WORKING" resolves to the Pressure type.
        Assert.Equal("Pressure", lines.GetConnectionType("WORKING"))
        ' A blank internal name comes from the display name, English or Italian; only the built-in
        ' types keep the ISO flag.
        Dim reservoir As New ConnectionConfig.ConnectionType With {.ConnectionTypeName = "Serbatoio"}
        Dim custom As New ConnectionConfig.ConnectionType With {.ConnectionTypeName = "Lube", .IsISOChecked = True}
        Assert.Equal("Tank", reservoir.InternalName)
        Assert.True(reservoir.IsISOChecked)
        Assert.False(custom.IsISOChecked)
    End Sub

    <Fact>
    Public Sub ConnectionLinesSavedAreReadBackAndABadFileFallsBackToTheDefaults()
        NewDrawing()
        ' The ConnectionLines setter writes this file. Deleting it in Finally returns later tests
        ' to the defaults.
        Dim file As String = New CUtility().LocalSettingsPath & "\ConnectionLineProperty.xml"
        Try
            Dim config As New ConnectionConfig
            Dim lines As ConnectionConfig.Connections = config.ConnectionLines
            lines.ConnectionType("Drain").Layer = "ISO_LIN_CON"
            ' Assigning ConnectionLines back stores the change, which a new ConnectionConfig then
            ' reads.
            config.ConnectionLines = lines
            Assert.Equal("ISO_LIN_CON", New ConnectionConfig().ConnectionLines.ConnectionType("Drain").Layer)
            ' An unterminated XML document. Reading it yields the default Drain layer HYD_DRAIN
            ' rather than an error.
            IO.File.WriteAllText(file, "<Connections><ConnectionTypes>")
            Assert.Equal("HYD_DRAIN", New ConnectionConfig().ConnectionLines.ConnectionType("Drain").Layer)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub LayerDataIsGeneratedForTheDrawingAndKeepsTheLayerColour()
        Dim doc As Document = NewDrawing()
        ' The layer takes the Pressure type's configured colour, 1, which the generated data must
        ' record.
        AddLayer(doc, "HYD_PRESSURE", New ConnectionConfig().ConnectionLines.ConnectionType("Pressure").LineColor)
        Dim layers As New LayerSettings
        Assert.False(layers.CheckIfLayerSettingsXDataExist(doc))
        layers.GenerateLayerXData(doc)
        Assert.True(layers.CheckIfLayerSettingsXDataExist(doc))
        Using tr As OpenCloseTransaction = doc.TransactionManager.StartOpenCloseTransaction()
            Assert.Equal("1", layers.ReadLayerColorFromLayerXData(doc, tr, "HYD_PRESSURE"))
            ' An unknown layer gives an empty string. ISO_LIN_CON has a Continuous linetype in the
            ' data even though this test never adds that layer.
            Assert.Equal("", layers.ReadLayerColorFromLayerXData(doc, tr, "NOSUCHLAYER"))
            Assert.Equal("Continuous", layers.ReadLayerLineTypeLayerXData(doc, tr, "ISO_LIN_CON"))
        End Using
    End Sub

    <Fact>
    Public Sub SymbolLayersTurnBlackAndBackWhileConnectionLayersKeepTheirColour()
        Dim doc As Document = NewDrawing()
        Dim file As String = New CUtility().LocalSettingsPath & "\ConnectionLineProperty.xml"
        Try
            Dim config As New ConnectionConfig
            Dim lines As ConnectionConfig.Connections = config.ConnectionLines
            lines.ConnectionType("Pressure").Layer = "ISO_LIN_CON"
            ' Moving Pressure onto ISO_LIN_CON makes it a connection layer. Its colour 30 then
            ' survives both switches, while the symbol layer ISO_LIN_FLU goes from 70 to 7 and
            ' back.
            config.ConnectionLines = lines
            Dim layers As New LayerSettings
            layers.ChangeSymbolToNonColor(doc)
            Assert.Equal({7S, 30S}, {LayerColour(doc, "ISO_LIN_FLU"), LayerColour(doc, "ISO_LIN_CON")})
            layers.ChangeSymbolTOColor(doc)
            Assert.Equal({70S, 30S}, {LayerColour(doc, "ISO_LIN_FLU"), LayerColour(doc, "ISO_LIN_CON")})
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub UnitCategoriesSavedToTheDrawingAreReadBack()
        Dim first As Document = NewDrawing()
        Dim file As String = New CUtility().LocalSettingsPath & "\HyDrawUnits.xml"
        Try
            ' A drawing without units takes the user's; each drawing then keeps its own copy.
            Assert.Equal("bar", New HyDrawUnits(first).Categories.UnitByInternalName("Pressure").PrimaryUnitMetric)
            Dim second As Document = NewDrawing()
            Dim units As New HyDrawUnits(second)
            Dim categories As HyDrawUnits.Units = units.Categories
            categories.UnitByInternalName("Pressure").PrimaryUnitMetric = "kilopascal"
            categories.UnitByInternalName("Velocity").Name = "Velocità"
            units.Categories = categories
            ' UnitCategory(2) is the same entry as UnitByInternalName("Pressure"), read by index.
            Assert.Equal("kilopascal", New HyDrawUnits(second).Categories.UnitCategory(2).PrimaryUnitMetric)
            Assert.Equal("Velocità", New HyDrawUnits(second).Categories.UnitByInternalName("Velocity").Name)
            Dim fromFirst As HyDrawUnits.Units = New HyDrawUnits(first).Categories
            ' The first drawing still reads "bar", so saving the second drawing's categories
            ' changed only that drawing.
            Assert.Equal("bar", fromFirst.UnitCategory(2).PrimaryUnitMetric)
            ' The drawing's copy reads back with its degree sign.
            Assert.Equal("°C", fromFirst.UnitByInternalName("Temperature").UnitByInternalName("degreecelsius").DisplayName)
        Finally
            ' Removes the user's units file so later tests start from the defaults.
            IO.File.Delete(file)
        End Try
    End Sub

    Private Sub AddLayer(ByVal doc As Document, ByVal name As String, ByVal colour As Short)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim table As LayerTable = tr.GetObject(doc.Database.LayerTableId, OpenMode.ForWrite)
            ' ByAci makes colour an AutoCAD Color Index, the value LayerColour reads back.
            Dim layer As New LayerTableRecord With {.Name = name, .Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, colour)}
            table.Add(layer)
            ' A new record must also be added to the transaction, or it is not committed with the
            ' table.
            tr.AddNewlyCreatedDBObject(layer, True)
            tr.Commit()
        End Using
    End Sub

    Private Function LayerColour(ByVal doc As Document, ByVal name As String) As Short
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim table As LayerTable = tr.GetObject(doc.Database.LayerTableId, OpenMode.ForRead)
            ' The indexer looks up the layer's ObjectId by name. The record is opened only to read
            ' ColorIndex, and the transaction is disposed without a commit.
            Return CType(tr.GetObject(table(name), OpenMode.ForRead), LayerTableRecord).Color.ColorIndex
        End Using
    End Function

End Class
