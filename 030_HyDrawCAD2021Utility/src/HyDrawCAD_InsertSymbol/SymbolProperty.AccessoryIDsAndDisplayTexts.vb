Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD2021_Utility

Namespace Global.HyDrawCAD_InsertSymbol

    ''' <summary>
    ''' What the property palette (021) asks of a symbol when a value is edited in it: its stored
    ''' properties and accessories written back, the texts that show them (a symbol's attributes, an
    ''' envelope's or a line's texts listed in the DisplayText element of its XData) added, shown or
    ''' hidden, and the balloons around its IDs drawn or erased.
    ''' </summary>
    Partial Public Class SymbolProperty

#Region "Stored properties"

        Public Function IsPropertyExistFromInternalName(ByVal oEntity As Entity, ByVal InternalName As String, ByVal SetName As String) As Boolean
            Return ReadSymbolProperties(oEntity, SetName)(InternalName) IsNot Nothing
        End Function

        Public Function GetPropertyValueFromInternalName(ByVal oEntity As Entity, ByVal InternalName As String, ByVal SetName As String) As String
            Dim p As HyDrawSystem.PropertySpec = ReadSymbolProperties(oEntity, SetName)(InternalName)
            Return If(p Is Nothing, String.Empty, p.Value)
        End Function

        ''' <summary>
        ''' The application the symbol's display properties were listed for, 0 when none is kept.
        ''' </summary>
        Public Function GetApplicationTypeID(ByVal oEntity As Entity) As Integer
            Dim Root As XElement = DisplayPropertyRoot(oEntity)
            Dim ID As Integer
            If Root IsNot Nothing Then Integer.TryParse(CStr(Root.Attribute("ApplicationID")), ID)
            Return ID
        End Function

        Public Function GetAssemblyID(ByVal oEntity As Entity) As String
            Return GetInternalProperty(oEntity, "AssemblyID")
        End Function

        ''' <summary>
        ''' The flag that lists the symbol's accessories in the parts list, "True" as the insert sets it.
        ''' </summary>
        Public Sub AddIncludeAccInPLInternalProperty(ByVal oEntity As Entity)
            UpadatePropertyValueByInternalName(oEntity, New HyDrawSystem.PropertySpec("IncludedAccessoriesinPartsList", "IncludedAccessoriesinPartsList", "True"), "InternalProperties")
        End Sub

        Public Sub UpadateAssemblyID(ByVal oEntity As Entity, ByVal AssemblyID As String, ByVal Prop As HyDrawSystem.PropertySpec)
            UpadatePropertyValueByInternalName(oEntity, New HyDrawSystem.PropertySpec(Prop.InternalName, Prop.Name, AssemblyID), "InternalProperties")
        End Sub

        Public Sub UpadateEnvelopeAssemblyID(ByVal oEntity As Entity, ByVal AssemblyID As String, ByVal Prop As HyDrawSystem.PropertySpec)
            UpadateAssemblyID(oEntity, AssemblyID, Prop)
        End Sub

        Public Sub ChangeEnvelopeItemID(ByVal SymbolID As ObjectId, ByVal ItemID As String)
            UpadateItemID(SymbolID, ItemID)
        End Sub

        ''' <summary>
        ''' In a block edited in place, the symbol of the block being edited that the selected one
        ''' was copied from (the same "ComponentHandleStr" SymbolID); otherwise Nothing.
        ''' </summary>
        Public Function ReadChildDataUsingParentOrigin(ByVal oEntity As Entity, ByVal acDoc As Document) As Entity
            Dim LongTransID As ObjectId = Core.Application.LongTransactionManager.CurrentLongTransactionFor(acDoc)
            If LongTransID.IsNull Then Return Nothing
            Dim Origin As ObjectId = CType(LongTransID.GetObject(OpenMode.ForRead), LongTransaction).OriginBlock
            For Each id As ObjectId In CType(Origin.GetObject(OpenMode.ForRead), BlockTableRecord)
                Dim Child As Entity = id.GetObject(OpenMode.ForRead)
                If IsValidSymbol(Child) AndAlso OriginalHandle(Child) = OriginalHandle(oEntity) Then Return Child
            Next
            Return Nothing
        End Function

        Private Shared Function OriginalHandle(ByVal oEntity As Entity) As String
            Dim doc As XDocument = ParseXml(GetStrFromBuffer(oEntity.GetXDataForApplication("ComponentHandleStr")))
            Return If(doc Is Nothing, String.Empty, CStr(doc.Descendants("SymbolID").FirstOrDefault()))
        End Function

#End Region

