' Edits the port labels of symbols in the active AutoCAD drawing through a grid form. Loading
' fills the grid with one row per PORT block reference, taken either from the selected blocks
' (directly, or nested in their definitions) or, in edit mode, from all of model space, and each
' row keeps that reference's ObjectId in its Tag. The names come from the PORT_NAME attribute and
' its DualPortName extended data. The two checkboxes choose which of the two names the attribute
' text shows, and toggling either one rewrites the attributes at once. Save writes the grid back
' and erases references whose rows the delete button hid.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports ZalviNex2021_Utility
Imports RenneRo
Imports ZalviNex_InsertSymbol

Public Class LibraryEditPort

#Region "Variables"
    ''' <summary>
    ''' Holds the one form handed out by GetInstance; LibraryEditPort_FormClosed sets it back to
    ''' Nothing so a new form can be created.
    ''' </summary>
    Friend Shared myInstance As LibraryEditPort
    Dim msgboxCap As String = String.Empty
    ''' <summary>
    ''' cmdCancel_Click_1 reads these two flags to decide whether Cancel closes the form.
    ''' </summary>
    Dim PressedESC As Boolean = False
    Dim PressedESCANDCancel As Boolean = False
    Dim ClosedFrmGUI As Boolean
    Dim oSymbolProperty As SymbolProperty
    ''' <summary>
    ''' Block names are upper-cased before being compared with this, so any casing of PORT matches;
    ''' the two tag constants are compared with attribute tags.
    ''' </summary>
    Const SymbolPortBlockName As String = "PORT"
    Const SymbolPortNameTag As String = "PORT_NAME"
    Const SymbolPortTypeTag As String = "PORT_TYPE"

    ''' <summary>
    ''' Shared by every instance, so SetResourceManager changes the strings used by open forms and
    ''' by later ones.
    ''' </summary>
    Private Shared resManager As ResManager = New ResManager

    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

#End Region

#Region "FormLoadMethods"
    ''' <summary>
    ''' Returns Nothing while a form is already open, so callers must test for Nothing instead of
    ''' showing a second form.
    ''' </summary>
    Friend Shared Function GetInstance(ByVal EditModeOpen As Boolean, ByVal oSelectedBlocks As Collection) As LibraryEditPort
        ' If the Singleton (myInstance) have not yet been created then create it with the private constructor otherwise do nothing (don't create a new one...)
        If myInstance Is Nothing Then
            myInstance = New LibraryEditPort(EditModeOpen, oSelectedBlocks)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function

    Dim symbProp As SymbolProperty
    Dim SelectedBlocks As Collection
    Dim EditMode As Boolean = False
    ''' <summary>
    ''' Captures the active document when the form is built; every later lock and transaction works
    ''' on this document, even if another drawing becomes active.
    ''' </summary>
    Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

    ''' <summary>
    ''' EditModeOpen makes Readports scan model space instead of the passed collection; each item in
    ''' oSelectedBlocks is cast to BlockReference, so the collection must hold only block
    ''' references.
    ''' </summary>
    Public Sub New(ByVal EditModeOpen As Boolean, ByVal oSelectedBlocks As Collection)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        EditMode = EditModeOpen
        SelectedBlocks = oSelectedBlocks
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
    End Sub

    Private Sub LibraryEditPort_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Readports may already have closed the form when it finds no port.
        Readports()
        If DGVPorts.Rows.Count = 0 Then
            DGVPorts.Enabled = False
        End If

        ' Mono's grid, in EditOnEnter, begins editing the first row's cell as that row is added (Windows
        ' waits for the focus), before its name is loaded; the sort would commit that empty editor over
        ' the name, so the edit is dropped first.
        DGVPorts.CancelEdit()
        ' Sorting reorders the rows, but each row carries its own ObjectId Tag, so later saves
        ' still reach the right reference.
        DGVPorts.Sort(DGVPorts.Columns("NewName"), System.ComponentModel.ListSortDirection.Ascending)
    End Sub
#End Region

