Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD_InsertSymbol

Namespace Global.HyDrawCAD_CopyProperties

    ''' <summary>
    ''' Copies a symbol's model data, design data and accessories to other symbols of its component
    ''' type, whose property texts then show the new values and whose part in the drawing's
    ''' hydraulic system follows them. Symbols of another type are left as they are.
    ''' </summary>
    Public Class ClsCopyProperty
        Private acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Private oResManager As New RenneRo.ResManager

        ''' <summary>
        ''' Asks for the source symbol and the destination symbols.
        ''' </summary>
        Public Sub CopyProperties()
            If Not CheckLicense(acDoc) Then Exit Sub
            Dim SourceID As ObjectId
            If Not HyDrawCAD_CommonFunction.CCommand.SelectASymbol(acDoc, SourceID, oResManager.GetString("SelectSourceSymbol"), False, False) OrElse SourceID.IsNull Then Exit Sub
            Dim oDestinations As ObjectIdCollection = Nothing
            If Not HyDrawCAD_CommonFunction.CCommand.SelectSymbols(acDoc, oDestinations, oResManager.GetString("SelectDestinationSymbols"), False, False) Then Exit Sub
            If oDestinations.Count = 1 AndAlso oDestinations(0) = SourceID Then
                acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("SourceAndDestinationSymbolShouldBeDifferent") & vbLf)
                Exit Sub
            End If
            CopyProperties(SourceID, oDestinations)
        End Sub

        ''' <summary>
        ''' The count of symbols that took the source's properties.
        ''' </summary>
        Public Function CopyProperties(ByVal SourceID As ObjectId, ByVal DestinationIDs As ObjectIdCollection) As Integer
            Dim oSymbolProperty As New SymbolProperty(acDoc)
            Dim oCopied As New ObjectIdCollection
            Using acLckDoc As DocumentLock = acDoc.LockDocument()
                Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                    Dim oSource As Entity = acTrans.GetObject(SourceID, OpenMode.ForRead)
                    Dim ComponentType As String = oSymbolProperty.GetComponentType(oSource)
                    For Each oId As ObjectId In DestinationIDs
                        If oId = SourceID Then Continue For
                        Dim oDestination As Entity = acTrans.GetObject(oId, OpenMode.ForWrite)
                        If oSymbolProperty.GetComponentType(oDestination) <> ComponentType Then Continue For
                        oSymbolProperty.SaveModelProperties(oDestination, oSymbolProperty.ReadModelProperties(oSource))
                        oSymbolProperty.SaveDesignProperties(oDestination, oSymbolProperty.ReadDesignProperties(oSource))
                        oSymbolProperty.SaveAccessories(oDestination, oSymbolProperty.ReadAccessory(oSource))
                        oCopied.Add(oId)
                    Next
                    acTrans.Commit()
                End Using
                For Each oId As ObjectId In oCopied
                    oSymbolProperty.UpdateAllDisplayPropertyValue(oId)
                Next
            End Using
            If oCopied.Count > 0 Then HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(oCopied, False)
            Return oCopied.Count
        End Function

    End Class

End Namespace
