Imports HyDrawCAD2021_Utility

Public Class P030_HyDrawCAD2021Utility

    <Fact>
    Public Sub SettingsSavedToTheDrawingReadBack()
        Dim doc As Document = NewDrawing()
        Dim settings As Settings = CUtility.ReadData(doc)
        settings.JumperRadius = 7.5
        CUtility.SaveData(settings, doc)
        ' The user's settings file changes alone; the drawing keeps its own copy.
        settings.JumperRadius = 1.25
        CUtility.SaveData(settings, Nothing)
        Assert.Equal(7.5, CUtility.ReadData(doc).JumperRadius)
        Assert.Equal(1.25, CUtility.ReadData(Nothing).JumperRadius)
    End Sub

    <Fact>
    Public Sub NextItemIDFollowsTheLastOneSaved()
        Dim doc As Document = NewDrawing()
        Assert.Equal("1", CUtility.GetNewItemID(doc))
        CUtility.SaveLastItemIDUsed("A9", doc)
        Assert.Equal("A10", CUtility.GetNewItemID(doc))
        Assert.Equal("AB", CUtility.GetNewItemID("AA"))
        Assert.Equal("BA", CUtility.GetNewItemID("AZ"))
    End Sub

End Class