#Region "Read ports from drawings in symbol library"

    ''' <summary>
    ''' Fills the grid inside one read transaction, then sets the checkboxes from the display code
    ''' of the last port read; any exception is swallowed, leaving the grid as far as it got.
    ''' </summary>
    Private Sub Readports()
        Try
            Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            With DGVPorts
                ' Header height is 25 scaled by the screen DPI through FModifyMaster.
                .ColumnHeadersHeight = CInt(FModifyMaster.ChangeDimValueAccordingToDPI(25, Me))
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .AllowUserToOrderColumns = False
                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            End With
            Dim PortNames As String = String.Empty
            Dim PortNamesNew As String = String.Empty
            Dim oDisplayValue As Integer = 0
            ' The document lock is taken before the transaction because the loaders can write
            ' attribute text and extended data while reading.
            Dim acLckDoc As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)


            Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

            Try
                If EditMode = False Then
                    If IsNothing(SelectedBlocks) = False Then
                        ' PORT references in the selection become rows directly; any other
                        ' reference is searched for PORT references inside its block definition.
                        For Each brf As BlockReference In SelectedBlocks
                            If brf.Name.ToUpper = SymbolPortBlockName Then
                                ExplodedPort(acTrans, brf, oDisplayValue)
                            Else
                                PortsInSymbol(acTrans, brf, oDisplayValue)
                            End If
                        Next
                    End If
                ElseIf EditMode = True Then
                    ' In edit mode only references placed directly in model space are listed; PORT
                    ' references nested in other blocks are not reached.
                    Dim acBlkTbl As BlockTable = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
                    Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                    For Each ObjID As ObjectId In acBlkTblRec
                        Dim dbObj As DBObject = acTrans.GetObject(ObjID, OpenMode.ForRead)
                        If TypeOf dbObj Is BlockReference Then
                            Dim brf As BlockReference = dbObj
                            If brf.Name.ToUpper = SymbolPortBlockName Then
                                ExplodedPort(acTrans, brf, oDisplayValue)
                            End If
                        End If
                    Next
                End If

                ' Commits the extended data and text that GetPortNameOfShape may have written; on
                ' error the inner catch aborts them.
                acTrans.Commit()
            Catch ex As Exception
                acTrans.Abort()
            Finally
                acLckDoc.Dispose()
                acTrans.Dispose()
            End Try

            ' With no rows, the message is shown and the form closes while it is still loading.
            If DGVPorts.RowCount = 0 Then
                MsgBox(resManager.GetString("ThereIsNoPortInSelectedSymbol"), , resManager.GetString("EditSymbolPort"))
                Me.Close()
            End If
            ' Display codes are 0 name only, 1 other name only, 2 both, and 3 neither. For
            ' example, a last port stored with 1 clears chkName and checks ChkOtherName, and any
            ' code outside 0 to 3 checks both. Each change fires a CheckedChanged handler, which
            ' rewrites the drawing's port attributes.
            If oDisplayValue = 0 Then
                chkName.Checked = True
                ChkOtherName.Checked = False
            ElseIf oDisplayValue = 1 Then
                chkName.Checked = False
                ChkOtherName.Checked = True
            ElseIf oDisplayValue = 2 Then
                chkName.Checked = True
                ChkOtherName.Checked = True
            ElseIf oDisplayValue = 3 Then
                chkName.Checked = False
                ChkOtherName.Checked = False
            Else
                chkName.Checked = True
                ChkOtherName.Checked = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds one row for a PORT reference that sits directly in the drawing; oDisplayValue is
    ''' overwritten by each port read.
    ''' </summary>
    Sub ExplodedPort(ByVal acTrans As Transaction, ByVal Blkref As BlockReference, ByRef oDisplayValue As Integer)
        Dim PortNamesNew As String = String.Empty
        Dim PortNames As String = String.Empty
        Dim indx As Integer

        Dim AttCol As AttributeCollection = Blkref.AttributeCollection

        If AttCol.Count > 0 Then
            ' The row is added once the reference has any attribute, so its cells stay empty if
            ' none is tagged PORT_NAME.
            indx = DGVPorts.Rows.Add
            For x = 0 To AttCol.Count - 1
                Dim attRef As AttributeReference = acTrans.GetObject(AttCol(x), OpenMode.ForRead)
                If attRef.Tag = SymbolPortNameTag Then
                    ' Fills column 1 with the port name and column 2 with the other name. The Tags
                    ' keep these loaded values next to the editable Values.
                    GetPortNameOfShape(acTrans, attRef, PortNamesNew, PortNames, oDisplayValue)
                    DGVPorts.Rows(indx).Cells(0).Value = indx
                    DGVPorts.Rows(indx).Cells(1).Value = PortNamesNew
                    DGVPorts.Rows(indx).Cells(1).Tag = PortNamesNew
                    DGVPorts.Rows(indx).Cells(2).Value = PortNames
                    DGVPorts.Rows(indx).Cells(2).Tag = PortNames
                    ' Column 6 is the delete column, painted with an icon in
                    ' DataGridViewPorts_CellPainting.
                    DGVPorts.Rows(indx).Cells(6).ToolTipText = resManager.GetString("DeletePort")
                    ' The row Tag is the only link from a row back to its drawing object;
                    ' SavePortNameAdd and DiplayDualPortName look the reference up by it.
                    DGVPorts.Rows(indx).Tag = Blkref.ObjectId
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Lists the PORT references nested in a symbol's block definition; a row is added for each
    ''' one, even one without attributes.
    ''' </summary>
    Sub PortsInSymbol(ByVal acTrans As Transaction, ByVal Blkref As BlockReference, ByRef oDisplayValue As Integer)
        Dim PortNamesNew As String = String.Empty
        Dim PortNames As String = String.Empty
        Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(Blkref.BlockTableRecord, OpenMode.ForRead)
        For Each ObjID As ObjectId In acBlkTblRec
            Dim dbObj As DBObject = acTrans.GetObject(ObjID, OpenMode.ForRead)
            If TypeOf dbObj Is BlockReference Then
                Dim brf As BlockReference = dbObj
                If brf.Name.ToUpper = SymbolPortBlockName Then
                    Dim indx As Integer
                    indx = DGVPorts.Rows.Add
                    Dim AttCol As AttributeCollection = brf.AttributeCollection
                    For x = 0 To AttCol.Count - 1
                        Dim attRef As AttributeReference = acTrans.GetObject(AttCol(x), OpenMode.ForRead)
                        If attRef.Tag = SymbolPortNameTag Then
                            GetPortNameOfShape(acTrans, attRef, PortNamesNew, PortNames, oDisplayValue)
                            DGVPorts.Rows(indx).Cells(0).Value = indx
                            DGVPorts.Rows(indx).Cells(1).Value = PortNamesNew
                            DGVPorts.Rows(indx).Cells(1).Tag = PortNamesNew
                            DGVPorts.Rows(indx).Cells(2).Value = PortNames
                            DGVPorts.Rows(indx).Cells(2).Tag = PortNames
                            DGVPorts.Rows(indx).Cells(6).ToolTipText = resManager.GetString("DeletePort")
                            ' Tags the row with the nested reference in the definition, so a save
                            ' changes the definition shared by every insert of that symbol.
                            DGVPorts.Rows(indx).Tag = brf.ObjectId
                        End If
                    Next
                End If
            End If
        Next

    End Sub


