' Answers what the common commands and the design notes ask of a symbol, an envelope or a port.
' Symbol kinds come from component type strings or XData, and property sets are read from and
' written back to the component XML. Envelope display texts are new DBText entities whose handles
' are stored as decimal text and later parsed back with CLng. A symbol's balloons are found by
' scanning every entity of its owner block for a balloon key that starts with the symbol's decimal
' handle followed by "|". Several methods take the database's TopTransaction or call GetObject
' directly, so they need an open transaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD2021_Utility

Namespace Global.HyDrawCAD_InsertSymbol

    ''' <summary>
    ''' What the common commands (007) and the design notes (010) ask of a symbol: its kind, its
    ''' property sets and display texts, the balloons drawn around its IDs (entities of its space
    ''' whose "HyDrawBalloon" XData names the symbol and the text), the envelope a port lies on and
    ''' its design note.
    ''' </summary>
    Partial Public Class SymbolProperty

        ''' <summary>
        ''' The XData application name that both ReadDesignNote and SaveDesignNote use, so a note
        ''' written by one is found by the other.
        ''' </summary>
        Private Const DesignNoteAppName As String = "VESTHyDrawDesignNote"

#Region "Kinds of symbol"

        Public Function ISPump(ByVal oEntity As Entity) As Boolean
            ' This is a case-insensitive substring test, so any component type that contains PUMP
            ' counts as a pump, for example "GEARPUMP".
            Return GetComponentType(oEntity).ToUpperInvariant.Contains("PUMP")
        End Function

        Public Function IsHose(ByVal oEntity As Entity) As Boolean
            ' The whole group name must match after uppercasing, so "Hoses" and "hoses" count as
            ' hoses but "Hose" does not.
            Return GetComponentTypeGroup(oEntity).ToUpperInvariant = "HOSES"
        End Function

        Public Function IsHyDrawJumpingReference(ByVal oEntity As Entity) As Boolean
            Return GetComponentType(oEntity).ToUpperInvariant = "JUMPINGREFERENCE"
        End Function

        ''' <summary>
        ''' An orifice disc: its "OrificeDisk" XData holds the real 1.
        ''' </summary>
        Public Function ISOrificeDisc(ByVal oEntity As Entity) As Boolean
            Dim rb As ResultBuffer = oEntity.GetXDataForApplication("OrificeDisk")
            ' Any real value in the XData may carry the flag, and values of other type codes are
            ' ignored. The comparison is exact, so 1.5 does not count, and an entity without this
            ' XData gives False.
            Return rb IsNot Nothing AndAlso rb.AsArray.Any(Function(tv) tv.TypeCode = DxfCode.ExtendedDataReal AndAlso CDbl(tv.Value) = 1)
        End Function

        Public Function ISOrificeDisc(ByVal SymbolID As ObjectId) As Boolean
            ' The lambda's parameter is an Entity, so the call resolves to the entity overload
            ' rather than back to this one.
            Return Read(SymbolID, Function(e) ISOrificeDisc(e))
        End Function

#End Region

#Region "Property sets and display texts"

        Public Function ReadSymbolProperties(ByVal oEntity As Entity, ByVal SetName As String) As HyDrawSystem.Properties
            Return ReadProperties(ReadComponentXml(oEntity), SetName)
        End Function

        ''' <summary>
        ''' Replaces the property set of the symbol's component XML.
        ''' </summary>
        Public Sub SaveSymbolProperties(ByVal oEntity As Entity, ByVal oProps As HyDrawSystem.Properties, ByVal SetName As String)
            Dim doc As XDocument = ReadComponentXml(oEntity)
            ' When the symbol has no component XML, nothing is saved and no error is raised.
            If doc Is Nothing Then Exit Sub
            ' Every existing element of that name is removed first, so only one set is left after
            ' saving. When none exists, the new set is simply appended.
            doc.Root.Elements(SetName).Remove()
            Dim el As New XElement(SetName)
            ' Properties are written in the order of oProps. A count of zero still replaces the
            ' old set with an empty element.
            For j As Integer = 0 To oProps.PropertyCount - 1
                el.Add(PropertyElement(oProps.Item(j)))
            Next
            doc.Root.Add(el)
            SaveComponentXml(oEntity, doc)
        End Sub

        ''' <summary>
        ''' Shows the value in the symbol's attribute for that property, where it has one (True then).
        ''' </summary>
        Public Function UpdateEntityDisplayText(ByVal acTrans As Transaction, ByVal oEntity As Entity, ByVal DisplayName As String, ByVal InternalName As String, ByVal Value As String) As Boolean
            Dim att As AttributeReference = FindAttribute(oEntity, InternalName)
            ' Returns False when no attribute has that tag, so the caller can tell that nothing
            ' was shown.
            If att Is Nothing Then Return False
            ' UpgradeOpen switches the attribute to write so that its TextString can be set.
            att.UpgradeOpen()
            att.TextString = Value
            Return True
        End Function

        ''' <summary>
        ''' Adds the text that shows an envelope property below the envelope's other texts, and
        ''' returns its handle (decimal text).
        ''' </summary>
        Public Function AddEnvelopeOtherDisplayText(ByVal acTrans As Transaction, ByVal oEnvelope As Polyline, ByVal oProp As HyDrawSystem.PropertySpec, ByVal TextSize As Double) As String
            Dim ext As Extents3d = oEnvelope.GeometricExtents
            ' Count is read before the new handle is recorded, so each caller must record the
            ' returned handle, as AddEnvelopeAccessoryItemIDText does. Otherwise the next text
            ' lands in the same place.
            Dim Count As Integer = GetEnvDisplayTextHandles(oEnvelope).Count
            Dim oText As New DBText
            oText.SetDatabaseDefaults(acDocument.Database)
            oText.Height = TextSize
            ' Each text sits one line below the last, at 1.5 text heights per line. With TextSize
            ' 2.5 and two recorded texts, y = minY − 3 × 2.5 × 1.5 = minY − 11.25, left-aligned
            ' with the envelope's extents.
            oText.Position = New Point3d(ext.MinPoint.X, ext.MinPoint.Y - (Count + 1) * TextSize * 1.5, 0)
            oText.TextString = If(oProp.Value, "")
            ' The text is appended to the block that owns the envelope, so it lives in the same
            ' space as the envelope.
            Dim space As BlockTableRecord = acTrans.GetObject(oEnvelope.OwnerId, OpenMode.ForWrite)
            space.AppendEntity(oText)
            acTrans.AddNewlyCreatedDBObject(oText, True)
            ' The text's XData names the envelope by its decimal handle, which links the text back
            ' to its envelope.
            AddEnvXdataToDisplayText(acDocument, acTrans, oText, oEnvelope.Handle.Value.ToString)
            ' The handle is returned in decimal, the same form that GetEnvDisplayTextHandle gives
            ' back and that New Handle(CLng(...)) parses.
            Return oText.Handle.Value.ToString
        End Function

        ''' <summary>
        ''' The handle of the envelope's display text for this property (any case), or empty.
        ''' </summary>
        Public Function GetEnvDisplayTextHandle(ByVal oEntity As Entity, ByVal InternalName As String) As String
            Dim dt As XElement = EnvDisplayTextElement(oEntity)
            If dt Is Nothing Then Return String.Empty
            ' Each attribute of the display-text element is named after a property and holds a
            ' handle as its value. The match ignores case, and the first match wins.
            Dim a As XAttribute = dt.Attributes.FirstOrDefault(Function(x) String.Equals(x.Name.LocalName, InternalName, StringComparison.OrdinalIgnoreCase))
            Return If(a Is Nothing, String.Empty, a.Value)
        End Function

        ''' <summary>
        ''' Lists the envelope's display texts, or the symbol's attributes that show a property of its
        ''' model or design data (shown where the attribute is), as its display properties (the
        ''' "DisplayProperty" Xrecord, as a connection line keeps them), each shown or not, with the
        ''' application and component type they were read for.
        ''' </summary>
        Public Sub SaveDisplayProperties(ByVal oEntity As Entity, ByVal AppName As String, ByVal AppID As Integer, ByVal ComponentType As String, ByVal Visible As Integer)
            ' The root records the application, its ID and the component type. A name passed as
            ' Nothing is stored as an empty string.
            Dim root As New XElement("DisplayProperties", New XAttribute("Application", If(AppName, "")), New XAttribute("ApplicationID", AppID), New XAttribute("ComponentType", If(ComponentType, "")))
            Dim br As BlockReference = TryCast(oEntity, BlockReference)
            ' An entity that is not a block reference is handled as an envelope. Each of its
            ' display texts becomes an entry whose DisplayName is its internal name, and all
            ' entries share the flag Visible <> 0.
            If br Is Nothing Then
                Dim dt As XElement = EnvDisplayTextElement(oEntity)
                ' Without a display-text list nothing is written, and any existing DisplayProperty
                ' record is left as it was.
                If dt Is Nothing Then Exit Sub
                For Each a As XAttribute In dt.Attributes
                    root.Add(New XElement("DisplayProperty", New XAttribute("InternalName", a.Name.LocalName), New XAttribute("DisplayName", a.Name.LocalName), New XAttribute("Visible", Visible <> 0)))
                Next
            Else
                Dim doc As XDocument = ReadComponentXml(br)
                If doc Is Nothing Then Exit Sub
                ' Property elements are gathered from both the ModelData and the DesignData sets
                ' of the component XML.
                Dim Props As List(Of XElement) = doc.Root.Elements().Where(Function(x) x.Name = "ModelData" OrElse x.Name = "DesignData").Elements("Property").ToList()
                For Each id As ObjectId In br.AttributeCollection
                    Dim att As AttributeReference = id.GetObject(OpenMode.ForRead)
                    ' An attribute's tag is matched to a property's InternalName without regard to
                    ' case. Attributes with no matching property are skipped, and when a name is
                    ' found in both sets, the first one in document order is used.
                    Dim p As XElement = Props.FirstOrDefault(Function(x) String.Equals(CStr(x.Attribute("InternalName")), att.Tag, StringComparison.OrdinalIgnoreCase))
                    ' An entry is visible only when the flag is nonzero and the attribute itself
                    ' is shown. For example, Visible = 1 with a hidden attribute stores False.
                    If p IsNot Nothing Then root.Add(New XElement("DisplayProperty", New XAttribute("InternalName", CStr(p.Attribute("InternalName"))), New XAttribute("DisplayName", CStr(p.Attribute("DisplayName"))), New XAttribute("Visible", Visible <> 0 AndAlso Not att.Invisible)))
                Next
            End If
            ' The TopTransaction must exist here; the id.GetObject calls above also depend on an
            ' open transaction.
            Dim tr As Transaction = acDocument.Database.TransactionManager.TopTransaction
            Dim rec As New Xrecord
            rec.Data = GetBufferFromString(root.ToString(SaveOptions.DisableFormatting), "DisplayProperty")
            ' UpgradeOpen comes first because an extension dictionary can only be created while
            ' the entity is open for write.
            If oEntity.ExtensionDictionary.IsNull Then oEntity.UpgradeOpen() : oEntity.CreateExtensionDictionary()
            Dim dict As DBDictionary = tr.GetObject(oEntity.ExtensionDictionary, OpenMode.ForWrite)
            ' The old record is erased before SetAt replaces the entry, so only one
            ' DisplayProperty record is kept.
            If dict.Contains("DisplayProperty") Then dict.GetAt("DisplayProperty").GetObject(OpenMode.ForWrite).Erase()
            dict.SetAt("DisplayProperty", rec)
            tr.AddNewlyCreatedDBObject(rec, True)
        End Sub

        ''' <summary>
        ''' Moves the envelope's display texts with it.
        ''' </summary>
        Public Sub RelocateEnvelopeText(ByVal oEntity As Entity, ByVal Displacement As Matrix3d, ByVal acTrans As Transaction)
            ' Handles that no longer resolve, or whose text was erased, are skipped, so a deleted
            ' text does not stop the others from moving.
            For Each TextHandle As String In GetEnvDisplayTextHandles(oEntity)
                Dim id As ObjectId = acDocument.Database.GetObjectId(False, New Handle(CLng(TextHandle)), 0)
                If id.IsNull OrElse id.IsErased Then Continue For
                CType(acTrans.GetObject(id, OpenMode.ForWrite), Entity).TransformBy(Displacement)
            Next
        End Sub

        ''' <summary>
        ''' Moves the attribute with this tag by the displacement.
        ''' </summary>
        Public Sub MoveAttributeReference(ByVal acTrans As Transaction, ByVal oBlkRef As BlockReference, ByVal Tag As String, ByVal Displacement As Matrix3d, ByVal OldPosition As Point3d)
            Dim att As AttributeReference = FindAttribute(oBlkRef, Tag)
            If att Is Nothing Then Exit Sub
            att.UpgradeOpen()
            ' TransformBy applies the whole matrix, so a rotation or scale in Displacement is
            ' applied as well as the move. When no attribute has the tag, nothing happens.
            att.TransformBy(Displacement)
        End Sub

        ''' <summary>
        ''' Marks a symbol inside a sub-system with its own handle, the SymbolID element of the XML
        ''' in its "ComponentHandleStr" XData.
        ''' </summary>
        Public Sub AddXDataToChildComponent(ByVal oEntity As Entity)
            ' The handle is stored in decimal inside a SymbolID element. Once the child's handle
            ' changes, this stored value is the former handle that
            ' UpdateChildBalloonsWithNewHandle reads as the old balloon prefix.
            AddXDataToEntity(acDocument, acDocument.Database.TransactionManager.TopTransaction, oEntity, GetBufferFromString(New XElement("SymbolID", oEntity.Handle.Value.ToString).ToString, "ComponentHandleStr"), "ComponentHandleStr")
        End Sub

