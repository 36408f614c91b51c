' Connects a property list and two data grids on this form to text objects in the model space of
' the drawing held in acDoc. Each drawing routine locks the document, opens model space through a
' transaction, scans its entities for attribute definitions matched by tag (ignoring case) or
' DBText objects matched by XData application name, and then commits or aborts. The selected
' property's internal name comes from GetInternalName, and GetChildShape decides which property
' buttons are enabled. Solenoid rows are numbered by their position in the grid, so removing one
' renumbers the rows after it. The port grid handlers switch combo display styles and make cells
' read-only depending on the chosen type.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports ZalbeVan.MConnectionSchedule
Imports HyDrawCAD2021_Utility
Imports RenneRo

Partial Class FModifyMasterSubSys
    Inherits System.Windows.Forms.Form

#Region "Defining Variables"

#End Region

#Region "Add Text Shape"
    ''' <summary>
    ''' Updates the attribute definition whose tag equals PropInternalName, or creates one below the
    ''' ITEM# tag. The text is oText followed by GetUnitsString(PropDisplayName), joined by a space
    ''' and trimmed, so "12" with units "mm" gives "12 mm". Visible=False maps to Invisible=True on
    ''' an existing definition, but a new one is always created visible.
    ''' </summary>
    Public Sub AddDisplayTextShape(PropDisplayName As String, PropInternalName As String, oText As String, TextHeight As Double, Visible As Boolean, DistanceFromItemID As Double)
        Using DLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

            Dim AcadTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
            Try
                Dim TagDefinition As AttributeDefinition = Nothing
                Dim TagExist As Boolean = False
                ' Stays at the origin unless an ITEM# definition is met before the loop ends or
                ' exits. Without one, the new text is placed at (0, -DistanceFromItemID).
                Dim PointLocation As New Point3d

                Dim AcadBlkTable As BlockTable
                AcadBlkTable = CType(AcadTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead), BlockTable)

                Dim AcadBlkTblRec As BlockTableRecord
                AcadBlkTblRec = CType(AcadTrans.GetObject(AcadBlkTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim en As Autodesk.AutoCAD.DatabaseServices.BlockTableRecordEnumerator = _
                                             AcadBlkTblRec.GetEnumerator
                For Each BTRecordId As ObjectId In AcadBlkTblRec
                    Dim TagObject As Entity = CType(AcadTrans.GetObject(BTRecordId, OpenMode.ForRead), Entity)
                    If TypeOf TagObject Is AttributeDefinition Then
                        TagDefinition = CType(TagObject, AttributeDefinition)
                        ' Matching ignores case, so the tags "Bore" and "BORE" count as the same
                        ' property, and only the first match in model-space order is changed.
                        If TagDefinition.Tag.ToUpper = PropInternalName.ToUpper Then
                            ' The entity was opened ForRead during the scan, so it must be
                            ' upgraded before any property is written.
                            TagDefinition.UpgradeOpen()
                            TagDefinition.TextString = (oText & " " & GetUnitsString(PropDisplayName)).Trim
                            TagDefinition.Height = TextHeight
                            TagDefinition.Invisible = Not (Visible)
                            TagExist = True
                            Exit For
                        ElseIf TagDefinition.Tag.ToUpper = "ITEM#".ToUpper Then
                            ' ITEM# positions are only recorded for definitions met before a
                            ' match. That is enough, because the position is used only when no
                            ' match is found.
                            PointLocation = TagDefinition.Position
                        End If
                    End If
                Next

                If TagExist = False Then
                    TagDefinition = New AttributeDefinition
                    With TagDefinition
                        .Tag = PropInternalName
                        .Visible = True
                        .TextString = (oText & " " & GetUnitsString(PropDisplayName)).Trim
                        ' Offsets straight down from the ITEM# point. With ITEM# at (10, 5) and
                        ' DistanceFromItemID 2, the new text sits at (10, 3, 0).
                        .Position = New Point3d(PointLocation.X, PointLocation.Y - DistanceFromItemID, 0)
                        .Height = TextHeight
                        ' Places the new definition on the layer id that GetLayer returns for
                        ' "ISO_TEX_DES".
                        .LayerId = (GetLayer(acDoc, AcadTrans, "ISO_TEX_DES"))
                        .Preset = True
                    End With
                    ' The entity must be appended to model space and registered with the
                    ' transaction before Commit, or it is not kept in the database.
                    AcadBlkTblRec.AppendEntity(TagDefinition)
                    AcadTrans.AddNewlyCreatedDBObject(TagDefinition, True)
                    ' Set after the definition joins the database, so TagDefinition.Database is
                    ' available. It takes the drawing's current color setting.
                    TagDefinition.Color = TagDefinition.Database.Cecolor
                End If
                AcadTrans.Commit()
            Catch e As Autodesk.AutoCAD.Runtime.Exception
                ' An AutoCAD exception rolls back every change made in this call, including a
                ' half-built new definition, and shows the message to the user.
                AcadTrans.Abort()
                MsgBox(e.Message)
            Finally
                AcadTrans.Dispose()
            End Try

        End Using

    End Sub
#End Region

#Region "Rotation"
    ''' <summary>
    ''' Adds RotationAngle, given in degrees, to the current rotation of the first attribute
    ''' definition whose tag equals PropertyName, ignoring case. Repeated clicks therefore
    ''' accumulate, for example four presses of +90 make one full turn.
    ''' </summary>
    Private Sub RotateDisplayText(RotationAngle As Double, PropertyName As String)
        Using AcadTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
            Using DLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
                Try


                    Dim AcadBlkTable As BlockTable
                    AcadBlkTable = CType(AcadTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead), BlockTable)

                    Dim AcadBlkTblRec As BlockTableRecord
                    AcadBlkTblRec = CType(AcadTrans.GetObject(AcadBlkTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                    Dim en As Autodesk.AutoCAD.DatabaseServices.BlockTableRecordEnumerator = _
                                                 AcadBlkTblRec.GetEnumerator
                    For Each BTRecordId As ObjectId In AcadBlkTblRec
                        Dim TagObject As Entity = CType(AcadTrans.GetObject(BTRecordId, OpenMode.ForRead), Entity)
                        If TypeOf TagObject Is AttributeDefinition Then
                            Dim TagDefinition As AttributeDefinition = CType(TagObject, AttributeDefinition)


                            If TagDefinition.Tag.ToUpper = PropertyName.ToUpper Then
                                TagDefinition.UpgradeOpen()
                                ' Degrees are converted to radians because Rotation is stored in
                                ' radians, so 90 adds π/2.
                                TagDefinition.Rotation += (Math.PI / 180) * RotationAngle
                                ' Recomputes the alignment point from the new rotation so the text
                                ' is drawn in its rotated place.
                                TagDefinition.AdjustAlignment(acDoc.Database)
                                Exit For
                            End If
                        End If
                    Next

                    AcadTrans.Commit()
                Catch e As Autodesk.AutoCAD.Runtime.Exception
                    AcadTrans.Abort()
                    MsgBox(e.Message)
                Finally
                    ' Runs whether the commit succeeded or was rolled back, so the screen reflects
                    ' the current state either way.
                    acDoc.Editor.UpdateScreen()
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Rotates the selected property's text by +90 degrees. Nothing happens when no list item is
    ''' selected.
    ''' </summary>
    Private Sub BtnRotateLeft_Click(sender As Object, e As EventArgs) Handles BtnRotateLeft.Click
        If listProps.SelectedItem IsNot Nothing Then
            Dim PropertyInternalName As String = GetInternalName(CStr(listProps.SelectedItem))
            RotateDisplayText(90, PropertyInternalName)
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the left button, turning the text by -90 degrees.
    ''' </summary>
    Private Sub BtnRotateRight_Click(sender As Object, e As EventArgs) Handles BtnRotateRight.Click
        If listProps.SelectedItem IsNot Nothing Then
            Dim PropertyInternalName As String = GetInternalName(CStr(listProps.SelectedItem))
            RotateDisplayText(-90, PropertyInternalName)
        End If
    End Sub


#End Region

#Region "Get ChildShape for List Item Index"
    ''' <summary>
    ''' Enables Add only for properties that have no text in the drawing yet. When a text exists,
    ''' Add is disabled and Rotate and Delete are enabled. The else branch leaves the Rotate and
    ''' Delete buttons as they already were.
    ''' </summary>
    Private Sub listProps_SelectedIndexChanged(sender As Object, e As EventArgs) Handles listProps.SelectedIndexChanged
        If Not listProps.SelectedItem Is Nothing Then
            Dim PropertyInternalName As String = GetInternalName(CStr(listProps.SelectedItem))
            Dim ChildShapeExist As Boolean = GetChildShape(PropertyInternalName)
            If ChildShapeExist Then
                BtnAddProp.Enabled = False
                BtnRotateRight.Enabled = True
                BtnRotateLeft.Enabled = True
                butDeleteProp.Enabled = True

            Else
                BtnAddProp.Enabled = True

            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns True as soon as any model-space attribute definition has a tag equal to
    ''' InternalName, ignoring case. Returning from inside the loop still runs the Finally block,
    ''' which disposes the lock and then the transaction without a commit, so the lookup changes
    ''' nothing.
    ''' </summary>
    Private Function GetChildShape(InternalName As String) As Boolean
        Dim AcadTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
        Dim DLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Dim AcadBlkTable As BlockTable
            AcadBlkTable = CType(AcadTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead), BlockTable)

            Dim AcadBlkTblRec As BlockTableRecord
            AcadBlkTblRec = CType(AcadTrans.GetObject(AcadBlkTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim en As Autodesk.AutoCAD.DatabaseServices.BlockTableRecordEnumerator = _
                                         AcadBlkTblRec.GetEnumerator
            For Each BTRecordId As ObjectId In AcadBlkTblRec
                Dim TagObject As Entity = CType(AcadTrans.GetObject(BTRecordId, OpenMode.ForRead), Entity)
                If TypeOf TagObject Is AttributeDefinition Then
                    Dim TagDefinition As AttributeDefinition = CType(TagObject, AttributeDefinition)
                    If TagDefinition.Tag.ToUpper = InternalName.ToUpper Then

                        Return True


                    End If
                End If
            Next

            AcadTrans.Commit()
        Catch e As Autodesk.AutoCAD.Runtime.Exception
            AcadTrans.Abort()
            MsgBox(e.Message)
        Finally
            acDoc.Editor.UpdateScreen()
            DLock.Dispose()
            AcadTrans.Dispose()
        End Try
        ' Reached when no tag matched, and also after an AutoCAD exception that was caught and
        ' reported.
        Return False
    End Function

#End Region

#Region "Delete Prop"
    ''' <summary>
    ''' Erases every matching attribute definition, not just the first, because the loop does not
    ''' exit on a match. Duplicate tags are therefore all removed.
    ''' </summary>
    Private Sub butDeleteProp_Click(sender As Object, e As EventArgs) Handles butDeleteProp.Click
        If Not listProps.SelectedItem Is Nothing Then
            Dim AcadTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
            Dim DLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Try
                ' The internal name is resolved inside the Try, so an AutoCAD exception raised
                ' there is reported through the same message box.
                Dim PropertyInternalName As String = GetInternalName(CStr(listProps.SelectedItem))
                Dim AcadBlkTable As BlockTable
                AcadBlkTable = CType(AcadTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead), BlockTable)

                Dim AcadBlkTblRec As BlockTableRecord
                AcadBlkTblRec = CType(AcadTrans.GetObject(AcadBlkTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                Dim en As Autodesk.AutoCAD.DatabaseServices.BlockTableRecordEnumerator = _
                                             AcadBlkTblRec.GetEnumerator
                For Each BTRecordId As ObjectId In AcadBlkTblRec
                    Dim TagObject As Entity = CType(AcadTrans.GetObject(BTRecordId, OpenMode.ForRead), Entity)
                    If TypeOf TagObject Is AttributeDefinition Then
                        Dim TagDefinition As AttributeDefinition = CType(TagObject, AttributeDefinition)

                        If TagDefinition.Tag.ToUpper = PropertyInternalName.ToUpper Then
                            TagDefinition.UpgradeOpen()
                            TagDefinition.Erase()

                        End If
                    End If
                Next

                AcadTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                AcadTrans.Abort()
                MsgBox(ex.Message)
            Finally
                acDoc.Editor.UpdateScreen()
                DLock.Dispose()
                AcadTrans.Dispose()
            End Try
        End If
    End Sub
#End Region

#Region "Solenoid Info"
    ''' <summary>
    ''' Moves focus to the form when the mouse enters it, so the form takes input without a click
    ''' first.
    ''' </summary>
    Private Sub FModifyMasterSubSys_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        If Not Focused Then Focus()
    End Sub
    Private Sub FModifyMasterSubSys_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        CUtility.GetFormLocationAsPerScreen(Me)
    End Sub

#Region "Delete Solenoid Name and Function"

    ''' <summary>
    ''' Deletes the texts of the selected solenoid and of every solenoid below it, then removes the
    ''' row. For example, selecting row index 1 of 4 erases Solenoid2 texts, and the loop then
    ''' erases Solenoid3 and Solenoid4 before the remaining rows are renumbered.
    ''' </summary>
    Private Sub butDeleteSol_Click(sender As Object, e As EventArgs) Handles butDeleteSol.Click
        If DataGridViewSolenoid.SelectedRows.Count > 0 Then
            Dim SelectedIndex As Integer = DataGridViewSolenoid.SelectedRows(0).Index
            Dim Sdid As String = CStr(DataGridViewSolenoid.Rows(SelectedIndex).Cells(1).Value)
            ' Grid row index 0 corresponds to the name prefix "Solenoid1", so the numbers in the
            ' texts are one-based.
            Dim SolNameU As String = "Solenoid" & CStr(SelectedIndex + 1) & "ID"
            Dim FuncNameU As String = "Solenoid" & CStr(SelectedIndex + 1) & "Function"
            DeleteSolenoidNameAndFunction(SolNameU, FuncNameU)

            ' The rows below move up one place: their texts are erased too, and UpdateSolenoid
            ' writes them again under the numbers of their new places.
            For Number As Integer = SelectedIndex + 2 To DataGridViewSolenoid.Rows.Count
                DeleteSolenoidNameAndFunction("Solenoid" & Number & "ID", "Solenoid" & Number & "Function")
            Next

            ' The row is removed only after the texts are erased, because the numbers used above
            ' are derived from the row positions before removal.
            DataGridViewSolenoid.Rows.RemoveAt(SelectedIndex)
            UpdateSolenoid()

        End If

    End Sub

    ''' <summary>
    ''' Erases every model-space DBText carrying XData registered under either name. It walks the
    ''' enumerator directly and commits once at the end.
    ''' </summary>
    Private Sub DeleteSolenoidNameAndFunction(SolNameU As String, FuncNameU As String)
        Dim AcadTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
        Dim DLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Dim AcadBlkTable As BlockTable
            AcadBlkTable = CType(AcadTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead), BlockTable)

            Dim AcadBlkTblRec As BlockTableRecord
            AcadBlkTblRec = CType(AcadTrans.GetObject(AcadBlkTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
            Dim en As Autodesk.AutoCAD.DatabaseServices.BlockTableRecordEnumerator = AcadBlkTblRec.GetEnumerator
            ' An entity carrying XData for either name is erased, so the ID text and the Function
            ' text of the same solenoid go in a single pass.
            While en.MoveNext
                Dim acObj As DBObject = AcadTrans.GetObject(en.Current, OpenMode.ForRead)
                If TypeOf acObj Is DBText Then
                    Dim acTagObj As DBText = CType(acObj, DBText)

                    ' GetXDataForApplication returns Nothing when the entity has no XData
                    ' registered under that application name.
                    If acTagObj.GetXDataForApplication(SolNameU) IsNot Nothing Or acTagObj.GetXDataForApplication(FuncNameU) IsNot Nothing Then
                        acTagObj.UpgradeOpen()
                        acTagObj.Erase()
                    End If
                End If

            End While
            AcadTrans.Commit()
        Catch e As Autodesk.AutoCAD.Runtime.Exception
            ' A failure here aborts the transaction without showing a message, so the caller
            ' carries on and removes the row anyway.
            AcadTrans.Abort()
        Finally
            acDoc.Editor.UpdateScreen()
            DLock.Dispose()
            AcadTrans.Dispose()
        End Try
    End Sub

#End Region

    Private Sub BtnOpenDrawingWindow_Click(sender As Object, e As EventArgs) Handles BtnOpenDrawingWindow.Click
    End Sub

    ''' <summary>
    ''' Closes this form when its drawing starts closing, so the form never works on a document that
    ''' is going away.
    ''' </summary>
    Private Sub acDoc_BeginDocumentClose(sender As Object, e As DocumentBeginCloseEventArgs) Handles acDoc.BeginDocumentClose
        Close()

    End Sub


    ''' <summary>
    ''' Appends a solenoid row. Its letter comes from the character code rIndex + 97, so the first
    ''' row is "Solenoid a" with ID "S1" and the second is "Solenoid b" with ID "S2". The ID is kept
    ''' in the cell Tag, then the ID and Function texts are written for the one-based number rIndex
    ''' + 1.
    ''' </summary>
    Private Sub BtnAddSol_Click(sender As Object, e As EventArgs) Handles BtnAddSol.Click
        Dim Wid As Double = 0.0984251969
        Dim rIndex As Integer = DataGridViewSolenoid.Rows.Add()
        Dim sid As String = CStr(Chr(rIndex + 1 + 96))
        DataGridViewSolenoid.Rows(rIndex).Cells(0).Value = ("Solenoid " & sid)
        DataGridViewSolenoid.Rows(rIndex).Cells(1).Value = ("S" & CStr(rIndex + 1))
        DataGridViewSolenoid.Rows(rIndex).Cells(1).Tag = DataGridViewSolenoid.Rows(rIndex).Cells(1).Value
        AddOrUpdateSolenoidID(rIndex + 1, CStr(DataGridViewSolenoid.Rows(rIndex).Cells(1).Value), True, CStr(DataGridViewSolenoid.Rows(rIndex).Cells(1).Tag), sid, sid)
        AddOrUpdateSolenoidFunction(rIndex + 1, CStr(DataGridViewSolenoid.Rows(rIndex).Cells(1).Tag))
        ' Leaves the new row as the only selection, so the update and delete buttons enabled below
        ' act on it.
        DataGridViewSolenoid.ClearSelection()
        DataGridViewSolenoid.Rows(rIndex).Selected = True
        butAddUpdateSolInfo.Enabled = True
        butDeleteSol.Enabled = True
    End Sub

#End Region

#Region "DataGridViewPorts EditingControlShowing"
    Private Sub DataGridViewPorts_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles DataGridViewPorts.EditingControlShowing
        ' Only columns 3, 4 and 5 use combo editors that need the selection handler.
        If DataGridViewPorts.CurrentCell.ColumnIndex = 3 Or DataGridViewPorts.CurrentCell.ColumnIndex = 4 Or DataGridViewPorts.CurrentCell.ColumnIndex = 5 Then
            Dim Combo As ComboBox = CType(e.Control, ComboBox)
            If Combo IsNot Nothing Then
                RemoveHandler Combo.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged 'Fixes the fact the event would be added more than once
                AddHandler Combo.SelectedIndexChanged, AddressOf ComboBox_SelectedIndexChanged 'Add the event handler
            End If
        End If
    End Sub


    ''' <summary>
    ''' Runs for a combo in any of the three columns. It saves the port name first, then makes
    ''' columns 4 and 5 of the current row read-only when the chosen item equals the localized
    ''' "Electrical" resource string, and editable otherwise.
    ''' </summary>
    Private Sub ComboBox_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim Combo As ComboBox = TryCast(sender, ComboBox)
        If Not Combo.SelectedItem Is Nothing Then
            SavePortName()
            ' The comparison uses the resource manager's string, so it follows the UI language
            ' rather than a fixed word.
            If Combo.SelectedItem = resManager.GetString("Electrical") Then
                DataGridViewPorts.CurrentRow.Cells(5).ReadOnly = True
                DataGridViewPorts.CurrentRow.Cells(4).ReadOnly = True
            Else
                DataGridViewPorts.CurrentRow.Cells(5).ReadOnly = False
                DataGridViewPorts.CurrentRow.Cells(4).ReadOnly = False
            End If
        End If
    End Sub
#End Region

#Region "DataGridViewPorts SelectionChanged & Update PortType Info"

    ''' <summary>
    ''' Shows the drop-down buttons of the PortType, ConnectionType and ApplicationType cells only
    ''' on the current row and hides them on every other row. This way only the row being edited
    ''' looks editable.
    ''' </summary>
    Private Sub DataGridViewPorts_SelectionChanged(sender As Object, e As EventArgs) Handles DataGridViewPorts.SelectionChanged
        If DataGridViewPorts.RowCount > 0 Then
            Dim cRow As DataGridViewRow = DataGridViewPorts.CurrentRow


            For Each dRow As DataGridViewRow In DataGridViewPorts.Rows
                If dRow.Index = DataGridViewPorts.CurrentRow.Index Then
                    Dim oCBoxCell As DataGridViewComboBoxCell = CType(dRow.Cells("PortType"), DataGridViewComboBoxCell)
                    oCBoxCell.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton

                    oCBoxCell = CType(dRow.Cells("ConnectionType"), DataGridViewComboBoxCell)
                    oCBoxCell.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton

                    oCBoxCell = CType(dRow.Cells("ApplicationType"), DataGridViewComboBoxCell)
                    oCBoxCell.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
                Else
                    Dim oCBoxCell As DataGridViewComboBoxCell = CType(dRow.Cells("PortType"), DataGridViewComboBoxCell)
                    oCBoxCell.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing

                    oCBoxCell = CType(dRow.Cells("ConnectionType"), DataGridViewComboBoxCell)
                    oCBoxCell.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing

                    oCBoxCell = CType(dRow.Cells("ApplicationType"), DataGridViewComboBoxCell)
                    oCBoxCell.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                End If
            Next

        End If

    End Sub

#End Region

End Class
