Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Global.HyDrawCAD_AutoCADAddin

    ''' <summary>
    ''' What the add-in's commands share: the objects that were picked before a command started (the
    ''' pickfirst set, kept by HyDrawEventHandler and by the ribbon's button handler until a command
    ''' uses it), the objects that a command left highlighted, whether WPF is there for the ribbon,
    ''' and what the add-in's command modules share: the licence check they start with and a library
    ''' drawing placed as a symbol.
    ''' </summary>
    Public Module VariablesNFunctions

        Public ImpliedSelectedObjIDs As ObjectId()

        Public HighlightedobjIdCol As ObjectIdCollection

        ''' <summary>
        ''' Whether WPF is there (its imaging, in PresentationCore): the ribbon's images are WPF's, and
        ''' Mono has no WPF.
        ''' </summary>
        Public ReadOnly Property IsWPFAvailable As Boolean
            Get
                Return Type.GetType("System.Windows.Media.Imaging.BitmapImage, PresentationCore, Version=4.0.0.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35") IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' True when the licence is granted; else the licence's message is written to the command line.
        ''' </summary>
        Public Function CheckLicense(ByVal acDoc As Document) As Boolean
            Dim strMessage As String = String.Empty
            If New RenneRen.CLicenseCheck().CheckLicenseOnCommandRun(strMessage) Then Return True
            acDoc.Editor.WriteMessage(vbLf & strMessage & vbLf)
            Return False
        End Function

        ''' <summary>
        ''' The library drawing as a new block, referenced at the point in the current space with its
        ''' attributes, at the scale the insert gives the millimetre symbols in the drawing's units.
        ''' </summary>
        Public Function InsertLibrarySymbol(ByVal acDoc As Document, ByVal acTrans As Transaction, ByVal DrawingPath As String, ByVal Position As Point3d) As BlockReference
            Dim BlockID As ObjectId
            Using oSymbolDb As New Database(False, True)
                oSymbolDb.ReadDwgFile(DrawingPath, IO.FileShare.Read, True, String.Empty)
                BlockID = acDoc.Database.Insert(Guid.NewGuid.ToString, oSymbolDb, True)
            End Using
            Dim oReference As New BlockReference(Position, BlockID)
            If HyDrawCAD2021_Utility.CUtility.ReadData(acDoc).DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kImperial Then
                oReference.ScaleFactors = New Scale3d(Math.Round(1 / 25.4, 6))
            End If
            Dim oSpace As BlockTableRecord = acTrans.GetObject(acDoc.Database.CurrentSpaceId, OpenMode.ForWrite)
            oSpace.AppendEntity(oReference)
            acTrans.AddNewlyCreatedDBObject(oReference, True)
            For Each oId As ObjectId In CType(acTrans.GetObject(BlockID, OpenMode.ForRead), BlockTableRecord)
                Dim oDefinition As AttributeDefinition = TryCast(acTrans.GetObject(oId, OpenMode.ForRead), AttributeDefinition)
                If oDefinition Is Nothing Then Continue For
                Dim oAttribute As New AttributeReference
                oAttribute.SetAttributeFromBlock(oDefinition, oReference.BlockTransform)
                oReference.AttributeCollection.AppendAttribute(oAttribute)
                acTrans.AddNewlyCreatedDBObject(oAttribute, True)
            Next
            Return oReference
        End Function

    End Module

End Namespace
