' Reads, edits and writes back the attributes of block references named "PORT" (compared in upper
' case) in model space, using DataGridViewPorts as the editing surface. Readports adds one grid
' row per PORT block and stores that block's handle value in the row Tag. SavePortName and
' DiplayDualPortName later match rows to blocks by comparing that Tag with the handle value again.
' SaveDualPortName builds the visible PORT_NAME text from the two name columns and the two check
' boxes, and stores both raw names plus a display code as "DualPortName" xdata. Every method
' except SaveDualPortName takes an exclusive write lock and does its work in its own transaction,
' while SaveDualPortName runs inside the caller's transaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.OpenMode
Imports Autodesk.AutoCAD.Runtime
Imports BaseDrawingUtility
Imports RenneRo
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_Utility

Partial Friend Class FModifyMaster
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Sets the height of each PORT_NAME attribute on each PORT block in model space to 2 drawing
    ''' units. The block name is compared in upper case, but the attribute tag must match exactly.
    ''' </summary>
    Private Sub ChangePortName()

        Dim docLock As DocumentLock
        Dim acTrans As Transaction
        Dim i As Integer
        Dim acBlkTbl As BlockTable
        Dim acBlkTblRec As BlockTableRecord
        Dim acBlks As BlockReference
        Dim acAttRefs As AttributeCollection
        Dim acAttRef As AttributeReference

        Try

            ' The lock is released in the Finally below. If locking or starting the transaction
            ' throws an AutoCAD exception, the outer Catch ends the method silently with nothing
            ' changed.
            docLock = acDoc.LockDocument(DocumentLockMode.ExclusiveWrite, Nothing, Nothing, False)
            acTrans = acDoc.Database.TransactionManager.StartTransaction

            Try
                acBlkTbl = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)

                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)

                For Each ObjectID As ObjectId In acBlkTblRec

                    Dim cObject As DBObject = acTrans.GetObject(ObjectID, OpenMode.ForRead)
                    If TypeOf (cObject) Is BlockReference Then
                        acBlks = cObject
                        If acBlks.Name.ToUpper = "PORT" Then

                            acAttRefs = acBlks.AttributeCollection

                            For i = 0 To acAttRefs.Count - 1

                                acAttRef = acTrans.GetObject(acAttRefs(i), OpenMode.ForRead)

                                If acAttRef.Tag = "PORT_NAME" Then
                                    ' Only matching attributes are upgraded to write, so every
                                    ' other attribute stays read-only.
                                    acAttRef.UpgradeOpen()

                                    acAttRef.Height = 2
                                End If

                            Next
                        End If
                    End If
                Next

                ' Commit keeps all height changes together. An AutoCAD exception anywhere in the
                ' scan aborts the transaction, so none of the changes from this pass are kept.
                acTrans.Commit()

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()

            Finally
                docLock.Dispose()
                acTrans.Dispose()
            End Try
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Writes grid values back to the drawing. Each grid row k gets its own lock and transaction
    ''' and a full scan of model space, so the cost grows as rows times entities. Only attributes of
    ''' the block whose handle value equals the row Tag are changed. Rows that committed stay
    ''' committed even when a later row fails.
    ''' </summary>
    Private Function SavePortName() As Boolean
        Try

            Dim docLock As DocumentLock
            Dim acTrans As Transaction
            Dim acBlkTbl As BlockTable
            Dim i As Integer
            Dim acBlkTblRec As BlockTableRecord
            Dim acBlks As BlockReference
            Dim acAttRefs As AttributeCollection
            Dim acAttRef As AttributeReference

            ' Starts True and turns False for good once any row's transaction aborts. The loop
            ' still goes on to the remaining rows.
            Dim allSaved As Boolean = True
            For k = 0 To DataGridViewPorts.RowCount - 1

                docLock = acDoc.LockDocument(DocumentLockMode.ExclusiveWrite, Nothing, Nothing, False)
                acTrans = acDoc.Database.TransactionManager.StartTransaction

                Try
                    acBlkTbl = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)

                    acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)

                    For Each ObjectID As ObjectId In acBlkTblRec

                        Dim cObject As DBObject = acTrans.GetObject(ObjectID, OpenMode.ForRead)
                        If TypeOf (cObject) Is BlockReference Then
                            acBlks = cObject
                            If acBlks.Name.ToUpper = "PORT" Then

                                acAttRefs = acBlks.AttributeCollection

                                For i = 0 To acAttRefs.Count - 1

                                    acAttRef = acTrans.GetObject(acAttRefs(i), OpenMode.ForRead)

                                    If acAttRef.Tag = "PORT_NAME" Then

                                        ' Row Tag is an Object holding the handle value that
                                        ' Readports stored, so this equality is resolved at run
                                        ' time.
                                        If acBlks.Handle.Value = DataGridViewPorts.Rows(k).Tag Then
                                            ' PORT_NAME text and its xdata are both produced by
                                            ' SaveDualPortName from columns 1 and 2.
                                            SaveDualPortName(acTrans, acAttRef, DataGridViewPorts.Rows(k).Cells(1).Value, DataGridViewPorts.Rows(k).Cells(2).Value)
                                        End If
                                    ElseIf acAttRef.Tag = "PORT_TYPE" Then

                                        If acBlks.Handle.Value = DataGridViewPorts.Rows(k).Tag Then
                                            ' PORT_TYPE is written only when column 5 has a value.
                                            ' If column 3 equals the localized "Electrical"
                                            ' string, the text is blanked. Otherwise it becomes
                                            ' "INT" when column 5 equals the first PortType item,
                                            ' and "EXT" for anything else.
                                            If Not DataGridViewPorts.Rows(k).Cells(5).Value Is Nothing Then
                                                acAttRef.UpgradeOpen()

                                                If DataGridViewPorts.Rows(k).Cells(3).Value = resManager.GetString("Electrical") Then
                                                    acAttRef.TextString = ""

                                                ElseIf DataGridViewPorts.Rows(k).Cells(5).Value = PortType.Items(0) Then
                                                    acAttRef.TextString = "INT"
                                                Else
                                                    acAttRef.TextString = "EXT"
                                                End If
                                            End If
                                        End If
                                    ElseIf acAttRef.Tag.ToUpper = "FREE2" Then

                                        If acBlks.Handle.Value = DataGridViewPorts.Rows(k).Tag Then
                                            If Not DataGridViewPorts.Rows(k).Cells(4).Value Is Nothing Then
                                                acAttRef.UpgradeOpen()

                                                If DataGridViewPorts.Rows(k).Cells(3).Value = resManager.GetString("Electrical") Then
                                                    acAttRef.TextString = ""

                                                Else
                                                    acAttRef.TextString = DataGridViewPorts.Rows(k).Cells(4).Value

                                                End If
                                            End If
                                        End If
                                    ElseIf acAttRef.Tag.ToUpper = "FREE1" Then
                                        ' FREE1 stores the column 3 value itself, which is the
                                        ' same value that decides the blanking of PORT_TYPE and
                                        ' FREE2.
                                        If acBlks.Handle.Value = DataGridViewPorts.Rows(k).Tag Then
                                            If Not DataGridViewPorts.Rows(k).Cells(3).Value Is Nothing Then
                                                acAttRef.UpgradeOpen()

                                                acAttRef.TextString = DataGridViewPorts.Rows(k).Cells(3).Value
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next

                    acTrans.Commit()

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    acTrans.Abort()
                    allSaved = False
                Finally
                    docLock.Dispose()
                    acTrans.Dispose()
                End Try
            Next

            Return allSaved
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

            ' Reached only for AutoCAD exceptions thrown outside the per-row Try, such as from
            ' locking. Other exception types propagate to the caller.
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Uses one transaction to rewrite each matched PORT_NAME attribute with the current check box
    ''' state. It leaves PORT_TYPE, FREE1 and FREE2 alone. Here the lock is taken outside the Try,
    ''' so a failure to lock reaches the caller.
    ''' </summary>
    Private Sub DiplayDualPortName()

        Dim docLock As DocumentLock
        Dim acTrans As Transaction
        Dim i, k As Integer
        Dim acBlkTbl As BlockTable
        Dim acBlkTblRec As BlockTableRecord
        Dim acBlks As BlockReference
        Dim acAttRefs As AttributeCollection
        Dim acAttRef As AttributeReference

        docLock = acDoc.LockDocument(DocumentLockMode.ExclusiveWrite, Nothing, Nothing, False)
        acTrans = acDoc.Database.TransactionManager.StartTransaction

        Try
            acBlkTbl = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)

            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)

            For Each ObjectID As ObjectId In acBlkTblRec

                Dim cObject As DBObject = acTrans.GetObject(ObjectID, OpenMode.ForRead)
                If TypeOf (cObject) Is BlockReference Then
                    acBlks = cObject
                    If acBlks.Name.ToUpper = "PORT" Then

                        acAttRefs = acBlks.AttributeCollection

                        For i = 0 To acAttRefs.Count - 1

                            acAttRef = acTrans.GetObject(acAttRefs(i), OpenMode.ForRead)

                            If acAttRef.Tag = "PORT_NAME" Then

                                ' For each PORT_NAME attribute, every grid row is checked. If two
                                ' rows carried the same Tag, both would write, and the later row's
                                ' text and xdata would remain.
                                For k = 0 To DataGridViewPorts.Rows.Count - 1
                                    If acBlks.Handle.Value = DataGridViewPorts.Rows(k).Tag Then
                                        SaveDualPortName(acTrans, acAttRef, DataGridViewPorts.Rows(k).Cells(1).Value, DataGridViewPorts.Rows(k).Cells(2).Value)
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            Next

            acTrans.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' The error is shown before Abort, which discards every attribute rewritten so far in
            ' this pass.
            MsgBox(ex.Message)
            acTrans.Abort()

        Finally
            docLock.Dispose()
            acTrans.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' oAttr must already be opened through otrans, because it is upgraded to write here. The
    ''' display code is 2 when both boxes are checked, 0 for name only, 1 for other name only and 3
    ''' for neither. Readports turns the same codes back into check box states.
    ''' </summary>
    Private Sub SaveDualPortName(ByVal otrans As Transaction, ByVal oAttr As AttributeReference, ByVal PortName As String, ByVal OtherName As String)

        Dim xdata As ResultBuffer
        Dim alignment As Double
        ' Nothing is turned into an empty string so that Trim, the concatenation and the xdata
        ' strings below always receive a string.
        If PortName Is Nothing Then PortName = String.Empty
        If OtherName Is Nothing Then OtherName = String.Empty
        oAttr.UpgradeOpen()
        oAttr.TextString = String.Empty

        If chkName.Checked And ChkOtherName.Checked Then
            ' Example: PortName "P1" and OtherName "Pump" give "P1(Pump)". With OtherName "  " the
            ' text is just "P1", trimmed.
            If Not OtherName.Trim = String.Empty Then

                oAttr.TextString = PortName & "(" & OtherName & ")"
            Else
                oAttr.TextString = PortName.Trim
            End If

            alignment = 2
        Else
            If chkName.Checked = True Then
                oAttr.TextString = PortName
                alignment = 0
            ElseIf ChkOtherName.Checked = True Then
                oAttr.TextString = OtherName

                alignment = 1
            ElseIf chkName.Checked = False And ChkOtherName.Checked = False Then
                oAttr.TextString = String.Empty
                alignment = 3

            End If
        End If

        ' Xdata layout, in order: app name "DualPortName", raw port name, raw other name, then the
        ' display code as a real. The names are stored untrimmed even when the shown text was
        ' trimmed.
        xdata = New ResultBuffer
        xdata.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DualPortName"))

        xdata.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, PortName))

        xdata.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, OtherName))

        xdata.Add(New TypedValue(DxfCode.ExtendedDataReal, alignment))

        ' The application name must exist in the RegAppTable before xdata that uses it can be
        ' assigned. The record is also added to otrans, so it is kept on commit and dropped on
        ' abort together with the attribute change.
        Dim oRegAppTable As RegAppTable = acDoc.Database.RegAppTableId.GetObject(OpenMode.ForWrite)

        If oRegAppTable.Has(xdata.AsArray()(0).Value) = False Then
            Dim oRegAppTableRecord As New RegAppTableRecord
            oRegAppTableRecord.Name = CType(xdata.AsArray()(0).Value, String)
            oRegAppTable.Add(oRegAppTableRecord)

            otrans.AddNewlyCreatedDBObject(oRegAppTableRecord, True)
        End If

        ' Assigning XData replaces any earlier "DualPortName" data on this attribute with the new
        ' values.
        oAttr.XData = xdata

    End Sub
    ''' <summary>
    ''' Fills the grid with one row per PORT block, then sets both check boxes from the display code
    ''' read back from the drawing.
    ''' </summary>
    Private Sub Readports(ByRef oApplication As String)
        Try
            Dim SympropertyObj As New SymbolProperty(acDoc)

            Dim oDataGridViewRowIndex As Integer

            With DataGridViewPorts
                .ColumnHeadersHeight = ChangeDimValueAccordingToDPI(25, Me)

                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .AllowUserToOrderColumns = False

                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft


            End With


            Dim port, portname As String
            port = String.Empty
            portname = String.Empty
            ' The value left after the scan chooses the check boxes below. With no PORT blocks it
            ' stays 0, so only chkName ends up checked.
            Dim PortNamedCheckdIndex As Integer = 0

            Dim docLock As DocumentLock
            Dim acTrans As Transaction
            Dim i As Integer
            Dim acBlkTbl As BlockTable
            Dim acBlkTblRec As BlockTableRecord
            Dim acBlks As BlockReference
            Dim acAttRefs As AttributeCollection
            Dim acAttRef As AttributeReference

            docLock = acDoc.LockDocument(DocumentLockMode.ExclusiveWrite, Nothing, Nothing, False)
            acTrans = acDoc.Database.TransactionManager.StartTransaction

            Try
                acBlkTbl = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)

                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)


                For Each ObjectID As ObjectId In acBlkTblRec

                    Dim cObject As DBObject = acTrans.GetObject(ObjectID, OpenMode.ForRead)
                    If TypeOf (cObject) Is BlockReference Then
                        acBlks = cObject
                        If acBlks.Name.ToUpper = "PORT" Then

                            ' The row is added as soon as a PORT block is found, before its
                            ' attributes are read. A block without a PORT_NAME attribute therefore
                            ' leaves a row with no Tag, which no save method will match.
                            oDataGridViewRowIndex = DataGridViewPorts.Rows.Add

                            acAttRefs = acBlks.AttributeCollection

                            For i = 0 To acAttRefs.Count - 1

                                acAttRef = acTrans.GetObject(acAttRefs(i), OpenMode.ForRead)

                                If acAttRef.Tag = "PORT_NAME" Then

                                    ' GetPortNameOfShape fills portname, port and
                                    ' PortNamedCheckdIndex from this attribute. The index seen
                                    ' after the loop comes from the last PORT_NAME it read.
                                    GetPortNameOfShape(acTrans, acAttRef, portname, port, PortNamedCheckdIndex)

                                    DataGridViewPorts.Rows(oDataGridViewRowIndex).Cells(0).Value = oDataGridViewRowIndex

                                    DataGridViewPorts.Rows(oDataGridViewRowIndex).Cells(1).Value = portname

                                    ' The cell Tags keep a copy of the names as they were read,
                                    ' next to the cell Values shown in the grid.
                                    DataGridViewPorts.Rows(oDataGridViewRowIndex).Cells(1).Tag = portname


                                    DataGridViewPorts.Rows(oDataGridViewRowIndex).Cells(2).Value = port
                                    DataGridViewPorts.Rows(oDataGridViewRowIndex).Cells(2).Tag = port

                                    DataGridViewPorts.Rows(oDataGridViewRowIndex).Cells(6).ToolTipText = resManager.GetString("DeletePort")
                                    ' This handle value is the key that SavePortName and
                                    ' DiplayDualPortName compare against to find the block again.
                                    DataGridViewPorts.Rows(oDataGridViewRowIndex).Tag = acBlks.Handle.Value

                                End If
                            Next

                        End If

                    End If
                Next

                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                MsgBox(ex.Message)
                acTrans.Abort()
            Finally
                docLock.Dispose()
                acTrans.Dispose()
            End Try

            ' Maps the codes written by SaveDualPortName back to the check boxes. Any value
            ' outside 0 to 3 checks both boxes.
            If PortNamedCheckdIndex = 0 Then
                chkName.Checked = True
                ChkOtherName.Checked = False
            ElseIf PortNamedCheckdIndex = 1 Then
                chkName.Checked = False
                ChkOtherName.Checked = True
            ElseIf PortNamedCheckdIndex = 2 Then
                chkName.Checked = True
                ChkOtherName.Checked = True
            ElseIf PortNamedCheckdIndex = 3 Then
                chkName.Checked = False
                ChkOtherName.Checked = False
            Else
                chkName.Checked = True
                ChkOtherName.Checked = True

            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

            ' Only AutoCAD exceptions are caught here, so errors from the grid setup or other
            ' exception types propagate to the caller.
            Exit Sub
        End Try


    End Sub


End Class
