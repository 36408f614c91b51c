' Keeps a symbol's data in three places and moves it between the drawing and the system model: a
' short XML in the symbol's XData read by GetXDataProperty, the component XML in an
' extension-dictionary Xrecord read by ReadComponentXml and written back whole by
' SaveComponentXml, and attributes or envelope texts for the IDs. XData and Xrecord texts pass
' through GetBufferFromString and GetStrFromBuffer, which split UTF-8 into binary chunks and join
' them again, and ParseXml turns blank or malformed text into Nothing, so readers give empty
' results instead of throwing. Most methods taking an ObjectId wrap an Entity overload in Read or
' Write, each of which starts and commits a transaction of its own. Component XML is always
' changed as a parsed XDocument and saved in full, so setting one property keeps the rest.
' Balloons are separate entities in the symbol's owner space, found again through the symbol
' handle and tag kept in their own XData.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD2021_Utility

Namespace Global.HyDrawCAD_InsertSymbol

    ''' <summary>
    ''' Reads and writes the properties of a symbol in the drawing, as the insert code stores them:
    ''' a short XML under the "VESTHyDraw" XData of the block reference (component type, group,
    ''' sub-system flag, symbol type and name), the full component XML (internal properties, model
    ''' data, design data and accessories) as binary chunks of an Xrecord in its extension
    ''' dictionary, and the item ID as its "ITEM#" attribute. An envelope is a polyline carrying
    ''' "VESTHyDrawEnv" XData; its component XML is the Xrecord of that name, and its item ID and
    ''' accessory IDs are texts whose handles the XData's DisplayText element holds.
    ''' </summary>
    Partial Public Class SymbolProperty

        ''' <summary>
        ''' Serves both as the registered application of the short XData XML and as the dictionary
        ''' key of a non-envelope symbol's component Xrecord; a polyline carrying it is a connection
        ''' line.
        ''' </summary>
        Public Const XDataAppName As String = "VESTHyDraw"
        ''' <summary>
        ''' For an envelope this one name keys both its XData and its component Xrecord; IsEnvelope
        ''' also needs the entity to be a Polyline.
        ''' </summary>
        Public Const EnvXDataAppName As String = "VESTHyDrawEnv"
        ''' <summary>
        ''' FindAttribute compares tags upper-cased, so an attribute tagged in any case matches
        ''' this.
        ''' </summary>
        Public Const ItemIDTag As String = "ITEM#"
        ''' <summary>
        ''' Key of the Xrecord in the named objects dictionary that holds the system accessories,
        ''' and also the application name written at the head of its buffer.
        ''' </summary>
        Private Const SystemAccessoryKey As String = "VESTHyDrawSystemAccessories"

        ''' <summary>
        ''' Every transaction, handle lookup and text style below comes from this document's
        ''' database, so a SymbolProperty must be built for the drawing that holds the symbols it is
        ''' handed.
        ''' </summary>
        Private acDocument As Document

        ''' <summary>
        ''' The command that is running, as the item-ID code passes it on.
        ''' </summary>
        Public Property CommandInProgress As String = ""

        Public Sub New(ByVal ActiveDocument As Document)
            acDocument = ActiveDocument
        End Sub

#Region "Kinds of symbol"

        ''' <summary>
        ''' An envelope, or an entity whose XData names a component type.
        ''' </summary>
        Public Function IsValidSymbol(ByVal oEntity As Entity) As Boolean
            ' Needed because GetComponentType would read XData from a Nothing entity; IsEnvelope
            ' alone would just return False for it.
            If oEntity Is Nothing Then Return False
            ' Envelopes count whatever their type, since their ComponentType lives in the Xrecord
            ' rather than in XData.
            If IsEnvelope(oEntity) Then Return True
            ' Trim makes a blank type such as " " count as no type.
            Return GetComponentType(oEntity).Trim <> String.Empty
        End Function

        Public Function IsEnvelope(ByVal oEntity As Entity) As Boolean
            ' The type test comes first, so XData is only read from polylines; a polyline with the
            ' symbol XData instead is a connection line.
            Return TypeOf oEntity Is Polyline AndAlso oEntity.GetXDataForApplication(EnvXDataAppName) IsNot Nothing
        End Function

        Public Function IsEnvelope(ByVal SymbolID As ObjectId) As Boolean
            ' A null ObjectId gives False, the default that Read returns for it.
            Return Read(SymbolID, Function(e) IsEnvelope(e))
        End Function

        ''' <summary>
        ''' A connection line: a polyline carrying the symbol XData.
        ''' </summary>
        Public Function IsHyDrawConnector(ByVal oEntity As Entity) As Boolean
            Return TypeOf oEntity Is Polyline AndAlso oEntity.GetXDataForApplication(XDataAppName) IsNot Nothing
        End Function

        Public Function IsPortSymbol(ByVal oEntity As Entity) As Boolean
            ' Case-insensitive, so "Port" and "port" match too; for an envelope the type comes
            ' from its internal properties.
            Return GetComponentType(oEntity).ToUpperInvariant = "PORT"
        End Function

        Public Function IsPortSymbol(ByVal SymbolID As ObjectId) As Boolean
            Return Read(SymbolID, Function(e) IsPortSymbol(e))
        End Function

        ''' <summary>
        ''' A symbol inserted with the symbol type "NoneComponent": drawn, but no part of the system.
        ''' </summary>
        Public Function IsNoneComponentSymbol(ByVal oEntity As Entity) As Boolean
            ' Reads SymbolType from the XData even for envelopes; a symbol without a SymbolType
            ' property gives False.
            Return GetXDataProperty(oEntity, "SymbolType").ToUpperInvariant = "NONECOMPONENT"
        End Function

        ''' <summary>
        ''' The port terminator block of the symbol library.
        ''' </summary>
        Public Function IsHyDrawTerminator(ByVal oEntity As Entity) As Boolean
            ' Decided by the block name alone, in any case, without reading XData.
            Return TypeOf oEntity Is BlockReference AndAlso CType(oEntity, BlockReference).Name.ToUpperInvariant = "PORTTERMINATOR"
        End Function

        Public Function IsValidSubSystem(ByVal oEntity As Entity) As Boolean
            ' Only block references qualify; the XData value is compared with "TRUE" after
            ' upper-casing.
            Return TypeOf oEntity Is BlockReference AndAlso GetXDataProperty(oEntity, "IsSubSystem").ToUpperInvariant = "TRUE"
        End Function

        Public Function IsValidSubSystem(ByVal SymbolID As ObjectId) As Boolean
            Return Read(SymbolID, Function(e) IsValidSubSystem(e))
        End Function

        ''' <summary>
        ''' An entity inside a block definition (a symbol of a sub-system), not in model space.
        ''' </summary>
        Public Function IsChildEntity(ByVal SymbolID As ObjectId) As Boolean
            ' Any owner other than model space counts, including paper space layouts, since the
            ' owner block name is only compared with "*MODEL_SPACE"; a null id gives False.
            Return Read(SymbolID, Function(e) e.BlockName.ToUpperInvariant <> "*MODEL_SPACE")
        End Function

        ''' <summary>
        ''' True while a block reference is edited in place.
        ''' </summary>
        Public Function IsRefEditMode(ByVal acDoc As Document) As Boolean
            ' A non-null current long transaction for the given document, not acDocument, means a
            ' reference is being edited in place.
            Return Not Core.Application.LongTransactionManager.CurrentLongTransactionFor(acDoc).IsNull
        End Function

        Public Function GetComponentType(ByVal oEntity As Entity) As String
            ' Envelopes keep ComponentType among the internal properties of their component
            ' Xrecord; other symbols keep it in the short XData XML.
            If IsEnvelope(oEntity) Then Return GetInternalProperty(oEntity, "ComponentType")
            Return GetXDataProperty(oEntity, "ComponentType")
        End Function

        Public Function GetComponentTypeGroup(ByVal oEntity As Entity) As String
            ' The two stores use different names for this value: ComponentGroup in an envelope's
            ' internal properties, ComponentTypeGroup in the XData.
            If IsEnvelope(oEntity) Then Return GetInternalProperty(oEntity, "ComponentGroup")
            Return GetXDataProperty(oEntity, "ComponentTypeGroup")
        End Function

        Public Function GetAssemblyID(ByVal SymbolID As ObjectId) As String
            ' UpadateSubSystemChildAssemblyID writes this value into sub-system children; empty
            ' when the symbol has no component XML or no such property.
            Return Read(SymbolID, Function(e) GetInternalProperty(e, "AssemblyID"))
        End Function

#End Region

#Region "Item IDs"

        ''' <summary>
        ''' The item ID shown on the symbol: its ITEM# attribute, or an envelope's ItemID text.
        ''' </summary>
        Public Function GetItemID(ByVal SymbolID As ObjectId) As String
            ' Opens the symbol in a transaction of its own and defers to the private Entity
            ' overload.
            Return Read(SymbolID, Function(e) GetItemID(e))
        End Function

        Private Function GetItemID(ByVal oEntity As Entity) As String
            ' An envelope has no attributes; its ID is the DBText whose handle the XData
            ' DisplayText element lists under "ItemID".
            If IsEnvelope(oEntity) Then Return GetEnvelopeText(oEntity, "ItemID")
            ' A block without an ITEM# attribute, or any entity that is not a block reference,
            ' yields empty.
            Dim att As AttributeReference = FindAttribute(oEntity, ItemIDTag)
            If att Is Nothing Then Return String.Empty
            Return att.TextString
        End Function

        Public Function GetEnvelopeItemID(ByVal SymbolID As ObjectId) As String
            ' Unlike GetItemID this always looks at envelope texts, so a block symbol gives empty.
            Return Read(SymbolID, Function(e) GetEnvelopeText(e, "ItemID"))
        End Function

        Public Sub UpadateItemID(ByVal SymbolID As ObjectId, ByVal ItemID As String)
            ' Write opens the symbol ForWrite; SetAttribute then registers any new attribute with
            ' the top transaction, which is the one Write started.
            Write(SymbolID, Sub(e, tr) UpadateItemID(e, ItemID))
        End Sub

        ''' <summary>
        ''' Sets the ITEM# attribute of the symbol, adding it beside the symbol when it has none.
        ''' </summary>
        Public Sub UpadateItemID(ByVal oEntity As Entity, ByVal ItemID As String)
            If IsEnvelope(oEntity) Then
                ' UpdateEnvelopeDisplayText opens the envelope again by its ObjectId in a nested
                ' transaction; an envelope with no ItemID text is left unchanged.
                UpdateEnvelopeDisplayText(oEntity.ObjectId, "ItemID", ItemID)
            Else
                ' TextHeight Nothing makes a new attribute take the drawing's ItemIDTextSize and
                ' leaves an existing attribute's height alone; True keeps it visible.
                SetAttribute(oEntity, ItemIDTag, ItemID, Nothing, True)
            End If
        End Sub

        Public Sub ChangeItemIDTextHeight(ByVal SymbolID As ObjectId, ByVal TextHeight As Double)
            Write(SymbolID, Sub(e, tr)
                                ' Only an existing ITEM# attribute is resized; a symbol without
                                ' one, or an envelope, is left as it is. UpgradeOpen is needed
                                ' because FindAttribute opens attributes ForRead.
                                Dim att As AttributeReference = FindAttribute(e, ItemIDTag)
                                If att IsNot Nothing Then att.UpgradeOpen() : att.Height = TextHeight
                            End Sub)
        End Sub

        ''' <summary>
        ''' Sets an accessory's item ID in the symbol's component XML and in the attribute tagged
        ''' with its NameID (shown only when Visible).
        ''' </summary>
        Public Sub UpdateAccessoryItemID(ByVal SymbolID As ObjectId, ByVal NameID As String, ByVal ItemID As String,
                                         ByVal TextHeight As Double, ByVal Visible As Boolean, Optional ByVal Index As Integer = -1)
            Write(SymbolID, Sub(e, tr)
                                ' The XML is changed first, then the attribute, both inside the
                                ' one Write transaction; SetAccessoryItemIDInXml saves through a
                                ' nested transaction of its own.
                                SetAccessoryItemIDInXml(e, NameID, ItemID, Index)
                                ' Runs even when no accessory in the XML matched, so the attribute
                                ' is added or set regardless.
                                SetAttribute(e, NameID, ItemID, TextHeight, Visible)
                            End Sub)
        End Sub

        Public Sub AddAccessoryItemIDText(ByVal SymbolID As ObjectId, ByVal Index As Integer, ByVal ItemID As String,
                                          ByVal TextHeight As Double, ByVal Visible As Boolean)
            ' The tag is built from the index, e.g. Index 2 gives the tag "AccessoryID2"; the
            ' component XML is not touched.
            Write(SymbolID, Sub(e, tr) SetAttribute(e, "AccessoryID" & Index, ItemID, TextHeight, Visible))
        End Sub

        ''' <summary>
        ''' Sets an envelope accessory's item ID in its component XML and in its display text.
        ''' </summary>
        Public Sub UpdateEnvelopeAccessoryID(ByVal SymbolID As ObjectId, ByVal NameID As String, ByVal ItemID As String,
                                             ByVal TextHeight As Double, ByVal Visible As Boolean, Optional ByVal Index As Integer = -1)
            ' The XML write commits first; the display text is then set in a second transaction
            ' and changes only when the envelope's DisplayText lists NameID with a handle.
            Write(SymbolID, Sub(e, tr) SetAccessoryItemIDInXml(e, NameID, ItemID, Index))
            UpdateEnvelopeDisplayText(SymbolID, NameID, ItemID)
        End Sub

        ''' <summary>
        ''' Gives the symbols inside a sub-system the sub-system's item ID as their assembly ID.
        ''' </summary>
        Public Sub UpadateSubSystemChildAssemblyID(ByVal SymbolID As ObjectId)
            ' One transaction covers reading the sub-system and writing every child; when the ID
            ' is not a sub-system block reference nothing is written, but the transaction still
            ' commits.
            Using tr As Transaction = acDocument.Database.TransactionManager.StartTransaction()
                Dim br As BlockReference = TryCast(tr.GetObject(SymbolID, OpenMode.ForRead), BlockReference)
                If br IsNot Nothing AndAlso IsValidSubSystem(br) Then
                    ' The sub-system's own ITEM# text becomes the assembly ID; when it has none,
                    ' the children's AssemblyID is set to empty.
                    Dim AssemblyID As String = GetItemID(br)
                    ' Walks the block definition, so every reference to the same block shares
                    ' these children and the assembly ID written into them.
                    For Each id As ObjectId In CType(tr.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                        Dim child As Entity = tr.GetObject(id, OpenMode.ForWrite)
                        Dim doc As XDocument = ReadComponentXml(child)
                        ' Children without component XML, and envelopes, are skipped; the rest get
                        ' AssemblyID set or added in their InternalProperties and saved back
                        ' whole.
                        If doc IsNot Nothing AndAlso Not IsEnvelope(child) Then
                            SetXmlProperty(doc, "InternalProperties", "AssemblyID", AssemblyID)
                            SaveComponentXml(child, doc)
                        End If
                    Next
                End If
                tr.Commit()
            End Using
        End Sub

#End Region

#Region "Reading into the system model"

        Public Sub ReadData(ByVal SymbolID As ObjectId, ByRef HydrawObject As Object)
            ' Copied to a local because a lambda cannot capture a ByRef parameter; the Entity
            ' overload fills the object it refers to rather than replacing it, so the caller still
            ' sees the changes.
            Dim obj As Object = HydrawObject
            Read(SymbolID, Function(e)
                               ReadData(e, obj)
                               ' Returns True only to fit the Func that Read takes.
                               Return True
                           End Function)
        End Sub

        ''' <summary>
        ''' Fills a component, port, envelope or connection from the symbol: its handle as ShapeID,
        ''' component type, property sets, accessories, linked files, design note, item and assembly IDs,
        ''' balloon type and display properties.
        ''' </summary>
        Public Sub ReadData(ByVal oEntity As Entity, ByRef HydrawObject As Object)
            Dim comp As HyDrawSystem.ComponentBase = TryCast(HydrawObject, HyDrawSystem.ComponentBase)
            ' Anything that is not a ComponentBase is left unfilled.
            If comp Is Nothing Then Exit Sub
            ' The handle as a decimal number string, the same form the balloon and envelope XData
            ' use for handles.
            comp.Symbol.ShapeID = oEntity.Handle.Value.ToString
            comp.ComponentType = GetComponentType(oEntity)
            ' Parsed once and shared by the three property sets and the accessories; when it is
            ' missing each comes back as an empty collection.
            Dim doc As XDocument = ReadComponentXml(oEntity)
            comp.InternalProperties = ReadProperties(doc, "InternalProperties")
            comp.ModelData = ReadProperties(doc, "ModelData")
            comp.DesignData = ReadProperties(doc, "DesignData")
            comp.Accessories = ReadAccessories(doc)
            comp.LinkedData = ReadLinkedData(oEntity)
            CType(comp.DesignData, HyDrawSystem.DesignData).DesignNote = ReadDesignNote(oEntity)
            ' These four are rebuilt from the drawing on each read, with fixed display names;
            ' ItemID and AssemblyID go through helpers that also handle envelopes.
            comp.Symbol.ItemID = New HyDrawSystem.PropertySpec("ItemID", "Item ID", GetItemID(oEntity))
            comp.Symbol.AssemblyID = New HyDrawSystem.PropertySpec("AssemblyID", "Assembly ID", GetInternalProperty(oEntity, "AssemblyID"))
            comp.Symbol.SymbolType = New HyDrawSystem.PropertySpec("SymbolType", "Symbol Type", GetXDataProperty(oEntity, "SymbolType"))
            comp.Symbol.BalloonType = New HyDrawSystem.PropertySpec("BalloonType", "Balloon Type", BalloonTypeName(oEntity))
            comp.Symbol.DisplayProperties = ReadDisplayProperties(oEntity)
        End Sub

        Public Function ReadAccessory(ByVal oEntity As Entity) As HyDrawSystem.Accessories
            ' Empty when the symbol has no component XML.
            Return ReadAccessories(ReadComponentXml(oEntity))
        End Function

        ''' <summary>
        ''' Adds the drawing's system accessories (kept in the named objects dictionary) to the system.
        ''' </summary>
        Public Sub ReadSystemAccessory(ByVal oHydrawSystem As HyDrawSystem.HyDSystem)
            ' Committed though nothing changes; in AutoCAD committing a read-only transaction is
            ' cheaper than aborting it.
            Using tr As Transaction = acDocument.Database.TransactionManager.StartTransaction()
                Dim nod As DBDictionary = tr.GetObject(acDocument.Database.NamedObjectsDictionaryId, OpenMode.ForRead)
                If nod.Contains(SystemAccessoryKey) Then
                    Dim rec As Xrecord = tr.GetObject(nod.GetAt(SystemAccessoryKey), OpenMode.ForRead)
                    ' The record holds only an Accessories element, so it is wrapped in a
                    ' Component root for ReadAccessories, which looks under the root; unlike
                    ' ParseXml, XDocument.Parse throws on malformed text.
                    For Each acc As HyDrawSystem.Accessory In ReadAccessories(XDocument.Parse("<Component>" & GetStrFromBuffer(rec.Data) & "</Component>"))
                        ' Appended to whatever the system already holds, with no check for
                        ' accessories already there.
                        oHydrawSystem.Accessories.Add(acc)
                    Next
                End If
                tr.Commit()
            End Using
        End Sub

        ''' <summary>
        ''' Keeps the system accessories in the drawing's named objects dictionary.
        ''' </summary>
        Public Sub SaveSystemAccessory(ByVal oAccessories As HyDrawSystem.Accessories)
            Using tr As Transaction = acDocument.Database.TransactionManager.StartTransaction()
                Dim nod As DBDictionary = tr.GetObject(acDocument.Database.NamedObjectsDictionaryId, OpenMode.ForWrite)
                Dim rec As Xrecord
                ' The Xrecord is created on first save and overwritten afterwards, so one record
                ' stays under this key.
                If nod.Contains(SystemAccessoryKey) Then
                    rec = tr.GetObject(nod.GetAt(SystemAccessoryKey), OpenMode.ForWrite)
                Else
                    rec = New Xrecord
                    nod.SetAt(SystemAccessoryKey, rec)
                    tr.AddNewlyCreatedDBObject(rec, True)
                End If
                ' The whole list is serialized each time; an empty list stores an empty
                ' Accessories element.
                rec.Data = GetBufferFromString(GetAccessoriesString(oAccessories), SystemAccessoryKey)
                tr.Commit()
            End Using
        End Sub

        Public Sub SaveAccessories(ByVal oEntity As Entity, ByVal oAccessories As HyDrawSystem.Accessories)
            Dim doc As XDocument = ReadComponentXml(oEntity)
            ' A symbol without component XML is left as it is rather than given one.
            If doc Is Nothing Then Exit Sub
            ' Every Accessories element goes and one new one is appended at the end of the root;
            ' the other sets stay untouched.
            doc.Root.Elements("Accessories").Remove()
            doc.Root.Add(XElement.Parse(GetAccessoriesString(oAccessories)))
            SaveComponentXml(oEntity, doc)
        End Sub

        Public Sub SaveEnvelopeAccessories(ByVal oEntity As Entity, ByVal oAccessories As HyDrawSystem.Accessories)
            ' Envelopes need no path of their own, since ReadComponentXml and SaveComponentXml
            ' pick the envelope key themselves.
            SaveAccessories(oEntity, oAccessories)
        End Sub

        ''' <summary>
        ''' The accessories as the component XML holds them.
        ''' </summary>
        Public Function GetAccessoriesString(ByVal oAccessories As HyDrawSystem.Accessories) As String
            ' The layout written here, Accessory attributes plus a ModelData child of Property
            ' elements, is the one ReadAccessories reads back.
            Dim root As New XElement("Accessories")
            For Each acc As HyDrawSystem.Accessory In oAccessories
                Dim md As New XElement("ModelData")
                For Each p As HyDrawSystem.PropertySpec In acc.ModelData
                    md.Add(PropertyElement(p))
                Next
                ' XAttribute writes the Boolean ShowItemID as lowercase "true" or "false", the
                ' form ReadAccessories compares against, where a missing attribute means shown.
                root.Add(New XElement("Accessory", New XAttribute("NameID", acc.NameID), New XAttribute("ComponentType", acc.ComponentType),
                                      New XAttribute("ComponentCode", acc.ComponentCode), New XAttribute("ItemID", acc.ItemID.Value),
                                      New XAttribute("Quantity", acc.Quantity.Value), New XAttribute("ShowItemID", acc.ShowItemID), md))
            Next
            ' DisableFormatting keeps the text on one line, so it takes fewer bytes in the binary
            ' chunks.
            Return root.ToString(SaveOptions.DisableFormatting)
        End Function

#End Region

#Region "Envelope display texts"

        ''' <summary>
        ''' The handles (decimal text) of the envelope's display texts.
        ''' </summary>
        Public Function GetEnvDisplayTextHandles(ByVal oEntity As Entity) As Collection
            ' Attributes with empty values are skipped; the Collection holds handle strings in the
            ' attribute order of the DisplayText element, and is empty for an entity without
            ' envelope XData.
            Dim col As New Collection
            Dim dt As XElement = EnvDisplayTextElement(oEntity)
            If dt IsNot Nothing Then
                For Each a As XAttribute In dt.Attributes
                    If a.Value <> "" Then col.Add(a.Value)
                Next
            End If
            Return col
        End Function

        ''' <summary>
        ''' The envelope that a display text belongs to (its handle as decimal text).
        ''' </summary>
        Public Function GetEnvHandleOfDisplayText(ByVal oText As DBText) As String
            ' The text's own "HyDrawEnvText" XData names its envelope in a Handle element; empty
            ' when the text has none.
            Dim el As XElement = EnvTextXml(oText)
            If el Is Nothing OrElse el.Element("Handle") Is Nothing Then Return String.Empty
            Return el.Element("Handle").Value
        End Function

        Public Sub AddEnvXdataToDisplayText(ByVal acDoc As Document, ByVal acTrans As Transaction, ByVal oText As DBText, ByVal EnvHandle As String)
            ' An existing EnvText element is kept with only its Handle replaced, so other children
            ' survive; a text without that XData gets a new element.
            Dim el As XElement = If(EnvTextXml(oText), New XElement("EnvText"))
            el.SetElementValue("Handle", EnvHandle)
            ' AddXDataToEntity registers "HyDrawEnvText" in the drawing if needed before replacing
            ' the text's XData for that application.
            AddXDataToEntity(acDoc, acTrans, oText, GetBufferFromString(el.ToString(SaveOptions.DisableFormatting), "HyDrawEnvText"), "HyDrawEnvText")
        End Sub

        Public Sub AddEnvelopeDisplayTextHandle(ByVal oEntity As Entity, ByVal InternalName As String, ByVal TextHandle As String)
            Dim rb As ResultBuffer = oEntity.GetXDataForApplication(EnvXDataAppName)
            ' Missing or unparsable XData starts a fresh Envelope document, and only that document
            ' is written back.
            Dim doc As XDocument = If(ParseXml(GetStrFromBuffer(rb)), New XDocument(New XElement("Envelope")))
            ' Only the first DisplayText element is used, created when absent; each name maps to
            ' one handle attribute, so adding the same name again replaces its handle.
            If doc.Descendants("DisplayText").FirstOrDefault() Is Nothing Then doc.Root.Add(New XElement("DisplayText"))
            doc.Descendants("DisplayText").First().SetAttributeValue(InternalName, TextHandle)
            ' The caller must pass the entity open inside a live transaction, since it is upgraded
            ' here.
            oEntity.UpgradeOpen()
            ' XData whose first value names the envelope application replaces only that
            ' application's data on the entity.
            oEntity.XData = GetBufferFromString(doc.ToString(SaveOptions.DisableFormatting), EnvXDataAppName)
        End Sub

        ''' <summary>
        ''' Sets the text of the envelope's display text for this property (ItemID or an accessory).
        ''' </summary>
        Public Sub UpdateEnvelopeDisplayText(ByVal SymbolID As ObjectId, ByVal InternalName As String, ByVal Value As String)
            ' Finds the text through its stored handle; an unlisted name, an empty handle or an
            ' erased text leaves everything unchanged.
            Write(SymbolID, Sub(e, tr)
                                Dim dt As XElement = EnvDisplayTextElement(e)
                                Dim a As XAttribute = If(dt Is Nothing, Nothing, dt.Attribute(InternalName))
                                If a Is Nothing OrElse a.Value = "" Then Exit Sub
                                ' CLng turns the decimal handle text back into a number, e.g.
                                ' "1234" gives the handle whose Value is 1234.
                                Dim id As ObjectId = acDocument.Database.GetObjectId(False, New Handle(CLng(a.Value)), 0)
                                If id.IsNull OrElse id.IsErased Then Exit Sub
                                Dim txt As DBText = tr.GetObject(id, OpenMode.ForWrite)
                                txt.TextString = Value
                            End Sub)
        End Sub

        ''' <summary>
        ''' The same lookup as UpdateEnvelopeDisplayText but read-only; id.GetObject relies on an
        ''' open transaction, such as the one Read starts.
        ''' </summary>
        Private Function GetEnvelopeText(ByVal oEntity As Entity, ByVal InternalName As String) As String
            Dim dt As XElement = EnvDisplayTextElement(oEntity)
            Dim a As XAttribute = If(dt Is Nothing, Nothing, dt.Attribute(InternalName))
            If a Is Nothing OrElse a.Value = "" Then Return String.Empty
            Dim id As ObjectId = acDocument.Database.GetObjectId(False, New Handle(CLng(a.Value)), 0)
            If id.IsNull OrElse id.IsErased Then Return String.Empty
            Return CType(id.GetObject(OpenMode.ForRead), DBText).TextString
        End Function

        Private Function EnvDisplayTextElement(ByVal oEntity As Entity) As XElement
            ' An entity without envelope XData and XData that is not XML both give Nothing;
            ' Descendants finds DisplayText at any depth.
            Dim doc As XDocument = ParseXml(GetStrFromBuffer(oEntity.GetXDataForApplication(EnvXDataAppName)))
            If doc Is Nothing Then Return Nothing
            Return doc.Descendants("DisplayText").FirstOrDefault()
        End Function

        Private Function EnvTextXml(ByVal oText As DBText) As XElement
            ' The root element is returned whatever its name.
            Dim doc As XDocument = ParseXml(GetStrFromBuffer(oText.GetXDataForApplication("HyDrawEnvText")))
            If doc Is Nothing Then Return Nothing
            Return doc.Root
        End Function

#End Region

#Region "Balloons"

        Public Sub DrawBalloon(ByVal SymbolID As ObjectId, ByVal BalloonType As Settings.EnumBalloonType)
            ' Symbol balloons go around the ITEM# attribute; the envelope form below uses the text
            ' listed under "ItemID".
            DrawBalloonAround(SymbolID, ItemIDTag, BalloonType)
        End Sub

        Public Sub DrawEnvelopeBalloon(ByVal SymbolID As ObjectId, ByVal BalloonType As Settings.EnumBalloonType)
            DrawBalloonAround(SymbolID, "ItemID", BalloonType)
        End Sub

        Public Sub DrawAccssryBalloon(ByVal SymbolID As ObjectId, ByVal NameID As String, ByVal BalloonType As Settings.EnumBalloonType, Optional ByVal IsRotated As Boolean = False)
            ' The accessory's NameID is the tag: an attribute with that tag, or on an envelope a
            ' DisplayText entry of that name.
            DrawBalloonAround(SymbolID, NameID, BalloonType)
        End Sub

        Public Sub DrawAccssryBalloonForSubsystemChild(ByVal SymbolID As ObjectId, ByVal NameID As String, ByVal BalloonType As Settings.EnumBalloonType)
            ' Same call as for a top-level symbol; the balloon goes into the symbol's owner, so a
            ' child's balloon lands in its block definition.
            DrawBalloonAround(SymbolID, NameID, BalloonType)
        End Sub

        Public Sub DrawEnvelopeAccssryBalloon(ByVal SymbolID As ObjectId, ByVal NameID As String, ByVal BalloonType As Settings.EnumBalloonType)
            DrawBalloonAround(SymbolID, NameID, BalloonType)
        End Sub

        Public Sub DrawEnvelopeAccssryBalloonForChild(ByVal SymbolID As ObjectId, ByVal NameID As String, ByVal BalloonType As Settings.EnumBalloonType)
            DrawBalloonAround(SymbolID, NameID, BalloonType)
        End Sub

        ''' <summary>
        ''' Draws the symbol's item-ID balloon again in the drawing's balloon type.
        ''' </summary>
        Public Sub ReDrawSymbolsBalloons(ByVal SymbolID As ObjectId)
            ' The type comes from the drawing's settings as CUtility.ReadData returns them, not
            ' from the symbol's stored BalloonType.
            Dim BalloonType As Settings.EnumBalloonType = CUtility.ReadData(acDocument).BalloonType
            ' Only the item-ID balloon is redrawn; accessory balloons are left as they are.
            If IsEnvelope(SymbolID) Then
                DrawEnvelopeBalloon(SymbolID, BalloonType)
            Else
                DrawBalloon(SymbolID, BalloonType)
            End If
        End Sub

        ''' <summary>
        ''' A balloon's "HyDrawBalloon" XData: XML naming the handle (decimal text) of its symbol
        ''' (SymbolID), the text it is drawn around (Tag) and its shape (BalloonType, the number), short
        ''' enough for one binary chunk.
        ''' </summary>
        Private Shared Function BalloonXData(ByVal SymbolHandle As String, ByVal Tag As String, ByVal BalloonType As Settings.EnumBalloonType) As ResultBuffer
            ' The tag is stored upper-cased to match the key DrawBalloonAround builds; the balloon
            ' type is stored as the enum's number.
            Dim x As New XElement("Balloon", New XElement("SymbolID", SymbolHandle), New XElement("Tag", Tag.ToUpperInvariant), New XElement("BalloonType", CInt(BalloonType)))
            Return GetBufferFromString(x.ToString(SaveOptions.DisableFormatting), "HyDrawBalloon")
        End Function

        Private Shared Function BalloonXml(ByVal oEntity As Entity) As XElement
            Dim s As String = GetStrFromBuffer(oEntity.GetXDataForApplication("HyDrawBalloon"))
            ' An entity without this XData gives Nothing before any parse, and malformed XML gives
            ' Nothing too, so an unrelated entity is simply not a balloon.
            If s = "" Then Return Nothing
            Try
                Return XElement.Parse(s)
            Catch ex As System.Xml.XmlException
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The balloon's symbol handle and tag as "handle|TAG", or empty where the entity is no balloon.
        ''' </summary>
        Private Shared Function BalloonKey(ByVal oEntity As Entity) As String
            Dim x As XElement = BalloonXml(oEntity)
            ' E.g. a balloon drawn for the symbol whose handle Value is 1234 around ITEM# gives
            ' "1234|ITEM#", the key DrawBalloonAround compares against.
            Return If(x Is Nothing, String.Empty, CStr(x.Element("SymbolID")) & "|" & CStr(x.Element("Tag")))
        End Function

        Private Shared Function BalloonTypeOf(ByVal oBalloon As Entity) As Settings.EnumBalloonType
            ' Meant for entities whose BalloonKey has matched; the stored number is cast back to
            ' the enum.
            Return CInt(BalloonXml(oBalloon).Element("BalloonType"))
        End Function

        ''' <summary>
        ''' Replaces the balloon around one ID text of a symbol (its attribute, or an envelope's
        ''' display text): a circle, or a closed outline for the other shapes, in the space of the
        ''' symbol, tagged with "HyDrawBalloon" XData naming the symbol's handle and the text. No
        ''' balloon is drawn for an empty ID or the type kNone.
        ''' </summary>
        Private Sub DrawBalloonAround(ByVal SymbolID As ObjectId, ByVal Tag As String, ByVal BalloonType As Settings.EnumBalloonType)
            ' Erasing the old balloon and drawing the new one share one transaction, so a failure
            ' before Commit leaves the old balloon in place.
            Using tr As Transaction = acDocument.Database.TransactionManager.StartTransaction()
                Dim sym As Entity = tr.GetObject(SymbolID, OpenMode.ForRead)
                ' Matches BalloonKey's "handle|TAG" form, so one symbol can carry a separate
                ' balloon per tag.
                Dim key As String = sym.Handle.Value.ToString & "|" & Tag.ToUpperInvariant
                ' Model space for a top-level symbol, the block definition for a sub-system child;
                ' opened ForWrite to erase and append.
                Dim space As BlockTableRecord = tr.GetObject(sym.OwnerId, OpenMode.ForWrite)
                ' Every entity in the space is checked, so every balloon of this symbol and tag is
                ' erased; this also runs when no new balloon follows (kNone or an empty ID), which
                ' just removes it.
                For Each id As ObjectId In space
                    Dim old As Entity = tr.GetObject(id, OpenMode.ForRead)
                    If BalloonKey(old) = key Then old.UpgradeOpen() : old.Erase()
                Next
                Dim text As DBText = Nothing
                If IsEnvelope(sym) Then
                    Dim dt As XElement = EnvDisplayTextElement(sym)
                    Dim a As XAttribute = If(dt Is Nothing, Nothing, dt.Attribute(Tag))
                    ' The Tag is looked up as a DisplayText name ("ItemID" or an accessory
                    ' NameID); a handle leading to something other than a DBText gives no text.
                    If a IsNot Nothing AndAlso a.Value <> "" Then text = TryCast(acDocument.Database.GetObjectId(False, New Handle(CLng(a.Value)), 0).GetObject(OpenMode.ForRead), DBText)
                Else
                    ' AttributeReference derives from DBText, so the attribute serves as the text
                    ' directly.
                    text = FindAttribute(sym, Tag)
                End If
                If text IsNot Nothing AndAlso text.TextString <> "" AndAlso BalloonType <> Settings.EnumBalloonType.kNone Then
                    ' A height of zero or less falls back to 2.5 drawing units.
                    Dim h As Double = If(text.Height > 0, text.Height, 2.5)
                    ' About 0.6 of the height per character, at least one height: "A12" at height
                    ' 2.5 gives 3 × 2.5 × 0.6 = 4.5.
                    Dim w As Double = Math.Max(text.TextString.Length * h * 0.6, h)
                    ' Takes the text position as its lower left; with position (10, 20) in that
                    ' example the centre is (12.25, 21.25).
                    Dim c As New Point3d(text.Position.X + w / 2, text.Position.Y + h / 2, 0)
                    Dim outline As Entity
                    If BalloonType = Settings.EnumBalloonType.kCircle Then
                        ' Radius is 0.75 of the larger side, 0.75 × 4.5 = 3.375 in that example.
                        outline = New Circle(c, Vector3d.ZAxis, Math.Max(w, h) * 0.75)
                    Else
                        Dim pl As New Polyline
                        ' Half-width adds half a height of margin on each side and half-height is
                        ' a full height: 4.5 / 2 + 1.25 = 3.5 and 2.5 in the example.
                        Dim hw As Double = w / 2 + h * 0.5, hh As Double = h
                        Dim pts As Point2d()
                        If BalloonType = Settings.EnumBalloonType.kHexagon Then
                            ' Six vertices on a circle of radius hw, 60 degrees apart starting on
                            ' +X, so the hexagon's height does not use hh.
                            pts = Enumerable.Range(0, 6).Select(Function(i) New Point2d(c.X + hw * Math.Cos(i * Math.PI / 3), c.Y + hw * Math.Sin(i * Math.PI / 3))).ToArray()
                        Else
                            ' Corners run counter-clockwise from the lower left.
                            pts = {New Point2d(c.X - hw, c.Y - hh), New Point2d(c.X + hw, c.Y - hh), New Point2d(c.X + hw, c.Y + hh), New Point2d(c.X - hw, c.Y + hh)}
                        End If
                        ' Bulge 1 makes each curved side a half circle, giving an oval with round
                        ' ends; 0.2 gives shallow arcs for the rounded rectangle; other shapes
                        ' stay straight.
                        Dim bulge As Double = If(BalloonType = Settings.EnumBalloonType.kOval, 1, If(BalloonType = Settings.EnumBalloonType.kRoundedRectangle, 0.2, 0))
                        For i As Integer = 0 To pts.Length - 1
                            ' Only vertices 1 and 3 of a four-point outline get the bulge, whose
                            ' segments are the right and left sides; with the points
                            ' counter-clockwise the arcs bow outward. Hexagon sides stay straight.
                            pl.AddVertexAt(i, pts(i), If(pts.Length = 4 AndAlso i Mod 2 = 1, bulge, 0), 0, 0)
                        Next
                        pl.Closed = True
                        outline = pl
                    End If
                    ' The balloon shares the text's layer.
                    outline.Layer = text.Layer
                    space.AppendEntity(outline)
                    tr.AddNewlyCreatedDBObject(outline, True)
                    ' Tags the outline with the symbol handle and tag, which is what lets a later
                    ' call find and replace it.
                    AddXDataToEntity(acDocument, tr, outline, BalloonXData(sym.Handle.Value.ToString, Tag, BalloonType), "HyDrawBalloon")
                End If
                tr.Commit()
            End Using
        End Sub

#End Region

#Region "Storage"

        ''' <summary>
        ''' Stores the buffer as the Xrecord of the symbol's extension dictionary ("VESTHyDrawEnv"
        ''' for an envelope, else "VESTHyDraw"), replacing the one there.
        ''' </summary>
        Public Shared Sub AddXRecordData(ByVal acTrans As Transaction, ByVal acEntity As Entity, ByVal BufferIn As ResultBuffer)
            ' An entity without an extension dictionary gets one first, which needs it open for
            ' write.
            If acEntity.ExtensionDictionary.IsNull Then
                acEntity.UpgradeOpen()
                acEntity.CreateExtensionDictionary()
            End If
            ' The same test as IsEnvelope, written inline because this method is Shared.
            Dim key As String = If(TypeOf acEntity Is Polyline AndAlso acEntity.GetXDataForApplication(EnvXDataAppName) IsNot Nothing, EnvXDataAppName, XDataAppName)
            Dim dict As DBDictionary = acTrans.GetObject(acEntity.ExtensionDictionary, OpenMode.ForWrite)
            ' The record is overwritten in place when present, else created and added to the
            ' transaction; nothing is merged, so the buffer must hold the whole XML.
            If dict.Contains(key) Then
                CType(acTrans.GetObject(dict.GetAt(key), OpenMode.ForWrite), Xrecord).Data = BufferIn
            Else
                Dim rec As New Xrecord
                rec.Data = BufferIn
                dict.SetAt(key, rec)
                acTrans.AddNewlyCreatedDBObject(rec, True)
            End If
        End Sub

        ''' <summary>
        ''' Registers the application and sets its XData on the entity.
        ''' </summary>
        Public Shared Sub AddXDataToEntity(ByVal acDoc As Document, ByVal acTrans As Transaction, ByVal acEntity As Entity, ByVal XData As ResultBuffer, ByVal AppName As String)
            ' The name must be in the RegApp table before XData using it can be set; it is added
            ' only when missing.
            Dim rat As RegAppTable = acTrans.GetObject(acEntity.Database.RegAppTableId, OpenMode.ForRead)
            If Not rat.Has(AppName) Then
                rat.UpgradeOpen()
                Dim rec As New RegAppTableRecord
                rec.Name = AppName
                rat.Add(rec)
                acTrans.AddNewlyCreatedDBObject(rec, True)
            End If
            acEntity.UpgradeOpen()
            ' XData whose first value names AppName replaces that application's data and leaves
            ' other applications' XData on the entity.
            acEntity.XData = XData
        End Sub

        ''' <summary>
        ''' The application name followed by the text's UTF-8 bytes in binary chunks of 127 bytes.
        ''' </summary>
        Public Shared Function GetBufferFromString(ByVal Str As String, ByVal AppName As String) As ResultBuffer
            ' The first value names the application, then the chunks follow: 300 bytes give chunks
            ' of 127, 127 and 46, and an empty string gives the name alone.
            Dim rb As New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, AppName))
            ' The split counts UTF-8 bytes, so a multibyte character can be cut across two chunks;
            ' GetStrFromBuffer decodes only after joining them, which keeps it whole.
            Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(Str)
            For i As Integer = 0 To bytes.Length - 1 Step 127
                rb.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, bytes.Skip(i).Take(127).ToArray()))
            Next
            Return rb
        End Function

        ''' <summary>
        ''' The text of all binary chunks of the buffer joined, or empty.
        ''' </summary>
        Public Shared Function GetStrFromBuffer(ByVal rb As ResultBuffer) As String
            ' Nothing gives empty text, which ParseXml then turns into Nothing.
            If rb Is Nothing Then Return String.Empty
            Dim bytes As New List(Of Byte)
            For Each tv As TypedValue In rb
                ' Both the XData and the plain Xrecord binary codes are gathered, so one reader
                ' serves both kinds of buffer; the application name and other values are skipped.
                If tv.TypeCode = DxfCode.ExtendedDataBinaryChunk OrElse tv.TypeCode = DxfCode.BinaryChunk Then bytes.AddRange(CType(tv.Value, Byte()))
            Next
            Return System.Text.Encoding.UTF8.GetString(bytes.ToArray())
        End Function

        ''' <summary>
        ''' Nothing when the entity has no extension dictionary, no record under its key, or text
        ''' that is not XML; callers take Nothing as no component data. GetObject here needs an open
        ''' transaction.
        ''' </summary>
        Private Function ReadComponentXml(ByVal oEntity As Entity) As XDocument
            If oEntity.ExtensionDictionary.IsNull Then Return Nothing
            Dim dict As DBDictionary = oEntity.ExtensionDictionary.GetObject(OpenMode.ForRead)
            Dim key As String = If(IsEnvelope(oEntity), EnvXDataAppName, XDataAppName)
            If Not dict.Contains(key) Then Return Nothing
            Return ParseXml(GetStrFromBuffer(CType(dict.GetAt(key).GetObject(OpenMode.ForRead), Xrecord).Data))
        End Function

        ''' <summary>
        ''' Writes the component XML in a transaction of its own (part of the open one, if any), so
        ''' a symbol read earlier can be written from the palette too.
        ''' </summary>
        Private Sub SaveComponentXml(ByVal oEntity As Entity, ByVal doc As XDocument)
            Using tr As Transaction = acDocument.Database.TransactionManager.StartTransaction()
                ' The buffer starts with the envelope or symbol application name even though it
                ' goes into an Xrecord; GetStrFromBuffer skips it on reading.
                AddXRecordData(tr, oEntity, GetBufferFromString(doc.ToString(SaveOptions.DisableFormatting), If(IsEnvelope(oEntity), EnvXDataAppName, XDataAppName)))
                tr.Commit()
            End Using
        End Sub

        Private Shared Function ParseXml(ByVal Text As String) As XDocument
            ' Blank text gives Nothing without a parse attempt.
            If Text.Trim = "" Then Return Nothing
            Try
                Return XDocument.Parse(Text)
            Catch ex As System.Xml.XmlException
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' A property of the short XML in the symbol's XData, or empty.
        ''' </summary>
        Private Function GetXDataProperty(ByVal oEntity As Entity, ByVal InternalName As String) As String
            ' Properties are searched at any depth of the short XML and the first with the name
            ' wins; a match without a Value attribute gives Nothing rather than empty.
            Dim doc As XDocument = ParseXml(GetStrFromBuffer(oEntity.GetXDataForApplication(XDataAppName)))
            If doc Is Nothing Then Return String.Empty
            Dim p As XElement = doc.Descendants("Property").FirstOrDefault(Function(x) CStr(x.Attribute("InternalName")) = InternalName)
            Return If(p Is Nothing, String.Empty, CStr(p.Attribute("Value")))
        End Function

        Private Function GetInternalProperty(ByVal oEntity As Entity, ByVal InternalName As String) As String
            ' Reads the whole InternalProperties set to return one value; envelopes' ComponentType
            ' and ComponentGroup come through here.
            Dim doc As XDocument = ReadComponentXml(oEntity)
            If doc Is Nothing Then Return String.Empty
            Dim p As HyDrawSystem.PropertySpec = ReadProperties(doc, "InternalProperties")(InternalName)
            Return If(p Is Nothing, String.Empty, p.Value)
        End Function

        Private Shared Function ReadProperties(ByVal doc As XDocument, ByVal SetName As String) As HyDrawSystem.Properties
            Dim props As New HyDrawSystem.Properties
            ' A missing document or set gives an empty collection, never Nothing.
            If doc Is Nothing Then Return props
            Dim el As XElement = doc.Root.Element(SetName)
            If el IsNot Nothing Then
                ' Properties are added in document order.
                For Each x As XElement In el.Elements("Property")
                    Dim p As HyDrawSystem.PropertySpec = ReadProperty(x), Flag As Boolean
                    ' An internal flag (IncludedinPartsList, ...) is read as the Boolean that its callers test.
                    If SetName = "InternalProperties" AndAlso Boolean.TryParse(p.Value, Flag) Then p.Value = Flag
                    props.AddProperty(p)
                Next
            End If
            Return props
        End Function

        Private Shared Function ReadProperty(ByVal x As XElement) As HyDrawSystem.PropertySpec
            Dim p As New HyDrawSystem.PropertySpec(CStr(x.Attribute("InternalName")), CStr(x.Attribute("DisplayName")), If(CStr(x.Attribute("Value")), ""))
            Dim n As Integer
            ' DataType, SortKey and UnitCategory are set only when they parse as integers, so
            ' missing or bad ones keep the PropertySpec defaults.
            If Integer.TryParse(CStr(x.Attribute("DataType")), n) Then p.Datatype = n
            If Integer.TryParse(CStr(x.Attribute("SortKey")), n) Then p.SortKey = n
            If Integer.TryParse(CStr(x.Attribute("UnitCategory")), n) Then p.UnitCategory = n
            p.Displayable = CStr(x.Attribute("DisplayInDrawing")) = "True"
            ' Keeps the value as read beside any later change to Value.
            p.InitalValue = p.Value
            Return p
        End Function

        Private Shared Function PropertyElement(ByVal p As HyDrawSystem.PropertySpec) As XElement
            ' Writes the attribute names ReadProperty reads; a Nothing value is written as empty.
            Return New XElement("Property", New XAttribute("InternalName", p.InternalName), New XAttribute("DisplayName", p.Name),
                                New XAttribute("Value", If(CStr(p.Value), "")), New XAttribute("SortKey", p.SortKey), New XAttribute("DataType", CInt(p.Datatype)),
                                New XAttribute("UnitCategory", p.UnitCategory), New XAttribute("DisplayInDrawing", p.Displayable))
        End Function

        Private Shared Function ReadAccessories(ByVal doc As XDocument) As HyDrawSystem.Accessories
            Dim accs As New HyDrawSystem.Accessories
            If doc Is Nothing Then Return accs
            ' Reads from every Accessories element under the root, in document order.
            For Each x As XElement In doc.Root.Elements("Accessories").Elements("Accessory")
                Dim acc As New HyDrawSystem.Accessory
                acc.NameID = CStr(x.Attribute("NameID"))
                acc.ComponentType = If(CStr(x.Attribute("ComponentType")), "")
                acc.ComponentCode = If(CStr(x.Attribute("ComponentCode")), "")
                ' A missing ItemID becomes empty and a missing Quantity defaults to "1".
                acc.ItemID.Value = If(CStr(x.Attribute("ItemID")), "")
                acc.Quantity.Value = If(CStr(x.Attribute("Quantity")), "1")
                acc.ShowItemID = CStr(x.Attribute("ShowItemID")) <> "false"
                Dim md As New HyDrawSystem.ModelData
                For Each p As XElement In x.Elements("ModelData").Elements("Property")
                    md.AddProperty(ReadProperty(p))
                Next
                acc.ModelData = md
                accs.Add(acc)
            Next
            Return accs
        End Function

        Private Shared Sub SetXmlProperty(ByVal doc As XDocument, ByVal SetName As String, ByVal InternalName As String, ByVal Value As String)
            ' The set element is created when absent.
            If doc.Root.Element(SetName) Is Nothing Then doc.Root.Add(New XElement(SetName))
            Dim p As XElement = doc.Root.Element(SetName).Elements("Property").FirstOrDefault(Function(x) CStr(x.Attribute("InternalName")) = InternalName)
            ' A new property gets its internal name also as display name and default PropertySpec
            ' fields; an existing one only has Value changed, keeping its other attributes.
            If p Is Nothing Then
                doc.Root.Element(SetName).Add(PropertyElement(New HyDrawSystem.PropertySpec(InternalName, InternalName, Value)))
            Else
                p.SetAttributeValue("Value", Value)
            End If
        End Sub

        ''' <summary>
        ''' The accessory is found by NameID, or by position when Index is given and no NameID matches.
        ''' </summary>
        Private Sub SetAccessoryItemIDInXml(ByVal oEntity As Entity, ByVal NameID As String, ByVal ItemID As String, ByVal Index As Integer)
            Dim doc As XDocument = ReadComponentXml(oEntity)
            If doc Is Nothing Then Exit Sub
            Dim all As List(Of XElement) = doc.Root.Elements("Accessories").Elements("Accessory").ToList()
            ' A name match wins over position: with accessories A and B, NameID "B" and Index 0
            ' update B; NameID "X" and Index 0 update A; an Index of -1 or out of range with no
            ' name match changes nothing.
            Dim acc As XElement = all.FirstOrDefault(Function(x) CStr(x.Attribute("NameID")) = NameID)
            If acc Is Nothing AndAlso Index >= 0 AndAlso Index < all.Count Then acc = all(Index)
            If acc Is Nothing Then Exit Sub
            acc.SetAttributeValue("ItemID", ItemID)
            ' Saved only when an accessory was found.
            SaveComponentXml(oEntity, doc)
        End Sub

        ''' <summary>
        ''' Tags compare upper-cased; attributes are opened ForRead through ObjectId.GetObject, so a
        ''' transaction must be open and callers upgrade before writing.
        ''' </summary>
        Private Shared Function FindAttribute(ByVal oEntity As Entity, ByVal Tag As String) As AttributeReference
            Dim br As BlockReference = TryCast(oEntity, BlockReference)
            If br Is Nothing Then Return Nothing
            For Each id As ObjectId In br.AttributeCollection
                Dim att As AttributeReference = id.GetObject(OpenMode.ForRead)
                If att.Tag.ToUpperInvariant = Tag.ToUpperInvariant Then Return att
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Sets the text of the symbol's attribute with this tag, adding one below the symbol's
        ''' extents (each further one a line lower) when there is none.
        ''' </summary>
        Private Sub SetAttribute(ByVal oEntity As Entity, ByVal Tag As String, ByVal Value As String, ByVal TextHeight As Double?, ByVal Visible As Boolean)
            Dim br As BlockReference = TryCast(oEntity, BlockReference)
            ' Entities that are not block references are left unchanged.
            If br Is Nothing Then Exit Sub
            Dim att As AttributeReference = FindAttribute(br, Tag)
            If att Is Nothing Then
                ' TextHeight Nothing gives a new attribute the drawing's ItemIDTextSize.
                Dim h As Double = If(TextHeight, CUtility.ReadData(acDocument).ItemIDTextSize)
                Dim ext As Extents3d = br.GeometricExtents
                ' Placed 0.5 right of and below the block's extents, one and a half heights lower
                ' per attribute already there: max X 10, min Y 0, height 2 and one attribute give
                ' (10.5, -3.5).
                att = New AttributeReference(New Point3d(ext.MaxPoint.X + 0.5, ext.MinPoint.Y - 0.5 - br.AttributeCollection.Count * h * 1.5, 0), Value, Tag, acDocument.Database.Textstyle)
                att.Height = h
                ' The block is upgraded before appending, and the new attribute is registered with
                ' the top transaction, so this must run inside one, as the Write callers do.
                br.UpgradeOpen()
                br.AttributeCollection.AppendAttribute(att)
                acDocument.Database.TransactionManager.TopTransaction.AddNewlyCreatedDBObject(att, True)
            Else
                att.UpgradeOpen()
                att.TextString = Value
                ' An existing attribute keeps its height when TextHeight is Nothing.
                If TextHeight.HasValue Then att.Height = TextHeight.Value
            End If
            ' Visibility is set for new and existing attributes alike.
            att.Invisible = Not Visible
        End Sub

        Private Function Read(Of T)(ByVal SymbolID As ObjectId, ByVal Reader As Func(Of Entity, T)) As T
            ' A null id returns the default of T: False for Boolean, Nothing for String.
            If SymbolID.IsNull Then Return Nothing
            Using tr As Transaction = acDocument.Database.TransactionManager.StartTransaction()
                ' The True argument opens erased objects too, so a reader may be handed an erased
                ' entity.
                Dim result As T = Reader(CType(tr.GetObject(SymbolID, OpenMode.ForRead, True), Entity))
                ' Committed though read-only; nested under an open transaction it ends as part of
                ' that one.
                tr.Commit()
                Return result
            End Using
        End Function

        Private Sub Write(ByVal SymbolID As ObjectId, ByVal Writer As Action(Of Entity, Transaction))
            ' A null id does nothing; the writer receives the transaction so it can add new
            ' objects to it.
            If SymbolID.IsNull Then Exit Sub
            Using tr As Transaction = acDocument.Database.TransactionManager.StartTransaction()
                ' Opened ForWrite without opening erased objects; an exception before Commit
                ' aborts everything the writer did.
                Writer(CType(tr.GetObject(SymbolID, OpenMode.ForWrite), Entity), tr)
                tr.Commit()
            End Using
        End Sub

#End Region

    End Class

End Namespace
