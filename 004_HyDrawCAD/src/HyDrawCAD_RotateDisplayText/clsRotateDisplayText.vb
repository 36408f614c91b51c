Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Global.HyDrawCAD_RotateDisplayText

    ''' <summary>
    ''' Turns the property texts that the selected symbols show (their attributes other than the item
    ''' ID, which always stays level) between level and upright: a level text is turned a quarter to
    ''' the left about its own point, any other is laid level.
    ''' </summary>
    Public Class clsRotateDisplayText
        Private acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Private oResManager As New RenneRo.ResManager

        ''' <summary>
        ''' Asks for the symbols (the pickfirst ones when there are).
        ''' </summary>
        Public Sub RotateDisplayText()
            If Not CheckLicense(acDoc) Then Exit Sub
            Dim oSymbols As ObjectIdCollection = HyDrawCAD_CommonFunction.CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(acDoc, True, True, True, False, False, oResManager.GetString("SelectSymbols"))
            If oSymbols Is Nothing OrElse oSymbols.Count = 0 Then Exit Sub
            RotateDisplayText(oSymbols)
        End Sub

        ''' <summary>
        ''' The count of texts turned.
        ''' </summary>
        Public Function RotateDisplayText(ByVal SymbolIDs As ObjectIdCollection) As Integer
            Using acLckDoc As DocumentLock = acDoc.LockDocument()
                Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                    For Each oId As ObjectId In SymbolIDs
                        Dim oSymbol As BlockReference = TryCast(acTrans.GetObject(oId, OpenMode.ForRead), BlockReference)
                        If oSymbol Is Nothing Then Continue For
                        For Each oAttId As ObjectId In oSymbol.AttributeCollection
                            Dim oText As AttributeReference = acTrans.GetObject(oAttId, OpenMode.ForWrite)
                            If oText.Tag.ToUpperInvariant = "ITEM#" OrElse oText.Invisible Then Continue For
                            Dim Level As Boolean = Math.Abs(Math.Sin(oText.Rotation)) < 0.000001 AndAlso Math.Cos(oText.Rotation) > 0
                            oText.Rotation = If(Level, Math.PI / 2, 0)
                            RotateDisplayText += 1
                        Next
                    Next
                    acTrans.Commit()
                End Using
            End Using
        End Function

    End Class

End Namespace
