Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD2021_Utility

Namespace Global.HyDrawCAD_InsertSymbol

    ''' <summary>
    ''' What the text height change (006) asks of a symbol or an envelope: the height of an envelope's
    ''' display text, and its balloons drawn again around the resized texts in the shape they have
    ''' (GetBalloonType: the drawing's balloon type where they have none).
    ''' </summary>
    Partial Public Class SymbolProperty

        Public Sub DrawBalloon(ByVal SymbolID As ObjectId, ByVal IsChild As Boolean)
            DrawBalloon(SymbolID, GetBalloonType(SymbolID, IsChild, False))
        End Sub

        Public Sub DrawBalloonForSubsystemChild(ByVal SymbolID As ObjectId)
            DrawBalloon(SymbolID, True)
        End Sub

        ''' <summary>
        ''' The accessory's balloon in the shape of the symbol's accessory balloons, or in the
        ''' drawing's accessory balloon type.
        ''' </summary>
        Public Sub DrawAccssryBalloon(ByVal SymbolID As ObjectId, ByVal UseCurrentBalloonType As Boolean, ByVal NameID As String, ByVal IsChild As Boolean)
            If UseCurrentBalloonType Then
                DrawAccssryBalloon(SymbolID, NameID, GetBalloonType(SymbolID, IsChild, True))
            Else
                DrawAccssryBalloon(SymbolID, NameID, CUtility.ReadData(acDocument).AccessoryBalloonType)
            End If
        End Sub

        Public Sub DrawEnvelopeAccssryBalloonForChild(ByVal acTrans As Transaction, ByVal oEnvelope As Polyline, ByVal NameID As String, ByVal BalloonType As Settings.EnumBalloonType)
            DrawEnvelopeAccssryBalloonForChild(oEnvelope.ObjectId, NameID, BalloonType)
        End Sub

        ''' <summary>
        ''' Sets the height of the envelope's display text for this property (ItemID, an accessory
        ''' or a shown property).
        ''' </summary>
        Public Sub UpdateEnvelopeDisplayTextHeight(ByVal SymbolID As ObjectId, ByVal InternalName As String, ByVal TextHeight As Double)
            Write(SymbolID, Sub(e, tr)
                                Dim a As XAttribute = If(EnvDisplayTextElement(e), New XElement("DisplayText")).Attribute(InternalName)
                                If a Is Nothing OrElse a.Value = "" Then Exit Sub
                                Dim id As ObjectId = acDocument.Database.GetObjectId(False, New Handle(CLng(a.Value)), 0)
                                If id.IsNull OrElse id.IsErased Then Exit Sub
                                CType(tr.GetObject(id, OpenMode.ForWrite), DBText).Height = TextHeight
                            End Sub)
        End Sub

        Public Sub UpdateEnvelopeDisplayTextHeightForChild(ByVal SymbolID As ObjectId, ByVal InternalName As String, ByVal TextHeight As Double)
            UpdateEnvelopeDisplayTextHeight(SymbolID, InternalName, TextHeight)
        End Sub

    End Class

End Namespace
