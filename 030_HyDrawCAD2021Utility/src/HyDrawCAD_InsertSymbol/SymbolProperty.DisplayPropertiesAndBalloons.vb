Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD2021_Utility

Namespace Global.HyDrawCAD_InsertSymbol

    ''' <summary>
    ''' What the symbol insert (015) asks of a symbol: the texts that show its properties, its
    ''' assembly ID, the item IDs of the symbols inside a sub-system, and, when a drawing is copied
    ''' in, pointing copied balloons, envelope texts and ports at the copies of their symbols.
    ''' </summary>
    Partial Public Class SymbolProperty

#Region "Display texts"

        ''' <summary>
        ''' Shows a property of the symbol's model or design data as its attribute tagged with the
        ''' property's internal name, placed TextGap below the symbol's shape and its other property
        ''' texts, or updates that attribute when the symbol has it; the property is kept, shown or
        ''' not, in the symbol's display-property list, whose texts UpdateAllDisplayPropertyValue writes.
        ''' </summary>
        Public Sub AddDisplayProperties(ByVal SymbolID As ObjectId, ByVal InternalName As String, ByVal ApplicationID As Integer, ByVal ComponentType As String,
                                        ByVal TextHeight As Double, ByVal TextGap As Double, ByVal Visible As Boolean, ByVal TextStyle As String,
                                        ByVal IsEnvelopeText As Boolean, ByVal IsArchiEng As Boolean, ByVal IsChild As Boolean)
            Write(SymbolID, Sub(e, tr)
                                Dim br As BlockReference = TryCast(e, BlockReference)
                                If br Is Nothing Then Exit Sub
                                Dim doc As XDocument = ReadComponentXml(br)
                                If doc Is Nothing Then Exit Sub
                                Dim Names As List(Of String) = doc.Root.Elements().Where(Function(x) x.Name = "ModelData" OrElse x.Name = "DesignData").Elements("Property").Select(Function(x) CStr(x.Attribute("InternalName")).ToUpperInvariant).ToList()
                                Dim p As XElement = doc.Root.Elements().Where(Function(x) x.Name = "ModelData" OrElse x.Name = "DesignData").Elements("Property").FirstOrDefault(Function(x) String.Equals(CStr(x.Attribute("InternalName")), InternalName, StringComparison.OrdinalIgnoreCase))
                                Dim Value As String = If(p Is Nothing, "", If(CStr(p.Attribute("Value")), ""))
                                Dim att As AttributeReference = FindAttribute(br, InternalName)
                                If att Is Nothing Then
                                    Dim Lowest As Double = ShapeExtents(tr, br).MinPoint.Y
                                    Dim Left As Double = ShapeExtents(tr, br).MinPoint.X
                                    For Each id As ObjectId In br.AttributeCollection
                                        Dim a As AttributeReference = tr.GetObject(id, OpenMode.ForRead)
                                        If Names.Contains(a.Tag.ToUpperInvariant) Then Lowest = Math.Min(Lowest, a.Position.Y)
                                    Next
                                    att = New AttributeReference(New Point3d(Left, Lowest - TextGap, 0), Value, InternalName, acDocument.Database.Textstyle)
                                    att.Height = TextHeight
                                    att.Layer = "ISO_TEX_DES"
                                    br.AttributeCollection.AppendAttribute(att)
                                    tr.AddNewlyCreatedDBObject(att, True)
                                Else
                                    att.UpgradeOpen()
                                    att.TextString = Value
                                    att.Height = TextHeight
                                End If
                                att.Invisible = Not Visible
                                Dim Root As XElement = If(DisplayPropertyRoot(br), New XElement("DisplayProperties", New XAttribute("ApplicationID", ApplicationID), New XAttribute("ComponentType", If(ComponentType, ""))))
                                Dim el As XElement = HyDrawSystem.DisplayPropertyXml.Find(Root, InternalName)
                                If el Is Nothing Then el = New XElement("DisplayProperty", New XAttribute("InternalName", InternalName), New XAttribute("DisplayName", If(CStr(p?.Attribute("DisplayName")), InternalName))) : Root.Add(el)
                                el.SetAttributeValue("Visible", Visible)
                                SaveDisplayPropertyRoot(br, tr, Root)
                            End Sub)
        End Sub

        ''' <summary>
        ''' The extents of what the symbol's block draws, without its attributes.
        ''' </summary>
        Private Shared Function ShapeExtents(ByVal tr As Transaction, ByVal br As BlockReference) As Extents3d
            Dim ext As New Extents3d(br.Position, br.Position)
            Dim First As Boolean = True
            For Each id As ObjectId In CType(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                Dim ent As Entity = tr.GetObject(id, OpenMode.ForRead)
                If TypeOf ent Is AttributeDefinition OrElse Not ent.Bounds.HasValue Then Continue For
                Dim x As Extents3d = ent.Bounds.Value
                x.TransformBy(br.BlockTransform)
                If First Then ext = x : First = False Else ext.AddExtents(x)
            Next
            Return ext
        End Function

        ''' <summary>
        ''' Gives the item IDs of the symbols inside a sub-system's block this height.
        ''' </summary>
        Public Sub ChangeItemIDTextHeightChild(ByVal acTrans As Transaction, ByVal oBlkRef As BlockReference, ByVal TextHeight As Double)
            For Each id As ObjectId In CType(acTrans.GetObject(oBlkRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                Dim att As AttributeReference = FindAttribute(acTrans.GetObject(id, OpenMode.ForRead), ItemIDTag)
                If att IsNot Nothing Then att.UpgradeOpen() : att.Height = TextHeight
            Next
        End Sub

        Public Sub UpadateAssemblyID(ByVal SymbolID As ObjectId, ByVal AssemblyID As String)
            Write(SymbolID, Sub(e, tr)
                                Dim doc As XDocument = ReadComponentXml(e)
                                If doc Is Nothing Then Exit Sub
                                SetXmlProperty(doc, "InternalProperties", "AssemblyID", AssemblyID)
                                SaveComponentXml(e, doc)
                            End Sub)
        End Sub

#End Region

#Region "Balloons"

        Public Sub DrawBalloon(ByVal SymbolID As ObjectId, ByVal BalloonType As Settings.EnumBalloonType, ByVal IsRotated As Boolean)
            DrawBalloon(SymbolID, BalloonType)
        End Sub

        Public Sub DrawAccssryBalloon(ByVal acTrans As Transaction, ByVal oEntity As Entity, ByVal NameID As String, ByVal BalloonType As Settings.EnumBalloonType)
            DrawAccssryBalloon(oEntity.ObjectId, NameID, BalloonType)
        End Sub

        ''' <summary>
        ''' The balloons of the symbol with this handle, in the space that holds it.
        ''' </summary>
        Public Function GetSymbolBalloonIDs(ByVal acTrans As Transaction, ByVal SymbolHandle As Handle) As ObjectIdCollection
            Dim ids As New ObjectIdCollection
            For Each b As KeyValuePair(Of ObjectId, String) In BalloonsOf(acTrans, SymbolHandle)
                ids.Add(b.Key)
            Next
            Return ids
        End Function

        ''' <summary>
        ''' The balloons of the symbol with this handle, each with the tag of the text it is drawn around.
        ''' </summary>
        Private Function BalloonsOf(ByVal acTrans As Transaction, ByVal SymbolHandle As Handle) As List(Of KeyValuePair(Of ObjectId, String))
            Dim l As New List(Of KeyValuePair(Of ObjectId, String))
            Dim SymbolID As ObjectId = acDocument.Database.GetObjectId(False, SymbolHandle, 0)
            If SymbolID.IsNull Then Return l
            Dim Prefix As String = SymbolHandle.Value.ToString & "|"
            For Each id As ObjectId In CType(acTrans.GetObject(acTrans.GetObject(SymbolID, OpenMode.ForRead, True).OwnerId, OpenMode.ForRead), BlockTableRecord)
                Dim Key As String = BalloonKey(acTrans.GetObject(id, OpenMode.ForRead))
                If Key.StartsWith(Prefix) Then l.Add(New KeyValuePair(Of ObjectId, String)(id, Key.Substring(Prefix.Length)))
            Next
            Return l
        End Function

        ''' <summary>
        ''' The shape of the balloon around the symbol's item ID (or its first accessory ID): a
        ''' circle, a hexagon, or a four-sided outline whose corners tell oval, rounded rectangle and
        ''' rectangle apart. Without such a balloon, the drawing's balloon type.
        ''' </summary>
        Public Function GetBalloonType(ByVal SymbolID As ObjectId, ByVal IsChild As Boolean, ByVal IsAccessory As Boolean) As Settings.EnumBalloonType
            Dim oSettings As Settings = CUtility.ReadData(acDocument)
            Using tr As Transaction = acDocument.Database.TransactionManager.StartTransaction()
                For Each b As KeyValuePair(Of ObjectId, String) In BalloonsOf(tr, SymbolID.Handle)
                    If b.Value.StartsWith("ACCESSORYID") <> IsAccessory Then Continue For
                    Dim outline As Entity = tr.GetObject(b.Key, OpenMode.ForRead)
                    If TypeOf outline Is Circle Then Return Settings.EnumBalloonType.kCircle
                    Dim pl As Polyline = TryCast(outline, Polyline)
                    If pl Is Nothing Then Continue For
                    If pl.NumberOfVertices = 6 Then Return Settings.EnumBalloonType.kHexagon
                    If pl.GetBulgeAt(1) = 1 Then Return Settings.EnumBalloonType.kOval
                    If pl.GetBulgeAt(1) <> 0 Then Return Settings.EnumBalloonType.kRoundedRectangle
                    Return Settings.EnumBalloonType.kRectangle
                Next
                tr.Commit()
            End Using
            Return If(IsAccessory, oSettings.AccessoryBalloonType, oSettings.BalloonType)
        End Function

        ''' <summary>
        ''' The handle (decimal text) of the symbol that the balloon belongs to.
        ''' </summary>
        Public Function GetEntityHandleFromBalloon(ByVal oBalloon As Entity) As String
            Return BalloonKey(oBalloon).Split("|"c)(0)
        End Function

        ''' <summary>
        ''' Makes the balloon the balloon around this text of the symbol with this handle.
        ''' </summary>
        Public Sub UpdateHandleForBalloon(ByVal oBalloon As Entity, ByVal SymbolHandle As Handle, ByVal BalloonType As Settings.EnumBalloonType, ByVal Tag As String)
            AddXDataToEntity(acDocument, acDocument.Database.TransactionManager.TopTransaction, oBalloon, BalloonXData(SymbolHandle.Value.ToString, Tag, BalloonType), "HyDrawBalloon")
        End Sub

        ''' <summary>
        ''' Gives the balloon to the symbol with this handle, keeping the text it is drawn around.
        ''' </summary>
        Public Sub ChangeXdataToBalloon(ByVal BalloonID As ObjectId, ByVal SymbolHandle As Handle)
            Using tr As Transaction = acDocument.Database.TransactionManager.StartTransaction()
                Dim oBalloon As Entity = tr.GetObject(BalloonID, OpenMode.ForWrite)
                Dim Key As String = BalloonKey(oBalloon)
                AddXDataToEntity(acDocument, tr, oBalloon, BalloonXData(SymbolHandle.Value.ToString, Key.Substring(Key.IndexOf("|"c) + 1), BalloonTypeOf(oBalloon)), "HyDrawBalloon")
                tr.Commit()
            End Using
        End Sub

        ''' <summary>
        ''' Erases the balloons of model space whose symbol is no longer in the drawing.
        ''' </summary>
        Public Sub DeleteAllUnUsedBalloons()
            ForEachModelSpaceBalloon(Function(tr, oBalloon, Key, Symbol) Symbol Is Nothing)
        End Sub

        ''' <summary>
        ''' Keeps one balloon of each envelope's text in model space and erases the copies that
        ''' exploding a sub-system left beside it.
        ''' </summary>
        Public Sub DeletemultipleItemIDBallonOfEnvelopeForExplodedSubsystem()
            Dim Seen As New HashSet(Of String)
            ForEachModelSpaceBalloon(Function(tr, oBalloon, Key, Symbol) Symbol IsNot Nothing AndAlso IsEnvelope(Symbol) AndAlso Not Seen.Add(Key))
        End Sub

        Private Sub ForEachModelSpaceBalloon(ByVal EraseIt As Func(Of Transaction, Entity, String, Entity, Boolean))
            Using tr As Transaction = acDocument.Database.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(acDocument.Database.BlockTableId, OpenMode.ForRead)
                For Each id As ObjectId In CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                    Dim oBalloon As Entity = tr.GetObject(id, OpenMode.ForRead)
                    Dim Key As String = BalloonKey(oBalloon)
                    If Key = "" Then Continue For
                    Dim n As Long
                    Dim Symbol As Entity = Nothing
                    If Long.TryParse(Key.Split("|"c)(0), n) Then
                        Dim SymbolID As ObjectId = acDocument.Database.GetObjectId(False, New Handle(n), 0)
                        If Not SymbolID.IsNull AndAlso Not SymbolID.IsErased Then Symbol = tr.GetObject(SymbolID, OpenMode.ForRead)
                    End If
                    If EraseIt(tr, oBalloon, Key, Symbol) Then oBalloon.UpgradeOpen() : oBalloon.Erase()
                Next
                tr.Commit()
            End Using
        End Sub

        ''' <summary>
        ''' Draws the envelope's item-ID balloon and its accessories' balloons again.
        ''' </summary>
        Public Sub ReDrawEnvelopeBalloons(ByVal acTrans As Transaction, ByVal oEnvelope As Polyline, ByVal IsChild As Boolean)
            Dim oSettings As Settings = CUtility.ReadData(acDocument)
            DrawEnvelopeBalloon(oEnvelope.ObjectId, oSettings.BalloonType)
            Dim dt As XElement = EnvDisplayTextElement(oEnvelope)
            If dt Is Nothing Then Exit Sub
            For Each a As XAttribute In dt.Attributes.Where(Function(x) x.Name.LocalName.StartsWith("AccessoryID"))
                DrawEnvelopeAccssryBalloon(oEnvelope.ObjectId, a.Name.LocalName, oSettings.AccessoryBalloonType)
            Next
        End Sub

#End Region

#Region "Envelope texts and ports"

        Public Function IsValidEnvelopeDisplayText(ByVal oEntity As Entity) As Boolean
            Return TypeOf oEntity Is DBText AndAlso oEntity.GetXDataForApplication("HyDrawEnvText") IsNot Nothing
        End Function

        ''' <summary>
        ''' Marks the text as the envelope's text of this property.
        ''' </summary>
        Public Sub AddEnvXdataToDisplayText(ByVal acDoc As Document, ByVal acTrans As Transaction, ByVal oText As DBText, ByVal EnvHandle As String, ByVal InternalName As String)
            Dim el As XElement = If(EnvTextXml(oText), New XElement("EnvText"))
            el.SetElementValue("Handle", EnvHandle)
            el.SetElementValue("InternalName", InternalName)
            AddXDataToEntity(acDoc, acTrans, oText, GetBufferFromString(el.ToString(SaveOptions.DisableFormatting), "HyDrawEnvText"), "HyDrawEnvText")
        End Sub

        ''' <summary>
        ''' The property that an envelope's text shows: as marked on the text, else the name under
        ''' which its envelope lists the text's handle.
        ''' </summary>
        Public Function ReturnDbTextInternalName(ByVal oText As DBText) As String
            Dim el As XElement = EnvTextXml(oText)
            If el Is Nothing Then Return String.Empty
            If el.Element("InternalName") IsNot Nothing Then Return el.Element("InternalName").Value
            Dim n As Long
            If el.Element("Handle") Is Nothing OrElse Not Long.TryParse(el.Element("Handle").Value, n) Then Return String.Empty
            Dim EnvID As ObjectId = acDocument.Database.GetObjectId(False, New Handle(n), 0)
            If EnvID.IsNull OrElse EnvID.IsErased Then Return String.Empty
            Dim dt As XElement = EnvDisplayTextElement(EnvID.GetObject(OpenMode.ForRead))
            If dt Is Nothing Then Return String.Empty
            Dim a As XAttribute = dt.Attributes.FirstOrDefault(Function(x) x.Value = oText.Handle.Value.ToString)
            Return If(a Is Nothing, String.Empty, a.Name.LocalName)
        End Function

        ''' <summary>
        ''' Puts the port on the envelope with this handle, at this position, aligned or not (its
        ''' "EnvelopeData" XData).
        ''' </summary>
        Public Sub UpdatePortXDatawithEnvHandle(ByVal oPort As Entity, ByVal EnvHandle As Handle, ByVal Position As Integer, ByVal PortAlignment As Boolean)
            Dim rb As New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, "EnvelopeData"),
                                       New TypedValue(DxfCode.ExtendedDataAsciiString, EnvHandle.Value.ToString),
                                       New TypedValue(DxfCode.ExtendedDataReal, CDbl(Position)),
                                       New TypedValue(DxfCode.ExtendedDataDist, If(PortAlignment, 1.0, 0.0)))
            AddXDataToEntity(acDocument, acDocument.Database.TransactionManager.TopTransaction, oPort, rb, "EnvelopeData")
        End Sub

        ''' <summary>
        ''' Copied envelopes and texts (keyed by the original's handle) still name the originals:
        ''' each copied envelope is given the copies of its texts and each copied text the copy of
        ''' its envelope.
        ''' </summary>
        Public Sub ChangeDisplayTextHandleOfEnvelopes(ByVal NewEnvelopes As Dictionary(Of String, ObjectId), ByVal NewTexts As Dictionary(Of String, ObjectId))
            Using tr As Transaction = acDocument.Database.TransactionManager.StartTransaction()
                For Each EnvID As ObjectId In NewEnvelopes.Values
                    Dim oEnvelope As Entity = tr.GetObject(EnvID, OpenMode.ForWrite)
                    Dim dt As XElement = EnvDisplayTextElement(oEnvelope)
                    If dt Is Nothing Then Continue For
                    For Each a As XAttribute In dt.Attributes.ToList()
                        If NewTexts.ContainsKey(a.Value) Then AddEnvelopeDisplayTextHandle(oEnvelope, a.Name.LocalName, NewTexts(a.Value).Handle.Value.ToString)
                    Next
                Next
                For Each TextID As ObjectId In NewTexts.Values
                    Dim oText As DBText = tr.GetObject(TextID, OpenMode.ForWrite)
                    Dim EnvHandle As String = GetEnvHandleOfDisplayText(oText)
                    If NewEnvelopes.ContainsKey(EnvHandle) Then AddEnvXdataToDisplayText(acDocument, tr, oText, NewEnvelopes(EnvHandle).Handle.Value.ToString)
                Next
                tr.Commit()
            End Using
        End Sub

#End Region

    End Class

End Namespace
