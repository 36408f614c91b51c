' Keeps a grid of port rows in step with the blocks named PORT in the drawing's model space.
' Readports fills the grid with one row per such block. Through GetPortNameOfShape it reads each
' PORT_NAME attribute's DualPortName xdata (port name, other name, display code), and creates that
' xdata from the visible text when it is absent. SavePortName and DiplayDualPortName find each
' block again by matching its handle value against the row Tag, then pass the attribute to
' SaveDualPortName, which rewrites the shown text from the two check boxes and stores the xdata.
' The public methods lock the document and open their own transaction, while SaveDualPortName and
' GetPortNameOfShape work inside the caller's open transaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Microsoft.VisualBasic
Imports System.Math
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_CommonFunction
Partial Class FModifyMasterSubSys
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each grid row gets its own lock and transaction, and each one rescans model space for the
    ''' block whose handle matches Rows(i).Tag. If one row fails, only that row is aborted; earlier
    ''' rows stay committed, the remaining rows are still saved and the function returns False.
    ''' </summary>
    Private Function SavePortName() As Boolean
        ' Only Autodesk runtime exceptions are caught, here and in each row's block; any other
        ' exception type leaves the method after the row's Finally has released its lock and
        ' transaction.
        Try
            Dim oTrans As Transaction
            Dim bAllSaved As Boolean = True
            For i As Integer = 0 To Me.DataGridViewPorts.RowCount - 1
                ' The lock is taken per row, so a failing row releases it in Finally before the
                ' next row locks again.
                Dim docLocked = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
                oTrans = acDoc.Database.TransactionManager.StartTransaction()
                Try
                    Dim oBlockTable As BlockTable = oTrans.GetObject(acDoc.Database.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    Dim oBlockTableRecord As BlockTableRecord = oTrans.GetObject(oBlockTable(BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    Dim oBlockTableRecordEnum As BlockTableRecordEnumerator = oBlockTableRecord.GetEnumerator
                    ' Every entity in model space is visited once for every row, so the cost grows
                    ' with rows times entities; only BlockReferences named PORT, in any case, are
                    ' examined further.
                    Do While oBlockTableRecordEnum.MoveNext
                        Dim oDBObj As DBObject = oTrans.GetObject(oBlockTableRecordEnum.Current, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                        If TypeOf oDBObj Is BlockReference Then
                            Dim oBlockReference As BlockReference = DirectCast(oDBObj, BlockReference)

                            If oBlockReference.Name.ToUpper = "PORT" Then
                                Dim oAttColl As AttributeCollection = oBlockReference.AttributeCollection
                                For j As Integer = 0 To oAttColl.Count - 1
                                    Dim oAttrRef As AttributeReference = oTrans.GetObject(oAttColl(j), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                                    ' PORT_NAME is compared with exact case, while FREE1 and FREE2
                                    ' are compared after upper-casing.
                                    If oAttrRef.Tag = "PORT_NAME" Then
                                        If oBlockReference.Handle.Value = Me.DataGridViewPorts.Rows(i).Tag Then
                                            ' Cells 1 and 2 hold the port name and the other name;
                                            ' SaveDualPortName builds the displayed text and the
                                            ' xdata from them and from the current check boxes.
                                            SaveDualPortName(oTrans, oAttrRef, DataGridViewPorts.Rows(i).Cells(1).Value, DataGridViewPorts.Rows(i).Cells(2).Value)
                                        End If

                                    ElseIf oAttrRef.Tag = "PORT_TYPE" Then
                                        If oBlockReference.Handle.Value = Me.DataGridViewPorts.Rows(i).Tag Then
                                            ' An empty type cell leaves PORT_TYPE unchanged.
                                            ' Example: cell 3 not equal to the localized
                                            ' Electrical text and cell 5 equal to the first
                                            ' PortType item writes INT; any other item writes EXT.
                                            If Not DataGridViewPorts.Rows(i).Cells(5).Value Is Nothing Then
                                                ' UpgradeOpen is needed because the attribute was
                                                ' opened ForRead above; it runs only when a value is
                                                ' about to be written.
                                                oAttrRef.UpgradeOpen()
                                                If DataGridViewPorts.Rows(i).Cells(3).Value = resManager.GetString("Electrical") Then
                                                    DirectCast(oAttrRef, DBText).TextString = ""
                                                Else
                                                    If DataGridViewPorts.Rows(i).Cells(5).Value = PortType.Items(0) Then
                                                        DirectCast(oAttrRef, DBText).TextString = "INT"
                                                    Else
                                                        DirectCast(oAttrRef, DBText).TextString = "EXT"
                                                    End If
                                                End If
                                            End If
                                        End If
                                    ElseIf oAttrRef.Tag.ToUpper = "FREE2" Then
                                        If oBlockReference.Handle.Value = Me.DataGridViewPorts.Rows(i).Tag Then
                                            If Not DataGridViewPorts.Rows(i).Cells(4).Value Is Nothing Then
                                                oAttrRef.UpgradeOpen()
                                                ' Electrical ports get a blank FREE2 even when cell
                                                ' 4 holds a value.
                                                If DataGridViewPorts.Rows(i).Cells(3).Value = resManager.GetString("Electrical") Then
                                                    DirectCast(oAttrRef, DBText).TextString = ""
                                                Else
                                                    DirectCast(oAttrRef, DBText).TextString = DataGridViewPorts.Rows(i).Cells(4).Value
                                                End If
                                            End If
                                        End If
                                    ElseIf oAttrRef.Tag.ToUpper = "FREE1" Then
                                        If oBlockReference.Handle.Value = Me.DataGridViewPorts.Rows(i).Tag Then
                                            If Not DataGridViewPorts.Rows(i).Cells(3).Value Is Nothing Then
                                                oAttrRef.UpgradeOpen()
                                                ' FREE1 takes the text of cell 3, the same cell that
                                                ' the Electrical checks compare against.
                                                DirectCast(oAttrRef, DBText).TextString = DataGridViewPorts.Rows(i).Cells(3).Value
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Loop
                    ' Committing per row makes this row's edits permanent whatever happens to
                    ' later rows.
                    oTrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' A failing row rolls back only its own writes and makes the overall result
                    ' False.
                    oTrans.Abort()
                    bAllSaved = False
                Finally
                    ' The lock is released and the transaction disposed whether the row committed
                    ' or aborted.
                    docLocked.Dispose()
                    oTrans.Dispose()
                End Try
            Next
            Return bAllSaved
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Re-applies the current check-box choice to every PORT block that has a matching grid row, in
    ''' a single transaction, so on an AutoCAD exception none of the blocks are changed. Only
    ''' PORT_NAME is rewritten; FREE1, FREE2 and PORT_TYPE are left as they are.
    ''' </summary>
    Private Sub DiplayDualPortName()
        Dim docLocked = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim oTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try
            Dim oBlockTable As BlockTable = oTrans.GetObject(acDoc.Database.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            Dim oBlockTableRecord As BlockTableRecord = oTrans.GetObject(oBlockTable(BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            Dim oBlockTableRecordEnum As BlockTableRecordEnumerator = oBlockTableRecord.GetEnumerator
            Do While oBlockTableRecordEnum.MoveNext
                Dim oDBObj As DBObject = oTrans.GetObject(oBlockTableRecordEnum.Current, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                If TypeOf oDBObj Is BlockReference Then
                    Dim oBlockReference As BlockReference = DirectCast(oDBObj, BlockReference)

                    If oBlockReference.Name.ToUpper = "PORT" Then
                        Dim oAttColl As AttributeCollection = oBlockReference.AttributeCollection
                        For j As Integer = 0 To oAttColl.Count - 1
                            Dim oAttrRef As AttributeReference = oTrans.GetObject(oAttColl(j), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                            If oAttrRef.Tag = "PORT_NAME" Then
                                ' Each PORT_NAME attribute searches all rows for the one whose Tag
                                ' holds this block's handle value; blocks with no matching row are
                                ' left untouched.
                                For i As Integer = 0 To DataGridViewPorts.Rows.Count - 1
                                    If oBlockReference.Handle.Value = Me.DataGridViewPorts.Rows(i).Tag Then
                                        SaveDualPortName(oTrans, oAttrRef, DataGridViewPorts.Rows(i).Cells(1).Value, DataGridViewPorts.Rows(i).Cells(2).Value)
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            Loop
            oTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oTrans.Abort()
        Finally
            docLocked.Dispose()
            oTrans.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Display codes are 0 for name only, 1 for other name only, 2 for both and 3 for neither;
    ''' GetPortNameOfShape reads the same codes back. The attribute must belong to the open
    ''' transaction passed in, which is also used to register the application name.
    ''' </summary>
    Private Sub SaveDualPortName(ByVal otrans As Transaction, ByVal oAttr As AttributeReference, ByVal PortName As String, ByVal OtherName As String)
        'Save tag for dual port
        Dim Display As Double
        ' Nothing becomes an empty string, so the Trim and concatenation below cannot fail and the
        ' xdata always receives two strings.
        If PortName Is Nothing Then PortName = String.Empty
        If OtherName Is Nothing Then OtherName = String.Empty

        oAttr.UpgradeOpen()
        ' The text is cleared first so that no branch below leaves the previous text in place.
        DirectCast(oAttr, DBText).TextString = String.Empty

        If chkName.Checked = True And ChkOtherName.Checked = True Then
            ' Example: PortName P1 and OtherName A give P1(A); an OtherName of only spaces gives
            ' the trimmed P1 with no brackets.
            If Not OtherName.Trim = String.Empty Then
                DirectCast(oAttr, DBText).TextString = PortName + "(" + OtherName + ")"
            Else
                DirectCast(oAttr, DBText).TextString = PortName.Trim
            End If
            Display = 2
        ElseIf chkName.Checked = True Then
            DirectCast(oAttr, DBText).TextString = PortName
            Display = 0
        ElseIf ChkOtherName.Checked = True Then
            DirectCast(oAttr, DBText).TextString = OtherName
            Display = 1
        ElseIf chkName.Checked = False And ChkOtherName.Checked = False Then
            DirectCast(oAttr, DBText).TextString = String.Empty
            Display = 3
        End If

        ' The xdata layout is fixed: application name, port name, other name, then the display
        ' code as a real; GetPortNameOfShape relies on this order to tell the two strings apart.
        Dim oResBuf As New ResultBuffer

        oResBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DualPortName"))
        oResBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, PortName))
        oResBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, OtherName))
        oResBuf.Add(New TypedValue(DxfCode.ExtendedDataReal, Display))

        ' The application name must be registered in the RegApp table before xdata naming it can
        ' be assigned, so it is added when missing and handed to the caller's transaction.
        Dim oRegAppTable As RegAppTable = DirectCast(acDoc.Database.RegAppTableId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), RegAppTable)
        If oRegAppTable.Has(oResBuf.AsArray()(0).Value) = False Then
            Dim oRegAppTableRecord As New RegAppTableRecord
            oRegAppTableRecord.Name = oResBuf.AsArray()(0).Value
            oRegAppTable.Add(oRegAppTableRecord)
            otrans.AddNewlyCreatedDBObject(oRegAppTableRecord, True)
        End If
        ' Assigning XData replaces any earlier DualPortName data on the attribute with this
        ' buffer.
        oAttr.XData = oResBuf
    End Sub
    ''' <summary>
    ''' Fills the grid, then sets the two check boxes from the display code of the last port read.
    ''' Reading also writes: GetPortNameOfShape may add xdata and rewrites each PORT_NAME text, and
    ''' the transaction is committed.
    ''' </summary>
    Private Sub Readports(ByRef oApplication As String)
        Try
            With DataGridViewPorts
                .ColumnHeadersHeight = ChangeDimValueAccordingToDPI(25, Me)
                ' Users cannot add, delete, resize or reorder rows or columns, so each row stays
                ' tied to the block read for it below.
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .AllowUserToOrderColumns = False
                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            End With

            ' These three values are shared across all ports: GetPortNameOfShape overwrites only
            ' what it finds, so a port whose xdata lacks a field inherits the previous port's
            ' value, and Display ends as the last port's code.
            Dim PortName As String = String.Empty
            Dim OtherName As String = String.Empty
            Dim Display As Integer = 0
            Dim docLocked = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Dim oTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Try
                Dim oBlockTable As BlockTable = oTrans.GetObject(acDoc.Database.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim oBlockTableRecord As BlockTableRecord = oTrans.GetObject(oBlockTable(BlockTableRecord.ModelSpace), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim oBlockTableRecordEnum As BlockTableRecordEnumerator = oBlockTableRecord.GetEnumerator
                Do While oBlockTableRecordEnum.MoveNext
                    Dim oDBObj As DBObject = oTrans.GetObject(oBlockTableRecordEnum.Current, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    If TypeOf oDBObj Is BlockReference Then
                        Dim oBlockReference As BlockReference = DirectCast(oDBObj, BlockReference)

                        If oBlockReference.Name.ToUpper = "PORT" Then
                            ' A row is added for every PORT block, but its number, names and
                            ' handle Tag are filled only when the block has a PORT_NAME attribute.
                            Dim Index As Integer = DataGridViewPorts.Rows.Add
                            Dim oAttColl As AttributeCollection = oBlockReference.AttributeCollection
                            For j As Integer = 0 To oAttColl.Count - 1
                                Dim oAttrRef As AttributeReference = oTrans.GetObject(oAttColl(j), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                                If oAttrRef.Tag = "PORT_NAME" Then
                                    GetPortNameOfShape(oTrans, oAttrRef, PortName, OtherName, Display)

                                    ' Cell 0 shows the zero-based row number; the names go into
                                    ' both Value and Tag, so each cell keeps the value as read
                                    ' alongside any later edit.
                                    DataGridViewPorts.Rows(Index).Cells(0).Value = Index
                                    DataGridViewPorts.Rows(Index).Cells(1).Value = PortName
                                    DataGridViewPorts.Rows(Index).Cells(1).Tag = PortName
                                    DataGridViewPorts.Rows(Index).Cells(2).Value = OtherName
                                    DataGridViewPorts.Rows(Index).Cells(2).Tag = OtherName
                                    DataGridViewPorts.Rows(Index).Cells(6).ToolTipText = resManager.GetString("DeletePort")
                                    ' The handle value in the row Tag is the only link that
                                    ' SavePortName and DiplayDualPortName use to find this block
                                    ' again.
                                    DataGridViewPorts.Rows(Index).Tag = oBlockReference.Handle.Value
                                End If
                            Next
                        End If
                    End If
                Loop
                oTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' On failure the message is shown and the whole transaction is aborted, so xdata
                ' and text written for earlier ports are rolled back, although their grid rows
                ' remain.
                MsgBox(ex.Message)
                oTrans.Abort()
            Finally
                docLocked.Dispose()
                oTrans.Dispose()
            End Try

            ' Example: if the last port read had code 1, only the other-name box ends checked.
            ' With no ports, Display stays 0 and only the name box is checked; any code outside 0
            ' to 3 checks both.
            If Display = 0 Then
                chkName.Checked = True
                ChkOtherName.Checked = False
            ElseIf Display = 1 Then
                chkName.Checked = False
                ChkOtherName.Checked = True
            ElseIf Display = 2 Then
                chkName.Checked = True
                ChkOtherName.Checked = True
            ElseIf Display = 3 Then
                chkName.Checked = False
                ChkOtherName.Checked = False
            Else
                chkName.Checked = True
                ChkOtherName.Checked = True
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads one PORT_NAME attribute's names and display code into the ByRef parameters and
    ''' rewrites its visible text from them. When the attribute has no DualPortName xdata, the xdata
    ''' is created from the current text, an empty other name and a code taken from the check boxes.
    ''' The attribute is opened for write even when it is only read.
    ''' </summary>
    Private Sub GetPortNameOfShape(ByVal oTrans As Transaction, ByVal oattref As AttributeReference, ByRef PortName As String, ByRef OtherName As String, ByRef Display As Double)
        Try
            oattref.UpgradeOpen()
            'Get port name for dual port
            Dim oResBuf As ResultBuffer = oattref.GetXDataForApplication("DualPortName")

            If Not oResBuf Is Nothing Then
                Dim TypeChk As Integer = 0
                ' The first ASCII string is the port name and every later one goes to OtherName,
                ' matching the order SaveDualPortName writes; the real value is the display code.
                For Each oTypedValue As TypedValue In oResBuf
                    If oTypedValue.TypeCode = DxfCode.ExtendedDataAsciiString Then
                        If TypeChk = 0 Then
                            PortName = CStr(oTypedValue.Value)
                        Else
                            OtherName = CStr(oTypedValue.Value)
                        End If
                        TypeChk += 1
                    End If

                    If oTypedValue.TypeCode = DxfCode.ExtendedDataReal Then
                        Display = CDbl(oTypedValue.Value)
                    End If
                Next
            Else
                'Save port name for dual port - from old shape
                If chkName.Checked = True And ChkOtherName.Checked = True Then
                    Display = 2
                ElseIf chkName.Checked = True Then
                    Display = 0
                ElseIf ChkOtherName.Checked = True Then
                    Display = 1
                ElseIf chkName.Checked = False And ChkOtherName.Checked = False Then
                    Display = 3
                End If

                Dim oResBufX As New ResultBuffer

                oResBufX.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DualPortName"))
                oResBufX.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DirectCast(oattref, DBText).TextString))
                oResBufX.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, String.Empty))
                oResBufX.Add(New TypedValue(DxfCode.ExtendedDataReal, Display))

                Dim oRegAppTable As RegAppTable = DirectCast(acDoc.Database.RegAppTableId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), RegAppTable)
                If oRegAppTable.Has(oResBufX.AsArray()(0).Value) = False Then
                    Dim oRegAppTableRecord As New RegAppTableRecord
                    oRegAppTableRecord.Name = oResBufX.AsArray()(0).Value
                    oRegAppTable.Add(oRegAppTableRecord)
                    oTrans.AddNewlyCreatedDBObject(oRegAppTableRecord, True)
                End If
                oattref.XData = oResBufX

                ' After this migration the existing text becomes the port name and the other name
                ' is empty.
                PortName = DirectCast(oattref, DBText).TextString
                OtherName = String.Empty
            End If

            'Display
            DirectCast(oattref, DBText).TextString = String.Empty
            ' Example: code 2 with names P1 and A shows P1(A); code 2 with a blank other name
            ' shows P1; codes other than 0, 1 and 2 leave the text empty.
            If Display = 0 Then
                DirectCast(oattref, DBText).TextString = PortName
            ElseIf Display = 1 Then
                DirectCast(oattref, DBText).TextString = OtherName
            ElseIf Display = 2 Then
                If Not OtherName.Trim = String.Empty Then
                    DirectCast(oattref, DBText).TextString = PortName + "(" + OtherName + ")"
                Else
                    DirectCast(oattref, DBText).TextString = PortName
                End If
            Else
                DirectCast(oattref, DBText).TextString = String.Empty
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' If an AutoCAD call fails, the current text is returned as the port name, and Display
            ' keeps whatever value it held at the moment of failure.
            MsgBox(ex.Message)
            PortName = DirectCast(oattref, DBText).TextString
            OtherName = String.Empty
        End Try
    End Sub
    ''' <summary>
    ''' Runs pending finalizers and then a full collection; only Autodesk runtime exceptions are
    ''' caught.
    ''' </summary>
    Private Sub ReleasesMemory()
        Try
            GC.WaitForPendingFinalizers()
            GC.Collect()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the perpendicular distance from point (X, Y) to the infinite line through (X1, Y1)
    ''' and (X2, Y2), not the distance to the segment between them.
    ''' </summary>
    Public Function DistanceFromPointToLine(ByVal X As Double, ByVal Y As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Double
        ' T1 is the 2D cross product of the line direction and the vector from the point to (X1,
        ' Y1); its magnitude is twice the triangle area, so dividing by the line length T2 gives
        ' the height. Example: point (0, 1) and line (0, 0) to (2, 0) give T1 = -2, T2 = 2 and a
        ' result of 1.
        Dim T1 As Double = (X2 - X1) * (Y1 - Y) - (X1 - X) * (Y2 - Y1)
        Dim T2 As Double = Sqrt((X2 - X1) * (X2 - X1) + (Y2 - Y1) * (Y2 - Y1))
        ' If the two line points coincide, T1 and T2 are both zero and the result is NaN.
        Return Abs(T1 / T2)
    End Function
End Class
