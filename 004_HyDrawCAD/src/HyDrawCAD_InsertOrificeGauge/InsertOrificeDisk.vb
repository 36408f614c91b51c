Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD_InsertSymbol

Namespace Global.HyDrawCAD_InsertOrificeGauge

    ''' <summary>
    ''' An orifice disc put on a port symbol or a cartridge: the disc symbol of the settings (the port
    ''' disc for a port symbol) from the library's miscellaneous symbols, inserted by the insert's
    ''' orifice insertion at the symbol's first port, as a component of type "Orifice Disc". Its
    ''' "OrificeDisk" XData holds 1 and the handle of the symbol that it is on.
    ''' </summary>
    Public Class InsertOrificeDisk
        Public Const ComponentType As String = "Orifice Disc"
        Private acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Private oResManager As New RenneRo.ResManager

        ''' <summary>
        ''' Asks for the port symbol or cartridge (the pickfirst one when there is).
        ''' </summary>
        Public Sub InsertOrificeDisk()
            If Not CheckLicense(acDoc) Then Exit Sub
            Dim SymbolID As ObjectId
            HyDrawCAD_CommonFunction.CCommand.SelectASymbolForOrificeDisc(acDoc, SymbolID)
            If SymbolID.IsNull Then Exit Sub
            Dim strMessage As String = String.Empty
            If InsertOrificeDisk(SymbolID, strMessage).IsNull AndAlso strMessage <> String.Empty Then acDoc.Editor.WriteMessage(vbLf & strMessage & vbLf)
        End Sub

        ''' <summary>
        ''' The disc put on the symbol, or Null with the reason in strMessage. The insertion asks for a
        ''' point to show the disc at, which confirms it (an empty answer cancels); the disc goes to the
        ''' port.
        ''' </summary>
        Public Function InsertOrificeDisk(ByVal SymbolID As ObjectId, ByRef strMessage As String) As ObjectId
            Dim oSymbolProperty As New SymbolProperty(acDoc)
            Dim oSettings As HyDrawCAD2021_Utility.Settings = HyDrawCAD2021_Utility.CUtility.ReadData(acDoc)
            Dim oInsert As New CInsertSymbol
            oInsert.DrawingFolderPath = New HyDrawCAD2021_Utility.CUtility().SymbolLibraryPath & "\Miscellaneous Symbols\dwg"
            oInsert.DrawingName = If(oSymbolProperty.IsPortSymbol(SymbolID), oSettings.OrificePortDiscShapeName, oSettings.OrificeDiscShapeName)
            oInsert.DataLibrary = "Miscellaneous Symbols"
            oInsert.ComponentType = ComponentType
            Dim oPosition As Point3d
            Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                Dim oSymbol As BlockReference = acTrans.GetObject(SymbolID, OpenMode.ForRead)
                oInsert.SymbolType = oSymbolProperty.GetApplicationType(acTrans, SymbolID)
                Dim oPorts As Dictionary(Of String, Point3d) = HyDrawCAD_AlignSymbols.AlignSymbols.PortPositions(acTrans, oSymbol)
                oPosition = If(oPorts.Count > 0, oPorts.Values.First(), oSymbol.Position)
                acTrans.Commit()
            End Using
            If Not IO.File.Exists(oInsert.DrawingFolderPath & "\" & oInsert.DrawingName) Then
                strMessage = oResManager.GetString("CouldNotFindOrificeDiscSymbol")
                Return ObjectId.Null
            End If
            Dim oGenData As New HyDrawCAD_DataInterface.HyDrawGenData
            Dim ApplicationID As Integer = oGenData.GetApplicationID(oInsert.SymbolType)
            oGenData.Dispose()
            Dim oCompData As New HyDrawCAD_DataInterface.ComponentData
            Dim TypeID As Integer = oCompData.GetCompTypeIDFromCompType(ComponentType, ApplicationID)
            oCompData.Dispose()
            If TypeID = 0 Then
                strMessage = oResManager.GetString("OrificeDiscComponentTypeDoesNotExistInDatabaseAddTheComponentTypeAndTryAgain")
                Return ObjectId.Null
            End If
            oInsert.InsertPointX = oPosition.X
            oInsert.InsertPointY = oPosition.Y
            Dim DiscID As ObjectId
            If Not oInsert.InsertOrificeIntoDrawing(DiscID, strMessage) OrElse DiscID.IsNull Then Return ObjectId.Null
            Using acLckDoc As DocumentLock = acDoc.LockDocument()
                Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                    Dim oDisc As Entity = acTrans.GetObject(DiscID, OpenMode.ForWrite)
                    SymbolProperty.AddXDataToEntity(acDoc, acTrans, oDisc, New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, "OrificeDisk"),
                        New TypedValue(DxfCode.ExtendedDataReal, 1.0), New TypedValue(DxfCode.ExtendedDataHandle, SymbolID.Handle.ToString())), "OrificeDisk")
                    acTrans.Commit()
                End Using
            End Using
            Return DiscID
        End Function

    End Class

End Namespace
