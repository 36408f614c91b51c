Imports Autodesk.AutoCAD.DatabaseServices

Namespace Global.HyDrawCAD_InsertSymbol

    ''' <summary>
    ''' What the price removal (001) asks of a symbol or an envelope: its model data, read and saved
    ''' in its component XML, and the drawing's system accessories as a list of their own.
    ''' </summary>
    Partial Public Class SymbolProperty

        Public Function ReadModelProperties(ByVal oEntity As Entity) As HyDrawSystem.Properties
            Return ReadSymbolProperties(oEntity, "ModelData")
        End Function

        Public Sub SaveModelProperties(ByVal oEntity As Entity, ByVal oModelData As HyDrawSystem.Properties)
            SaveSymbolProperties(oEntity, oModelData, "ModelData")
        End Sub

        ''' <summary>
        ''' An envelope keeps its component XML in the Xrecord of its own name; SaveSymbolProperties finds it.
        ''' </summary>
        Public Sub SaveEnvelopeModelProperties(ByVal oEntity As Entity, ByVal oModelData As HyDrawSystem.Properties)
            SaveSymbolProperties(oEntity, oModelData, "ModelData")
        End Sub

        Public Function ReadSystemAccessory() As HyDrawSystem.Accessories
            Dim oSystem As New HyDrawSystem.HyDSystem
            ReadSystemAccessory(oSystem)
            Return oSystem.Accessories
        End Function

    End Class

End Namespace
