' Lets the user edit the port names of one selected symbol, where a symbol is a block reference
' whose definition nests "PORT" block references. The Load handler walks the symbol's definition
' and reads each port's PORT_NAME attribute through GetPortNameOfShape. That method decodes the
' "DualPortName" extended data (stored name, stored other name, display mode) and fills a grid row
' whose Tag holds the port reference's ObjectId. On OK, SavePortName erases the ports of hidden
' rows and rewrites every other port attribute through SaveDualPortName, following the two
' checkboxes. SetResourceManager must run before construction, and Load must run before any save,
' because Load sets acDoc.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports HyDrawControls
Imports HyDrawCAD_InsertSymbol

Public Class frmEditPortName
    ''' <summary>
    ''' Compared against the upper-cased nested block name, so a definition named "Port" or "port"
    ''' also matches.
    ''' </summary>
    Private Const SymbolPortBlockName As String = "PORT"
    ''' <summary>
    ''' Load, revert and delete compare the tag exactly, but SavePortName upper-cases the tag before
    ''' comparing.
    ''' </summary>
    Private Const SymbolPortNameTag As String = "PORT_NAME"
    Private Const SymbolPortTypeTag As String = "PORT_TYPE"
    ''' <summary>
    ''' Symbol block reference passed to the constructor; every read and write starts from its block
    ''' definition.
    ''' </summary>
    Dim SymbolObjID As ObjectId
    ''' <summary>
    ''' Set to the active document in the Load handler; the save, revert, delete and display
    ''' routines all assume Load has already run.
    ''' </summary>
    Dim acDoc As Document
    Dim PageLoad As Boolean = False
    ''' <summary>
    ''' Shared by every instance of the form; the constructor calls it, so SetResourceManager must
    ''' be called first.
    ''' </summary>
    Private Shared resManager As RenneRo.ResManager

    Public Shared Sub SetResourceManager(ByVal oResourceManager As RenneRo.ResManager)
        resManager = oResourceManager
    End Sub

    ''' <summary>
    ''' Only stores the id and localizes the controls; nothing is read from the drawing until Load.
    ''' </summary>
    Public Sub New(ByVal SymbolID As ObjectId)

        ' This call is required by the designer.
        Me.InitializeComponent()
        Me.SymbolObjID = SymbolID
        Call resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            ' The dialog stays open when SavePortName returns False; in that case SavePortName has
            ' already shown its own error message.
            If SavePortName() Then Me.Close()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(resManager.GetString("FollowingErrorOccurredWhileUpdatingSymbol") & Environment.NewLine & ex.Message, , "Edit Symbol port")
        End Try

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Runs GetPortNameOfShape with IsRevert True on every nested port name attribute, so the names
    ''' come from the stored extended data and the attribute is reformatted by its stored display
    ''' mode; the names returned are discarded.
    ''' </summary>
    Private Sub RevertChanges()
        Dim highestPort As Integer
        Dim Portname As String = String.Empty
        Dim Othername As String = String.Empty
        Dim Dlock As DocumentLock
        ' The document is locked before the transaction starts; the Finally block disposes the
        ' transaction first and then the lock.
        Dlock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim oTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try
            Dim ent As Entity = oTrans.GetObject(Me.SymbolObjID, OpenMode.ForRead)
            If TypeOf ent Is BlockReference Then
                Dim br As BlockReference = DirectCast(ent, BlockReference)
                Dim btrecord As BlockTableRecord = oTrans.GetObject(br.BlockTableRecord, OpenMode.ForRead)
                Dim btr As BlockTableRecordEnumerator = btrecord.GetEnumerator()
                While btr.MoveNext()
                    Dim obj As DBObject = oTrans.GetObject(btr.Current, OpenMode.ForRead)
                    If TypeOf obj Is BlockReference Then
                        Dim brCurrent As BlockReference = DirectCast(obj, BlockReference)
                        If brCurrent.Name.ToUpperInvariant() = SymbolPortBlockName Then
                            Dim arrAttCol As AttributeCollection = brCurrent.AttributeCollection
                            For i As Integer = 0 To arrAttCol.Count - 1
                                Dim objAtt As AttributeReference = DirectCast(oTrans.GetObject(arrAttCol(i), OpenMode.ForRead), AttributeReference)
                                If objAtt.Tag = SymbolPortNameTag Then
                                    Call GetPortNameOfShape(oTrans, objAtt, Portname, Othername, highestPort, True)
                                End If
                            Next
                        End If
                    End If
                End While
            End If
            ' The commit keeps any text, visibility or extended-data changes GetPortNameOfShape
            ' made; on an AutoCAD exception they are rolled back.
            oTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oTrans.Abort()
        Finally
            oTrans.Dispose()
            Dlock.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Method Name    : ChangeDimValueAccordingToDPI
    ''' Decription     : Changes the value passed to this method as per the DPI.
    ''' </summary>
    ''' <param name="Value">The value to change</param>
    ''' <param name="CurrentForm">The form whose DPI value is checked</param>
    ''' <returns>The value changed according to the DPI.</returns>
    ''' <remarks>Changes the value passed to this method as per the DPI.</remarks>
    Public Shared Function ChangeDimValueAccordingToDPI(ByVal Value As Double, ByVal CurrentForm As Form) As Double
        Try
            If CurrentForm IsNot Nothing Then
                Dim g As Graphics = CurrentForm.CreateGraphics()
                ' Scale relative to the 96 DPI baseline; for example, at 144 DPI a value of 20
                ' becomes 20 × 1.5 = 30.
                Dim XScale As Double = g.DpiX / 96
                ChangeDimValueAccordingToDPI = Value * XScale
                g.Dispose()
            Else
                ' Without a form there is no graphics context to query, so the value comes back
                ' unscaled.
                ChangeDimValueAccordingToDPI = Value
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Function

    Private Sub DEditPortName_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            With Me.DataGridViewPorts
                ' A 20-pixel header at 96 DPI, scaled so it keeps the same physical size on
                ' high-DPI screens.
                .ColumnHeadersHeight = ChangeDimValueAccordingToDPI(20, Me)
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .AllowUserToOrderColumns = False
                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
            End With
            ' The active document is taken when the form loads, so it is the drawing in which
            ' SymbolObjID was picked.
            acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim oTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Dim PortNames As String = String.Empty
            Dim OtherPortNames As String = String.Empty
            Dim PortType As String = String.Empty
            Dim PortAppType As String = String.Empty
            Dim PortConnectionType As String = String.Empty
            Dim highestPort As Integer
            Try
                Dim ent As Entity = oTrans.GetObject(Me.SymbolObjID, OpenMode.ForRead)
                Dim SymbolPropts As New SymbolProperty(acDoc)
                Dim ApplicationType As String = SymbolPropts.GetApplicationType(oTrans, Me.SymbolObjID)
                SymbolPropts = Nothing
                ' Only a block reference can hold nested ports; any other entity gets an
                ' invalid-selection message and the form closes.
                If TypeOf ent Is BlockReference Then
                    Dim br As BlockReference = DirectCast(ent, BlockReference)
                    Dim btrecord As BlockTableRecord = oTrans.GetObject(br.BlockTableRecord, OpenMode.ForRead)
                    Dim btr As BlockTableRecordEnumerator = btrecord.GetEnumerator()
                    While btr.MoveNext()
                        Dim obj As DBObject = oTrans.GetObject(btr.Current, OpenMode.ForRead)
                        If TypeOf obj Is BlockReference Then
                            Dim brCurrent As BlockReference = DirectCast(obj, BlockReference)
                            If brCurrent.Name.ToUpperInvariant() = SymbolPortBlockName Then
                                ' A row is added for each nested PORT reference before its
                                ' attributes are scanned, so that row's cells stay empty if no
                                ' attribute has the PORT_NAME tag.
                                Dim intRow As Integer = DataGridViewPorts.Rows.Add()
                                Dim arrAttCol As AttributeCollection = brCurrent.AttributeCollection
                                For i As Integer = 0 To arrAttCol.Count - 1
                                    Dim objAtt As AttributeReference = DirectCast(oTrans.GetObject(arrAttCol(i), OpenMode.ForRead), AttributeReference)
                                    If objAtt.Tag = SymbolPortNameTag Then
                                        ' PortNames, OtherPortNames and highestPort are reused
                                        ' across ports; highestPort ends up holding the display
                                        ' mode of the last port read, and that value drives the
                                        ' checkboxes below.
                                        Call GetPortNameOfShape(oTrans, objAtt, PortNames, OtherPortNames, highestPort, False)
                                        ' Column 0 shows the insertion order, which stays visible
                                        ' after the grid is sorted by name.
                                        Me.DataGridViewPorts.Rows(intRow).Cells(0).Value = intRow
                                        Me.DataGridViewPorts.Rows(intRow).Cells(1).Value = PortNames
                                        ' The cell Tags keep the names as loaded, next to the
                                        ' editable cell values.
                                        Me.DataGridViewPorts.Rows(intRow).Cells(1).Tag = PortNames
                                        Me.DataGridViewPorts.Rows(intRow).Cells(2).Value = OtherPortNames
                                        Me.DataGridViewPorts.Rows(intRow).Cells(2).Tag = OtherPortNames
                                        Me.DataGridViewPorts.Rows(intRow).Cells(6).ToolTipText = resManager.GetString("DeletePort")

                                        ' The row Tag is the nested port reference's id;
                                        ' SavePortName opens it to erase it or update it, and the
                                        ' delete handler reads its handle from here.
                                        Me.DataGridViewPorts.Rows(intRow).Tag = brCurrent.ObjectId
                                    End If
                                Next
                            End If
                        End If
                    End While
                Else
                    acDoc.Editor.WriteMessage(resManager.GetString("InvalidSelection") & vbNewLine)
                    Me.Close()
                End If
                oTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                oTrans.Abort()
            Finally
                oTrans.Dispose()
            End Try
            ' No nested PORT references means no rows, so the user is told and the dialog closes.
            If Me.DataGridViewPorts.RowCount = 0 Then
                MsgBox(resManager.GetString("ThereIsNoPortInSelectedSymbol"), , resManager.GetString("EditSymbolPort"))
                Me.Close()
            End If
            ' Display mode codes: 0 is name only, 1 is other name only, 2 is both as
            ' "name(other)", 3 is neither (attribute hidden). Any other value checks both boxes.
            ' SaveDualPortName writes the same codes.
            If highestPort = 0 Then
                chkName.Checked = True
                ChkOtherName.Checked = False
            ElseIf highestPort = 1 Then
                chkName.Checked = False
                ChkOtherName.Checked = True
            ElseIf highestPort = 2 Then
                chkName.Checked = True
                ChkOtherName.Checked = True
            ElseIf highestPort = 3 Then
                chkName.Checked = False
                ChkOtherName.Checked = False
            Else
                chkName.Checked = True
                ChkOtherName.Checked = True
            End If

            PageLoad = True
            ' Mono's grid, in EditOnEnter, begins editing the first row's cell as that row is added
            ' (Windows waits for the focus), before its name is loaded; the sort would commit that
            ' empty editor over the name, so the edit is dropped first.
            Me.DataGridViewPorts.CancelEdit()
            ' Sorts by name; each row's Tag moves with it, so the row-to-port mapping survives the
            ' reordering.
            Me.DataGridViewPorts.Sort(DataGridViewPorts.Columns("CurrName"), System.ComponentModel.ListSortDirection.Ascending)
            Me.DataGridViewPorts.ClearSelection()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(resManager.GetString("FollowingErrorOccurredWhileReadingPortNames") & Environment.NewLine & ex.Message, , resManager.GetString("EditSymbolPort"))
        End Try
    End Sub
    ''' <summary>
    ''' Clearing first lets this be called again without duplicating the localized Internal/External
    ''' entries.
    ''' </summary>
    Private Sub AddPortTypeDGV()
        Me.PortType.Items.Clear()
        Me.PortType.Items.Add(resManager.GetString("Internal"))
        Me.PortType.Items.Add(resManager.GetString("External"))
    End Sub
    ''' <summary>
    ''' The localized "Electrical" text is the same string ComboBox_SelectedIndexChanged compares
    ''' against to lock columns 4 and 5.
    ''' </summary>
    Private Sub AddApplicationTypeDGV()
        Me.ApplicationType.Items.Clear()
        Me.ApplicationType.Items.Add(resManager.GetString("Hydraulic"))
        Me.ApplicationType.Items.Add(resManager.GetString("Pneumatic"))
        Me.ApplicationType.Items.Add(resManager.GetString("Electrical"))
    End Sub
    ''' <summary>
    ''' These connection type entries are literal strings and are not localized.
    ''' </summary>
    Private Sub AddConnectionTypeDGV()
        Me.ConnectionType.Items.Clear()
        Me.ConnectionType.Items.Add("Pressure")
        Me.ConnectionType.Items.Add("Tank")
        Me.ConnectionType.Items.Add("Pilot")
        Me.ConnectionType.Items.Add("Drain")
        Me.ConnectionType.Items.Add("Suction")
    End Sub

    ''' <summary>
    ''' Extended data layout under "DualPortName": the first ASCII string is the stored port name,
    ''' any later ASCII string is the other name, and the real value is the display mode. With
    ''' IsRevert False the names are rebuilt by display mode; without extended data a new record is
    ''' written.
    ''' </summary>
    Private Sub GetPortNameOfShape(ByVal oTrans As Transaction, ByVal oattref As AttributeReference, ByRef PortName As String, ByRef OtherName As String, ByRef Display As Double, ByVal IsRevert As Boolean)
        'If the IsRevert parameter true the function would not return the second argument as the first the function is used to revert
        'changes done the Box.
        Try
            Dim StoredPortName As String = ""
            Dim StoredOtherName As String = ""
            PortName = oattref.TextString
            OtherName = ""
            ' Opened for write because both branches may change the text, the visibility or the
            ' extended data; the attribute must belong to the caller's active transaction.
            oattref.UpgradeOpen()
            Dim rbports As ResultBuffer = oattref.GetXDataForApplication("DualPortName")
            If Not (rbports Is Nothing) Then
                Dim count As Integer = 0
                ' Only ASCII strings are counted, so the registered application name entry is
                ' skipped; a later string overwrites the other name.
                For Each rbItm As TypedValue In rbports
                    If rbItm.TypeCode = DxfCode.ExtendedDataAsciiString Then
                        If count = 0 Then
                            StoredPortName = rbItm.Value
                        Else
                            StoredOtherName = rbItm.Value
                        End If
                        count += 1
                    End If
                    If rbItm.TypeCode = DxfCode.ExtendedDataReal Then
                        Display = rbItm.Value
                    End If
                Next
                If Not IsRevert Then
                    ' Mode 0 takes the other name from storage. Mode 1 means the attribute shows
                    ' the other name, so the text becomes OtherName and the port name is taken
                    ' from storage. Mode 2 splits the shown text. Any other mode uses both stored
                    ' values.
                    If Display = 0 Then
                        OtherName = StoredOtherName
                    ElseIf Display = 1 Then
                        OtherName = PortName
                        PortName = StoredPortName
                    ElseIf Display = 2 Then
                        Dim oletValue As String = oattref.TextString
                        If oletValue.Contains("(") = True Then
                            PortName = oletValue.Split("(")(0)
                            ' For example, "P1(X)" splits into "P1" and "X)", and the ")" is then
                            ' removed; only the first two pieces are used.
                            OtherName = oletValue.Split("(")(1)
                            OtherName = OtherName.Replace(")", "")
                        End If


                    Else
                        PortName = StoredPortName
                        OtherName = StoredOtherName
                    End If
                Else
                    PortName = StoredPortName
                    OtherName = StoredOtherName
                End If
            Else
                ' No extended data yet: the mode comes from the checkboxes, and the current text
                ' is stored as the port name with an empty other name.
                If chkName.Checked = True And ChkOtherName.Checked = True Then
                    Display = 2
                ElseIf chkName.Checked = True Then
                    Display = 0
                ElseIf ChkOtherName.Checked = True Then
                    Display = 1
                ElseIf chkName.Checked = False And ChkOtherName.Checked = False Then
                    Display = 3
                End If

                rbports = New ResultBuffer
                rbports.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DualPortName"))
                rbports.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, oattref.TextString))
                rbports.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, ""))
                rbports.Add(New TypedValue(DxfCode.ExtendedDataReal, Display))
                Dim oobjid As ObjectId = acDoc.Database.RegAppTableId
                ' ObjectId.GetObject opens the table through the top transaction, which is the
                ' caller's open transaction here.
                Dim oReg As RegAppTable = DirectCast(oobjid.GetObject(OpenMode.ForWrite), RegAppTable)
                ' Extended data can only be attached under an application name registered in the
                ' RegAppTable, so the record is created the first time in each drawing.
                If oReg.Has(rbports.AsArray()(0).Value) = False Then
                    Dim oRecord As New RegAppTableRecord
                    oRecord.Name = rbports.AsArray()(0).Value
                    oReg.Add(oRecord)
                    oTrans.AddNewlyCreatedDBObject(oRecord, True)
                End If
                oattref.XData = rbports
                PortName = oattref.TextString
                OtherName = String.Empty
            End If
            ' Final pass, applied to every attribute whatever branch ran above: the text is
            ' reformatted by Display, and an empty text clears both names.
            If Not String.IsNullOrEmpty(oattref.TextString) Then
                Dim SinglePortName As String = oattref.TextString
                If Display = 0 Then
                    PortName = SinglePortName
                    oattref.TextString = PortName
                ElseIf Display = 1 Then
                    OtherName = SinglePortName
                    oattref.TextString = OtherName
                ElseIf Display = 2 Then
                    If SinglePortName.Contains("(") = True Then
                        PortName = SinglePortName.Split("(")(0)
                        OtherName = SinglePortName.Split("(")(1)
                        OtherName = OtherName.Replace(")", "")
                    End If
                    ' Parentheses are added only when the other name is not blank; for example,
                    ' "A" with "" stays "A" rather than becoming "A()".
                    If OtherName.Trim <> String.Empty Then
                        oattref.TextString = PortName & "(" & OtherName & ")"
                    Else
                        oattref.TextString = PortName
                    End If
                Else
                    ' Mode 3, or any unknown mode, hides the attribute and leaves its text as it
                    ' is.
                    oattref.Visible = False
                End If
            Else
                PortName = String.Empty
                OtherName = String.Empty
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Starting the edit on any click, with all text selected, saves a second click before typing
    ''' in a cell.
    ''' </summary>
    Private Sub DataGridViewPorts_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridViewPorts.CellMouseClick
        Try
            If DataGridViewPorts.Rows.Count > 0 Then
                DataGridViewPorts.BeginEdit(True)
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    Private Sub DataGridViewPorts_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewPorts.CellContentClick
        Dim objid As ObjectId
        ' Column 6 is the delete-icon column; a RowIndex of -1 is the header row and is ignored.
        If e.ColumnIndex = 6 And e.RowIndex >= 0 Then
            If MsgBox(resManager.GetString("AreYouSureToDeletePort"), vbYesNo, Me.Text) = vbYes Then
                ' The row is only hidden here. SavePortName later erases the port reference of
                ' every hidden row, so cancelling the dialog keeps the port.
                Me.DataGridViewPorts.Rows(e.RowIndex).Visible = False
                objid = DataGridViewPorts.Rows(e.RowIndex).Tag
                DeletePortName(objid.Handle.Value)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Paints the normal cell first, then draws the delete icon 7 pixels right of and 3 pixels
    ''' below the cell corner; Handled stops the grid from painting over it.
    ''' </summary>
    Private Sub DataGridViewPorts_CellPainting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles DataGridViewPorts.CellPainting
        If e.ColumnIndex = 6 And e.RowIndex >= 0 Then
            e.Paint(e.CellBounds, DataGridViewPaintParts.All)
            e.Graphics.DrawImage(My.Resources.DeleteSmall, e.CellBounds.Left + 7, e.CellBounds.Top + 3)
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Returns True after a committed save. On an AutoCAD exception it shows the message and
    ''' returns False, after the inner block has aborted the transaction.
    ''' </summary>
    Private Function SavePortName() As Boolean
        Try
            'First check for the instance
            Dim oTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Dim DLock As DocumentLock
            DLock = acDoc.LockDocument(DocumentLockMode.AutoWrite, Nothing, Nothing, False)
            Try
                Dim brInst As BlockReference = oTrans.GetObject(Me.SymbolObjID, OpenMode.ForWrite)
                Dim brBTR As BlockTableRecord = oTrans.GetObject(brInst.BlockTableRecord, OpenMode.ForRead)
                ' Direct references only; a count above 1 means other symbols share this
                ' definition, so changing its nested ports would change them too.
                Dim oIsInst As ObjectIdCollection = brBTR.GetBlockReferenceIds(True, False)
                If oIsInst.Count > 1 Then
                    ' Copies the definition: it is written to a temporary database, inserted back
                    ' and renamed to a new GUID. Every other reference is then pointed at the
                    ' copy. For example, with three references to definition D, the other two move
                    ' to the copy and this one keeps D, which is then edited.
                    Dim brBlk As Database = acDoc.Database.Wblock(brBTR.ObjectId)
                    Dim oObID As ObjectId = acDoc.Database.Insert(String.Empty, brBlk, True)
                    Dim btr As BlockTableRecord = oTrans.GetObject(oObID, OpenMode.ForWrite)
                    btr.Name = Guid.NewGuid.ToString()
                    btr.Dispose()
                    brBlk.Dispose()
                    For Each objID As ObjectId In oIsInst
                        If objID <> Me.SymbolObjID Then
                            Dim brIns As BlockReference = oTrans.GetObject(objID, OpenMode.ForWrite)
                            brIns.BlockTableRecord = oObID
                        End If
                    Next
                End If
                For Each dgrow As DataGridViewRow In DataGridViewPorts.Rows
                    ' Opened for write because each port reference is either erased or has its
                    ' attributes rewritten.
                    Dim brInsert As BlockReference = oTrans.GetObject(dgrow.Tag, OpenMode.ForWrite)
                    If dgrow.Visible Then
                        Dim collAddedAttr As New Collection
                        Dim objattrCol As AttributeCollection = brInsert.AttributeCollection
                        For Each objid As ObjectId In objattrCol
                            Dim objatt As AttributeReference = oTrans.GetObject(objid, OpenMode.ForRead)
                            If objatt.Tag.ToUpperInvariant() = SymbolPortNameTag Then
                                Dim OtherName As String = String.Empty
                                ' Empty cells are read as empty strings, so SaveDualPortName never
                                ' receives Nothing.
                                If Not dgrow.Cells(2).Value Is Nothing Then OtherName = dgrow.Cells(2).Value.ToString()
                                Dim PortName As String = String.Empty
                                If Not dgrow.Cells(1).Value Is Nothing Then PortName = dgrow.Cells(1).Value.ToString()
                                SaveDualPortName(oTrans, objatt, PortName, OtherName)
                            End If
                        Next

                    Else
                        ' A row hidden by the delete handler erases its nested port reference from
                        ' the definition.
                        brInsert.Erase()

                    End If

                Next

                ' Flags the outer symbol for redraw so the changes to its nested ports appear on
                ' screen.
                brInst.RecordGraphicsModified(True)
                brInst.DowngradeOpen()
                oTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                oTrans.Abort()
                ' Rethrown after the abort so the outer Catch shows the error and returns False.
                Throw
            Finally
                DLock.Dispose()
                oTrans.Dispose()
            End Try
            Return True
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(resManager.GetString("FollowingErrorOccurredWhileUpdatingSymbol") & Environment.NewLine & ex.Message, , resManager.GetString("EditSymbolPort"))
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Writes the edited names into the attribute text according to the checkboxes, then replaces
    ''' its extended data. The layout is the registered application name, port name, other name and
    ''' display mode, the same layout GetPortNameOfShape reads.
    ''' </summary>
    Private Sub SaveDualPortName(ByVal otrans As Transaction, ByVal oAttr As AttributeReference, ByVal PortName As String, ByVal OtherName As String)
        oAttr.UpgradeOpen()
        Dim highestport As Double
        ' For example, PortName "P" and OtherName "T" give "P(T)" when both boxes are checked, "P"
        ' with only the name box checked, and "T" with only the other box checked.
        If chkName.Checked = True And ChkOtherName.Checked = True Then
            If OtherName.Trim <> String.Empty Then
                oAttr.TextString = PortName & "(" & OtherName & ")"
            Else
                oAttr.TextString = PortName
            End If
            highestport = 2
        ElseIf Me.chkName.Checked = True Then
            oAttr.TextString = PortName
            highestport = 0
        ElseIf ChkOtherName.Checked = True Then
            oAttr.TextString = OtherName
            highestport = 1
        ElseIf chkName.Checked = False And ChkOtherName.Checked = False Then
            ' With neither box checked the attribute is hidden and its text is left as it is; mode
            ' 3 is still stored.
            oAttr.Visible = False
            highestport = 3
        End If
        Dim rbports As New ResultBuffer
        rbports.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DualPortName"))
        rbports.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, PortName))
        rbports.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, OtherName))
        rbports.Add(New TypedValue(DxfCode.ExtendedDataReal, highestport))
        Dim oobjid As ObjectId = acDoc.Database.RegAppTableId
        Dim oReg As RegAppTable = DirectCast(oobjid.GetObject(OpenMode.ForWrite), RegAppTable)
        ' The application name must be registered before the XData assignment below, or the
        ' extended data cannot be attached.
        If oReg.Has(rbports.AsArray()(0).Value) = False Then
            Dim oRecord As New RegAppTableRecord
            oRecord.Name = rbports.AsArray()(0).Value
            oReg.Add(oRecord)
            otrans.AddNewlyCreatedDBObject(oRecord, True)
        End If
        oAttr.XData = rbports
    End Sub
    ''' <summary>
    ''' Scans model space for "PORT" references and compares the handle of each PORT_NAME attribute
    ''' with the handle passed in; on a match the attribute and reference objects are disposed and
    ''' the attribute loop stops.
    ''' </summary>
    Private Sub DeletePortName(ByVal PortNameHandle As Long)
        Dim oTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Dim DLock As DocumentLock
        DLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Dim bt As BlockTable = oTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = oTrans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            Dim bteSS As BlockTableRecordEnumerator = btr.GetEnumerator()
            While bteSS.MoveNext()
                Dim oSSEnt As DBObject = oTrans.GetObject(bteSS.Current, OpenMode.ForRead)
                If TypeOf oSSEnt Is BlockReference Then
                    Dim br As BlockReference = DirectCast(oSSEnt, BlockReference)
                    If br.Name.ToUpperInvariant() = SymbolPortBlockName Then
                        Dim arrAttCol As AttributeCollection = br.AttributeCollection
                        For i As Integer = 0 To arrAttCol.Count - 1
                            Dim objAtt As AttributeReference = DirectCast(oTrans.GetObject(arrAttCol(i), OpenMode.ForRead), AttributeReference)
                            If objAtt.Tag = SymbolPortNameTag Then
                                Dim PortNameObjID As Handle = objAtt.Handle
                                If PortNameObjID.Value = PortNameHandle Then
                                    objAtt.Dispose()
                                    br.Dispose()
                                    Exit For
                                End If
                            ElseIf objAtt.Tag = SymbolPortTypeTag Then
                                objAtt.Dispose()
                            End If
                        Next
                    End If
                End If
            End While
            oTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oTrans.Abort()
        Finally
            ' In the Finally block, so the screen refreshes even when the transaction is aborted.
            acDoc.Editor.UpdateScreen()
            DLock.Dispose()
            oTrans.Dispose()
        End Try
    End Sub

    Private Sub ChkOtherName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkOtherName.CheckedChanged

    End Sub

    Private Sub chkName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkName.CheckedChanged

    End Sub


    ''' <summary>
    ''' Applies the checkbox choice to the PORT_NAME attributes of the outer symbol reference, using
    ''' each visible row's names. The attribute is first made visible and is hidden again only when
    ''' neither box is checked; a hidden row erases the symbol reference itself.
    ''' </summary>
    Private Sub DiplayDualPortName()
        Dim dlock As DocumentLock
        dlock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim oTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try
            For Each dgrow As DataGridViewRow In DataGridViewPorts.Rows
                ' Opened once per row; inside one transaction repeated GetObject calls return the
                ' same open object.
                Dim brInst As BlockReference = oTrans.GetObject(Me.SymbolObjID, OpenMode.ForWrite)
                If dgrow.Visible Then
                    Dim collAddedAttr As New Collection
                    Dim objattrCol As AttributeCollection = brInst.AttributeCollection
                    For Each objid As ObjectId In objattrCol
                        Dim objatt As AttributeReference = oTrans.GetObject(objid, OpenMode.ForRead)
                        If objatt.Tag.ToUpperInvariant() = SymbolPortNameTag Then
                            objatt.UpgradeOpen()
                            objatt.Visible = True
                            Dim OtherName As String = String.Empty
                            If Not dgrow.Cells(2).Value Is Nothing Then OtherName = dgrow.Cells(2).Value.ToString()
                            Dim PortName As String = String.Empty
                            If Not dgrow.Cells(1).Value Is Nothing Then PortName = dgrow.Cells(1).Value.ToString()

                            If chkName.Checked = True And ChkOtherName.Checked = True Then

                                If OtherName.Trim <> String.Empty Then
                                    objatt.TextString = PortName & "(" & OtherName & ")"
                                Else
                                    objatt.TextString = PortName
                                End If
                            ElseIf chkName.Checked = True Then
                                objatt.TextString = PortName
                            ElseIf ChkOtherName.Checked = True Then
                                objatt.TextString = OtherName
                            ElseIf chkName.Checked = False And ChkOtherName.Checked = False Then
                                objatt.Visible = False
                            End If


                        End If
                    Next
                Else
                    brInst.Erase()
                End If
            Next
            oTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oTrans.Abort()
        Finally
            dlock.Dispose()
            oTrans.Dispose()
        End Try
    End Sub


    Private Sub frmEditPortName_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Positions the form on screen only after it is shown, when its final size is known.
        Call HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub

    Private Sub DataGridViewPorts_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DataGridViewPorts.EditingControlShowing
        ' Columns 3 to 5 are combo columns. The grid reuses its editing control, so the handler is
        ' removed before it is added to keep it from firing more than once.
        If DataGridViewPorts.CurrentCell.ColumnIndex = 3 Or DataGridViewPorts.CurrentCell.ColumnIndex = 4 Or DataGridViewPorts.CurrentCell.ColumnIndex = 5 Then
            Dim Combo As ComboBox = CType(e.Control, ComboBox)
            If Combo IsNot Nothing Then
                RemoveHandler Combo.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
                AddHandler Combo.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any selection immediately triggers a full SavePortName. Choosing the localized "Electrical"
    ''' entry then makes columns 4 and 5 of the current row read-only, and any other choice unlocks
    ''' them.
    ''' </summary>
    Private Sub ComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Combo As ComboBox = TryCast(sender, ComboBox)
        If Combo.SelectedItem IsNot Nothing Then
            SavePortName()
            If Combo.SelectedItem = resManager.GetString("Electrical") Then
                DataGridViewPorts.CurrentRow.Cells(5).ReadOnly = True
                DataGridViewPorts.CurrentRow.Cells(4).ReadOnly = True
            Else
                DataGridViewPorts.CurrentRow.Cells(5).ReadOnly = False
                DataGridViewPorts.CurrentRow.Cells(4).ReadOnly = False
            End If
        End If


    End Sub

    ''' <summary>
    ''' Only the current row shows drop-down buttons on its three combo cells; every other row shows
    ''' them as plain text.
    ''' </summary>
    Private Sub DataGridViewPorts_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewPorts.SelectionChanged
        If DataGridViewPorts.RowCount > 0 Then

            Dim drow As DataGridViewRow = DataGridViewPorts.CurrentRow
            For Each drow In DataGridViewPorts.Rows
                If drow.Index = DataGridViewPorts.CurrentRow.Index Then
                    Dim drowcomboCell As DataGridViewComboBoxCell = drow.Cells("PortType")
                    drowcomboCell.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
                    drowcomboCell = drow.Cells("ConnectionType")
                    drowcomboCell.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
                    drowcomboCell = drow.Cells("ApplicationType")
                    drowcomboCell.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
                Else
                    Dim drowcomboCell As DataGridViewComboBoxCell = drow.Cells("PortType")
                    drowcomboCell.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                    drowcomboCell = drow.Cells("ConnectionType")
                    drowcomboCell.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                    drowcomboCell = drow.Cells("ApplicationType")
                    drowcomboCell.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                End If
            Next
        End If
    End Sub
End Class