#Region "Accessories"

        ''' <summary>
        ''' Sets an accessory's item ID in the component XML and its attribute, which keeps its
        ''' height and visibility (a new one is shown in the drawing's item-ID height).
        ''' </summary>
        Public Sub UpdateAccessoryItemID(ByVal SymbolID As ObjectId, ByVal NameID As String, ByVal ItemID As String)
            Write(SymbolID, Sub(e, tr)
                                SetAccessoryItemIDInXml(e, NameID, ItemID, -1)
                                Dim att As AttributeReference = FindAttribute(e, NameID)
                                SetAttribute(e, NameID, ItemID, Nothing, att Is Nothing OrElse Not att.Invisible)
                            End Sub)
        End Sub

        Public Sub SaveAccessoryItemID(ByVal oEntity As Entity, ByVal NameID As String, ByVal ItemID As String)
            SetAccessoryItemIDInXml(oEntity, NameID, ItemID, -1)
        End Sub

        Public Sub SaveEnvelopeAccessoryItemID(ByVal oEntity As Entity, ByVal NameID As String, ByVal ItemID As String)
            SetAccessoryItemIDInXml(oEntity, NameID, ItemID, -1)
        End Sub

        Public Sub SaveEnvelopeAccessoryProperty(ByVal oEntity As Entity, ByVal NameID As String, ByVal oProp As HyDrawSystem.PropertySpec)
            SaveAccessoryProperty(oEntity, NameID, oProp)
        End Sub

        ''' <summary>
        ''' Erases the accessory-ID texts and balloons of the symbol that no stored accessory names
        ''' and that lie at or beyond Count ("AccessoryID2" and on for two accessories).
        ''' </summary>
        Public Sub DeleteUnusedAccessoryIDAndBalloon(ByVal SymbolID As ObjectId, ByVal Count As Integer)
            DeleteUnusedEnvelopeAccessoryIDAndBalloon(SymbolID, Count, String.Empty)
        End Sub

        ''' <summary>
        ''' As DeleteUnusedAccessoryIDAndBalloon, the removed accessory's text too (an envelope's
        ''' texts keep their NameIDs).
        ''' </summary>
        Public Sub DeleteUnusedEnvelopeAccessoryIDAndBalloon(ByVal SymbolID As ObjectId, ByVal Count As Integer, ByVal NameID As String)
            Dim InUse As List(Of String) = Read(SymbolID, Function(e) ReadAccessory(e).Cast(Of HyDrawSystem.Accessory).Select(Function(a) a.NameID.ToUpperInvariant).ToList())
            Dim Unused As List(Of String) = Read(SymbolID, Function(e) TextTags(e)).Where(Function(t)
                                                                                               Dim n As Integer
                                                                                               Return Not InUse.Contains(t) AndAlso (t = NameID.ToUpperInvariant OrElse t.StartsWith("ACCESSORYID") AndAlso Integer.TryParse(t.Substring(11), n) AndAlso n >= Count)
                                                                                           End Function).ToList()
            For Each Tag As String In Unused
                DeleteDisplayText(SymbolID, Tag)
                DeleteAccssryBalloon(SymbolID, Tag)
            Next
        End Sub

        ''' <summary>
        ''' Adds (or sets) the envelope's text that shows an accessory's item ID, "AccessoryID" and
        ''' its index, below its other texts.
        ''' </summary>
        Public Sub AddEnvelopeAcessoryItemID(ByVal SymbolID As ObjectId, ByVal Index As Integer, ByVal ItemID As String, ByVal TextHeight As Double, ByVal Visible As Boolean)
            AddLineText(SymbolID, "AccessoryID" & Index, ItemID, TextHeight, Visible)
        End Sub

#End Region

