' Keeps port names and solenoid data in an AutoCAD drawing in step with two grids on the form.
' Port attributes carry "DualPortName" XData holding a port name, an other name and a display
' mode, and GetPortNameOfShape rebuilds the visible attribute text from it. Port grid events
' reject blank names, ask before a duplicate is kept, and then call SavePortName, or erase a
' port's block reference by handle and hide its row. Solenoid rows push IDs, functions and names
' into the drawing, each drawing change running in its own transaction that is committed, or
' aborted on an AutoCAD error.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices

Partial Friend Class FModifyMaster
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the port's XData, or seeds it from the checkboxes when absent, then rewrites the
    ''' attribute text by display mode. For example, PortName "P1", OtherName "A" and mode 2 give
    ''' "P1(A)".
    ''' </summary>
    Private Sub GetPortNameOfShape(oTrans As Transaction, oattref As AttributeReference, ByRef PortName As String, ByRef OtherName As String, ByRef Display As Double)
        Try
            ' Opened for write up front because both branches change the attribute text, and the
            ' branch without XData also attaches XData.
            oattref.UpgradeOpen()
            Dim resbuf As ResultBuffer = oattref.GetXDataForApplication("DualPortName")
            If Not resbuf Is Nothing Then
                Dim count As Integer = 0
                For Each item As TypedValue In resbuf
                    If item.TypeCode = DxfCode.ExtendedDataAsciiString Then
                        ' Only ASCII strings advance count, so the first is the port name and each
                        ' later one overwrites OtherName, whatever reals sit between them.
                        If count = 0 Then
                            PortName = item.Value
                        Else
                            OtherName = item.Value
                        End If
                        count += 1
                    End If
                    If item.TypeCode = DxfCode.ExtendedDataReal Then
                        Display = item.Value
                    End If
                Next
            Else
                ' Both boxes give mode 2, name only 0, other name only 1, neither 3; the last test
                ' is the only remaining case, so Display is always set here.
                If chkName.Checked = True And ChkOtherName.Checked = True Then
                    Display = 2
                ElseIf chkName.Checked = True Then
                    Display = 0
                ElseIf ChkOtherName.Checked = True Then
                    Display = 1
                ElseIf chkName.Checked = False And ChkOtherName.Checked = False Then
                    Display = 3
                End If
                resbuf = New ResultBuffer
                resbuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DualPortName"))
                resbuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, oattref.TextString))
                resbuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, String.Empty))
                resbuf.Add(New TypedValue(DxfCode.ExtendedDataReal, Display))

                ' XData can only be attached under a registered application name, so
                ' "DualPortName" is added to the RegAppTable first if missing and handed to the
                ' transaction.
                Dim oRegApps As RegAppTable = acDoc.Database.RegAppTableId.GetObject(OpenMode.ForWrite)
                If oRegApps.Has(resbuf.AsArray(0).Value) = False Then
                    Dim oRegApp As New RegAppTableRecord
                    oRegApp.Name = resbuf.AsArray(0).Value
                    oRegApps.Add(oRegApp)
                    oTrans.AddNewlyCreatedDBObject(oRegApp, True)
                End If

                oattref.XData = resbuf
                PortName = oattref.TextString
                OtherName = String.Empty
            End If
            ' Any mode other than 0, 1 or 2, such as 3, leaves the text empty.
            oattref.TextString = String.Empty
            If Display = 0 Then
                oattref.TextString = PortName
            ElseIf Display = 1 Then
                oattref.TextString = OtherName
            ElseIf Display = 2 Then
                ' A blank other name drops the brackets, so "P1" is shown instead of "P1()".
                If OtherName.Trim <> String.Empty Then
                    oattref.TextString = PortName & "(" & OtherName & ")"
                Else
                    oattref.TextString = PortName
                End If
            Else
                oattref.TextString = String.Empty
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' On an AutoCAD error the name falls back to the current attribute text, while Display
            ' keeps whatever value it held when the error was raised.
            MsgBox(ex.Message)
            PortName = oattref.TextString
            OtherName = String.Empty
        End Try
    End Sub
    ''' <summary>
    ''' Waits for pending finalizers before collecting; AutoCAD exceptions from this are swallowed.
    ''' </summary>
    Private Sub ReleasesMemory()

        Try
            GC.WaitForPendingFinalizers()
            GC.Collect()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Perpendicular distance from (X,Y) to the infinite line through the two points: the cross
    ''' product over the segment length. For (0,1) and the line (0,0)-(2,0), N = -2, D = 2, giving
    ''' 1. Coinciding points make D zero, and the Double division then yields NaN or infinity rather
    ''' than throwing.
    ''' </summary>
    Public Function DistanceFromPointToLine(ByVal X As Double, ByVal Y As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Double
        Dim N As Double
        Dim D As Double
        Dim Distance As Double

        N = (X2 - X1) * (Y1 - Y) - (X1 - X) * (Y2 - Y1)
        D = Math.Sqrt((X2 - X1) * (X2 - X1) + (Y2 - Y1) * (Y2 - Y1))
        Distance = Math.Abs(N / D)

        Return Distance
    End Function

    ''' <summary>
    ''' Cell 1 holds the port name and its Tag the name before the edit. A blank name shows a
    ''' message and returns without saving or restoring the old value.
    ''' </summary>
    Private Sub DataGridViewPorts_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewPorts.CellEndEdit
        If DataGridViewPorts.Rows(e.RowIndex).Cells(1).Value Is Nothing Then
            MsgBox(resManager.GetString("PortNameCanNotBeBlank"), , msgboxCap)
            Exit Sub
        End If
        If DataGridViewPorts.Rows(e.RowIndex).Cells(1).Value.ToString.Trim = String.Empty Then
            MsgBox(resManager.GetString("PortNameCanNotBeBlank"), , msgboxCap)
            Exit Sub
        End If

        ' This change test ignores case, so re-casing a name skips the duplicate check but is
        ' still saved.
        If DataGridViewPorts.Rows(e.RowIndex).Cells(1).Value.ToString.ToUpper <> DataGridViewPorts.Rows(e.RowIndex).Cells(1).Tag.ToString.ToUpper Then
            Dim Count As Integer = 0
            Dim i As Integer
            For i = 0 To DataGridViewPorts.RowCount - 1
                ' This count includes the edited row itself, so more than one match means another
                ' row has the name. Rows hidden by a delete and rows with no name are skipped. This
                ' comparison is case-sensitive, unlike the change test above.
                If DataGridViewPorts.Rows(i).Visible AndAlso DataGridViewPorts.Rows(i).Cells(1).Value IsNot Nothing AndAlso DataGridViewPorts.Rows(e.RowIndex).Cells(1).Value = DataGridViewPorts.Rows(i).Cells(1).Value.ToString() Then
                    Count = Count + 1
                End If
            Next i
            If Count > 1 Then
                ' Answering No puts the old name back from the Tag and returns without saving; Yes
                ' keeps the duplicate and saves it.
                If MsgBox(resManager.GetString("PortName") & " " & DataGridViewPorts.Rows(e.RowIndex).Cells(1).Value & " " & resManager.GetString("AlreadyExist") & vbCrLf & resManager.GetString("AreYouSureYouToUseTheSameName"), vbYesNo, msgboxCap) = vbNo Then
                    DataGridViewPorts.Rows(e.RowIndex).Cells(1).Value = DataGridViewPorts.Rows(e.RowIndex).Cells(1).Tag
                    Exit Sub
                End If
            End If
        End If
        ' Also reached when the name did not change at all.
        SavePortName()
    End Sub
    Private Sub DataGridViewPorts_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridViewPorts.CellMouseClick
        Try
            If DataGridViewPorts.Rows.Count > 0 Then
                ' Starts editing on a single click, with the cell's text selected.
                DataGridViewPorts.BeginEdit(True)
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
    Private Sub DataGridViewPorts_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewPorts.CellContentClick
        ' Column 6 is the delete column; a negative row index is the header row.
        If e.ColumnIndex = 6 And e.RowIndex >= 0 Then
            If MsgBox(resManager.GetString("AreYouSureToDeletePort"), vbYesNo, msgboxCap) = vbYes Then

                ' The row Tag holds the handle value of the port's block reference.
                Dim PortNameHandle As Long = DataGridViewPorts.Rows(e.RowIndex).Tag
                DeletePortName(PortNameHandle)
                ' The row is hidden rather than removed, so other row indexes stay the same; the
                ' duplicate check skips hidden rows.
                DataGridViewPorts.Rows(e.RowIndex).Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Erases the first model space block reference whose handle matches; if none matches, the
    ''' transaction is committed with no change.
    ''' </summary>
    Private Sub DeletePortName(PortNameHandle As Long)
        Dim oTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        ' The document is locked so the form can write to the drawing; the lock is released before
        ' the transaction is disposed.
        Dim docLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        Try
            Dim oBTable As BlockTable
            oBTable = oTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
            Dim oBTRec As BlockTableRecord
            oBTRec = oTrans.GetObject(oBTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            For Each oId As ObjectId In oBTRec
                Dim dbObj As DBObject
                dbObj = oTrans.GetObject(oId, OpenMode.ForRead)
                If TypeOf dbObj Is BlockReference Then
                    Dim opr As BlockReference
                    opr = dbObj
                    ' Handles are compared as decimal strings of their Long values.
                    If opr.Handle.Value.ToString = PortNameHandle.ToString Then
                        opr.UpgradeOpen()
                        opr.Erase()
                        Exit For
                    End If
                End If
            Next
            oTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oTrans.Abort()
        Finally
            acDoc.Editor.UpdateScreen()
            docLock.Dispose()
            oTrans.Dispose()
        End Try
    End Sub
    Private Sub DataGridViewPorts_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles DataGridViewPorts.CellPainting
        If e.ColumnIndex = 6 And e.RowIndex >= 0 Then
            ' The cell is painted normally first, then the icon is drawn 7 by 3 pixels in from the
            ' cell's top left, and Handled stops the default painting from covering it.
            e.Paint(e.CellBounds, (DataGridViewPaintParts.All))
            e.Graphics.DrawImage(My.Resources.DeleteSmall, e.CellBounds.Left + 7, e.CellBounds.Top + 3)
            e.Handled = True
        End If
    End Sub
    Private Sub BtnOpenBuildSymbol_Click(sender As Object, e As EventArgs) Handles BtnBluildingBlocks.Click

    End Sub

    Private Sub SetControlState()

    End Sub


    Private Sub ChkOtherName_CheckedChanged(sender As Object, e As EventArgs) Handles ChkOtherName.CheckedChanged
        ' Only acts once PageLoad is True; the drawing is regenerated, then the screen is
        ' refreshed under a document lock.
        If PageLoad = True Then
            DiplayDualPortName()
            acDoc.Editor.Regen()
            Dim docLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            acDoc.Editor.UpdateScreen()
            docLock.Dispose()
        End If
    End Sub

    Private Sub chkName_CheckedChanged(sender As Object, e As EventArgs) Handles chkName.CheckedChanged
        If PageLoad = True Then
            DiplayDualPortName()
            acDoc.Editor.Regen()
            Dim docLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            acDoc.Editor.UpdateScreen()
            docLock.Dispose()
        End If
    End Sub

    Private Sub butMax_Click(sender As Object, e As EventArgs) Handles butMax.Click
        ' The button text shows the current state; the form widens to 493 or narrows to 270,
        ' scaled for DPI, and the choice is saved to settings.
        If butMax.Text = ">>" Then
            butMax.Text = "<<"
            SplitContainer1.Panel2Collapsed = False
            Me.Width = ChangeDimValueAccordingToDPI(493, Me)
            My.Settings.Expanded = True
        Else
            butMax.Text = ">>"
            SplitContainer1.Panel2Collapsed = True
            Me.Width = ChangeDimValueAccordingToDPI(270, Me)
            My.Settings.Expanded = False
        End If
        My.Settings.Save()
    End Sub

    Private Sub butAddUpdateSolInfo_Click(sender As Object, e As EventArgs) Handles butAddUpdateSolInfo.Click
        UpdateSolenoid()
    End Sub
    ''' <summary>
    ''' GetBoundingBox runs before any row is processed. Rows with an ID update the ID and function,
    ''' and every row with a name updates the name, independently of the ID.
    ''' </summary>
    Private Sub UpdateSolenoid()
        Dim i As Integer
        Dim nme As String
        GetBoundingBox()
        For i = 0 To DataGridViewSolenoid.Rows.Count - 1
            ' A cell holding Nothing compares equal to an empty string here, so empty ID cells are
            ' skipped.
            If DataGridViewSolenoid.Rows(i).Cells(1).Value <> "" Then
                Dim ret() As String = New String(1) {}
                ret(0) = String.Empty
                ret(1) = String.Empty
                ' The row's Tag holds its solenoid number less one, which a delete above it leaves
                ' as it was. The cell Tag holds the ID last written and is passed in before it is
                ' replaced, so the next update compares against the current drawing value.
                AddOrUpdateSolenoidID(CInt(DataGridViewSolenoid.Rows(i).Tag) + 1, DataGridViewSolenoid.Rows(i).Cells(1).Value, True, DataGridViewSolenoid.Rows(i).Cells(1).Tag, ret(0), ret(1))
                AddOrUpdateSolenoidFunction(CInt(DataGridViewSolenoid.Rows(i).Tag) + 1, DataGridViewSolenoid.Rows(i).Cells(1).Tag)
                DataGridViewSolenoid.Rows(i).Cells(1).Tag = DataGridViewSolenoid.Rows(i).Cells(1).Value
            End If

            nme = DataGridViewSolenoid.Rows(i).Cells(0).Value
            If nme IsNot Nothing AndAlso nme.Trim <> "" Then
                ' The name is upper-cased so the "SOLENOID" word can be stripped in
                ' UpdateSolenoidName.
                UpdateSolenoidName(nme.ToUpper, CInt(DataGridViewSolenoid.Rows(i).Tag) + 1)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Finds the first text carrying "Solenoid{count}ID" XData and rewrites it when a stored string
    ''' differs from the stripped name. For example, "SOLENOID A" becomes "A" and is compared as
    ''' "a".
    ''' </summary>
    Private Sub UpdateSolenoidName(ByVal solName As String, ByVal count As Integer)
        '-----------------------------------
        'update solenoid name
        '-----------------------------------
        Dim SolenoidProps As String = solName.Replace("SOLENOID", "").Trim
        Dim Solenoidname As Integer
        Dim oTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try
            Dim oBTable As BlockTable
            Dim oText As DBText = Nothing
            oBTable = oTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
            Dim oBTRec As BlockTableRecord
            oBTRec = oTrans.GetObject(oBTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            For Each oId As ObjectId In oBTRec
                Dim dbObj As Entity
                dbObj = oTrans.GetObject(oId, OpenMode.ForRead)
                If TypeOf dbObj Is DBText Then
                    oText = dbObj
                    Dim chkSolenoid As Boolean = False
                    Dim applicationName As String = "Solenoid" & count & "ID"
                    Dim resBuf As ResultBuffer = oText.GetXDataForApplication(applicationName)
                    If resBuf Is Nothing = False Then
                        ' Upgraded only for a text that carries this solenoid's XData, since that
                        ' text may be rewritten.
                        oText.UpgradeOpen()
                        For Each item As TypedValue In resBuf
                            If item.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                If item.Value <> SolenoidProps.ToLower Then
                                    chkSolenoid = True
                                End If
                            ElseIf item.TypeCode = DxfCode.ExtendedDataInteger32 Then
                                ' The stored integer is carried into the new buffer; without one
                                ' it stays 0.
                                Solenoidname = item.Value
                            End If

                        Next
                        If chkSolenoid = True Then
                            resBuf = New ResultBuffer
                            resBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, applicationName))
                            ' The stripped, lower-cased name is written to both string slots.
                            resBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, SolenoidProps.ToLower))
                            resBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, SolenoidProps.ToLower))
                            resBuf.Add(New TypedValue(DxfCode.ExtendedDataInteger32, Solenoidname))

                            oText.XData = resBuf
                        End If
                        ' The search stops at the first text with this solenoid's XData, whether
                        ' or not it was rewritten.
                        Exit For
                    End If
                End If
            Next
            oTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oTrans.Abort()
        Finally
            oTrans.Dispose()
        End Try
    End Sub
End Class
