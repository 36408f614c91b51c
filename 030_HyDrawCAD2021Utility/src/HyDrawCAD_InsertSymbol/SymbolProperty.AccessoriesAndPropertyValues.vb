Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD2021_Utility

Namespace Global.HyDrawCAD_InsertSymbol

    ''' <summary>
    ''' What the parts list (019) asks of a symbol: whether its accessories are listed (its
    ''' "IncludedAccessoriesinPartsList" internal property, which the insert sets "True"), property
    ''' values edited in the list written back, and its property texts updated.
    ''' </summary>
    Partial Public Class SymbolProperty

        Public Function IsAccessoryIncludedinPartList(ByVal oEntity As Entity) As Boolean
            Return GetInternalProperty(oEntity, "IncludedAccessoriesinPartsList").ToUpperInvariant = "TRUE"
        End Function

        Public Sub UpadateModelPropertyValue(ByVal oEntity As Entity, ByVal oProp As HyDrawSystem.PropertySpec)
            UpadatePropertyValueByInternalName(oEntity, oProp, "ModelData")
        End Sub

        Public Sub UpadateDesignPropertyValue(ByVal oEntity As Entity, ByVal oProp As HyDrawSystem.PropertySpec)
            UpadatePropertyValueByInternalName(oEntity, oProp, "DesignData")
        End Sub

        ''' <summary>
        ''' Sets a model property of the symbol's accessory named "ACCESSORYID" and its place (0 for the first).
        ''' </summary>
        Public Sub SaveAccessoryProperty(ByVal oEntity As Entity, ByVal AccessoryKey As String, ByVal oProp As HyDrawSystem.PropertySpec)
            Dim oAccessories As HyDrawSystem.Accessories = ReadAccessory(oEntity)
            If Not SetAccessoryProperty(oAccessories, AccessoryKey, oProp) Then Exit Sub
            SaveAccessories(oEntity, oAccessories)
        End Sub

        ''' <summary>
        ''' Sets a model property of the drawing's system accessory named "ACCESSORYID" and its place.
        ''' </summary>
        Public Sub SaveSystemAccessory(ByVal AccessoryKey As String, ByVal oProp As HyDrawSystem.PropertySpec)
            Dim oSystem As New HyDrawSystem.HyDSystem()
            ReadSystemAccessory(oSystem)
            If SetAccessoryProperty(oSystem.Accessories, AccessoryKey, oProp) Then SaveSystemAccessory(oSystem.Accessories)
        End Sub

        Private Shared Function SetAccessoryProperty(ByVal oAccessories As HyDrawSystem.Accessories, ByVal AccessoryKey As String, ByVal oProp As HyDrawSystem.PropertySpec) As Boolean
            Dim Index As Integer
            If Not Integer.TryParse(AccessoryKey.ToUpperInvariant.Replace("ACCESSORYID", ""), Index) OrElse Index < 0 OrElse Index >= oAccessories.Count Then Return False
            Dim md As HyDrawSystem.ModelData = oAccessories(Index).ModelData
            If md.PropertyExists(oProp.InternalName) Then
                md.Item(oProp.InternalName).Value = oProp.Value
            Else
                md.AddProperty(New HyDrawSystem.PropertySpec(oProp.InternalName, oProp.Name, oProp.Value))
            End If
            Return True
        End Function

        ''' <summary>
        ''' Shows the current value of each model and design property that the symbol has a text for.
        ''' </summary>
        Public Sub UpdateAllDisplayPropertyValue(ByVal SymbolID As ObjectId)
            Write(SymbolID, Sub(e, tr)
                                For Each SetName As String In {"ModelData", "DesignData"}
                                    For Each p As HyDrawSystem.PropertySpec In ReadSymbolProperties(e, SetName)
                                        UpdateEntityDisplayText(tr, e, p.Name, p.InternalName, p.Value)
                                    Next
                                Next
                            End Sub)
        End Sub

        ''' <summary>
        ''' Draws the balloons of a symbol that has moved, around its texts as they now stand.
        ''' </summary>
        Public Sub ReDrawSymbolsBalloons(ByVal acTrans As Transaction, ByVal oBlkRef As BlockReference, ByVal ItemIDBalloon As Boolean, ByVal AccessoryBalloons As Boolean)
            ReDrawSymbolsBalloons(oBlkRef.ObjectId, ItemIDBalloon, AccessoryBalloons)
        End Sub

    End Class

End Namespace