#Region "Display texts"

        Public Sub ShowHideItemID(ByVal oEntity As Entity, ByVal Show As Boolean)
            ShowHideDisplayText(oEntity.ObjectId, ItemIDTag, Show)
        End Sub

        ''' <summary>
        ''' Shows or hides the envelope's text for the property; shown for the first time, the text is
        ''' added with the property's value.
        ''' </summary>
        Public Sub ShowHideEnvelopeDisplayText(ByVal oEntity As Entity, ByVal Prop As HyDrawSystem.PropertySpec, ByVal Show As Boolean)
            ShowHideEnvelopeText(oEntity, Prop.InternalName, Prop.Value, Show)
        End Sub

        Public Sub ShowHideEnvelopeDisplayText(ByVal oEntity As Entity, ByVal Prop As HyDrawSystem.DisplayPropertySpec, ByVal Show As Boolean)
            ShowHideEnvelopeText(oEntity, Prop.InternalName, GetPropertyStoredInXRecord(oEntity, Prop.InternalName), Show)
        End Sub

        Public Sub ShowHideEnvelopeDisplayTextNew(ByVal oEntity As Entity, ByVal Prop As HyDrawSystem.DisplayPropertySpec, ByVal Show As Boolean, ByVal InternalName As String)
            ShowHideEnvelopeText(oEntity, InternalName, GetPropertyStoredInXRecord(oEntity, InternalName), Show)
        End Sub

        Private Sub ShowHideEnvelopeText(ByVal oEntity As Entity, ByVal InternalName As String, ByVal Value As String, ByVal Show As Boolean)
            If GetEnvDisplayTextHandle(oEntity, InternalName) <> "" Then
                ShowHideDisplayText(oEntity.ObjectId, InternalName, Show)
            ElseIf Show Then
                AddLineText(oEntity.ObjectId, InternalName, Value, CUtility.ReadData(acDocument).DisplayTextSize, True)
            End If
        End Sub

        Public Function IsEnvelopePropertyVisible(ByVal oEntity As Entity, ByVal InternalName As String) As Boolean
            Return IsEnvelopeAccessoryVisible(oEntity.ObjectId, InternalName)
        End Function

        Public Sub UpdateEnvelopeDisplayTextNew(ByVal SymbolID As ObjectId, ByVal InternalName As String, ByVal Value As String)
            UpdateEnvelopeDisplayText(SymbolID, InternalName, Value)
        End Sub

        Public Sub UpdateEnvelopeDisplayPropertyValue(ByVal oHyDrawObject As HyDrawSystem.ComponentBase, ByVal SymbolID As ObjectId, ByVal Prop As HyDrawSystem.PropertySpec)
            UpdateEnvelopeDisplayText(SymbolID, Prop.InternalName, Prop.Value)
        End Sub

        ''' <summary>
        ''' Shows the object's current value of the property (model data, else design data) in the
        ''' symbol's text for it.
        ''' </summary>
        Public Sub UpdateDisplayPropertyValue(ByVal oHyDrawObject As HyDrawSystem.ComponentBase, ByVal SymbolID As ObjectId, ByVal InternalName As String)
            Dim p As HyDrawSystem.PropertySpec = If(oHyDrawObject.ModelData(InternalName), oHyDrawObject.DesignData(InternalName))
            If p IsNot Nothing Then UpdateDisplayText(SymbolID, p.Name, InternalName, p.Value)
        End Sub

        ''' <summary>
        ''' Shows a value as the symbol's attribute for it, or as a text an envelope or a line lists,
        ''' TextGap text heights below the symbol's other texts.
        ''' </summary>
        Public Sub AddOtherDisplayPropertyText(ByVal SymbolID As ObjectId, ByVal DisplayName As String, ByVal InternalName As String, ByVal Value As String,
                                               ByVal TextHeight As Double, ByVal Visible As Boolean, ByVal TextGap As Double)
            If Read(SymbolID, Function(e) TypeOf e Is BlockReference) Then
                AddDisplayPropertyTextEntity(SymbolID, InternalName, Value, TextHeight, TextGap * TextHeight, Visible, False, False)
            Else
                AddLineText(SymbolID, InternalName, Value, TextHeight, Visible)
            End If
        End Sub

        ''' <summary>
        ''' The app whose XData lists the texts of an envelope ("VESTHyDrawEnv") or a line ("VESTHyDraw").
        ''' </summary>
        Private Function TextsAppName(ByVal oEntity As Entity) As String
            Return If(IsEnvelope(oEntity), EnvXDataAppName, XDataAppName)
        End Function

        ''' <summary>
        ''' The tags (upper case) of the symbol's attributes or of the texts its XData lists.
        ''' </summary>
        Private Function TextTags(ByVal oEntity As Entity) As List(Of String)
            Dim br As BlockReference = TryCast(oEntity, BlockReference)
            If br IsNot Nothing Then Return br.AttributeCollection.Cast(Of ObjectId).Select(Function(id) CType(id.GetObject(OpenMode.ForRead), AttributeReference).Tag.ToUpperInvariant).ToList()
            Dim doc As XDocument = ParseXml(GetStrFromBuffer(oEntity.GetXDataForApplication(TextsAppName(oEntity))))
            If doc Is Nothing Then Return New List(Of String)
            Return doc.Descendants("DisplayText").Attributes().Select(Function(a) a.Name.LocalName.ToUpperInvariant).ToList()
        End Function

        ''' <summary>
        ''' The text an envelope or a line lists for the property (any case), or Nothing.
        ''' </summary>
        Private Function LineText(ByVal tr As Transaction, ByVal oEntity As Entity, ByVal InternalName As String) As Entity
            Dim doc As XDocument = ParseXml(GetStrFromBuffer(oEntity.GetXDataForApplication(TextsAppName(oEntity))))
            Dim a As XAttribute = If(doc Is Nothing, Nothing, doc.Descendants("DisplayText").Attributes().FirstOrDefault(Function(x) String.Equals(x.Name.LocalName, InternalName, StringComparison.OrdinalIgnoreCase)))
            If a Is Nothing OrElse a.Value = "" Then Return Nothing
            Dim id As ObjectId = acDocument.Database.GetObjectId(False, New Handle(CLng(a.Value)), 0)
            If id.IsNull OrElse id.IsErased Then Return Nothing
            Return tr.GetObject(id, OpenMode.ForRead)
        End Function

        ''' <summary>
        ''' Sets the text an envelope or a line lists for the property, or adds one below the
        ''' entity's other texts and lists its handle in the entity's XData.
        ''' </summary>
        Private Sub AddLineText(ByVal SymbolID As ObjectId, ByVal InternalName As String, ByVal Value As String, ByVal TextHeight As Double, ByVal Visible As Boolean)
            Write(SymbolID, Sub(e, tr)
                                Dim Text As DBText = TryCast(LineText(tr, e, InternalName), DBText)
                                If Text Is Nothing Then
                                    Dim ext As Extents3d = e.GeometricExtents
                                    Text = New DBText With {.Height = TextHeight, .TextString = If(Value, "")}
                                    Text.SetDatabaseDefaults(acDocument.Database)
                                    Text.Position = New Point3d(ext.MinPoint.X, ext.MinPoint.Y - (TextTags(e).Count + 1) * TextHeight * 1.5, 0)
                                    CType(tr.GetObject(e.OwnerId, OpenMode.ForWrite), BlockTableRecord).AppendEntity(Text)
                                    tr.AddNewlyCreatedDBObject(Text, True)
                                    Dim App As String = TextsAppName(e)
                                    Dim doc As XDocument = If(ParseXml(GetStrFromBuffer(e.GetXDataForApplication(App))), New XDocument(New XElement("Component")))
                                    If doc.Descendants("DisplayText").FirstOrDefault() Is Nothing Then doc.Root.Add(New XElement("DisplayText"))
                                    doc.Descendants("DisplayText").First().SetAttributeValue(InternalName, Text.Handle.Value.ToString)
                                    AddXDataToEntity(acDocument, tr, e, GetBufferFromString(doc.ToString(SaveOptions.DisableFormatting), App), App)
                                    If IsEnvelope(e) Then AddEnvXdataToDisplayText(acDocument, tr, Text, e.Handle.Value.ToString, InternalName)
                                Else
                                    Text.UpgradeOpen()
                                    Text.TextString = If(Value, "")
                                End If
                                Text.Visible = Visible
                            End Sub)
        End Sub

        ''' <summary>
        ''' Erases the symbol's attribute with this tag, or the text its XData lists under it.
        ''' </summary>
        Private Sub DeleteDisplayText(ByVal SymbolID As ObjectId, ByVal Tag As String)
            Write(SymbolID, Sub(e, tr)
                                Dim Text As Entity = If(CType(FindAttribute(e, Tag), Entity), LineText(tr, e, Tag))
                                If Text IsNot Nothing Then Text.UpgradeOpen() : Text.Erase()
                            End Sub)
        End Sub