#End Region

#Region "Port grid events"
    Private Sub DataGridViewPorts_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles DGVPorts.EditingControlShowing
        ' Columns 3 to 5 edit through combo boxes.
        If Me.DGVPorts.CurrentCell.ColumnIndex = 3 Or Me.DGVPorts.CurrentCell.ColumnIndex = 4 Or Me.DGVPorts.CurrentCell.ColumnIndex = 5 Then
            Dim combo As ComboBox = CType(e.Control, ComboBox)
            If Not combo Is Nothing Then
                ' The grid reuses its editing control, so the handler is removed before it is
                ' added again to keep it from being attached more than once.
                RemoveHandler combo.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
                AddHandler combo.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
            End If
        End If
    End Sub

    Private Sub ComboBox_SelectedIndexChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub DataGridViewPorts_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DGVPorts.CellMouseClick
        Try
            If Me.DGVPorts.Rows.Count > 0 Then
                ' BeginEdit(True) opens the editor on a single click and selects the cell's
                ' existing text.
                Me.DGVPorts.BeginEdit(True)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DataGridViewPorts_CellPainting(ByVal sender As System.Object,
 ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles DGVPorts.CellPainting
        ' For data rows in column 6, the cell is painted normally and the delete icon is drawn 7
        ' px in and 3 px down; Handled stops the grid from painting over it.
        If e.ColumnIndex = 6 And e.RowIndex >= 0 Then
            e.Paint(e.CellBounds, DataGridViewPaintParts.All)
            e.Graphics.DrawImage(My.Resources.DeleteSmall, e.CellBounds.Left + 7, e.CellBounds.Top + 3)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Writes the attribute text from the checkboxes and stores both names and the display code as
    ''' DualPortName extended data; it needs an open transaction, and a null name counts as empty.
    ''' </summary>
    Private Sub SaveDualPortName(ByVal otrans As Transaction, ByVal oAttr As AttributeReference, ByVal PortName As String, ByVal OtherName As String)
        Dim Display As Double
        If PortName Is Nothing Then
            PortName = String.Empty
        End If
        If OtherName Is Nothing Then
            OtherName = String.Empty
        End If
        oAttr.UpgradeOpen()
        oAttr.TextString = String.Empty
        ' Example with both boxes checked: PortName "IN" and OtherName "A1" give "IN(A1)" with
        ' code 2, while a blank OtherName gives just "IN" trimmed.
        If chkName.Checked = True And ChkOtherName.Checked = True Then
            If Not OtherName.Trim = String.Empty Then
                oAttr.TextString = PortName & "(" & OtherName & ")"
            Else
                oAttr.TextString = PortName.Trim
            End If
            Display = 2
        ElseIf chkName.Checked = True Then
            oAttr.TextString = PortName
            Display = 0
        ElseIf ChkOtherName.Checked = True Then
            oAttr.TextString = OtherName
            Display = 1
        ElseIf chkName.Checked = False And ChkOtherName.Checked = False Then
            oAttr.TextString = String.Empty
            Display = 3
        End If
        ' Layout that GetPortNameOfShape reads back: the application name, the port name, the
        ' other name, then the display code as a real.
        Dim oResultBuffer As New ResultBuffer
        oResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DualPortName"))
        oResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, PortName))
        oResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, OtherName))
        oResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, Display))

        Dim id As ObjectId = acDoc.Database.RegAppTableId
        Dim rat As RegAppTable = id.GetObject(OpenMode.ForWrite)

        ' AutoCAD accepts extended data only for a registered application name, so DualPortName is
        ' added to the RegApp table the first time.
        If rat.Has(oResultBuffer.AsArray()(0).Value) = False Then
            Dim rar As New RegAppTableRecord
            rar.Name = oResultBuffer.AsArray()(0).Value
            rat.Add(rar)
            otrans.AddNewlyCreatedDBObject(rar, True)

        End If
        oAttr.XData = oResultBuffer
    End Sub

    ''' <summary>
    ''' Writes every visible row back to its PORT_NAME attribute and erases the references of hidden
    ''' rows, all in one transaction that is aborted with a message on any error. Every path returns
    ''' False.
    ''' </summary>
    Private Function SavePortNameAdd() As Boolean
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Dim acLckDoc As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try

            Dim acBlkTbl As BlockTable = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            For Each ObjID As ObjectId In acBlkTblRec
                Dim dbObj As DBObject = acTrans.GetObject(ObjID, OpenMode.ForRead)
                If TypeOf dbObj Is BlockReference Then
                    Dim brf As BlockReference = dbObj

                    Dim btr As BlockTableRecord = acTrans.GetObject(brf.BlockTableRecord, OpenMode.ForRead)
                    ' Counts only the definition's direct references.
                    Dim refIdList As ObjectIdCollection = btr.GetBlockReferenceIds(True, False)


                    If refIdList.Count > 1 Then

                        Dim acDb_temp As Database
                        ' Copies a definition used more than once into a new block with a GUID
                        ' name, then erases the copy, as no reference is repointed to it here.
                        acDb_temp = acDoc.Database.Wblock(btr.ObjectId)
                        Dim id_temp As ObjectId = acDoc.Database.Insert(String.Empty, acDb_temp, True)
                        Dim block_temp As BlockTableRecord = acTrans.GetObject(id_temp, OpenMode.ForWrite)
                        block_temp.Name = Guid.NewGuid.ToString
                        block_temp.Erase()

                        block_temp.Dispose()
                        acDb_temp.Dispose()
                    End If


                    ' The row loop runs again for each block reference in model space, so the same
                    ' attributes may be rewritten several times with identical values.
                    For Each Irow As DataGridViewRow In DGVPorts.Rows
                        Dim idblkref As ObjectId = Irow.Tag
                        ' A reference erased for a hidden row on an earlier pass reports IsErased,
                        ' so later passes skip it instead of opening an erased object for write.
                        If idblkref.IsNull OrElse idblkref.IsErased Then Continue For
                        Dim Blkref As BlockReference = acTrans.GetObject(Irow.Tag, OpenMode.ForWrite)
                        If Irow.Visible = True Then
                            Dim PortNames As String
                            Dim PortNamesNew As String
                            Dim col As New Collection
                            Dim AttCol As AttributeCollection = Blkref.AttributeCollection
                            For Each attID As ObjectId In AttCol
                                Dim attRef As AttributeReference = acTrans.GetObject(attID, OpenMode.ForRead)
                                If attRef.Tag.ToUpper = SymbolPortNameTag Then
                                    PortNames = String.Empty
                                    If Not Irow.Cells(2).Value Is Nothing Then
                                        PortNames = Irow.Cells(2).Value.ToString
                                    End If
                                    PortNamesNew = String.Empty
                                    If Not Irow.Cells(1).Value Is Nothing Then
                                        PortNamesNew = Irow.Cells(1).Value.ToString
                                    End If
                                    SaveDualPortName(acTrans, attRef, PortNamesNew, PortNames)
                                End If
                            Next
                        Else
                            ' A hidden row is one confirmed for deletion in
                            ' DGVPorts_CellContentClick; its reference is erased only here, at
                            ' save time.
                            Blkref.Erase()
                        End If
                    Next
                End If
            Next
            ' Regen runs before Commit so the changed attribute text is redrawn.
            acDoc.Editor.Regen()
            acTrans.Commit()

        Catch ex As Exception
            acTrans.Abort()
            MsgBox(ex.Message, , resManager.GetString("EditSymbolPort"))
        Finally
            acLckDoc.Dispose()
            acTrans.Dispose()
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Reads a port's two names and display code from the attribute. When the attribute has no
    ''' DualPortName data, it stamps fresh data taken from the current text and checkboxes. It then
    ''' rewrites the visible text to match the display code, and any exception is swallowed.
    ''' </summary>
    Private Sub GetPortNameOfShape(ByVal oTrans As Transaction, ByVal oattref As AttributeReference,
                                    ByRef PortName As String, ByRef OtherName As String, ByRef Display As [Double])
        Try
            Dim id As ObjectId
            Dim SymbObjName As String = ""
            Dim ConnectionTypeSymbol As String = ""
            PortName = oattref.TextString
            OtherName = ""
            ' Opened for write up front because both branches below may change the attribute's
            ' extended data or text.
            oattref.UpgradeOpen()
            Dim oResultBuffer As ResultBuffer = oattref.GetXDataForApplication("DualPortName")
            If oResultBuffer IsNot Nothing Then
                Dim i As Integer = 0
                ' The first string is the port name, any later string is the other name, and the
                ' real is the display code; if no real is present, Display keeps the caller's
                ' value.
                For Each oRData As TypedValue In oResultBuffer
                    If oRData.TypeCode = DxfCode.ExtendedDataAsciiString Then
                        If i = 0 Then PortName = oRData.Value Else OtherName = oRData.Value
                        i = i + 1
                    End If
                    If oRData.TypeCode = DxfCode.ExtendedDataReal Then
                        Display = oRData.Value
                    End If
                Next


            Else
                ' Without stored data, the display code follows the checkboxes as they are now,
                ' and the whole current text becomes the port name.
                If chkName.Checked = True And ChkOtherName.Checked = True Then
                    Display = 2
                ElseIf chkName.Checked = True Then
                    Display = 0
                ElseIf ChkOtherName.Checked = True Then
                    Display = 1
                ElseIf chkName.Checked = False And ChkOtherName.Checked = False Then
                    Display = 3
                End If
                oResultBuffer = New ResultBuffer
                oResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DualPortName"))
                oResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, oattref.TextString))
                oResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, String.Empty))

                oResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataReal, Display))
                id = acDoc.Database.RegAppTableId
                Dim rat As RegAppTable = id.GetObject(OpenMode.ForWrite)
                If rat.Has(oResultBuffer.AsArray()(0).Value) = False Then
                    Dim rar As New RegAppTableRecord
                    rar.Name = oResultBuffer.AsArray()(0).Value
                    rat.Add(rar)
                    oTrans.AddNewlyCreatedDBObject(rar, True)
                End If
                oattref.XData = oResultBuffer
                PortName = oattref.TextString
                OtherName = String.Empty
            End If
            ' The shown text then overrides the stored names. For code 2, "IN(A1)" splits at "("
            ' into "IN" and "A1)", and the ")" is removed; text without "(" keeps the names
            ' already read.
            If Not String.IsNullOrEmpty(oattref.TextString) Then
                Dim txt As String = oattref.TextString
                If Display = 0 Then
                    PortName = txt
                    oattref.TextString = PortName
                ElseIf Display = 1 Then
                    OtherName = txt
                    oattref.TextString = OtherName
                ElseIf Display = 2 Then
                    If txt.Contains("(") Then
                        PortName = txt.Split("(")(0)
                        OtherName = txt.Split("(")(1)
                        OtherName = OtherName.Replace(")", "")
                    End If
                    If Not OtherName.Trim = String.Empty Then
                        oattref.TextString = PortName & "(" & OtherName & ")"
                    Else
                        oattref.TextString = PortName.Trim
                    End If
                Else
                    oattref.TextString = String.Empty
                End If

            End If

        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Close symbol library form"
    ''' <summary>
    ''' Frees the singleton slot so GetInstance can create a new form.
    ''' </summary>
    Private Sub LibraryEditPort_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        LibraryEditPort.myInstance = Nothing
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        ' The form closes whatever SavePortNameAdd reports; save errors surface only through its
        ' message box.
        SavePortNameAdd()
        Me.Close()

        ClosedFrmGUI = True
    End Sub

    Private Sub DGVPorts_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DGVPorts.CellContentClick
        ' Confirming only hides the row; SavePortNameAdd erases the reference later, so Cancel
        ' leaves it in the drawing.
        If e.ColumnIndex = 6 And e.RowIndex >= 0 Then
            If MsgBox(resManager.GetString("AreYouSureToDeletePort"), vbYesNo, Me.Text) = vbYes Then
                Me.DGVPorts.Rows(e.RowIndex).Visible = False
            End If
        End If
    End Sub


#End Region

#Region "Delete symbol port from drawing"
    ''' <summary>
    ''' Looks for the model-space reference whose handle value equals PortNameHandle and erases it,
    ''' in a transaction that is aborted on error.
    ''' </summary>
    Private Sub DeletePortName(ByVal PortNameHandle As Long)
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Dim acLckDoc As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Dim acBlkTbl As BlockTable = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            For Each ObjID As ObjectId In acBlkTblRec
                Dim dbObj As DBObject = acTrans.GetObject(ObjID, OpenMode.ForRead)
                If TypeOf dbObj Is BlockReference Then
                    Dim brf As BlockReference = dbObj
                    If brf.Name.ToUpper = SymbolPortBlockName Then
                        Dim AttCol As AttributeCollection = brf.AttributeCollection
                        For x = 0 To AttCol.Count - 1
                            Dim attRef As AttributeReference = acTrans.GetObject(AttCol(x), OpenMode.ForRead)
                            If attRef.Tag = SymbolPortNameTag Then
                                Dim Pn As Handle = attRef.Handle
                                If Pn.Value = PortNameHandle Then
                                    attRef.Dispose()
                                    brf.Dispose()
                                    Exit For
                                End If
                            ElseIf attRef.Tag = SymbolPortTypeTag Then
                                attRef.Dispose()
                            End If

                        Next
                    End If
                    Dim Ph As Handle = brf.Handle
                    ' Compares the handle values as strings; a match opens the reference for
                    ' write, erases it and ends the scan.
                    If Ph.Value.ToString = PortNameHandle.ToString Then
                        brf.UpgradeOpen()
                        brf.Erase()
                        Exit For
                    End If
                End If
            Next
            acTrans.Commit()
        Catch ex As Exception
            acTrans.Abort()
        Finally
            ' Runs in Finally so the screen refreshes whether the erase committed or not.
            acDoc.Editor.UpdateScreen()

            acLckDoc.Dispose()
            acTrans.Dispose()
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Rewrites the text and DualPortName data of each model-space PORT attribute from its grid
    ''' row, using the current checkboxes. Only references directly in model space are matched, so
    ''' rows tagged with nested references are not refreshed here.
    ''' </summary>
    Private Sub DiplayDualPortName()
        Dim acLckDoc As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try
            Dim acBlkTbl As BlockTable = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            For Each ObjID As ObjectId In acBlkTblRec
                Dim dbObj As DBObject = acTrans.GetObject(ObjID, OpenMode.ForRead)
                If TypeOf dbObj Is BlockReference Then
                    Dim brf As BlockReference = dbObj
                    If brf.Name.ToUpper = SymbolPortBlockName Then
                        Dim AttCol As AttributeCollection = brf.AttributeCollection
                        For x = 0 To AttCol.Count - 1
                            Dim attRef As AttributeReference = acTrans.GetObject(AttCol(x), OpenMode.ForRead)
                            If attRef.Tag = SymbolPortNameTag Then
                                For y = 0 To DGVPorts.Rows.Count - 1
                                    ' Matches the reference to its row through the row Tag; cell 1
                                    ' supplies the port name and cell 2 the other name.
                                    If brf.ObjectId = CType(DGVPorts.Rows(y).Tag, ObjectId) Then
                                        SaveDualPortName(acTrans, attRef, DGVPorts.Rows(y).Cells(1).Value, DGVPorts.Rows(y).Cells(2).Value)
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            Next

            ' Commits immediately, so these display changes stay in the drawing even if the form
            ' is later closed with Cancel.
            acTrans.Commit()
        Catch ex As Exception
            acTrans.Abort()
        Finally
            acLckDoc.Dispose()
            acTrans.Dispose()
        End Try
    End Sub

