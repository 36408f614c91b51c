' Shared helpers on HyDrawObjectsManager that work on the active drawing. One rewrites the handle
' keys stored in parts-list table rows after a symbol is replaced, and one writes custom data to a
' table cell and flips its content color. Two prepare xdata: one registers an application name and
' the other packs a string into binary chunks of at most 127 bytes. Two functions build a
' HyDrawSystem.HyDSystem by sorting entities into ports, envelopes, connections and components,
' taken either from one block reference's definition or from entities found by xdata application
' name across the drawing. GetSubSystemObjId returns the block reference behind the document's
' current long transaction, the kind of id GetHyDrawSystemForSubSystem takes. SetCustomData and
' RegisterXDataApp run inside a transaction the caller already holds, the others open and close
' their own, and no state is shared between methods.
Imports System.Text
Imports Autodesk
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Public Class HyDrawObjectsManager
    Implements IExtensionApplication


#Region "API Usage"

    '---------------------------------------------------------------------------------
    Public Shared Sub UpdatePartListTableForReplace(ByVal OldSymbolHandle As String, ByVal NewSymbolHandle As String)
        '---------------------------------------------------------------------------------


        Dim oDoc As Document = acApp.DocumentManager.MdiActiveDocument

        Dim acSSFltr As SelectionFilter
        Dim acSSPrompt As PromptSelectionResult
        Dim acSSet As SelectionSet
        Dim acSSetVals(0) As TypedValue
        Dim acSSetIDs() As ObjectId
        Dim acDBLock As DocumentLock
        Dim acTrnsMgr As Transaction
        Dim oTable As Table
        Dim oTableID As ObjectId
        Dim oEntity As Entity
        Dim oBlockReference As BlockReference
        Dim bolName As Boolean
        Dim strSymbolHandle As String
        Dim i As Integer
        '-----------------------------------------------------------------------------

        '-----------------------------------------------------------------------------
        acSSetVals(0) = New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDrawPartsList")

        '--------------------------------------------------------------------------------
        '   Crea il filtro di selezione per i biglietti e lo passa alla funzione
        '   su tutto il documento
        '--------------------------------------------------------------------------------
        acSSFltr = New SelectionFilter(acSSetVals)
        ' SelectAll with a filter on the xdata application name returns every entity carrying
        ' VESTHyDrawPartsList xdata; when nothing matches, Status is not OK and the method returns
        ' without starting a transaction or taking a lock.
        acSSPrompt = oDoc.Editor.SelectAll(acSSFltr)
        acSSet = acSSPrompt.Value
        '-----------------------------------------------------------------------------

        If acSSPrompt.Status = PromptStatus.OK Then
            acSSet = acSSPrompt.Value
            If Not acSSet Is Nothing Then
                '          
                acTrnsMgr = oDoc.Database.TransactionManager.StartTransaction

                '   Blocca il documento x modifiche interne di autocad  x evitare tilt
                acDBLock = oDoc.LockDocument(DocumentLockMode.ExclusiveWrite)

                ' All tables share one transaction, so an exception while reading or rewriting any
                ' row aborts every change made so far; the exception is swallowed and the caller
                ' gets no sign of failure.
                Try
                    '------------------------------------------------------------------------------------------
                    '   Apre tutti gli oggetti in scrittura
                    '------------------------------------------------------------------------------------------
                    acSSetIDs = acSSet.GetObjectIds

                    For Each oTableID In acSSetIDs
                        ' Entities are opened for read and only tables are upgraded to write, so
                        ' other entities that carry the same xdata are passed over untouched.
                        oEntity = acTrnsMgr.GetObject(oTableID, OpenMode.ForRead)

                        If TypeOf oEntity Is Table Then
                            oTable = oEntity
                            oTable.UpgradeOpen()
                            bolName = False
                            For i = 0 To oTable.Rows.Count - 1
                                bolName = True
                                ' GetCustomData throws for a row that has no Handle entry;
                                ' catching it is how such rows are skipped, and bolName is reset
                                ' to True for each row so one missing entry does not affect the
                                ' next.
                                Try
                                    strSymbolHandle = oTable.Rows(i).GetCustomData("Handle")
                                Catch ex As Exception
                                    bolName = False
                                End Try

                                If bolName = True Then
                                    ' The stored string is a ";" list of keys such as "Key123_Comp";
                                    ' the old handle is replaced only where no digit adjoins it, so
                                    ' "123" does not match inside "1234".
                                    If strSymbolHandle.Contains(OldSymbolHandle) Then
                                        ' Contains is only a cheap prefilter and the regex
                                        ' decides. Example: with old 12 and new 99,
                                        ' "Key12_A;Key312_B;Key120_C" becomes
                                        ' "Key99_A;Key312_B;Key120_C". If every occurrence has a
                                        ' digit next to it, the value is written back unchanged.
                                        oTable.Rows(i).SetCustomData("Handle", RegularExpressions.Regex.Replace(strSymbolHandle, "(?<![0-9])" & RegularExpressions.Regex.Escape(OldSymbolHandle) & "(?![0-9])", NewSymbolHandle))
                                    End If
                                End If
                            Next
                        End If
                    Next

                    ' The commit is reached only after every selected table and every row has been
                    ' processed without an exception.
                    acTrnsMgr.Commit()

                Catch ex As Exception
                    acTrnsMgr.Abort()
                Finally
                    ' Clean up
                    acTrnsMgr.Dispose()
                    ' The lock is released after the transaction is disposed, on both the commit
                    ' and the abort paths.
                    acDBLock.Dispose()
                End Try
            End If
        End If
    End Sub

    '------------------------------------------------------------------------------------
    Private Shared Sub SetCustomData(ByRef mPartListTable As Table, ByVal RowIndex As Integer, ByVal ColumnIndex As Integer, ByVal PropName As String, ByVal PropValue As String, ByVal oDataType As String)
        '------------------------------------------------------------------------------------


        mPartListTable.Cells(RowIndex, ColumnIndex).SetCustomData(PropName, PropValue)
        ' The caller's type string is stored under DATATYPE next to the property, so each written
        ' cell carries both the value and its type tag.
        mPartListTable.Cells(RowIndex, ColumnIndex).SetCustomData("DATATYPE", oDataType)

        ' The cell's first content is taken, so the cell must hold at least one content; the new
        ' color is later written through this object.
        Dim oOriginalCellContent As CellContent = mPartListTable.Cells(RowIndex, ColumnIndex).Contents(0)

        Dim oColorCellValue As Integer = 0
        ' A cell with no CellColor entry throws on read. That exception is ignored, so the stored
        ' color defaults to 0.
        Try
            oColorCellValue = mPartListTable.Cells(RowIndex, ColumnIndex).GetCustomData("CellColor")
        Catch ex As Exception

        End Try

        ' The current index is saved as CellColor only when it differs from both the stored value
        ' and cell (0,0)'s index. Example: stored 0, this cell 7, cell (0,0) 1 gives CellColor 7;
        ' if cell (0,0) were 7, nothing would be saved. VB's And evaluates both sides.
        If oOriginalCellContent.ContentColor.ColorIndex <> oColorCellValue And mPartListTable.Cells(0, 0).Contents(0).ContentColor.ColorIndex <> oColorCellValue Then
            mPartListTable.Cells(RowIndex, ColumnIndex).SetCustomData("CellColor", oOriginalCellContent.ContentColor.ColorIndex)
        End If

        ' The new color depends on cell (0,0), not on this cell. When (0,0) shows red, this cell
        ' gets ColorMethod.None with index 0, otherwise red. For RowIndex 0 and ColumnIndex 0 the
        ' compared cell is the one being recolored, so each call alternates it.
        If mPartListTable.Cells(0, 0).Contents(0).ContentColor = Color.FromColor(System.Drawing.Color.Red) Then
            oOriginalCellContent.ContentColor = Color.FromColorIndex(ColorMethod.None, 0)
        Else
            oOriginalCellContent.ContentColor = Color.FromColor(System.Drawing.Color.Red)
        End If

    End Sub

    '-------------------------------------------------------------------------------------------
    Friend Shared Sub RegisterXDataApp(ByVal acDocument As Document, ByVal oTrans As Transaction, ByVal AppName As String)
        '-------------------------------------------------------------------------------------------

        Dim rat As RegAppTable
        Dim ratr As RegAppTableRecord
        ' ObjectId.GetObject opens through the top transaction of the database, so oTrans must be
        ' the active transaction of acDocument's database when this is called.
        rat = acDocument.Database.RegAppTableId.GetObject(OpenMode.ForWrite)
        ' Has makes repeated calls harmless: a name already registered is left alone and nothing
        ' is added. Xdata written under AppName needs this registration first.
        If Not rat.Has(AppName) Then
            ratr = New RegAppTableRecord()
            ratr.Name = AppName
            rat.Add(ratr)
            ' Handing the new record to oTrans ties it to that transaction, so it is kept on
            ' commit and discarded on abort.
            oTrans.AddNewlyCreatedDBObject(ratr, True)
        End If

    End Sub

    '============================================================================================
    ' Starting with v2007 you can save up to 16Kb of xdata with no problem.
    ' Prior to v2007, you had to be careful with the way you write the xdata
    ' because of the 127-character limit.
    ' Here we take advantage of the fact that a single string can contain up to 16K chars
    '============================================================================================
    Friend Shared Function GetBufferFromString(ByVal Str As String, ByVal AppName As String) As ResultBuffer

        Dim s As String
        ' The result always starts with the application-name value, followed by zero or more
        ' binary chunks of the UTF-8 bytes of Str, in order.
        Dim rbuff As New ResultBuffer
        rbuff.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppName))

        Dim x As New System.Text.UTF8Encoding
        Dim buffer(126) As Byte
        Dim start As Integer = 0
        Dim bytes As Byte() = x.GetBytes(Str)

        ' The / is floating division and the bound is rounded to Integer. For 300 bytes, 299/127 ≈
        ' 2.35 rounds to 2, giving three passes with chunks of 127, 127 and 46 bytes. An empty
        ' string gives -1/127, which rounds to 0: one pass that adds nothing, leaving only the app
        ' name.
        For i As Integer = 0 To (bytes.Length - 1) / 127
            ' A full 127-byte chunk is taken only while more than 127 bytes remain after start;
            ' exactly 127 remaining falls to the branch below as the final chunk.
            If (start < bytes.Length - 127) Then
                Array.Copy(bytes, start, buffer, 0, 127)
                rbuff.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, buffer))
                start = start + 127
            ElseIf (start < bytes.Length) Then
                ' We need to define a smaller buffer here
                Dim tmpSize As Integer = bytes.Length - start
                ' The last chunk is sized to the bytes left so no padding is stored; ReDim gives
                ' buffer a new array of that length.
                ReDim buffer(tmpSize - 1)
                Array.Copy(bytes, start, buffer, 0, tmpSize)
                rbuff.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, buffer))
                ' start moves past the end here, so any later pass of the loop matches neither
                ' branch and adds nothing.
                start = start + 127
            End If
        Next

        Return rbuff

    End Function

    '-------------------------------------------------------------------------------------
    Public Shared Function GetHyDrawSystemForSubSystem(ByVal SubSystemObjectID As ObjectId) As HyDrawSystem.HyDSystem
        '-------------------------------------------------------------------------------------

        Dim acTrans As Transaction = ActiveDWGDocument.Database.TransactionManager.StartTransaction
        '-------------------------------------------------------------------------------------
        Dim HyDSystem As New HyDrawSystem.HyDSystem
        '-------------------------------------------------------------------------------------

        '-------------------------------------------------------------------------------------
        Dim oSymbolProperty As HyDrawCAD_InsertSymbol.SymbolProperty
        Dim oConnectionProperty As HyDrawCAD_Connections.ConnectionProperties
        '-------------------------------------------------------------------------------------

        Try
            Dim oBlockReference As BlockReference
            Dim oBlockTableRecord As BlockTableRecord
            Dim oBlockTableRecordEnum As BlockTableRecordEnumerator
            Dim oEntity As Entity
            Dim bolValidSymbol As Boolean
            Dim strComponentType As String

            ' SubSystemObjectID must refer to a BlockReference; any other object fails the
            ' assignment, and the Catch turns that into a Nothing result.
            oBlockReference = acTrans.GetObject(SubSystemObjectID, OpenMode.ForRead)
            oBlockTableRecord = acTrans.GetObject(oBlockReference.BlockTableRecord, OpenMode.ForRead)
            ' Only the entities inside the referenced block's definition are walked, not the rest
            ' of the drawing.
            oBlockTableRecordEnum = oBlockTableRecord.GetEnumerator
            oSymbolProperty = New HyDrawCAD_InsertSymbol.SymbolProperty(ActiveDWGDocument)
            oConnectionProperty = New HyDrawCAD_Connections.ConnectionProperties(ActiveDWGDocument)
            '-------------------------------------------------------------------------------------

            '-------------------------------------------------------------------------------------
            While oBlockTableRecordEnum.MoveNext()
                oEntity = acTrans.GetObject(oBlockTableRecordEnum.Current, OpenMode.ForRead)
                '-------------------------------------------------------------------------------------
                If TypeOf oEntity Is BlockReference Then
                    '-------------------------------------------------------------------------------------
                    bolValidSymbol = oSymbolProperty.IsValidSymbol(oEntity)
                    '-------------------------------------------------------------------------------------
                    If bolValidSymbol = True Then
                        ' Order of the tests decides the category: a component type of PORT in any
                        ' case comes first, then envelope, then connector, and any other valid
                        ' symbol becomes a component; symbols flagged as none-components are left
                        ' out.
                        strComponentType = oSymbolProperty.GetComponentType(oEntity)
                        If Not oSymbolProperty.IsNoneComponentSymbol(oEntity) Then

                            If strComponentType.ToUpperInvariant = "PORT" Then
                                AddPort(HyDSystem, oEntity, oSymbolProperty)
                            Else
                                If oSymbolProperty.IsEnvelope(oEntity) Then
                                    AddEnvelope(HyDSystem, oEntity, oSymbolProperty)
                                Else
                                    If oSymbolProperty.IsHyDrawConnector(oEntity) Then
                                        AddConnection(HyDSystem, oEntity, oConnectionProperty)
                                    Else
                                        AddComponent(HyDSystem, oEntity, oSymbolProperty)
                                    End If
                                End If
                            End If

                        End If
                    End If
                    '-------------------------------------------------------------------------------------
                ElseIf TypeOf oEntity Is Polyline Then
                    '-------------------------------------------------------------------------------------
                    If oConnectionProperty.IsValidConnectionLine(oEntity) Then
                        '-------------------------------------------------------------------------------------
                        'Aggiunge la linea all'Hydsystem (Connessioni e Buttefuori)
                        '-------------------------------------------------------------------------------------
                        AddConnection(HyDSystem, oEntity, oConnectionProperty)
                        '-------------------------------------------------------------------------------------
                    Else
                        '-------------------------------------------------------------------------------------
                        'Aggiunce eventuali buttafuori HYdraULIC che non hanno connessioni
                        '-------------------------------------------------------------------------------------
                        If oSymbolProperty.IsEnvelope(oEntity) Then
                            AddEnvelope(HyDSystem, oEntity, oSymbolProperty)
                        End If
                        '-------------------------------------------------------------------------------------
                    End If
                    '-------------------------------------------------------------------------------------
                End If

                ' Each entity is disposed as soon as its Add call returns, so those calls receive
                ' an object that is only used for the length of that call.
                oEntity.Dispose()
                oEntity = Nothing
            End While

            ' Nothing is modified, so the commit only ends the read transaction; no document lock
            ' is taken in this function.
            acTrans.Commit()

        Catch ex As Exception
            acTrans.Abort()
            ' Any failure gives Nothing instead of a partial system, so callers must test the
            ' result before using it.
            Return Nothing
        Finally
            acTrans.Dispose()
        End Try

        Return HyDSystem

    End Function

    ''' <summary>
    ''' Builds one HyDSystem from the whole drawing in two SelectAll passes inside one read
    ''' transaction: first every entity tagged VESTHyDraw, then polylines tagged VESTHyDrawEnv, so
    ''' envelopes without connections are also collected.
    ''' </summary>
    Public Shared Function GetHyDrawSystemForSubSystemFromModelSpace() As HyDrawSystem.HyDSystem
        Dim HyDSystem As New HyDrawSystem.HyDSystem
        Dim acTypValAr() As TypedValue
        Dim acSelFtr As SelectionFilter
        Dim acSSPrompt As PromptSelectionResult
        Dim acSSet As SelectionSet
        Dim SSoids() As ObjectId
        acTypValAr = New TypedValue(0) {}
        ' One transaction covers both passes; on any exception it aborts and the function returns
        ' Nothing rather than a partly filled system.
        Dim oTrans As Transaction = ActiveDWGDocument.Database.TransactionManager.StartTransaction
        Try
            ''$$$$$$$$$$$$$$start symbols$$$$$$$$$$$$$$$$$$$$$$$$$$$
            Dim oSymbolProperty As HyDrawCAD_InsertSymbol.SymbolProperty = New HyDrawCAD_InsertSymbol.SymbolProperty(ActiveDWGDocument)
            Dim oConnectionProperty As HyDrawCAD_Connections.ConnectionProperties = New HyDrawCAD_Connections.ConnectionProperties(ActiveDWGDocument)
            ''$$$$$$$$$$$$$$end symbols$$$$$$$$$$$$$$$$$$$$$$$$$$$

            acTypValAr(0) = New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDraw") ' si aggiunge all'array il type value che filtra le entita' aventi xdata
            acSelFtr = New SelectionFilter(acTypValAr)
            acSSPrompt = ActiveDWGDocument.Editor.SelectAll(acSelFtr)
            ' acSSet is assigned only on OK; otherwise it keeps its default Nothing and the first
            ' pass is skipped.
            If acSSPrompt.Status = PromptStatus.OK Then acSSet = acSSPrompt.Value
            If Not acSSet Is Nothing Then
                SSoids = acSSet.GetObjectIds
                For Each soid As ObjectId In SSoids
                    Dim oEntity As Entity = oTrans.GetObject(soid, OpenMode.ForRead)
                    ' Same classification and order as GetHyDrawSystemForSubSystem, applied to
                    ' each selected entity rather than to one block's contents.
                    If TypeOf oEntity Is BlockReference Then
                        ''$$$$$$$$$$$$$$start symbols$$$$$$$$$$$$$$$$$$$$$$$$$$$
                        If oSymbolProperty.IsValidSymbol(oEntity) Then
                            Dim strComponentType = oSymbolProperty.GetComponentType(oEntity)
                            If Not oSymbolProperty.IsNoneComponentSymbol(oEntity) Then
                                If strComponentType.ToUpperInvariant = "PORT" Then
                                    AddPort(HyDSystem, oEntity, oSymbolProperty)
                                Else
                                    If oSymbolProperty.IsEnvelope(oEntity) Then
                                        AddEnvelope(HyDSystem, oEntity, oSymbolProperty)
                                    Else
                                        If oSymbolProperty.IsHyDrawConnector(oEntity) Then
                                            AddConnection(HyDSystem, oEntity, oConnectionProperty)
                                        Else
                                            AddComponent(HyDSystem, oEntity, oSymbolProperty)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        ''$$$$$$$$$$$$$$end symbols$$$$$$$$$$$$$$$$$$$$$$$$$$$


                    ElseIf TypeOf oEntity Is Polyline Then

                        'verifica se e' una linea di connessione
                        If oConnectionProperty.IsValidConnectionLine(oEntity) Then
                            'aggiunge la linea all'Hydsystem (Connessioni e Buttefuori)
                            AddConnection(HyDSystem, oEntity, oConnectionProperty)
                        Else
                            'aggiunce eventuali buttafuori HYDTRAULIC che non hanno connessioni
                            If oSymbolProperty.IsEnvelope(oEntity) Then AddEnvelope(HyDSystem, oEntity, oSymbolProperty)
                        End If
                    End If

                    oEntity.Dispose()
                    oEntity = Nothing
                Next
            End If

            acTypValAr = New TypedValue(0) {}
            ' A fresh one-element filter for the second pass. A polyline that carries both
            ' application names and is judged an envelope is handed to AddEnvelope once in each
            ' pass.
            acTypValAr(0) = New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDrawEnv") ' si aggiunge all'array il type value che filtra le entita' aventi xdata dei buttafuori
            acSelFtr = New SelectionFilter(acTypValAr)
            acSSPrompt = ActiveDWGDocument.Editor.SelectAll(acSelFtr)
            ' Cleared so a failed second selection cannot reuse the first pass's set.
            acSSet = Nothing
            If acSSPrompt.Status = PromptStatus.OK Then acSSet = acSSPrompt.Value
            If Not acSSet Is Nothing Then
                SSoids = acSSet.GetObjectIds
                For Each soid As ObjectId In SSoids
                    Dim oEntity As Entity = oTrans.GetObject(soid, OpenMode.ForRead)
                    If TypeOf oEntity Is Polyline Then
                        'aggiunce i buttafuori  che non hanno connessioni
                        If oSymbolProperty.IsEnvelope(oEntity) Then AddEnvelope(HyDSystem, oEntity, oSymbolProperty)
                    End If
                    oEntity.Dispose()
                    oEntity = Nothing
                Next
            End If

            ' Only reads happen here; the commit just closes the transaction.
            oTrans.Commit()
        Catch ex As Exception
            oTrans.Abort()
            Return Nothing
        Finally
            oTrans.Dispose()
        End Try

        Return HyDSystem

    End Function

    '-------------------------------------------------------------------------------------
    Public Shared Function GetSubSystemObjId() As ObjectId
        '-------------------------------------------------------------------------------------

        '-------------------------------------------------------------------------------------
        GetSubSystemObjId = Nothing
        '-------------------------------------------------------------------------------------

        Dim acLongTrans As ObjectId = acApp.LongTransactionManager.CurrentLongTransactionFor(ActiveDWGDocument)
        ' The lock is taken before the transaction and released in the outer Finally, so it is
        ' freed even when starting the transaction fails.
        Dim acDBLock As DocumentLock = ActiveDWGDocument.LockDocument(DocumentLockMode.ExclusiveWrite)
        Try

            Dim acTrnsMgr As Transaction = ActiveDWGDocument.Database.TransactionManager.StartTransaction
            Try

                ' With no current long transaction for the document, the result stays
                ' ObjectId.Null from the assignment above.
                If Not acLongTrans = ObjectId.Null Then

                    Dim oBrefTransID As ObjectId
                    Dim oBrefTrans As LongTransaction = acLongTrans.GetObject(OpenMode.ForWrite, False)
                    ' OriginBlock is the block definition the long transaction was opened from;
                    ' its references lead back to the inserted subsystem.
                    Dim oBrefTransBT As ObjectId = oBrefTrans.OriginBlock
                    Dim oBrefTransBTR As BlockTableRecord = oBrefTransBT.GetObject(OpenMode.ForRead, False)

                    ' GetBlockReferenceIds(True, False) returns direct references only, and the
                    ' first one is taken, so with several insertions the collection order decides.
                    ' An empty collection makes Item(0) throw, which aborts the transaction and
                    ' leaves the result Null.
                    Dim OidCollection As ObjectIdCollection = oBrefTransBTR.GetBlockReferenceIds(True, False)
                    oBrefTransID = OidCollection.Item(0)

                    GetSubSystemObjId = oBrefTransID

                End If

                acTrnsMgr.Commit()
            Catch ex As Exception
                ' Failures are swallowed, so callers can only detect them through a Null result.
                acTrnsMgr.Abort()
            Finally
                acTrnsMgr.Dispose()
            End Try
        Finally
            If acDBLock IsNot Nothing Then acDBLock.Dispose()
        End Try

    End Function

#End Region

End Class
