Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD2021_Utility

Namespace Global.HyDrawCAD_InsertSymbol

    ''' <summary>
    ''' What showing and hiding properties (027) asks of a symbol or an envelope: its display text for a
    ''' property shown or hidden, or added where it has none, and the state kept in its display-property
    ''' list (the "DisplayProperty" Xrecord) that ReadDisplayProperties reads.
    ''' </summary>
    Partial Public Class SymbolProperty

        ''' <summary>
        ''' Shows or hides the symbol's attribute tagged InternalName, or the text an envelope or a line
        ''' lists for it; False when it has neither.
        ''' </summary>
        Public Function ShowHideDisplayText(ByVal SymbolID As ObjectId, ByVal InternalName As String, ByVal Visible As Boolean) As Boolean
            Dim Found As Boolean = False
            Write(SymbolID, Sub(e, tr)
                                Dim Text As Entity = LineText(tr, e, InternalName)
                                If Text IsNot Nothing Then Text.UpgradeOpen() : Text.Visible = Visible : Found = True
                                Dim att As AttributeReference = FindAttribute(e, InternalName)
                                If att Is Nothing Then Exit Sub
                                att.UpgradeOpen()
                                att.Invisible = Not Visible
                                SaveDisplayPropertyVisible(e, tr, InternalName, Visible)
                                Found = True
                            End Sub)
            Return Found
        End Function

        ''' <summary>
        ''' Adds the symbol's text for the property (the value given, else the property's value) in the
        ''' drawing's display text size, below its other texts.
        ''' </summary>
        Public Sub AddDisplayProperty(ByVal oEntity As Entity, ByVal Value As String, ByVal InternalName As String, ByVal Visible As Boolean)
            Dim TextHeight As Double = CUtility.ReadData(acDocument).DisplayTextSize
            AddDisplayPropertyTextEntity(oEntity.ObjectId, InternalName, If(Value <> "", Value, GetPropertyStoredInXRecord(oEntity, InternalName)), TextHeight, TextHeight, Visible, False, False)
            Write(oEntity.ObjectId, Sub(e, tr) SaveDisplayPropertyVisible(e, tr, InternalName, Visible))
        End Sub

        Public Sub ShowHideEnvelopeDisplayText(ByVal SymbolID As ObjectId, ByVal InternalName As String, ByVal Visible As Boolean)
            Write(SymbolID, Sub(e, tr)
                                Dim TextHandle As String = GetEnvDisplayTextHandle(e, InternalName)
                                Dim id As ObjectId = If(TextHandle = "", ObjectId.Null, acDocument.Database.GetObjectId(False, New Handle(CLng(TextHandle)), 0))
                                If Not id.IsNull AndAlso Not id.IsErased Then CType(tr.GetObject(id, OpenMode.ForWrite), Entity).Visible = Visible
                                SaveDisplayPropertyVisible(e, tr, InternalName, Visible)
                            End Sub)
        End Sub

        Private Sub SaveDisplayPropertyVisible(ByVal oEntity As Entity, ByVal tr As Transaction, ByVal InternalName As String, ByVal Visible As Boolean)
            Dim Root As XElement = DisplayPropertyRoot(oEntity)
            If Root Is Nothing Then Exit Sub
            For Each el As XElement In Root.Elements("DisplayProperty").Where(Function(x) String.Equals(CStr(x.Attribute("InternalName")), InternalName, StringComparison.OrdinalIgnoreCase))
                el.SetAttributeValue("Visible", Visible)
            Next
            SaveDisplayPropertyRoot(oEntity, tr, Root)
        End Sub

    End Class

End Namespace
