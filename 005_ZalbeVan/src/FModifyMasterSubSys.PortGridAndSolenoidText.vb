' Handles the port grid and solenoid labels of the subsystem editing form, and writes the matching
' changes into the active drawing's model space. Each port row keeps the handle of a block
' reference in its row Tag. Deleting a row erases that block and hides the row, and name edits are
' checked for duplicates before SavePortName is called. For solenoids, UpdateSolenoid first
' refreshes the shared minBoundryExt and maxBoundryExt extents, then writes an ID text and a
' function text for each named row. Earlier texts are found by per-solenoid XData application
' names, so repeat runs update them instead of adding copies. Each drawing change runs under a
' document lock and a transaction that is aborted on AutoCAD exceptions.
Imports System.Runtime.InteropServices

Imports System.Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Runtime.InteropServices.Marshal
Imports System.Math
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports HyDrawCAD2021_Utility
Partial Friend Class FModifyMasterSubSys
    Inherits System.Windows.Forms.Form

    ' These are the global variable to store maxima and minima of symbol 
    'with respect to their geometric extent, in WCS.

    Private Sub DataGridViewPorts_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewPorts.CellEndEdit
        ' Counts the visible rows whose name equals the edited one.
        Dim row As Integer
        Dim i As Integer

        ' A blank name shows a message and leaves the cell as typed. Neither the duplicate check
        ' nor SavePortName runs.
        If (DataGridViewPorts.Rows(e.RowIndex).Cells(1).Value Is Nothing) Then
            MsgBox(resManager.GetString("PortNameCanNotBeBlank"), , msgboxCap)
            Exit Sub

        ElseIf (DataGridViewPorts.Rows(e.RowIndex).Cells(1).Value.ToString.Trim() = String.Empty) Then
            MsgBox(resManager.GetString("PortNameCanNotBeBlank"), , msgboxCap)
            Exit Sub

        Else
            ' Tag holds the name from before the edit and must be set on every name cell, since
            ' ToString is called on it. The comparison ignores case, so changing only the letter
            ' case skips the duplicate check but is still saved.
            If (DataGridViewPorts.Rows(e.RowIndex).Cells(1).Value.ToString.ToUpper() <> DataGridViewPorts.Rows(e.RowIndex).Cells(1).Tag.ToString.ToUpper()) Then
                row = 0

                ' The edited row is counted too, so a count above 1 means another row has the same
                ' name. Rows hidden after a delete and rows with no name are skipped.
                For i = 0 To DataGridViewPorts.RowCount - 1
                    ' The name match uses VB's = between an Object and a String, so its case
                    ' sensitivity follows the project's Option Compare setting, unlike the change
                    ' test above.
                    If (DataGridViewPorts.Rows(i).Visible AndAlso DataGridViewPorts.Rows(i).Cells(1).Value IsNot Nothing AndAlso DataGridViewPorts.Rows(e.RowIndex).Cells(1).Value = DataGridViewPorts.Rows(i).Cells(1).Value.ToString()) Then
                        row = row + 1

                    End If

                Next i
                ' For example, with names P, A and B and row 2 edited from B to A, rows 1 and 2
                ' both match, row becomes 2, and the user is asked.
                If (row > 1) Then
                    If (MsgBox(resManager.GetString("PortName") & " " & DataGridViewPorts.Rows(e.RowIndex).Cells(1).Value & " " & resManager.GetString("AlreadyExist") & vbNewLine & resManager.GetString("AreYouSureYouToUseTheSameName"), MsgBoxStyle.YesNo, msgboxCap) = MsgBoxResult.No) Then
                        ' Answering No restores the old name from Tag and skips saving. Yes falls
                        ' through and saves the duplicate name.
                        DataGridViewPorts.Rows(e.RowIndex).Cells(1).Value = DataGridViewPorts.Rows(e.RowIndex).Cells(1).Tag
                        Exit Sub

                    End If

                End If

            End If
            ' Reached for every non-blank edit that was not rejected, whether or not the name
            ' changed.
            SavePortName()

        End If

    End Sub

    ''' <summary>
    ''' BeginEdit(True) puts the clicked cell into edit mode at once with its text selected. Only
    ''' AutoCAD exceptions are caught here.
    ''' </summary>
    Private Sub DataGridViewPorts_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridViewPorts.CellMouseClick
        Try
            If DataGridViewPorts.Rows.Count > 0 Then
                DataGridViewPorts.BeginEdit(True)

            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
    ''' <summary>
    ''' Column 6 is the delete column that CellPainting draws as an icon. Header clicks have
    ''' RowIndex -1 and are ignored.
    ''' </summary>
    Private Sub DataGridViewPorts_CellContentClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewPorts.CellContentClick
        Dim Handle As Long

        If e.ColumnIndex = 6 And e.RowIndex >= 0 Then
            If (MsgBox(resManager.GetString("AreYouSureToDeletePort"), MsgBoxStyle.YesNo, msgboxCap) = MsgBoxResult.Yes) Then
                ' The row Tag holds the numeric handle value of the port's block reference in the
                ' drawing.
                Handle = DataGridViewPorts.Rows(e.RowIndex).Tag
                DeletePortName(Handle)
                ' The row is hidden rather than removed, so the duplicate count in CellEndEdit,
                ' which only looks at visible rows, ignores it.
                DataGridViewPorts.Rows(e.RowIndex).Visible = False
            End If

        End If
    End Sub

    ''' <summary>
    ''' Erases the first model-space block reference whose handle value equals PortNameHandle. If
    ''' none matches, the transaction commits with no change.
    ''' </summary>
    Private Sub DeletePortName(PortNameHandle As Long)
        Dim lockDoc As Autodesk.AutoCAD.ApplicationServices.DocumentLock
        Dim acTransColor As Transaction
        Dim acBlockTable As BlockTable
        Dim acBlockTableRecord As BlockTableRecord
        Dim acObjShowCurLayer As DBObject

        '................. Start transaction ...................
        acTransColor = acDoc.Database.TransactionManager.StartTransaction()

        '................. Lock Document .......................
        lockDoc = acDoc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        '............ Invoke the transaction ......................
        Try

            ' Get block table 
            acBlockTable = acTransColor.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)


            acBlockTableRecord = acTransColor.GetObject(acBlockTable(BlockTableRecord.ModelSpace),
                                                 OpenMode.ForWrite)


            Dim iter As BlockTableRecordEnumerator = acBlockTableRecord.GetEnumerator
            While iter.MoveNext
                acObjShowCurLayer = acTransColor.GetObject(iter.Current, OpenMode.ForRead)
                If TypeOf (acObjShowCurLayer) Is BlockReference Then
                    Dim blk As BlockReference = acObjShowCurLayer
                    Dim objHandle As Handle = blk.Handle
                    Dim objHanldeValcomp As Long = objHandle.Value
                    ' Handles are compared as decimal strings of their Long values, which gives
                    ' the same result as comparing the numbers.
                    If objHanldeValcomp.ToString() = PortNameHandle.ToString() Then
                        ' The block was opened for read, so it is upgraded before Erase. The loop
                        ' stops at the first match.
                        blk.UpgradeOpen()
                        blk.Erase()
                        Exit While
                    End If
                End If

            End While

            ' Save the changes to the database
            acTransColor.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD exceptions are caught. Any other exception reaches the caller after
            ' Finally has released the lock and the transaction.
            acTransColor.Abort()

        Finally
            ' Finally runs on both paths, so the screen is refreshed and the lock and transaction
            ' are disposed even after an abort.
            acDoc.Editor.UpdateScreen()
            lockDoc.Dispose()
            acTransColor.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the default drawing of column 6 data cells with the cell background plus the
    ''' DeleteSmall image, placed 7 pixels right of and 3 pixels below the cell's top-left corner.
    ''' </summary>
    Private Sub DataGridViewPorts_CellPainting(sender As Object, e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles DataGridViewPorts.CellPainting
        If e.ColumnIndex = 6 And e.RowIndex >= 0 Then
            e.Paint(e.CellBounds, DataGridViewPaintParts.All)
            e.Graphics.DrawImage(My.Resources.DeleteSmall, e.CellBounds.Left + 7, e.CellBounds.Top + 3)
            ' Setting Handled stops the grid from painting the cell again over the image.
            e.Handled = True
        End If
    End Sub

    Private Sub BtnOpenBuildSymbol_Click(sender As Object, e As EventArgs) Handles BtnBluildingBlocks.Click
    End Sub

    ''' <summary>
    ''' When BtnOpenDrawingWindow's Tag is 1, the right panel is collapsed, the form is narrowed to
    ''' 260 scaled for DPI, and both the expand button and the panel are disabled so the panel
    ''' cannot be reopened. Otherwise only the enabled states are restored, and the size and
    ''' collapse state stay as they were.
    ''' </summary>
    Private Sub SetControlState()
        If BtnOpenDrawingWindow.Tag = 1 Then
            butMax.Text = ">>"
            Me.SplitContainer1.Panel2Collapsed = True
            Me.Width = ChangeDimValueAccordingToDPI(260, Me)
            butMax.Enabled = False
            Me.SplitContainer1.Panel2.Enabled = False
        Else
            butMax.Enabled = True
            Me.SplitContainer1.Panel2.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Acts only while PageLoad is True; at other times the check change is ignored.
    ''' </summary>
    Private Sub ChkOtherName_CheckedChanged(sender As Object, e As EventArgs) Handles ChkOtherName.CheckedChanged
        If (PageLoad = True) Then
            DiplayDualPortName()
            ' Regen redraws the drawing after DiplayDualPortName has run, and the screen update
            ' that follows is done while the document is locked.
            acDoc.Editor.Regen()

            Dim lockDoc As Autodesk.AutoCAD.ApplicationServices.DocumentLock
            lockDoc = acDoc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            acDoc.Editor.UpdateScreen()
            lockDoc.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Same steps as ChkOtherName_CheckedChanged.
    ''' </summary>
    Private Sub chkName_CheckedChanged(sender As Object, e As EventArgs) Handles chkName.CheckedChanged
        If (PageLoad = True) Then
            DiplayDualPortName()
            acDoc.Editor.Regen()

            Dim lockDoc As Autodesk.AutoCAD.ApplicationServices.DocumentLock
            lockDoc = acDoc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            acDoc.Editor.UpdateScreen()
            lockDoc.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The button text doubles as the state, with &gt;&gt; meaning collapsed. Expanding shows the
    ''' right panel at a width of 493 scaled for DPI, and collapsing hides it at 270. The state is
    ''' stored in My.Settings.Expanded and saved at once, so it persists between sessions.
    ''' </summary>
    Private Sub butMax_Click(sender As Object, e As EventArgs) Handles butMax.Click
        If butMax.Text = ">>" Then
            butMax.Text = "<<"
            Me.SplitContainer1.Panel2Collapsed = False
            Me.Width = ChangeDimValueAccordingToDPI(493, Me)
            My.Settings.Expanded = True
        Else
            butMax.Text = ">>"
            Me.SplitContainer1.Panel2Collapsed = True
            Me.Width = ChangeDimValueAccordingToDPI(270, Me)
            My.Settings.Expanded = False
        End If
        My.Settings.Save()
    End Sub

    Private Sub butAddUpdateSolInfo_Click(sender As Object, e As EventArgs) Handles butAddUpdateSolInfo.Click
        UpdateSolenoid()
    End Sub

    ''' <summary>
    ''' Rows map to solenoids by position: row 0 is solenoid 1, row 1 is solenoid 2, and so on. That
    ''' number selects the XData names and the text offsets.
    ''' </summary>
    Private Sub UpdateSolenoid()
        Dim index As Integer
        Dim PrevSolenoidValue() As String
        ' Refreshes the shared minBoundryExt and maxBoundryExt arrays from the drawing before any
        ' text is placed.
        Call GetBoundingBox()
        Dim MinDistY As Double
        MinDistY = 0.0984251969

        For index = 0 To DataGridViewSolenoid.Rows.Count - 1
            ' An empty cell and an unset cell both compare equal to "" in VB, so those rows are
            ' skipped and their solenoid numbers go unused.
            If (DataGridViewSolenoid.Rows(index).Cells(1).Value <> "") Then
                ReDim PrevSolenoidValue(1)
                PrevSolenoidValue(0) = String.Empty
                PrevSolenoidValue(1) = String.Empty
                ' The cell Tag is passed as the alignment position for both texts. The two name
                ' strings are empty, so a newly created ID text gets empty name fields in its
                ' XData.
                AddOrUpdateSolenoidID(index + 1, DataGridViewSolenoid.Rows(index).Cells(1).Value, True, DataGridViewSolenoid.Rows(index).Cells(1).Tag, PrevSolenoidValue(0), PrevSolenoidValue(1))
                AddOrUpdateSolenoidFunction(index + 1, DataGridViewSolenoid.Rows(index).Cells(1).Tag)
                ' The Tag is replaced by the current value only after both texts are written, so
                ' the next update passes this value as the alignment argument.
                DataGridViewSolenoid.Rows(index).Cells(1).Tag = DataGridViewSolenoid.Rows(index).Cells(1).Value
            End If
        Next index
    End Sub

    ''' <summary>
    ''' Writes a solenoid ID text. It looks for a model-space DBText carrying XData under
    ''' Solenoid&lt;n&gt;ID and replaces that text's string. If none exists, it creates one with
    ''' that XData at an offset from the location given by GetTextLocationForSol.
    ''' </summary>
    Private Function AddOrUpdateSolenoidID(ByVal SolIndex As Integer, ByVal Propvalue As String, ByVal show As Boolean, ByVal TextAlignmentPosition As String, ByVal SolUSName As String, ByVal SolEUName As String)
        Dim Position As Point3d
        Dim SelectedEntity As Entity = Nothing

        Dim DbTextHeight As Double
        Dim DBTextPosX As Double
        Dim DBTextPosY As Double
        Const IDToFunPadding As Double = 1.5
        Dim SpaceBtwFunAndPortName As Double
        Dim blnOldValueFound As Boolean
        Dim strXappName As String
        Dim strIDXappName As String

        ' A null alignment becomes an empty string before it is passed on.
        If TextAlignmentPosition Is Nothing Then TextAlignmentPosition = String.Empty
        ' Calculate new height for the dbtext
        DbTextHeight = oHydSettings.DisplaySolenoidTextSize

        ' The spacing unit is 2.5 text heights: with a height of 2 it is 2 * 1.5 + 2 = 5.
        SpaceBtwFunAndPortName = (DbTextHeight * IDToFunPadding) + DbTextHeight

        Try

            ' The app name ties the text to its solenoid number, for example Solenoid1ID, and
            ' later calls use it to find the text again.
            strIDXappName = "Solenoid" & SolIndex & "ID"

            strXappName = strIDXappName

            ' Get the first port point from the starting point
            GetTextLocationForSol(SolIndex, TextAlignmentPosition, DBTextPosX, DBTextPosY)

            ' The ID text sits half a spacing below the location, 2.5 units when the spacing is 5.
            ' The function text goes a full spacing down, so the ID stays above it.
            DBTextPosY = DBTextPosY - (SpaceBtwFunAndPortName / 2)

            ' Lock the document
            blnOldValueFound = False
            ' Using disposes the lock even when an exception skips the inner handlers, and the
            ' outer Catch then absorbs AutoCAD exceptions.
            Using lockDoc As Autodesk.AutoCAD.ApplicationServices.DocumentLock = acDoc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

                Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                Try

                    Dim EntCol As Boolean = False
                    Dim acTextObj As DBText = Nothing
                    Dim XB As ResultBuffer
                    Dim SymTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                    SymTbl = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
                    Dim ModRec As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                    ModRec = acTrans.GetObject(SymTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    Dim obj As Entity
                    Dim iter As BlockTableRecordEnumerator = ModRec.GetEnumerator
                    ' Only the first text carrying this app's XData is updated, and any later
                    ' copies are left unchanged.
                    For Each objId As ObjectId In ModRec

                        obj = acTrans.GetObject(objId, OpenMode.ForRead)

                        If TypeOf (obj) Is DBText Then
                            acTextObj = obj

                            XB = acTextObj.GetXDataForApplication(strXappName)

                            If Not XB Is Nothing Then
                                ' An existing text keeps its position, height, color and XData.
                                ' Only its string changes.
                                acTextObj.UpgradeOpen()

                                acTextObj.TextString = Propvalue
                                EntCol = True
                                Exit For


                            End If

                        End If

                    Next


                    If EntCol = False Then
                        acTextObj = New DBText

                        acTextObj.SetDatabaseDefaults()
                        'Add the props
                        acTextObj.Height = DbTextHeight
                        acTextObj.Rotation = 0

                        acTextObj.TextString = Propvalue


                        ' Color index 2 is yellow in the AutoCAD color index.
                        acTextObj.ColorIndex = 2

                        ' With a spacing of 5, solenoid 1 is placed 2.5 right of the location,
                        ' solenoid 2 is 10 left, and any higher index is 20 left.
                        If (SolIndex = 1) Then
                            DBTextPosX = DBTextPosX + (SpaceBtwFunAndPortName / 2)
                        ElseIf (SolIndex = 2) Then
                            DBTextPosX = DBTextPosX - (2 * SpaceBtwFunAndPortName)
                        Else
                            DBTextPosX = DBTextPosX - (4 * SpaceBtwFunAndPortName)
                        End If
                        acTextObj.Position = New Point3d(DBTextPosX, DBTextPosY, 0)
                        XB = New ResultBuffer
                        XB.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, strXappName))                      '1001 indicates the AppName is following
                        XB.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, SolUSName))
                        XB.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, SolEUName))
                        ' The show flag is stored as an Int32: 1 for True, 0 for False.
                        XB.Add(New TypedValue(DxfCode.ExtendedDataInteger32, Convert.ToInt32(show)))

                        'If your AppName doesn't exist in the table it must be added and commited

                        Dim acRegAppId As ObjectId = acDoc.Database.RegAppTableId
                        Dim acRegAppTable As RegAppTable

                        ' ObjectId.GetObject opens the table through the top transaction, so a new
                        ' app record is committed or aborted together with the text.
                        acRegAppTable = acRegAppId.GetObject(OpenMode.ForWrite)

                        ' XData can only be attached under a registered app name, so a missing
                        ' name is added to the RegApp table before XData is assigned.
                        If Not acRegAppTable.Has(strXappName) Then

                            Dim acRegAppTableRecord As RegAppTableRecord
                            acRegAppTableRecord = New RegAppTableRecord
                            acRegAppTableRecord.Name = strXappName
                            acRegAppTable.Add(acRegAppTableRecord)
                            acTrans.AddNewlyCreatedDBObject(acRegAppTableRecord, True)


                        End If
                        acTextObj.XData = XB
                        ModRec.AppendEntity(acTextObj)
                        acTrans.AddNewlyCreatedDBObject(acTextObj, True)

                    End If

                    ' Save the new object to the database

                    acTrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' On an AutoCAD exception, every change made in this call is rolled back,
                    ' including a newly registered app name.
                    acTrans.Abort()
                Finally
                    acDoc.Editor.UpdateScreen()
                    acTrans.Dispose()
                End Try
            End Using
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

        Return SelectedEntity
    End Function

    ''' <summary>
    ''' Takes the union of the geometric extents of every visible model-space entity and stores the
    ''' X and Y corners in minBoundryExt and maxBoundryExt, with index 0 for X and 1 for Y. For
    ''' example, extents (0,0)-(10,5) and (-2,3)-(8,12) give a min of (-2,0) and a max of (10,12).
    ''' If no visible entity yields extents, the arrays keep their earlier values.
    ''' </summary>
    Private Sub GetBoundingBox()
        Dim lockDoc As Autodesk.AutoCAD.ApplicationServices.DocumentLock
        Dim entName As Entity
        Dim blnFirstObj As Boolean

        'geometry extents of each entity in WCS
        Dim geomExtents As Extents3d

        ' Start the transaction
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

        ' Request for locking the document
        lockDoc = acDoc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        ' Invoke the transaction

        Try

            ' Get access to the block table
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)

            ' Open the current space for write
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            ' We iterate through all objects in modelspace

            Dim iter As BlockTableRecordEnumerator = acBlkTblRec.GetEnumerator

            blnFirstObj = True

            While iter.MoveNext

                entName = acTrans.GetObject(iter.Current, OpenMode.ForRead)

                If entName.Visible = True Then
                    Try
                        ' Some entities throw when asked for their extents. They are skipped so
                        ' that one such entity does not end the scan.
                        geomExtents = entName.GeometricExtents
                    Catch exExt As Autodesk.AutoCAD.Runtime.Exception
                        Continue While
                    End Try
                    ' The first measured entity seeds both corners, so values left in the arrays
                    ' from earlier calls do not carry into the result.
                    If blnFirstObj = True Then
                        minBoundryExt(0) = geomExtents.MinPoint.X
                        minBoundryExt(1) = geomExtents.MinPoint.Y
                        maxBoundryExt(0) = geomExtents.MaxPoint.X
                        maxBoundryExt(1) = geomExtents.MaxPoint.Y
                        blnFirstObj = False

                    Else
                        If (geomExtents.MinPoint.X <= minBoundryExt(0)) Then
                            minBoundryExt(0) = geomExtents.MinPoint.X

                        End If
                        If (geomExtents.MinPoint.Y <= minBoundryExt(1)) Then
                            minBoundryExt(1) = geomExtents.MinPoint.Y

                        End If
                        If (geomExtents.MaxPoint.X >= maxBoundryExt(0)) Then
                            maxBoundryExt(0) = geomExtents.MaxPoint.X

                        End If
                        If (geomExtents.MaxPoint.Y >= maxBoundryExt(1)) Then
                            maxBoundryExt(1) = geomExtents.MaxPoint.Y

                        End If
                    End If

                End If

            End While


            ' Save the transaction
            acTrans.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' The scan only reads, so an abort loses nothing, but the arrays may already hold a
            ' partial union.
            acTrans.Abort()
        Finally
            acDoc.Editor.UpdateScreen()
            lockDoc.Dispose()
            acTrans.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the function text for a solenoid in the same way as the ID text. An existing text,
    ''' found by its Solenoid&lt;n&gt;Function XData, has its string reset. Otherwise a new text is
    ''' created at an offset from the location given by GetTextLocationForSol.
    ''' </summary>
    Private Sub AddOrUpdateSolenoidFunction(ByVal SolIndex As Integer, ByVal TextAlignmentPosition As String)
        Dim DbTextHeight As Double
        Dim DBTextPosX As Double
        Dim DBTextPosY As Double
        Const IDToFunPadding As Double = 1.5
        Dim SpaceBtwFunAndPortName As Double
        Dim blnOldValueFound As Boolean
        Dim strXappName As String
        Dim strFunXappName As String
        Dim strFunction As String
        If TextAlignmentPosition Is Nothing Then TextAlignmentPosition = String.Empty
        ' Calculate new height for the dbtext
        DbTextHeight = oHydSettings.DisplaySolenoidTextSize

        SpaceBtwFunAndPortName = (DbTextHeight * IDToFunPadding) + DbTextHeight
        strFunXappName = "Solenoid" & SolIndex & "Function"
        ' Each index maps to its own app name, as with the ID text.
        If (SolIndex = 2) Then
            strFunXappName = "Solenoid2Function"
        End If


        ' Get the first port point from the starting point
        GetTextLocationForSol(SolIndex, TextAlignmentPosition, DBTextPosX, DBTextPosY)

        ' A full spacing down, 5 with a height of 2, puts this text below the ID text, which sits
        ' 2.5 down.
        DBTextPosY = DBTextPosY - SpaceBtwFunAndPortName

        Dim NumberOfSolFunctionEntries As Integer
        NumberOfSolFunctionEntries = 1

        blnOldValueFound = False


        ' The displayed text is the app name in angle brackets, for example <Solenoid1Function>.
        strFunction = "<" & strFunXappName & ">"

        ' Lock the document
        Using lockDoc As Autodesk.AutoCAD.ApplicationServices.DocumentLock = acDoc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

            Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Try

                Dim EntCol As Boolean = False
                Dim acTextObj As DBText = Nothing
                Dim XB As ResultBuffer
                Dim SymTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable
                SymTbl = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
                Dim ModRec As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                ModRec = acTrans.GetObject(SymTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim obj As Entity
                Dim iter As BlockTableRecordEnumerator = ModRec.GetEnumerator
                For Each objId As ObjectId In ModRec

                    obj = acTrans.GetObject(objId, OpenMode.ForRead)

                    If TypeOf (obj) Is DBText Then
                        acTextObj = obj

                        XB = acTextObj.GetXDataForApplication(strFunXappName)

                        If Not XB Is Nothing Then
                            acTextObj.UpgradeOpen()

                            ' An existing function text is reset to the placeholder, and any
                            ' string typed into it is overwritten.
                            acTextObj.TextString = strFunction
                            EntCol = True
                            Exit For

                        End If
                    End If
                Next

                If EntCol = False Then
                    acTextObj = New DBText

                    acTextObj.SetDatabaseDefaults()
                    'Add the props

                    If (SolIndex = 1) Then
                        DBTextPosX = DBTextPosX + (SpaceBtwFunAndPortName / 2)
                    Else
                        ' Unlike the ID text, solenoid 3 and higher also move two spacings left
                        ' here, 10 units when the spacing is 5.
                        DBTextPosX = DBTextPosX - (2 * SpaceBtwFunAndPortName)
                    End If
                    acTextObj.Position = New Point3d(DBTextPosX, DBTextPosY, 0)
                    acTextObj.Height = DbTextHeight
                    acTextObj.Rotation = 0

                    acTextObj.TextString = strFunction
                    acTextObj.ColorIndex = 2
                    XB = New ResultBuffer
                    XB.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, strFunXappName))                      '1001 indicates the AppName is following
                    ' The XData holds the app name and the same placeholder string.
                    XB.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, strFunction))
                    'If your AppName doesn't exist in the table it must be added and commited

                    Dim acRegAppId As ObjectId = acDoc.Database.RegAppTableId
                    Dim acRegAppTable As RegAppTable

                    acRegAppTable = acRegAppId.GetObject(OpenMode.ForWrite)

                    ' As with the ID text, the app name must be registered before XData under it
                    ' can be attached.
                    If Not acRegAppTable.Has(strFunXappName) Then

                        Dim acRegAppTableRecord As RegAppTableRecord
                        acRegAppTableRecord = New RegAppTableRecord
                        acRegAppTableRecord.Name = strFunXappName
                        acRegAppTable.Add(acRegAppTableRecord)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTableRecord, True)


                    End If
                    acTextObj.XData = XB
                    ModRec.AppendEntity(acTextObj)
                    acTrans.AddNewlyCreatedDBObject(acTextObj, True)

                End If

                ' Save the new object to the database

                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' An abort discards both the new text and any app name registered in this call.
                acTrans.Abort()
            Finally
                acDoc.Editor.UpdateScreen()
                acTrans.Dispose()
            End Try
        End Using
    End Sub

End Class