#End Region

#Region "Envelope of a port"

        ''' <summary>
        ''' The envelope that the port symbol was put on (the handle in its "EnvelopeData" XData).
        ''' </summary>
        Public Function GetEnvelopeFromPort(ByVal oPort As Entity) As ObjectId
            Dim rb As ResultBuffer = oPort.GetXDataForApplication("EnvelopeData")
            If rb Is Nothing Then Return ObjectId.Null
            Dim EnvHandle As String = ""
            ' When several ASCII strings are present, the last one wins.
            For Each tv As TypedValue In rb
                If tv.TypeCode = DxfCode.ExtendedDataAsciiString Then EnvHandle = CStr(tv.Value)
            Next
            Dim n As Long
            ' An empty or non-numeric string gives Null. A decimal handle such as "1234" is looked
            ' up without creating a new id.
            If Not Long.TryParse(EnvHandle, n) Then Return ObjectId.Null
            Return acDocument.Database.GetObjectId(False, New Handle(n), 0)
        End Function

#End Region

#Region "Balloons"

        Public Sub DrawBalloon(ByVal acTrans As Transaction, ByVal oBlkRef As BlockReference, ByVal BalloonType As Settings.EnumBalloonType)
            DrawBalloon(oBlkRef.ObjectId, BalloonType)
        End Sub

        Public Sub DrawEnvelopeBalloon(ByVal acTrans As Transaction, ByVal oEnvelope As Polyline, ByVal BalloonType As Settings.EnumBalloonType)
            DrawEnvelopeBalloon(oEnvelope.ObjectId, BalloonType)
        End Sub

        Public Sub DrawAccssryBalloonForSubsystemChild(ByVal SymbolID As ObjectId, ByVal NameID As String)
            ' Accessory balloons take the drawing's AccessoryBalloonType, while the item-ID
            ' balloons below take its BalloonType.
            DrawAccssryBalloonForSubsystemChild(SymbolID, NameID, CUtility.ReadData(acDocument).AccessoryBalloonType)
        End Sub

        Public Sub DrawRotatedBalloonForSubsystemChild(ByVal SymbolID As ObjectId)
            DrawBalloon(SymbolID, CUtility.ReadData(acDocument).BalloonType)
        End Sub

        Public Sub DrawRotatedEnvelopeBalloonForChild(ByVal SymbolID As ObjectId)
            DrawEnvelopeBalloon(SymbolID, CUtility.ReadData(acDocument).BalloonType)
        End Sub

        ''' <summary>
        ''' Draws the item-ID balloon again, and the accessories' balloons when asked.
        ''' </summary>
        Public Sub ReDrawSymbolsBalloons(ByVal SymbolID As ObjectId, ByVal ItemIDBalloon As Boolean, ByVal AccessoryBalloons As Boolean)
            ' The item-ID balloon is drawn by the single-argument overload.
            If ItemIDBalloon Then ReDrawSymbolsBalloons(SymbolID)
            If Not AccessoryBalloons Then Exit Sub
            ' Tags are read inside Read so that the symbol is open while its balloons are scanned.
            ' Only accessories that already have a balloon get one drawn again.
            Dim AccessoryTags As List(Of String) = Read(SymbolID, Function(e) GetBalloonTags(e).Where(Function(t) t.StartsWith("ACCESSORYID")).ToList())
            For Each Tag As String In AccessoryTags
                DrawAccssryBalloon(SymbolID, Tag, CUtility.ReadData(acDocument).AccessoryBalloonType)
            Next
        End Sub

        ''' <summary>
        ''' Draws each balloon of the symbol again around its text, where the text now is.
        ''' </summary>
        Public Sub ReLocateSymbolsBalloons(ByVal acTrans As Transaction, ByVal oBlkRef As BlockReference)
            ' The settings are read once and then used for every tag.
            Dim oSettings As Settings = CUtility.ReadData(acDocument)
            For Each Tag As String In GetBalloonTags(oBlkRef)
                ' The ItemIDTag balloon gets the main balloon type, and every other tag gets the
                ' accessory balloon type.
                DrawBalloonAround(oBlkRef.ObjectId, Tag, If(Tag = ItemIDTag, oSettings.BalloonType, oSettings.AccessoryBalloonType))
            Next
        End Sub

        ''' <summary>
        ''' Moves the symbol's balloons by the displacement.
        ''' </summary>
        Public Sub RelocateBalloons(ByVal oEntity As Entity, ByVal Displacement As Matrix3d, ByVal acTrans As Transaction, Optional ByVal IsChild As Boolean = False)
            ' The BalloonInfo argument is filled by GetSymbolBalloonIDs and then discarded,
            ' because only the ids are needed here.
            For Each id As ObjectId In GetSymbolBalloonIDs(acTrans, oEntity.Handle, Nothing, IsChild)
                CType(acTrans.GetObject(id, OpenMode.ForWrite), Entity).TransformBy(Displacement)
            Next
        End Sub

        Public Sub DeleteAllBalloons(ByVal acTrans As Transaction, ByVal oEntity As Entity)
            For Each id As ObjectId In GetSymbolBalloonIDs(acTrans, oEntity.Handle, Nothing, False)
                acTrans.GetObject(id, OpenMode.ForWrite).Erase()
            Next
        End Sub

        ''' <summary>
        ''' The balloons of the symbol with this handle, in its space (for a sub-system's child, in
        ''' the sub-system's block). BalloonInfo gets each balloon's tag under "k" and its id.
        ''' </summary>
        Public Function GetSymbolBalloonIDs(ByVal acTrans As Transaction, ByVal SymbolHandle As Handle, ByRef BalloonInfo As Collection, ByVal IsChild As Boolean) As ObjectIdCollection
            Dim ids As New ObjectIdCollection
            ' BalloonInfo is reset even when no balloons are found, so callers never see stale
            ' entries.
            BalloonInfo = New Collection
            Dim SymbolID As ObjectId = acDocument.Database.GetObjectId(False, SymbolHandle, 0)
            If SymbolID.IsNull Then Return ids
            ' The "|" keeps handles apart: for handle 12, a key "123|ITEMID" does not start with
            ' "12|", so it is not taken.
            Dim Prefix As String = SymbolHandle.Value.ToString & "|"
            ' The symbol is opened with openErased set to True, so the space of an erased symbol
            ' can still be scanned. Every entity in the owner block is checked.
            For Each id As ObjectId In CType(acTrans.GetObject(acTrans.GetObject(SymbolID, OpenMode.ForRead, True).OwnerId, OpenMode.ForRead), BlockTableRecord)
                Dim Key As String = BalloonKey(acTrans.GetObject(id, OpenMode.ForRead))
                If Key.StartsWith(Prefix) Then
                    ids.Add(id)
                    ' The tag is what follows the prefix, and it is stored under "k" plus the id
                    ' text, the same key that GetBalloonTags looks up.
                    BalloonInfo.Add(Key.Substring(Prefix.Length), "k" & id.ToString)
                End If
            Next
            Return ids
        End Function

        ''' <summary>
        ''' Gives the balloons that a sub-system's child had under its former handle (its
        ''' "ComponentHandleStr" XData) the child's handle.
        ''' </summary>
        Public Sub UpdateChildBalloonsWithNewHandle(ByVal acTrans As Transaction, ByVal oChild As BlockReference)
            Dim rb As ResultBuffer = oChild.GetXDataForApplication("ComponentHandleStr")
            If rb Is Nothing Then Exit Sub
            ' The first SymbolID value in the child's XData, followed by "|", is the prefix its
            ' balloons were keyed with.
            Dim OldPrefix As String = XElement.Parse(GetStrFromBuffer(rb)).DescendantsAndSelf("SymbolID").First().Value & "|"
            For Each id As ObjectId In CType(acTrans.GetObject(oChild.OwnerId, OpenMode.ForRead), BlockTableRecord)
                Dim oBalloon As Entity = acTrans.GetObject(id, OpenMode.ForRead)
                Dim Key As String = BalloonKey(oBalloon)
                If Key.StartsWith(OldPrefix) Then
                    ' The balloon's XData is rewritten with the child's current handle, keeping
                    ' its tag and balloon type. For example, "40|ITEMID" becomes "57|ITEMID", and
                    ' balloons of other symbols are left alone.
                    AddXDataToEntity(acDocument, acTrans, oBalloon, BalloonXData(oChild.Handle.Value.ToString, Key.Substring(OldPrefix.Length), BalloonTypeOf(oBalloon)), "HyDrawBalloon")
                End If
            Next
        End Sub

        Private Function GetBalloonTags(ByVal oEntity As Entity) As List(Of String)
            Dim Info As Collection = Nothing
            ' This relies on an open TopTransaction, so callers such as ReDrawSymbolsBalloons call
            ' it inside Read.
            Dim tr As Transaction = acDocument.Database.TransactionManager.TopTransaction
            Dim Tags As New List(Of String)
            For Each id As ObjectId In GetSymbolBalloonIDs(tr, oEntity.Handle, Info, False)
                Tags.Add(CStr(Info("k" & id.ToString)))
            Next
            Return Tags
        End Function

#End Region

#Region "Visibility of IDs"

        Public Function IsAccessoryIDVisible(ByVal SymbolID As ObjectId) As Boolean
            Return Read(SymbolID, Function(e)
                                      Dim br As BlockReference = TryCast(e, BlockReference)
                                      If br Is Nothing Then Return False
                                      For Each id As ObjectId In br.AttributeCollection
                                          Dim att As AttributeReference = id.GetObject(OpenMode.ForRead)
                                          ' The "ACCESSORYID" prefix is matched without regard to
                                          ' case. One shown accessory attribute is enough to
                                          ' return True, and an entity that is not a block
                                          ' reference gives False.
                                          If att.Tag.ToUpperInvariant.StartsWith("ACCESSORYID") AndAlso Not att.Invisible Then Return True
                                      Next
                                      Return False
                                  End Function)
        End Function

        Public Function IsEnvelopeAccessoryVisible(ByVal SymbolID As ObjectId, ByVal NameID As String) As Boolean
            Return Read(SymbolID, Function(e)
                                      Dim TextHandle As String = GetEnvDisplayTextHandle(e, NameID)
                                      If TextHandle = "" Then Return False
                                      Dim id As ObjectId = acDocument.Database.GetObjectId(False, New Handle(CLng(TextHandle)), 0)
                                      ' A missing handle, an unresolved id or an erased text all
                                      ' count as not visible.
                                      Return Not id.IsNull AndAlso Not id.IsErased AndAlso CType(id.GetObject(OpenMode.ForRead), Entity).Visible
                                  End Function)
        End Function

#End Region

#Region "Design notes"

        Public Function ReadDesignNote(ByVal oEntity As Entity) As String
            Return GetStrFromBuffer(oEntity.GetXDataForApplication(DesignNoteAppName))
        End Function

        Public Sub SaveDesignNote(ByVal SymbolID As ObjectId, ByVal DesignNote As String)
            ' The whole note is stored as one XData string under DesignNoteAppName, which
            ' ReadDesignNote reads back.
            Write(SymbolID, Sub(e, tr) AddXDataToEntity(acDocument, tr, e, GetBufferFromString(DesignNote, DesignNoteAppName), DesignNoteAppName))
        End Sub

#End Region

    End Class

End Namespace
