' Edits a drawing's model space from a form: it removes attribute definitions and solenoid text,
' adds solenoid rows to a grid, and controls the combo-box cells of a port grid. Every drawing
' edit follows the same steps on the shared acDoc. It starts a transaction, locks the document,
' opens model space and scans its entities. It then commits, or aborts on an AutoCAD exception,
' and in Finally refreshes the screen and disposes the lock and then the transaction. Grid rows
' are tied to drawing objects through the names "Solenoid<n>ID" and "Solenoid<n>Function", where n
' is the solenoid number. The form closes itself when its drawing begins to close.
Imports System.Data.SqlClient
Imports Autodesk
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Text
Imports System.Math

Partial Class FModifyMaster
    Inherits System.Windows.Forms.Form

    'AutoCAD Variables

    Private Function GetChildShape(ByVal InternalName As String) As Boolean
        ' Tells whether model space holds an attribute definition whose tag matches InternalName
        ' without regard to case, since both sides are compared in upper case. For example,
        ' "valve1" matches a tag "VALVE1".
        Dim acTransaction As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Dim DocumentLock1 As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Dim acBlockTable As BlockTable = CType(acTransaction.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim acBlockTableRecord As BlockTableRecord = CType(acTransaction.GetObject(acBlockTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            For Each id As ObjectId In acBlockTableRecord
                Dim acEnt As Autodesk.AutoCAD.DatabaseServices.Entity = CType(acTransaction.GetObject(id, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
                If TypeOf acEnt Is AttributeDefinition Then
                    Dim acAttDef As AttributeDefinition = CType(acEnt, AttributeDefinition)
                    If acAttDef.Tag.ToUpper = InternalName.ToUpper Then
                        ' Returning from inside the loop skips Commit. The Finally block still
                        ' runs, and disposing the uncommitted transaction discards it, which is
                        ' harmless here because nothing was changed.
                        Return True
                    End If
                End If
            Next
            acTransaction.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTransaction.Abort()
            MsgBox(ex.Message)
        Finally
            acDoc.Editor.UpdateScreen()
            DocumentLock1.Dispose()
            acTransaction.Dispose()
        End Try
        ' Reached when no tag matched, and also after an AutoCAD exception has been shown.
        Return False
    End Function

    Private Sub butDeleteProp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDeleteProp.Click
        'Delete Selected shape from the Drawing
        If listProps.SelectedItem IsNot Nothing Then
            ' Erases every model-space attribute definition whose tag matches the selected item's
            ' internal name, not just the first one found, so duplicate tags are all removed.
            Dim acTransaction As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Dim DocumentLock1 As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Try
                Dim InternalName As String = GetInternalName(listProps.SelectedItem)
                Dim acBlockTable As BlockTable = CType(acTransaction.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead), BlockTable)
                Dim acBlockTableRecord As BlockTableRecord = CType(acTransaction.GetObject(acBlockTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                For Each id As ObjectId In acBlockTableRecord
                    Dim acEnt As Autodesk.AutoCAD.DatabaseServices.Entity = CType(acTransaction.GetObject(id, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
                    If TypeOf acEnt Is AttributeDefinition Then
                        Dim acAttDef As AttributeDefinition = CType(acEnt, AttributeDefinition)
                        If acAttDef.Tag.ToUpper = InternalName.ToUpper Then
                            ' Entities are opened ForRead while scanning, so each match must be
                            ' upgraded to write before Erase.
                            acAttDef.UpgradeOpen()
                            acAttDef.Erase()
                        End If
                    End If
                Next
                acTransaction.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTransaction.Abort()
                MsgBox(ex.Message)
            Finally
                acDoc.Editor.UpdateScreen()
                DocumentLock1.Dispose()
                acTransaction.Dispose()
            End Try
        End If
    End Sub

    Private Sub FModifyMaster_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' Takes keyboard focus whenever the pointer enters the form and it is not already focused.
        If Not Me.Focused Then Me.Focus()
    End Sub

    Private Sub FModifyMaster_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub

    Private Sub acDoc_BeginDocumentClose(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentBeginCloseEventArgs) Handles acDoc.BeginDocumentClose
        ' The form works on acDoc, so it closes as soon as that drawing starts to close.
        Close()
    End Sub

    Private Sub butDeleteSol_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butDeleteSol.Click
        If DataGridViewSolenoid.SelectedRows.Count > 0 Then

            Dim Function_ExtensionData_InternalName As String
            Dim ExtensionData_InternalName As String
            Dim Value As String
            Dim Result As Integer
            ' Column 1 holds the solenoid ID text. Every "S" is removed and the rest is read as
            ' the number, so "S3" gives 3, "Solenoid3ID" and "Solenoid3Function".
            Value = DataGridViewSolenoid.SelectedRows(0).Cells(1).Value
            Result = CInt(Value.Replace("S", ""))
            ExtensionData_InternalName = "Solenoid" & CStr(Result) & "ID"
            Function_ExtensionData_InternalName = "Solenoid" & CStr(Result) & "Function"
            Try
                DeleteSolenoidNameAndFunction(ExtensionData_InternalName, Function_ExtensionData_InternalName)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                MsgBox(ex.Message)
                Exit Sub
            End Try

            ' The grid row is removed only after the drawing deletion succeeded. After an AutoCAD
            ' exception, the earlier Exit Sub leaves the row in place.
            DataGridViewSolenoid.Rows.RemoveAt(DataGridViewSolenoid.SelectedRows(0).Index)

        End If
    End Sub

    ''' <summary>
    ''' Erases every model-space text entity that carries extended data registered under either
    ''' application name. The two names are checked separately, so text carrying only the function
    ''' data is removed as well.
    ''' </summary>
    Private Sub DeleteSolenoidNameAndFunction(ByVal SolNameU As String, ByVal FuncNameU As String)

        Dim acTransaction As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Dim DocumentLock1 As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try

            Dim acBlockTable As BlockTable = CType(acTransaction.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead), BlockTable)
            Dim acBlockTableRecord As BlockTableRecord = CType(acTransaction.GetObject(acBlockTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim acEnumerator As BlockTableRecordEnumerator = acBlockTableRecord.GetEnumerator()
            While acEnumerator.MoveNext()
                Dim objDBobj As DBObject = acTransaction.GetObject(acEnumerator.Current, OpenMode.ForRead)
                If TypeOf (objDBobj) Is DBText Then
                    Dim AcDbText As DBText = CType(objDBobj, DBText)
                    Dim xD As ResultBuffer = AcDbText.GetXDataForApplication(SolNameU)
                    If Not (xD Is Nothing) Then
                        AcDbText.UpgradeOpen()
                        AcDbText.Erase()
                    End If
                    xD = AcDbText.GetXDataForApplication(FuncNameU)
                    If Not (xD Is Nothing) Then
                        AcDbText.UpgradeOpen()
                        AcDbText.Erase()
                    End If
                End If
            End While
            acTransaction.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTransaction.Abort()
            ' The transaction is aborted first so nothing is half-erased, and the exception is
            ' rethrown so butDeleteSol_Click can show it and keep the grid row.
            Throw
        Finally
            acDoc.Editor.UpdateScreen()
            DocumentLock1.Dispose()
            acTransaction.Dispose()
        End Try
    End Sub

    Private Sub BtnAddSol_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnAddSol.Click

        Dim Srow As Integer
        Dim Letter As String
        Dim Def_Solenoid_Len As Double = 0.0984251969
        ' The number must be taken before the new row is added. Otherwise the new row, which has
        ' no Tag yet, would be part of the scan.
        Dim Num As Integer = NextSolenoidNumber()
        Srow = DataGridViewSolenoid.Rows.Add()
        ' The solenoid number picks the letter: 1 gives "a" and "S1", and 3 gives "c" and "S3".
        Letter = CStr(Chr(Num + 96))
        DataGridViewSolenoid.Rows(Srow).Cells(0).Value = "Solenoid " & Letter
        DataGridViewSolenoid.Rows(Srow).Cells(1).Value = "S" & CStr(Num)
        ' The cell Tag keeps the ID text as first assigned, alongside the editable cell value.
        DataGridViewSolenoid.Rows(Srow).Cells(1).Tag = DataGridViewSolenoid.Rows(Srow).Cells(1).Value
        ' Storing Num - 1 keeps this row's number visible to NextSolenoidNumber for later
        ' additions.
        DataGridViewSolenoid.Rows(Srow).Tag = Num - 1

        ' Num is 1-based here, while Srow is 0-based.
        AddOrUpdateSolenoidID(Num, DataGridViewSolenoid.Rows(Srow).Cells(1).Value, True, Nothing, Letter, Letter)
        ' The drawing objects for the ID and the function are both created for the new number, so
        ' a later delete finds both names.
        AddOrUpdateSolenoidFunction(Num, Nothing)

        DataGridViewSolenoid.ClearSelection()
        DataGridViewSolenoid.Rows(Srow).Selected = True

        ' Adding or deleting solenoid details is possible only once at least one row exists.
        butAddUpdateSolInfo.Enabled = True
        butDeleteSol.Enabled = True

    End Sub

    ''' <summary>
    ''' Each row's Tag holds its solenoid number less one, whatever its ID text (such as "Y1"), so a
    ''' number left free by a delete is not given again while a higher one is in use.
    ''' </summary>
    Private Function NextSolenoidNumber() As Integer
        ' Rows whose Tag is Nothing are skipped. An empty grid therefore gives 1, and rows tagged
        ' 0 and 2 (numbers 1 and 3) give MaxNum 3 and a return of 4.
        Dim MaxNum As Integer = 0
        For Each r As DataGridViewRow In DataGridViewSolenoid.Rows
            If r.Tag IsNot Nothing Then MaxNum = Max(MaxNum, CInt(r.Tag) + 1)
        Next
        Return MaxNum + 1
    End Function

    Private Sub DataGridViewPorts_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DataGridViewPorts.EditingControlShowing
        ' Only columns 3, 4 and 5 of the port grid are handled as combo boxes here.
        If DataGridViewPorts.CurrentCell.ColumnIndex = 3 Or DataGridViewPorts.CurrentCell.ColumnIndex = 4 Or DataGridViewPorts.CurrentCell.ColumnIndex = 5 Then
            Dim c As ComboBox = CType(e.Control, ComboBox)

            If c IsNot Nothing Then
                ' The grid reuses the same editing control between edits, so the handler is
                ' removed before it is added. This keeps it from being attached more than once and
                ' firing several times per change.
                RemoveHandler c.SelectedIndexChanged, AddressOf Me.ComboBox_SelectedIndexChanged
                AddHandler c.SelectedIndexChanged, AddressOf Me.ComboBox_SelectedIndexChanged
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs for a selection change in any of the three combo columns, so the "Electrical"
    ''' comparison below is made whichever column was edited.
    ''' </summary>
    Private Sub ComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim c As ComboBox = TryCast(sender, ComboBox)
        If c.SelectedItem IsNot Nothing Then
            ' The port name is saved before the row's cell states are changed.
            SavePortName()
            ' The comparison uses the localized resource text, so it follows the interface
            ' language rather than a fixed English word.
            If c.SelectedItem = resManager.GetString("Electrical") Then
                ' An electrical port locks columns 4 and 5 of the current row. Any other choice
                ' unlocks them again.
                DataGridViewPorts.CurrentRow.Cells(5).ReadOnly = True
                DataGridViewPorts.CurrentRow.Cells(4).ReadOnly = True
            Else
                DataGridViewPorts.CurrentRow.Cells(5).ReadOnly = False
                DataGridViewPorts.CurrentRow.Cells(4).ReadOnly = False
            End If
        End If
    End Sub

    Private Sub DataGridViewPorts_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewPorts.SelectionChanged
        If DataGridViewPorts.RowCount > 0 Then
            Dim Row As DataGridViewRow
            Row = DataGridViewPorts.CurrentRow
            ' The loop variable replaces the CurrentRow value assigned just above, and each row is
            ' compared with the current row by index.
            For Each Row In DataGridViewPorts.Rows
                If Row.Index = DataGridViewPorts.CurrentRow.Index Then
                    Dim comboPortType As DataGridViewComboBoxCell = Row.Cells("PortType")
                    ' Only the current row shows drop-down buttons on its three combo cells.
                    comboPortType.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
                    comboPortType = Row.Cells("ConnectionType")
                    comboPortType.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
                    comboPortType = Row.Cells("ApplicationType")
                    comboPortType.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
                Else
                    Dim comboPortType As DataGridViewComboBoxCell = Row.Cells("PortType")
                    ' DisplayStyle Nothing draws the other rows' combo cells as plain text, so
                    ' only one row at a time looks editable.
                    comboPortType.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                    comboPortType = Row.Cells("ConnectionType")
                    comboPortType.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                    comboPortType = Row.Cells("ApplicationType")
                    comboPortType.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                End If
            Next
        End If
    End Sub

End Class