#Region "Cancel button click"
    Private Sub ChkOtherName_CheckedChanged(sender As Object, e As EventArgs) Handles ChkOtherName.CheckedChanged
        ' Each checkbox change rewrites the drawing at once; Readports also triggers this when it
        ' sets the boxes during loading.
        DiplayDualPortName()
    End Sub

    Private Sub chkName_CheckedChanged(sender As Object, e As EventArgs) Handles chkName.CheckedChanged
        DiplayDualPortName()
    End Sub

    ''' <summary>
    ''' When PressedESCANDCancel is set, the form stays open and the flag is cleared, so the next
    ''' Cancel closes it.
    ''' </summary>
    Private Sub cmdCancel_Click_1(sender As Object, e As EventArgs) Handles cmdCancel.Click
        If PressedESC = True Then
            ClosedFrmGUI = False
        ElseIf PressedESCANDCancel = False Then
            ClosedFrmGUI = True
        End If

        If PressedESCANDCancel = False Then
            ReleasesMemory()
            Me.Close()
        End If

        PressedESCANDCancel = False

    End Sub

    ''' <summary>
    ''' Waits for pending finalizers and then forces a collection before the form closes; any
    ''' exception is ignored.
    ''' </summary>
    Private Sub ReleasesMemory()
        Try
            GC.WaitForPendingFinalizers()
            GC.Collect()
        Catch ex As Exception
        End Try
    End Sub

#End Region


    Private Sub LibraryEditPort_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        CUtility.GetFormLocationAsPerScreen(Me)
    End Sub
    Private Sub LibraryEditPort_MouseEnter(sender As Object, e As EventArgs) Handles MyBase.MouseEnter
        ' Takes focus when the pointer enters, so the form reacts to the first click without one
        ' click being spent to activate it.
        If Not Me.Focused Then
            Me.Focus()
        End If
    End Sub
End Class