#End Region

#Region "Balloons"

        Public Function GetBalloonType(ByVal SymbolID As ObjectId) As Settings.EnumBalloonType
            Return GetBalloonType(SymbolID, False, False)
        End Function

        Public Sub DrawAccssryBalloon(ByVal SymbolID As ObjectId, ByVal NameID As String, ByVal ReadBalloonType As Boolean)
            DrawAccssryBalloon(SymbolID, ReadBalloonType, NameID, False)
        End Sub

        Public Sub DrawEnvelopeAccssryBalloon(ByVal acTrans As Transaction, ByVal oEntity As Entity, ByVal NameID As String, ByVal BalloonType As Settings.EnumBalloonType)
            DrawEnvelopeAccssryBalloon(oEntity.ObjectId, NameID, BalloonType)
        End Sub

        Public Sub DeleteAccssryBalloon(ByVal SymbolID As ObjectId, ByVal NameID As String)
            DeleteBalloons(SymbolID, NameID)
        End Sub

        Public Sub DeleteItemIdBalloon(ByVal oEntity As Entity)
            DeleteBalloons(oEntity.ObjectId, If(IsEnvelope(oEntity), "ItemID", ItemIDTag))
        End Sub

        Private Sub DeleteBalloons(ByVal SymbolID As ObjectId, ByVal Tag As String)
            Using tr As Transaction = acDocument.Database.TransactionManager.StartTransaction()
                For Each b As KeyValuePair(Of ObjectId, String) In BalloonsOf(tr, SymbolID.Handle)
                    If b.Value = Tag.ToUpperInvariant Then tr.GetObject(b.Key, OpenMode.ForWrite).Erase()
                Next
                tr.Commit()
            End Using
        End Sub

#End Region

    End Class

End Namespace
