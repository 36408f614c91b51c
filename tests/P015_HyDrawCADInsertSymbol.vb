Imports Autodesk.AutoCAD.StandIn
Imports HyDrawCAD_InsertSymbol
Imports OpenMode = Autodesk.AutoCAD.DatabaseServices.OpenMode

''' <summary>
''' A library symbol inserted as the library's callers insert one (015): at the point picked at the
''' prompt, turned or flipped on the way, with its properties, item ID and solenoid IDs.
''' </summary>
Public Class P015_HyDrawCADInsertSymbol
    Implements IClassFixture(Of DataServiceFixture)

    ''' <summary>
    ''' The objects manager, which numbers what is inserted, as the host loads it.
    ''' </summary>
    Public Sub New(ByVal fixture As DataServiceFixture)
        Host.Load(GetType(HyDrawCAD_ObjectsManager.HyDrawObjectsManager).Assembly.Location)
    End Sub

    ''' <summary>
    ''' A symbol of the library (its folder under the library, drawing, component type and model), set
    ''' up as the library's callers set up an insert; the answers go to the insertion point prompt.
    ''' </summary>
    Friend Shared Function Insert(ByRef SymbolID As ObjectId, ByVal Folder As String, ByVal DrawingName As String, ByVal ComponentType As String,
                                  ByVal ModelCode As String, ByVal ItemID As String, ParamArray Answers() As String) As Boolean
        Dim oUtility As New HyDrawCAD2021_Utility.CUtility
        Dim oInsert As New CInsertSymbol
        oInsert.DrawingFolderPath = oUtility.SymbolLibraryPath & "\" & Folder
        oInsert.DrawingName = DrawingName
        oInsert.DataLibrary = "Hydraulic Symbols"
        oInsert.SymbolType = "Hydraulic"
        oInsert.ComponentType = ComponentType
        oInsert.ModelCode = ModelCode
        oInsert.ItemID = ItemID
        HostIO.In = New IO.StringReader(String.Join(vbLf, Answers) & vbLf)
        HostIO.Out = New IO.StringWriter()
        Dim Message As String = ""
        Return oInsert.InsertSymbol(SymbolID, Message, False)
    End Function

    ''' <summary>
    ''' The 4/3 valve of the library.
    ''' </summary>
    Friend Shared Function InsertValve(ByRef SymbolID As ObjectId, ByVal ItemID As String, ParamArray Answers() As String) As Boolean
        Return Insert(SymbolID, "Hydraulic Symbols\Symbols\Valves\Valvesdwg", "VALVE_43.dwg", "Directional Valve", "FV-43-24DC", ItemID, Answers)
    End Function

    ''' <summary>
    ''' The hose of the library, of this model, at the point given.
    ''' </summary>
    Friend Shared Function InsertHose(ByVal ModelCode As String, ByVal ItemID As String, ByVal At As String) As ObjectId
        Dim SymbolID As ObjectId
        Assert.True(Insert(SymbolID, "Hydraulic Symbols\Symbols\Hoses\Hosesdwg", "HOSE.dwg", "Hose", ModelCode, ItemID, At))
        Return SymbolID
    End Function

    Private Shared Function Attributes(ByVal tr As Transaction, ByVal br As BlockReference) As Dictionary(Of String, AttributeReference)
        Return br.AttributeCollection.Cast(Of ObjectId).Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), AttributeReference)).ToDictionary(Function(a) a.Tag.ToUpperInvariant)
    End Function

    ''' <summary>
    ''' Where the symbol's port with this name lies in the drawing.
    ''' </summary>
    Friend Shared Function PortPosition(ByVal tr As Transaction, ByVal br As BlockReference, ByVal Name As String) As Point3d
        For Each id As ObjectId In CType(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
            Dim port As BlockReference = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
            If port IsNot Nothing AndAlso Attributes(tr, port)("PORT_NAME").TextString = Name Then Return port.Position.TransformBy(br.BlockTransform)
        Next
        Throw New InvalidOperationException("no port " & Name)
    End Function

    ''' <summary>
    ''' A point of the valve's drawing (port P at (13,-5), A at (13,15)) where it lands when the valve is
    ''' placed at (100,50) in an inch drawing, which takes the millimetre symbol at 1/25.4.
    ''' </summary>
    Private Shared Function Placed(ByVal X As Double, ByVal Y As Double) As Point3d
        Return New Point3d(100 + X * 0.03937, 50 + Y * 0.03937, 0)
    End Function

    Private Shared Sub AssertNear(ByVal Expected As Point3d, ByVal Actual As Point3d)
        Assert.True(Expected.DistanceTo(Actual) < 0.0001, "expected " & Expected.ToString() & ", got " & Actual.ToString())
    End Sub

    <Fact>
    Public Sub TheSymbolIsInsertedAtThePickedPointWithItsPropertiesAndItemID()
        Dim doc As Document = NewDrawing()
        Dim SymbolID As ObjectId
        Assert.True(InsertValve(SymbolID, "", "100,50"))
        Dim list As String = Run("LIST")
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim br As BlockReference = tr.GetObject(SymbolID, OpenMode.ForRead)
            AssertNear(New Point3d(100, 50, 0), br.Position)
            AssertNear(Placed(13, -5), PortPosition(tr, br, "P"))
            Dim oSymbolProperty As New SymbolProperty(doc)
            Assert.Equal("Directional Valve", oSymbolProperty.GetComponentType(br))
            Assert.Equal("FV-43-24DC", oSymbolProperty.ReadSymbolProperties(br, "ModelData")("ModelCode").Value)
            Assert.Equal("FV-43-24DC", Attributes(tr, br)("MODELCODE").TextString)
            Assert.Equal("1", Attributes(tr, br)("ITEM#").TextString)
        End Using
        Assert.Contains("attribute ITEM# = ""1""", list)
        Assert.Contains("xdata 1001=VESTHyDraw", list)
    End Sub

    ''' <summary>
    ''' A library drawing whose name holds an ampersand gives the symbol its properties all the same.
    ''' </summary>
    <Fact>
    Public Sub ASymbolDrawingNamedWithAnAmpersandGivesTheSymbolItsProperties()
        Dim doc As Document = NewDrawing()
        Dim Folder As String = "Hydraulic Symbols\Symbols\Valves\Valvesdwg"
        Dim Path As String = New HyDrawCAD2021_Utility.CUtility().SymbolLibraryPath & "\" & Folder & "\"
        IO.File.Copy(Path & "VALVE_43.dwg", Path & "P&T VALVE.dwg", True)
        Try
            Dim SymbolID As ObjectId
            Assert.True(Insert(SymbolID, Folder, "P&T VALVE.dwg", "Directional Valve", "FV-43-24DC", "", "100,50"))
            Using tr As Transaction = doc.TransactionManager.StartTransaction()
                Dim br As BlockReference = tr.GetObject(SymbolID, OpenMode.ForRead)
                Assert.Equal("Directional Valve", New SymbolProperty(doc).GetComponentType(br))
                Assert.Equal("FV-43-24DC", New SymbolProperty(doc).ReadSymbolProperties(br, "ModelData")("ModelCode").Value)
            End Using
        Finally
            IO.File.Delete(Path & "P&T VALVE.dwg")
        End Try
    End Sub

    <Fact>
    Public Sub RotatedOrFlippedAtThePromptTheSymbolTurnsItsShapeAboutThePickedPoint()
        Dim doc As Document = NewDrawing()
        Dim Rotated, Flipped As ObjectId
        Assert.True(InsertValve(Rotated, "", "Rotate", "Left", "100,50"))
        Assert.True(InsertValve(Flipped, "", "Flip", "Horizontal", "100,50"))
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            AssertNear(Placed(5, 13), PortPosition(tr, tr.GetObject(Rotated, OpenMode.ForRead), "P"))
            AssertNear(Placed(-15, 13), PortPosition(tr, tr.GetObject(Rotated, OpenMode.ForRead), "A"))
            AssertNear(Placed(-13, -5), PortPosition(tr, tr.GetObject(Flipped, OpenMode.ForRead), "P"))
            AssertNear(Placed(-13, 15), PortPosition(tr, tr.GetObject(Flipped, OpenMode.ForRead), "A"))
        End Using
    End Sub

    ''' <summary>
    ''' Runs the work with the drawing's automatic numbering off, so that each symbol inserted keeps the
    ''' item ID given; the user's settings as they were afterwards.
    ''' </summary>
    Friend Shared Sub WithoutNumbering(ByVal doc As Document, ByVal Work As Action)
        Dim SettingsFile As String = New HyDrawCAD2021_Utility.CUtility().SettingsFile
        Dim Saved As Byte() = IO.File.ReadAllBytes(SettingsFile)
        Try
            Dim oSettings As HyDrawCAD2021_Utility.Settings = HyDrawCAD2021_Utility.CUtility.ReadData(doc)
            oSettings.AutomaticNumbering = False
            HyDrawCAD2021_Utility.CUtility.SaveData(oSettings, doc)
            Work()
        Finally
            IO.File.WriteAllBytes(SettingsFile, Saved)
        End Try
    End Sub

    ''' <summary>
    ''' The library drawing's solenoid texts become the symbol's attributes: each ID with its text, each
    ''' function empty (for the user to fill), keeping its value under its own application name.
    ''' </summary>
    <Fact>
    Public Sub WithoutAutomaticNumberingTheSymbolTakesTheItemIDGivenAndItsSolenoidIDs()
        Dim doc As Document = NewDrawing()
        Dim SymbolID As ObjectId
        WithoutNumbering(doc, Sub() Assert.True(InsertValve(SymbolID, "V7", "100,50")))
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim att As Dictionary(Of String, AttributeReference) = Attributes(tr, tr.GetObject(SymbolID, OpenMode.ForRead))
            Assert.Equal("V7", att("ITEM#").TextString)
            Assert.Equal("Y1", att("SOLENOID1ID").TextString)
            Assert.Equal("Y2", att("SOLENOID2ID").TextString)
            Assert.Equal({"Y1", "a"}, att("SOLENOID1ID").GetXDataForApplication("Solenoid1ID").AsArray().Where(Function(v) v.TypeCode = 1000).Select(Function(v) CStr(v.Value)).ToArray())
            Assert.Equal({"", ""}, {att("SOLENOID1FUNCTION").TextString, att("SOLENOID2FUNCTION").TextString})
            Assert.NotNull(att("SOLENOID2FUNCTION").GetXDataForApplication("Solenoid2Function"))
        End Using
    End Sub

    <Fact>
    Public Sub ASymbolTakenInExplodedGetsTheCopyOfItsBalloon()
        Dim doc As Document = NewDrawing()
        Dim SymbolID As ObjectId
        Assert.True(InsertValve(SymbolID, "", "100,50"))
        Dim oSymbolProperty As New SymbolProperty(doc)
        Dim Copies As New ObjectIdCollection
        ' The symbol and its balloon copied in as an exploded symbol comes: the originals gone.
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Dim BalloonID As ObjectId = oSymbolProperty.GetSymbolBalloonIDs(tr, SymbolID.Handle)(0)
            oSymbolProperty.AddXDataToChildComponent(tr.GetObject(SymbolID, OpenMode.ForWrite))
            Dim Map As New IdMapping
            doc.Database.DeepCloneObjects(New ObjectIdCollection({SymbolID, BalloonID}), doc.Database.CurrentSpaceId, Map, False)
            For Each id As ObjectId In {SymbolID, BalloonID}
                Copies.Add(Map(id).Value)
                tr.GetObject(id, OpenMode.ForWrite).Erase()
            Next
            tr.Commit()
        End Using
        Call New CInsertSymbol().UpdateExplodedChildEntitiesNewHAndle(Copies)
        Using tr As Transaction = doc.TransactionManager.StartTransaction()
            Assert.Equal({Copies(1)}, oSymbolProperty.GetSymbolBalloonIDs(tr, Copies(0).Handle).Cast(Of ObjectId).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub AnInsertCancelledAtThePointPromptLeavesTheDrawingUnchanged()
        Dim doc As Document = NewDrawing()
        Dim SymbolID As ObjectId
        Dim Before As String = Run("LIST")
        Assert.False(InsertValve(SymbolID, "", "*Cancel*"))
        Assert.True(SymbolID.IsNull)
        Assert.Equal(Before, Run("LIST"))
        ' A symbol converted to a definition already read in, cancelled alike.
        Dim Definition As ObjectId
        Using Library As New Database(False, True)
            Library.ReadDwgFile(New HyDrawCAD2021_Utility.CUtility().SymbolLibraryPath & "\Hydraulic Symbols\Symbols\Valves\Valvesdwg\VALVE_43.dwg", IO.FileShare.Read, True, Nothing)
            Definition = doc.Database.Insert(String.Empty, Library, True)
        End Using
        HostIO.In = New IO.StringReader("*Cancel*" & vbLf)
        Assert.False(New CInsertSymbol().InsertSymbol(SymbolID, "", Definition))
    End Sub

    ''' <summary>
    ''' The library drawing read for an insert, of a symbol or of an orifice disc, is not kept as a
    ''' block definition when the pick is cancelled.
    ''' </summary>
    <Fact>
    Public Sub AnInsertCancelledAtThePointPromptKeepsNoBlockDefinition()
        Dim doc As Document = NewDrawing()
        Dim Valve, Cancelled As ObjectId
        Assert.True(InsertValve(Valve, "", "100,50"))
        Dim Definitions As Func(Of Integer) = Function()
                                                  Using tr As Transaction = doc.TransactionManager.StartTransaction()
                                                      Return CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable).Cast(Of ObjectId).Count()
                                                  End Using
                                              End Function
        Dim Before As Integer = Definitions()
        InsertValve(Cancelled, "", "*Cancel*")
        Assert.Equal(Before, Definitions())
        HostIO.In = New IO.StringReader("*Cancel*" & vbLf)
        Dim Message As String = ""
        Assert.True(New HyDrawCAD_InsertOrificeGauge.InsertOrificeDisk().InsertOrificeDisk(Valve, Message).IsNull)
        Assert.Equal(Before, Definitions())
    End Sub

End Class
