Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD2021_Utility

Namespace Global.HyDrawCAD_InsertSymbol

    ''' <summary>
    ''' What the item IDs and balloons (023) ask of a symbol or an envelope: its new item and assembly
    ''' IDs, its accessories' ID texts (an envelope's are display texts named "AccessoryID" and their
    ''' place), shown or hidden, and its balloons in a given shape or the drawing's.
    ''' </summary>
    Partial Public Class SymbolProperty

        Public Sub UpdateEnvelopeItemID(ByVal SymbolID As ObjectId, ByVal ItemID As String)
            UpdateEnvelopeDisplayText(SymbolID, "ItemID", ItemID)
        End Sub

        Public Sub UpdateEnvelopeDisplayTextForSubSystemChild(ByVal SymbolID As ObjectId, ByVal InternalName As String, ByVal Value As String)
            UpdateEnvelopeDisplayText(SymbolID, InternalName, Value)
        End Sub

        Public Sub UpadateEnvelopeAssemblyID(ByVal SymbolID As ObjectId, ByVal AssemblyID As String)
            UpadateAssemblyID(SymbolID, AssemblyID)
        End Sub

        Public Function IsHose(ByVal SymbolID As ObjectId) As Boolean
            Return Read(SymbolID, Function(e) IsHose(e))
        End Function

        ''' <summary>
        ''' Adds the drawing's system accessories to the list.
        ''' </summary>
        Public Sub ReadSystemAccessory(ByVal oAccessories As HyDrawSystem.Accessories)
            For Each acc As HyDrawSystem.Accessory In ReadSystemAccessory()
                oAccessories.Add(acc)
            Next
        End Sub

        ''' <summary>
        ''' The envelope's display text of this name, or Nothing.
        ''' </summary>
        Private Function EnvelopeText(ByVal tr As Transaction, ByVal oEnvelope As Entity, ByVal InternalName As String) As DBText
            Dim TextHandle As String = GetEnvDisplayTextHandle(oEnvelope, InternalName)
            If TextHandle = "" Then Return Nothing
            Dim id As ObjectId = acDocument.Database.GetObjectId(False, New Handle(CLng(TextHandle)), 0)
            If id.IsNull OrElse id.IsErased Then Return Nothing
            Return TryCast(tr.GetObject(id, OpenMode.ForRead), DBText)
        End Function

        Public Sub ShowHideEnvelopeDisplayText(ByVal SymbolID As ObjectId, ByVal oAccessory As HyDrawSystem.Accessory, ByVal Visible As Boolean)
            ShowHideEnvelopeDisplayText(SymbolID, oAccessory.NameID, Visible)
        End Sub

        ''' <summary>
        ''' Adds the text of the envelope's accessory at this place below its other texts, and returns
        ''' its handle (decimal text).
        ''' </summary>
        Public Function AddEnvelopeAccessoryItemIDText(ByVal acTrans As Transaction, ByVal oEnvelope As Polyline, ByVal Index As Integer, ByVal ItemID As String,
                                                       ByVal TextSize As Double, ByVal Visible As Boolean) As String
            Dim TextHandle As String = AddEnvelopeOtherDisplayText(acTrans, oEnvelope, New HyDrawSystem.PropertySpec("AccessoryID" & Index, "AccessoryID" & Index, ItemID), TextSize)
            AddEnvelopeDisplayTextHandle(oEnvelope, "AccessoryID" & Index, TextHandle)
            EnvelopeText(acTrans, oEnvelope, "AccessoryID" & Index).UpgradeOpen()
            EnvelopeText(acTrans, oEnvelope, "AccessoryID" & Index).Visible = Visible
            Return TextHandle
        End Function

        Public Function AddEnvelopeAccessoryItemIDTextForChild(ByVal acTrans As Transaction, ByVal oEnvelope As Polyline, ByVal Index As Integer, ByVal ItemID As String,
                                                               ByVal TextSize As Double, ByVal Visible As Boolean) As String
            Return AddEnvelopeAccessoryItemIDText(acTrans, oEnvelope, Index, ItemID, TextSize, Visible)
        End Function

        Public Sub DrawBalloonForSubsystemChild(ByVal SymbolID As ObjectId, ByVal BalloonType As Settings.EnumBalloonType)
            DrawBalloon(SymbolID, BalloonType)
        End Sub

        Public Sub DrawEnvelopeBalloonForChild(ByVal SymbolID As ObjectId, ByVal BalloonType As Settings.EnumBalloonType)
            DrawEnvelopeBalloon(SymbolID, BalloonType)
        End Sub

        ''' <summary>
        ''' The balloon in the shape the envelope's balloon has (the drawing's balloon type where it has none).
        ''' </summary>
        Public Sub DrawEnvelopeBalloonForChild(ByVal SymbolID As ObjectId)
            DrawEnvelopeBalloon(SymbolID, GetBalloonType(SymbolID, True, False))
        End Sub

        Public Sub DrawEnvelopeAccssryBalloonForChild(ByVal SymbolID As ObjectId, ByVal NameID As String)
            DrawEnvelopeAccssryBalloon(SymbolID, NameID, GetBalloonType(SymbolID, True, True))
        End Sub

        ''' <summary>
        ''' Erases the balloons left in the sub-system's space whose symbol is gone.
        ''' </summary>
        Public Sub DeleteAllUnUsedBalloonsforSubSystem(ByVal SymbolID As ObjectId)
            DeleteAllUnUsedBalloons()
        End Sub

        Public Sub DeleteAllUnUsedBalloonsforSubSystem(ByVal oSubSystem As Entity)
            DeleteAllUnUsedBalloons()
        End Sub

        ''' <summary>
        ''' The shape of the balloon around the symbol's item ID by its name ("Circle", "Oval", ...),
        ''' "None" where the symbol has none.
        ''' </summary>
        Private Function BalloonTypeName(ByVal oEntity As Entity) As String
            Dim oType As Settings.EnumBalloonType = Settings.EnumBalloonType.kNone
            If oEntity.Database Is acDocument.Database AndAlso Not oEntity.ObjectId.IsNull Then
                Using tr As Transaction = acDocument.Database.TransactionManager.StartTransaction()
                    For Each b As KeyValuePair(Of ObjectId, String) In BalloonsOf(tr, oEntity.Handle)
                        If Not b.Value.StartsWith("ACCESSORYID") Then oType = BalloonTypeOf(tr.GetObject(b.Key, OpenMode.ForRead)) : Exit For
                    Next
                    tr.Commit()
                End Using
            End If
            Dim oRes As New RenneRo.ResManager
            Select Case oType
                Case Settings.EnumBalloonType.kCircle : Return oRes.GetString("Circle")
                Case Settings.EnumBalloonType.kOval : Return oRes.GetString("Oval")
                Case Settings.EnumBalloonType.kRectangle : Return oRes.GetString("Rectangle")
                Case Settings.EnumBalloonType.kRoundedRectangle : Return oRes.GetString("RoundedRectangle")
                Case Settings.EnumBalloonType.kHexagon : Return oRes.GetString("Hexagon")
                Case Else : Return oRes.GetString("None")
            End Select
        End Function

    End Class

End Namespace
