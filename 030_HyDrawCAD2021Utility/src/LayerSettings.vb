' Keeps a copy of each layer's color, lineweight and linetype in XData under the registered
' application "HyDrawLayerData", so that symbol layers can be switched to color index 7 and later
' switched back. The records are written as four values in a fixed order: the application name,
' the color index as text, the lineweight as text and the linetype handle in hexadecimal, and the
' readers index straight into that order. GenerateLayerXData builds the records, taking values
' from an XML block in the "HyDrawLayerSettings" XRecord when the settings ask for it, and then
' erases that XRecord; UpdateLayerXData refreshes the records from the current layer state. The
' ChangeSymbolToNonColor methods first save colors where needed, then collect layer names from a
' fixed ISO list and from block definitions, drop connection-line layers and set the rest to color
' 7. ChangeSymbolTOColor reads the stored color back to restore it.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
''' <summary>
''' Holds no fields, and every method works from the Document or transaction it is given, so the
''' methods share state only through the drawing database, mainly the XData on layer records.
''' </summary>
Public Class LayerSettings
    Public Sub log(ByVal str As String)
    End Sub
    ''' <summary>
    ''' Reads the (project default) layer data stored in the "HyDrawLayerSettings" XRecord and writes color, lineweight and linetype
    ''' into the XData of each layer in the layer table.
    ''' </summary>
    ''' <param name="acDoc"></param>
    ''' <remarks></remarks>
    Public Sub GenerateLayerXData(ByVal acDoc As Document)
        ' An open-close transaction is paired with a ProtectedAutoWrite document lock. Both are
        ' released in Finally whether the work commits or aborts, and any exception is logged and
        ' rolls back every layer change made in the loop.
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartOpenCloseTransaction()
        Dim acDocLoc As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        log("GenerateLayerXData")
        Try

            Dim acLyrTbl As LayerTable
            Dim acRegAppTbl As RegAppTable = acTrans.GetObject(acDoc.Database.RegAppTableId, OpenMode.ForRead)
            log("after AppTable")
            'prüfen ob APP-Namen vorhanden

            If Not acRegAppTbl.Has("HyDrawLayerData") Then
                acRegAppTbl.UpgradeOpen()
                log("after  UpgradeOpen")
                ' APP-Namen hinzufügen/eintragen
                Dim acRegAppTblRec As New RegAppTableRecord With {.Name = "HyDrawLayerData"}
                acRegAppTbl.Add(acRegAppTblRec)
                acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
            End If
            log("after  AppTable.Has")
            acLyrTbl = acTrans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)
            log("after  acLyrTbl")
            Dim i As Integer = 0
            Dim ChangeSymbolColor As Boolean = False
            ' Settings come from CUtility.ReadData. The old XML is read, and the per-layer lookup
            ' below is used, only when its ChangeSymbolColor flag is set.
            Dim CurrSettings As Settings = CUtility.ReadData(acDoc)
            Dim fileread As String = String.Empty
            Dim xd As New Xml.XmlDocument()
            Dim isadded As Boolean = False
            If CurrSettings.ChangeSymbolColor = True Then
                ChangeSymbolColor = True
                fileread = ReadLayerSettingsXMLOldDrawing(acDoc, "HyDrawLayerSettings")
                log("after OldDrawingXData")
                ' A missing or malformed XML string leaves xd empty. SelectSingleNode then finds
                ' nothing for each layer, and black layers fall into the ISO-table branch.
                Try
                    xd.LoadXml(fileread)
                Catch ex As Exception

                End Try

            End If
            log("after ChangeSymbolColor")
            ' Each layer is opened for write and gets a fresh buffer, so any earlier
            ' HyDrawLayerData XData on it is replaced rather than merged.
            For Each acObjId As ObjectId In acLyrTbl
                isadded = False
                Dim acLyrTblRec As LayerTableRecord =
                    acTrans.GetObject(acObjId, OpenMode.ForWrite)
                Dim myResBuffer As New ResultBuffer
                If ChangeSymbolColor = True Then
                    ' Only layers currently at color index 7 are looked up in the XML, because
                    ' their real color may have been stored there before they were turned black.
                    ' Other layers keep their own current values.
                    If acLyrTblRec.Color.ColorIndex = 7 Then
                        ' The XPath literal is wrapped in double quotes when the name contains an
                        ' apostrophe, and in single quotes otherwise. For a layer named O'Ring the
                        ' query becomes /Layers/Layer[@Name="O'Ring"].
                        Dim Node As Xml.XmlNode = xd.SelectSingleNode("/Layers/Layer[@Name=" & If(acLyrTblRec.Name.Contains("'"), """" & acLyrTblRec.Name & """", "'" & acLyrTblRec.Name & "'") & "]")

                        If Node IsNot Nothing Then

                            myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "HyDrawLayerData"))
                            ' A stored color of "7" carries no real color, so the ISO table, or
                            ' the layer's current color, supplies the color value instead. It is
                            ' called without a lineweight here because the node's LineWeight
                            ' attribute follows.
                            If Node.Attributes("Color").InnerText = "7" Then
                                LoadISOLayersinXData(acLyrTblRec, myResBuffer, False)
                            Else
                                myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, Node.Attributes("Color").InnerText))
                            End If

                            myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, Node.Attributes("LineWeight").InnerText))
                            myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, acLyrTblRec.LinetypeObjectId.Handle.ToString()))
                            acLyrTblRec.XData = myResBuffer
                        Else
                            myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "HyDrawLayerData"))
                            LoadISOLayersinXData(acLyrTblRec, myResBuffer, True)
                            myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, acLyrTblRec.LinetypeObjectId.Handle.ToString()))
                            acLyrTblRec.XData = myResBuffer
                        End If
                        ' isadded keeps the default branch below from replacing the XData just
                        ' written for this black layer.
                        isadded = True
                    End If

                End If
                log("before DoNotAddRecord")
                ' Layers not handled above record their current color index, lineweight enum name
                ' and linetype handle. A layer at index 1 with LineWeight025 stores "1",
                ' "LineWeight025" and its handle.
                If isadded = False Then
                    myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "HyDrawLayerData"))
                    ' hinzufügen schreiben
                    myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, acLyrTblRec.Color.ColorIndex.ToString))

                    'Lineweight
                    myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, acLyrTblRec.LineWeight.ToString))
                    myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, acLyrTblRec.LinetypeObjectId.Handle.ToString()))
                    acLyrTblRec.XData = myResBuffer
                End If

            Next
            log("before DeletePreviousLayerExtensionData")
            ' fileread is non-empty only when the XRecord existed and was read. The old XRecord is
            ' therefore erased only after its data has been copied into the layers, and in the
            ' same transaction, so the erase commits or rolls back together with the layer XData.
            If fileread <> "" Then

                DeletePreviousLayerExtensionData(acTrans, acDoc)
            End If
            log("after DeletePreviousLayerExtensionData")
            acTrans.Commit()
        Catch ex As Exception
            log(ex.Message)
            acTrans.Abort()
        Finally
            acTrans.Dispose()
            acDocLoc.Dispose()
        End Try
    End Sub
    ' Check function to check if layer XData "HyDrawLayerData" exists on any layer
    Public Function CheckIfLayerSettingsXDataExist(ByVal acDoc As Document) As Boolean
        ' Stops at the first layer carrying HyDrawLayerData XData and returns True. An empty layer
        ' table, no match, or an exception before a match returns False.
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Dim Exists As Boolean = False
        Using acTrans

            Try
                Dim acLyrTbl As LayerTable
                acLyrTbl = acTrans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)
                For Each acObjId As ObjectId In acLyrTbl
                    Dim acLyrTblRec As LayerTableRecord = CType(acTrans.GetObject(acObjId, OpenMode.ForRead), LayerTableRecord)
                    Dim myResBuffer As ResultBuffer = acLyrTblRec.GetXDataForApplication("HyDrawLayerData")

                    If (myResBuffer IsNot Nothing) Then


                        Exists = True
                        Exit For
                    End If
                Next
                acTrans.Commit()
            Catch ex As Exception
                acTrans.Abort()
            End Try

        End Using
        Return Exists
    End Function
    ''' <summary>
    ''' Deletion of no longer used "HyDrawLayerSettings" XDataRecord.
    ''' This was used in the old version.
    ''' </summary>
    ''' <param name="acTrans"></param>
    ''' <param name="acDoc"></param>
    ''' <remarks></remarks>
    Private Sub DeletePreviousLayerExtensionData(ByVal acTrans As Transaction, ByVal acDoc As Document)

        ' Works inside the caller's transaction, so the erase commits or rolls back with it. It is
        ' called only after the XRecord was read, which means the extension dictionary of the
        ' named-objects dictionary exists.
        Dim XRecordName As String = "HyDrawLayerSettings"

        Dim myResBuffer As ResultBuffer = Nothing

        Dim NOD As DBObject = acTrans.GetObject(acDoc.Database.NamedObjectsDictionaryId, OpenMode.ForRead)
        Dim DicIn As DBDictionary = acTrans.GetObject(NOD.ExtensionDictionary(), OpenMode.ForRead)
        myResBuffer = New ResultBuffer
        Try

            ' GetAt throws when the key is missing, and the empty Catch turns that into a no-op.
            ' Otherwise the XRecord is erased and its entry is removed from the dictionary, each
            ' being opened for write only for that step.
            Dim OID As ObjectId = DicIn.GetAt(XRecordName)
            Dim XRecord As Xrecord = acTrans.GetObject(OID, OpenMode.ForRead)
            XRecord.UpgradeOpen()
            XRecord.Erase()
            XRecord.Dispose()
            DicIn.UpgradeOpen()
            DicIn.Remove(OID)
            DicIn.DowngradeOpen()

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Rewrites the four-value XData on layers from their current state. With IsChangeToBlack,
    ''' layers already at color index 7 are skipped, so a color saved before an earlier switch to
    ''' black is not overwritten by 7; the ChangeSymbolToNonColor methods call it this way before
    ''' blackening. Unlike GenerateLayerXData, a failure here aborts and is rethrown to the caller.
    ''' </summary>
    Public Sub UpdateLayerXData(ByVal acDoc As Document, Optional ByVal IsChangeToBlack As Boolean = False)

        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Using acTrans

            Try
                Dim acLyrTbl As LayerTable

                ' Prüfen ob App-Namen vorhanden
                Dim acRegAppTbl As RegAppTable = acTrans.GetObject(acDoc.Database.RegAppTableId, OpenMode.ForRead)
                ' Same registration as in GenerateLayerXData, done here by reopening the table for
                ' write.
                If Not acRegAppTbl.Has("HyDrawLayerData") Then
                    acRegAppTbl = acTrans.GetObject(acDoc.Database.RegAppTableId, OpenMode.ForWrite)
                    ' APP-Namen hinzufügen/eintragen
                    Dim acRegAppTblRec As New RegAppTableRecord
                    acRegAppTblRec.Name = "HyDrawLayerData"
                    acRegAppTbl.Add(acRegAppTblRec)
                    acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)

                End If
                acLyrTbl = acTrans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)

                Dim i As Integer = 0
                For Each acObjId As ObjectId In acLyrTbl
                    Dim acLyrTblRec As LayerTableRecord =
                        acTrans.GetObject(acObjId, OpenMode.ForWrite)
                    Dim myResBuffer As New ResultBuffer
                    ' prüfen ob bereits (HyDrawLayerData) xdata im Table-Datensatz vorhanden
                    If IsChangeToBlack = True Then
                        If acLyrTblRec.Color.ColorIndex <> 7 Then
                            myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "HyDrawLayerData"))
                            ' hinzufügen schreiben
                            myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, acLyrTblRec.Color.ColorIndex.ToString))
                            'Lineweight
                            myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, acLyrTblRec.LineWeight.ToString))
                            myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, acLyrTblRec.LinetypeObjectId.Handle.ToString()))
                            acLyrTblRec.XData = myResBuffer
                        End If


                    Else
                        myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "HyDrawLayerData"))
                        ' hinzufügen schreiben
                        myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, acLyrTblRec.Color.ColorIndex.ToString))
                        'Lineweight
                        myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, acLyrTblRec.LineWeight.ToString))
                        myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, acLyrTblRec.LinetypeObjectId.Handle.ToString()))
                        acLyrTblRec.XData = myResBuffer
                    End If

                Next

                acTrans.Commit()
            Catch ex As Exception
                acTrans.Abort()
                Throw
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Gets the XData (HyDrawLayerData) for a given layer and returns the color for the layer.
    ''' </summary>
    ''' <param name="acDoc"></param>
    ''' <param name="acTrans"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReadLayerColorFromLayerXData(ByVal acDoc As Document, ByVal acTrans As OpenCloseTransaction, ByVal LayerName As String) As String
        ' Scans the layer table in the caller's open-close transaction for a layer with the given
        ' name and returns its second XData value, the color index text. It returns an empty
        ' string when no layer has that name or the layer has no HyDrawLayerData XData. It neither
        ' commits nor ends the transaction.
        log("ReadLayerColorFromLayerXData")
        Dim acLyrTbl As LayerTable
        Dim acLyrTblRec As LayerTableRecord
        Dim color As String = String.Empty
        acLyrTbl = acTrans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)
        For Each acObjId As ObjectId In acLyrTbl
            acLyrTblRec = acTrans.GetObject(acObjId, OpenMode.ForRead)
            If acLyrTblRec.Name = LayerName Then
                ' Xdata abfragen
                Dim myResBuffer As ResultBuffer = acLyrTblRec.GetXDataForApplication("HyDrawLayerData")
                Dim pts As TypedValue() = Nothing
                If myResBuffer IsNot Nothing Then
                    pts = myResBuffer.AsArray
                    ' Index 0 is the application name, so index 1 is the color; a layer whose
                    ' XData holds "30" returns "30".
                    Return pts(1).Value.ToString
                Else
                    log("ResBuf is nothing")
                    ' Nichts 
                End If
            End If
        Next
        log("End ReadLayerColorFromLayerXData")
        Return color
    End Function
    ''' <summary>
    ''' Gets the XData (HyDrawLayerData) for a given layer and returns the LineType for the layer.
    ''' </summary>
    ''' <param name="acDoc"></param>
    ''' <param name="acTrans"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReadLayerLineTypeLayerXData(ByVal acDoc As Document, ByVal acTrans As Transaction, ByVal LayerName As String) As String
        ' Finds the layer by name and turns the fourth XData value, the linetype handle written in
        ' hexadecimal, back into a linetype record in order to return its name. The result is an
        ' empty string when the layer or its XData is missing.
        Dim acLyrTbl As LayerTable
        Dim acLyrTblRec As LayerTableRecord
        Dim color As String = String.Empty
        acLyrTbl = acTrans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)
        Dim LinetypeId As New ObjectId
        Dim lyrlinetype As LinetypeTableRecord
        For Each acObjId As ObjectId In acLyrTbl
            acLyrTblRec = acTrans.GetObject(acObjId, OpenMode.ForRead)
            If acLyrTblRec.Name = LayerName Then
                ' Xdata abfragen
                Dim myResBuffer As ResultBuffer = acLyrTblRec.GetXDataForApplication("HyDrawLayerData")
                Dim pts As TypedValue() = Nothing
                If myResBuffer IsNot Nothing Then
                    pts = myResBuffer.AsArray
                    ' The handle text is parsed as base 16, matching how it was written: "1A"
                    ' gives 26, and GetObjectId then looks up the object for that handle in this
                    ' database.
                    LinetypeId = acDoc.Database.GetObjectId(False, New Handle(Convert.ToInt64(pts(3).Value.ToString(), 16)), 0)
                    lyrlinetype = acTrans.GetObject(LinetypeId, OpenMode.ForRead)
                    color = lyrlinetype.Name
                    Return color
                End If
            End If
        Next

        Return color
    End Function
    ''' <summary>
    ''' Change all symbol layer color from General Color to Black to handle line weight printing threshold
    ''' Check all used layers in the drawing and add those layer to the list
    ''' </summary>
    ''' <param name="acDoc"></param>
    ''' <remarks></remarks>
    Public Sub ChangeSymbolToNonColor(ByVal acDoc As Document)
        ' Before any layer turns black, the colors of layers not already at index 7 are saved to
        ' XData in a committed transaction, so ChangeSymbolTOColor can restore them later.
        UpdateLayerXData(acDoc, True)
        Dim conConfig As New ConnectionConfig
        Dim Connections As New ConnectionConfig.Connections
        ' Nur XLines, Connection und Symbol Layers.
        Dim NonColorLayers As New List(Of String) From {
            "ISO_LIN_ASS",
            "ISO_LIN_CON",
            "ISO_LIN_FLU",
            "ISO_LIN_HAT",
            "ISO_LIN_UNI",
            "ISO_TEX_DES",
            "ISO_TEX_DES_EU",
            "ISO_TEX_DES_US",
            "ISO_TEX_IDE",
            "ISO_TEX_POS"}
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Using acTrans

            Try
                ' The target list starts with the fixed ISO line and text layers and grows with
                ' every layer used inside the block definitions of the drawing's inserts.
                GetLayersUsedInBlockReference(acDoc, acTrans, NonColorLayers)
                ' PORT_SYM and every connection-line layer named in ConnectionConfig are removed
                ' after collection. These layers keep their color even when they appear in a block
                ' or in the fixed list.
                NonColorLayers.Remove("PORT_SYM")
                Connections = conConfig.ConnectionLines
                If Connections IsNot Nothing Then
                    For Each Cn As ConnectionConfig.ConnectionType In Connections.ConnectionTypes

                        If NonColorLayers.Contains(Cn.Layer) Then
                            NonColorLayers.Remove(Cn.Layer)
                        End If

                    Next
                End If

                Dim acLyrTbl As LayerTable
                Dim acLyrTblRec As LayerTableRecord
                acLyrTbl = acTrans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)

                ' Each layer is opened for read and upgraded only when its name is in the list, so
                ' layers that are not changed are never opened for write. Names in the list with
                ' no matching layer are ignored.
                For Each acObjId As ObjectId In acLyrTbl

                    acLyrTblRec = acTrans.GetObject(acObjId, OpenMode.ForRead)

                    If NonColorLayers.Contains(acLyrTblRec.Name) Then
                        acLyrTblRec.UpgradeOpen()
                        acLyrTblRec.Color = Color.FromColorIndex(ColorMethod.None, 7)
                    End If


                Next
                acTrans.Commit()

            Catch ex As Exception
                ' Any failure discards all the color changes, while the XData saved earlier by
                ' UpdateLayerXData stays committed.
                acTrans.Abort()
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Change all symbol layer color from General Color to Black to handle line weight printing threshold
    ''' Check all used layers in the drawing and add those layer to the list
    ''' </summary>
    ''' <param name="acDoc"></param>
    ''' <remarks></remarks>
    Public Sub ChangeSymbolToNonColorAfterEdit(ByVal acDoc As Document)
        ' Follows the same steps as ChangeSymbolToNonColor but without calling UpdateLayerXData
        ' first. The colors stored in XData are left as they were and remain the values
        ' ChangeSymbolTOColor restores from.
        Dim conConfig As New ConnectionConfig
        Dim Connections As New ConnectionConfig.Connections
        ' Nur XLines, Connection und Symbol Layers.
        Dim NonColorLayers As New List(Of String) From {
            "ISO_LIN_ASS",
            "ISO_LIN_CON",
            "ISO_LIN_FLU",
            "ISO_LIN_HAT",
            "ISO_LIN_UNI",
            "ISO_TEX_DES",
            "ISO_TEX_DES_EU",
            "ISO_TEX_DES_US",
            "ISO_TEX_IDE",
            "ISO_TEX_POS"}
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Using acTrans

            Try
                GetLayersUsedInBlockReference(acDoc, acTrans, NonColorLayers)
                NonColorLayers.Remove("PORT_SYM")
                Connections = conConfig.ConnectionLines
                If Connections IsNot Nothing Then
                    For Each Cn As ConnectionConfig.ConnectionType In Connections.ConnectionTypes

                        If NonColorLayers.Contains(Cn.Layer) Then
                            NonColorLayers.Remove(Cn.Layer)
                        End If

                    Next
                End If

                Dim acLyrTbl As LayerTable
                Dim acLyrTblRec As LayerTableRecord
                acLyrTbl = acTrans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)

                For Each acObjId As ObjectId In acLyrTbl

                    acLyrTblRec = acTrans.GetObject(acObjId, OpenMode.ForRead)

                    If NonColorLayers.Contains(acLyrTblRec.Name) Then
                        acLyrTblRec.UpgradeOpen()
                        acLyrTblRec.Color = Color.FromColorIndex(ColorMethod.None, 7)
                    End If


                Next
                acTrans.Commit()

            Catch ex As Exception
                acTrans.Abort()
            End Try

        End Using

    End Sub
    ''' <summary>
    ''' Changes the list of symbol layers to non-color (aka black).
    ''' </summary>
    ''' <param name="acDoc"></param>
    ''' <remarks></remarks>
    Public Sub ChangeSymbolToNonColorForInsert(ByVal acDoc As Document, ByVal SymbolID As ObjectId)

        ' Saves colors as ChangeSymbolToNonColor does, then limits the collected layers to those
        ' used inside the block definition of the one given symbol, in addition to the fixed list.
        UpdateLayerXData(acDoc, True)
        Dim conConfig As New ConnectionConfig
        Dim Connections As New ConnectionConfig.Connections
        ' Nur XLines, Connection und Symbol Layers.
        Dim NonColorLayers As New List(Of String) From {
            "ISO_LIN_ASS",
            "ISO_LIN_CON",
            "ISO_LIN_FLU",
            "ISO_LIN_HAT",
            "ISO_LIN_UNI",
            "ISO_TEX_DES",
            "ISO_TEX_DES_EU",
            "ISO_TEX_DES_US",
            "ISO_TEX_IDE",
            "ISO_TEX_POS"}
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Using acTrans

            Try
                Dim SymBlockRef As BlockReference
                ' SymbolID must refer to a BlockReference. Any other object fails this assignment,
                ' and the Catch aborts without changing any colors.
                SymBlockRef = acTrans.GetObject(SymbolID, OpenMode.ForRead)
                GetLayersUsedInBlockReference(acDoc, acTrans, SymBlockRef, NonColorLayers)
                NonColorLayers.Remove("PORT_SYM")
                Connections = conConfig.ConnectionLines
                If Connections IsNot Nothing Then
                    For Each Cn As ConnectionConfig.ConnectionType In Connections.ConnectionTypes

                        If NonColorLayers.Contains(Cn.Layer) Then
                            NonColorLayers.Remove(Cn.Layer)
                        End If

                    Next
                End If

                Dim acLyrTbl As LayerTable
                Dim acLyrTblRec As LayerTableRecord
                acLyrTbl = acTrans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)

                For Each acObjId As ObjectId In acLyrTbl

                    acLyrTblRec = acTrans.GetObject(acObjId, OpenMode.ForRead)

                    If NonColorLayers.Contains(acLyrTblRec.Name) Then
                        acLyrTblRec.UpgradeOpen()
                        acLyrTblRec.Color = Color.FromColorIndex(ColorMethod.None, 7)
                    End If


                Next
                acTrans.Commit()

            Catch ex As Exception
                acTrans.Abort()
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Check all used layers in the Drawing and add to list
    ''' </summary>
    ''' <param name="doc">Current drawing</param>
    ''' <param name="acTrans">Current active transaction</param>
    ''' <param name="LayerList">List containing already layers to be changed to black and to be added</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetLayersUsedInBlockReference(ByVal doc As Document, ByVal acTrans As Transaction, ByRef LayerList As List(Of String))
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        'Select all Inserts in the drawing
        Dim filtertype(0) As TypedValue
        filtertype.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 0)
        Dim filter As New SelectionFilter(filtertype)
        Dim psr As PromptSelectionResult = ed.SelectAll(filter)
        If (psr.Status = PromptStatus.OK) Then
            Dim Blkrefs As ObjectId() = psr.Value.GetObjectIds()
            ' A definition used by several inserts is walked once per insert, and the Contains
            ' check keeps the list free of duplicates.
            For Each blkrefid As ObjectId In Blkrefs
                Dim Blkref As BlockReference
                Blkref = acTrans.GetObject(blkrefid, OpenMode.ForRead)
                Dim btrec As BlockTableRecord = acTrans.GetObject(Blkref.BlockTableRecord, OpenMode.ForWrite)

                For Each myObjId As ObjectId In btrec
                    ' Objects that cannot be read as an Entity are skipped by the empty Catch.
                    Try
                        Dim acEnt As Entity = acTrans.GetObject(myObjId, OpenMode.ForRead)
                        ' Add layer to list if not already contained
                        If LayerList.Contains(acEnt.Layer) = False Then
                            LayerList.Add(acEnt.Layer)

                        End If
                    Catch ex As Exception
                    End Try
                Next
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Check all used layers in the Block reference and add to list
    ''' </summary>
    ''' <param name="doc">Current drawing</param>
    ''' <param name="acTrans">Current active transaction</param>
    ''' <param name="Blkref">Block reference for checking all layers in block</param>
    ''' <param name="LayerList">List containing already layers to be changed to black and to be added</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetLayersUsedInBlockReference(ByVal doc As Document, ByVal acTrans As Transaction, ByVal Blkref As BlockReference, ByRef LayerList As List(Of String))
        Dim btrec As BlockTableRecord = acTrans.GetObject(Blkref.BlockTableRecord, OpenMode.ForWrite)

        For Each myObjId As ObjectId In btrec
            Try
                Dim acEnt As Entity = acTrans.GetObject(myObjId, OpenMode.ForRead)
                ' Add layer to list if not already contained
                If LayerList.Contains(acEnt.Layer) = False Then
                    LayerList.Add(acEnt.Layer)

                End If
            Catch ex As Exception
            End Try
        Next
        Return False
    End Function

    ''' <summary>
    '''Changes color for each layer from white/black (non-color) to the layer color as it is set up in the layer settings.
    ''' </summary>
    ''' <param name="acDoc"></param>
    ''' <remarks></remarks>
    Public Sub ChangeSymbolTOColor(ByVal acDoc As Document)
        ' Restores each layer's color in a single open-close transaction. Each layer is opened for
        ' write and downgraded after its check. A stored "70" gives the layer color index 70. Any
        ' failure, such as stored text that is not a number, aborts and reverts all layers.
        Dim acTrans As OpenCloseTransaction = acDoc.Database.TransactionManager.StartOpenCloseTransaction
        Using acTrans
            Try
                Dim acLyrTbl As LayerTable
                Dim acLyrTblRec As LayerTableRecord
                Dim LayerColl As New Microsoft.VisualBasic.Collection
                Dim colorIndex As Short
                acLyrTbl = acTrans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)
                Dim colorstr As String = String.Empty

                For Each acObjId As ObjectId In acLyrTbl

                    acLyrTblRec = acTrans.GetObject(acObjId, OpenMode.ForWrite)

                    LayerColl.Add(acLyrTblRec.Name)
                    ' The color is read from this layer's own XData, at index 1 after the
                    ' application name. An empty result means the layer has no XData, and its color is
                    ' left unchanged.
                    Dim layerXData As ResultBuffer = acLyrTblRec.GetXDataForApplication("HyDrawLayerData")
                    colorstr = If(layerXData IsNot Nothing, layerXData.AsArray()(1).Value.ToString, "")
                    If colorstr <> "" Then
                        colorIndex = Convert.ToInt16(colorstr)

                        acLyrTblRec.Color = Color.FromColorIndex(ColorMethod.None, colorIndex)
                    End If

                    acLyrTblRec.DowngradeOpen()
                Next
                acTrans.Commit()
            Catch ex As Exception
                acTrans.Abort()
            End Try

        End Using

    End Sub


    ''' <summary>
    ''' Creates XData (HyDrawLayerData) for a symbol layer using the predefined rules for the ISO layers.
    ''' </summary>
    ''' <param name="LayerTblRec">Current layer table record</param>
    ''' <param name="myResBuffer">Result buffer with color (and optionally lineweight) information</param>
    ''' <param name="IncludeWeight">Boolean flag is to determine if lineweight is to be stored - depending on the layer type</param>
    ''' <remarks></remarks>
    Public Sub LoadISOLayersinXData(ByVal LayerTblRec As LayerTableRecord, ByRef myResBuffer As ResultBuffer, ByVal IncludeWeight As Boolean)
        Dim pColor As Color
        Try
            ' Color
            pColor = Color.FromColorIndex(ColorMethod.ByColor, 30)
            ' ISO_LIN_ASS and ISO_TEX_POS are built from RGB values and store that color's
            ' ColorIndex. The other entries use fixed indexes 70, 9, 50 or 30. Line layers other
            ' than ISO_LIN_CON get LineWeight020; text layers and ISO_LIN_CON get LineWeight025.
            If LayerTblRec.Name.Equals("ISO_LIN_ASS") Then
                pColor = Color.FromRgb(255, 0, 255)
                myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, pColor.ColorIndex.ToString))
                If IncludeWeight = True Then
                    myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, LineWeight.LineWeight020.ToString))
                End If

            ElseIf LayerTblRec.Name.Equals("ISO_LIN_FLU") Then
                pColor = Color.FromColorIndex(ColorMethod.ByColor, 70)
                myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, pColor.ColorIndex.ToString))
                If IncludeWeight = True Then
                    myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, LineWeight.LineWeight020.ToString))
                End If
            ElseIf LayerTblRec.Name.Equals("ISO_LIN_HAT") Then
                pColor = Color.FromColorIndex(ColorMethod.ByColor, 9)
                myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, pColor.ColorIndex.ToString))
                If IncludeWeight = True Then
                    myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, LineWeight.LineWeight020.ToString))
                End If
            ElseIf LayerTblRec.Name.Equals("ISO_LIN_UNI") Then
                pColor = Color.FromColorIndex(ColorMethod.ByColor, 50)
                myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, pColor.ColorIndex.ToString))
                If IncludeWeight = True Then
                    myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, LineWeight.LineWeight020.ToString))
                End If
            ElseIf LayerTblRec.Name.Equals("ISO_TEX_DES") Then
                pColor = Color.FromColorIndex(ColorMethod.ByColor, 50)
                myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, pColor.ColorIndex.ToString))
                If IncludeWeight = True Then
                    myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, LineWeight.LineWeight025.ToString))
                End If
            ElseIf LayerTblRec.Name.Equals("ISO_TEX_DES_EU") Then
                pColor = Color.FromColorIndex(ColorMethod.ByColor, 50)
                myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, pColor.ColorIndex.ToString))
                If IncludeWeight = True Then
                    myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, LineWeight.LineWeight025.ToString))
                End If
            ElseIf LayerTblRec.Name.Equals("ISO_TEX_DES_US") Then
                pColor = Color.FromColorIndex(ColorMethod.ByColor, 50)
                myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, pColor.ColorIndex.ToString))
                If IncludeWeight = True Then
                    myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, LineWeight.LineWeight025.ToString))
                End If
            ElseIf LayerTblRec.Name.Equals("ISO_TEX_IDE") Then
                pColor = Color.FromColorIndex(ColorMethod.ByColor, 70)
                myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, pColor.ColorIndex.ToString))
                If IncludeWeight = True Then
                    myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, LineWeight.LineWeight025.ToString))
                End If
            ElseIf LayerTblRec.Name.Equals("ISO_TEX_POS") Then
                pColor = Color.FromRgb(0, 255, 255)
                myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, pColor.ColorIndex.ToString))
                If IncludeWeight = True Then
                    myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, LineWeight.LineWeight025.ToString))
                End If
            ElseIf LayerTblRec.Name.Equals("ISO_LIN_CON") Then

                pColor = Color.FromColorIndex(ColorMethod.ByColor, 30)
                myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, pColor.ColorIndex.ToString))
                If IncludeWeight = True Then
                    myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, LineWeight.LineWeight025.ToString))
                End If

            Else
                ' Names outside the table take the layer's current values, so a non-ISO layer that
                ' is at 7 stores "7" here.
                myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, LayerTblRec.Color.ColorIndex.ToString))
                If IncludeWeight = True Then
                    myResBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, LayerTblRec.LineWeight.ToString))
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Get layer settings from RXRecord
    ''' </summary>
    ''' <param name="Doc"></param>
    ''' <param name="XRecordName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ReadLayerSettingsXMLOldDrawing(ByVal Doc As Document, ByVal XRecordName As String) As String
        Dim acTrans As OpenCloseTransaction = Doc.Database.TransactionManager.StartOpenCloseTransaction
        Dim FileString As String = String.Empty
        Using acTrans
            Try
                Dim IDSettings As ObjectId

                Dim NOD As DBDictionary
                NOD = acTrans.GetObject(Doc.Database.NamedObjectsDictionaryId, OpenMode.ForRead)
                ' A named-objects dictionary with no extension dictionary yields a null id here,
                ' and the read is skipped.
                IDSettings = NOD.ExtensionDictionary

                If Not IDSettings.IsNull Then
                    Dim DicIn As DBDictionary
                    DicIn = acTrans.GetObject(IDSettings, OpenMode.ForRead)
                    FileString = ReadLayerSettingsDictionary(DicIn, XRecordName)
                End If

                acTrans.Commit()
            Catch ex As Exception
                acTrans.Abort()
            Finally
            End Try
        End Using

        Return FileString
    End Function

    ''' <summary>
    ''' Opens its own open-close transaction on the dictionary's database. GetAt throws for a
    ''' missing key, which the empty Catch turns into an empty result, and the transaction is
    ''' disposed in Finally either way.
    ''' </summary>
    Private Function ReadLayerSettingsDictionary(ByVal DictionaryIn As DBDictionary, ByVal XRecordName As String) As String
        Dim acTrans As OpenCloseTransaction = DictionaryIn.Database.TransactionManager.StartOpenCloseTransaction
        Dim FileString As String = String.Empty
        Try
            Dim XRecord As Xrecord
            Dim resbuf As ResultBuffer
            XRecord = acTrans.GetObject(DictionaryIn.GetAt(XRecordName), OpenMode.ForRead)
            resbuf = XRecord.Data
            FileString = GetStrFromBufferLayerSettings(resbuf)
            acTrans.Commit()

        Catch ex As Exception
        Finally
            acTrans.Dispose()
        End Try
        Return FileString
    End Function

    ''' <summary>
    ''' Rebuilds the stored bytes by joining the binary chunks found between a "{" and a "}" control
    ''' string, then converts them with CUtility.ByteArrayToStr. Values before "{" are ignored and
    ''' reading stops at "}", so only the first bracketed group is used.
    ''' </summary>
    Private Function GetStrFromBufferLayerSettings(ByVal myResBuffer As ResultBuffer) As String
        Dim DataAsArray() As Byte
        Dim readbinary As Boolean
        Dim len As Integer
        Dim counter As Integer = 1
        Dim startIndex As Integer
        Dim CPArray() As Byte
        Dim FileString As String = String.Empty
        ' Iterate thru the result buffer until begin of binary object
        For Each TV As TypedValue In myResBuffer
            If TV.TypeCode = DxfCode.ControlString Then
                Select Case TV.Value
                    Case "{"
                        readbinary = True
                    Case "}"
                        GoTo SkipFromHere        ' leave the loop
                End Select
            End If

            ' Each chunk is appended after the bytes collected so far. With chunks of 127 and 50
            ' bytes, the first fills indexes 0 to 126 and the second starts at 127, growing the
            ' array to 177 bytes.
            If readbinary And TV.TypeCode = DxfCode.BinaryChunk Then ' Binary is always 310
                CPArray = TV.Value
                If counter = 1 Then
                    startIndex = 0
                    counter = 2
                Else
                    startIndex = DataAsArray.Length
                    counter = counter + 1
                End If
                len = startIndex + CPArray.Length - 1
                ReDim Preserve DataAsArray(len)
                CPArray.CopyTo(DataAsArray, startIndex)
            End If

        Next

SkipFromHere:
        ' DataAsArray stays Nothing when no chunk followed a "{", which leaves FileString empty.
        If Not IsNothing(DataAsArray) Then

            FileString = CUtility.ByteArrayToStr(DataAsArray)
        End If
        Try
            ' Text that does not begin with "<?" but begins with "???" loses those three
            ' characters, so the XML load in GenerateLayerXData starts from the fourth character.
            If Not FileString.StartsWith("<?") Then
                If FileString.StartsWith("???") Then
                    FileString = FileString.Remove(0, 3)

                End If
            End If
        Catch ex As Exception

        End Try

        Return FileString
    End Function
End Class
