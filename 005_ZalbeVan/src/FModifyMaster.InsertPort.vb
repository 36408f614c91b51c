' Lets the user place a port block in the current drawing's model space, fill its PORT_NAME
' attribute with the entered names, and list the new port as a row in the ports grid.
' cmdInsert_Click hides the form while InsertPort asks for a point, then shows it again.
' InsertPort reuses a block definition named Port if the drawing has one, or else imports one from
' the symbol library drawing. It then copies each attribute definition onto the new reference. In
' the solenoid grid, a key press in a cell's text editor enables the add/update button.
Imports System.ComponentModel
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD_CommonFunction.ObjectXData
Imports HyDrawCAD_CommonFunction
Imports RenneRo
Imports ZalbeVan.modAddSymbol
Imports RenneRen
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_InsertSymbol
Imports HyDrawControls

Partial Friend Class FModifyMaster
    Inherits System.Windows.Forms.Form
    '============================================================================================
	'This Form is as the Library build
	'============================================================================================

    Private Sub DataGridViewSolenoid_EditingControlShowing(sender As Object, e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DataGridViewSolenoid.EditingControlShowing
        ' Keeps the cell's active text editor so that TxtChange_KeyDown receives its key presses.
        TxtChange = CType(e.Control, System.Windows.Forms.DataGridViewTextBoxEditingControl)
    End Sub

    Private Sub TxtChange_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TxtChange.KeyDown
        ' Any key press in the editor enables the button, but only when the grid has at least one
        ' row.
        If (DataGridViewSolenoid.Rows.Count > 0) Then
            butAddUpdateSolInfo.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Set resource manager for setting language
    ''' </summary>
    ''' <param name="oResourceManager"></param>
    ''' <remarks></remarks>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

    ''' <summary>
    ''' Get instance of this form
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function GetInstance() As FModifyMaster
        ' Only the first call returns a form; while myInstance stays set, later calls return
        ' Nothing, so callers must check the result.
        If (myInstance Is Nothing) Then
            myInstance = New FModifyMaster
            GetInstance = myInstance
        Else
            GetInstance = Nothing
        End If
    End Function

    Private Sub CmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' When PressedESCANDCancel is set, the click does not close the form, and ClosedFrmGUI
        ' changes only if PressedESC is also set; the flag is cleared at the end so the next click
        ' closes the form.
        If (PressedESC = True) Then
            ClosedFrmGUI = False
        ElseIf (PressedESCANDCancel = False) Then
            ClosedFrmGUI = True
        End If
        If (PressedESCANDCancel = False) Then
            Me.ReleasesMemory()
            Me.Close()
        End If
        PressedESCANDCancel = False
    End Sub

    Private Sub cmdInsert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInsert.Click
        ' The form is hidden so the user can pick a point in the drawing; Finally makes it visible
        ' again even when insertion throws, and AutoCAD exceptions stop here without a message.
        Me.Visible = False
        Try
            'Insert port into drawing
            Me.InsertPort()
            'Make the AutoCAD editor the current window
            MiscMethods.acedPostCommandPrompt()
		Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Finally
            Me.Visible = True
        End Try
    End Sub

    Public Sub InsertPort()
        msgboxCap = resManager.GetString("EditMasterSymbol")
        ' A name made only of spaces is rejected before any drawing work starts.
        If (TxtPortName.Text.Trim = "") Then
            MsgBox(resManager.GetString("EnterPortName"), vbOKOnly, msgboxCap)
            Return
        End If
        Dim utility = New CUtility
		Dim portPath = utility.SymbolLibraryPath & "\Miscellaneous Symbols\dwg\Port.dwg"
        If Not System.IO.File.Exists(portPath) Then
            MsgBox(resManager.GetString("PortSymbolNotExistInLibrary"), vbOKOnly, msgboxCap)
            Return
        End If
        Dim portName = TxtPortName.Text
        Dim portOtherName = TxtOtherName.Text
        Dim btdRef = "Port"
        ' The boxes are emptied before the point prompt and are refilled only when the insertion
        ' throws an AutoCAD exception.
        TxtPortName.Text = String.Empty
        TxtOtherName.Text = String.Empty
        Dim insertionPoint As Point3d
        Dim promptPointRes = acDoc.Editor.GetPoint(New Autodesk.AutoCAD.EditorInput.PromptPointOptions(resManager.GetString("SpecifyPortInsertionPoint")))
		If promptPointRes.Status = PromptStatus.OK Then
			insertionPoint = promptPointRes.Value
			Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
			' The document stays locked for the whole transaction; the lock and the transaction
			' are both disposed in Finally.
			Dim lock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
			Try
				Dim acBlkTbl As BlockTable = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
				Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
				Dim btrBlockRefID As ObjectId
				Dim btrBlockRef As BlockTableRecord

				' Reusing the existing definition means repeated insertions share one Port block.
				If acBlkTbl.Has(btdRef) Then
					btrBlockRef = acTrans.GetObject(acBlkTbl(btdRef), OpenMode.ForRead)
					btrBlockRefID = btrBlockRef.Id
				Else
					' The library drawing is read into a temporary database, inserted as a new
					' block definition, then renamed Port so the Has check finds it next time.
					Dim blkDB = New Database(False, True)
					Try
						blkDB.ReadDwgFile(portPath, FileShare.Read, True, "")
						btrBlockRefID = acDoc.Database.Insert(String.Empty, blkDB, True)
					Finally
						blkDB.Dispose()
					End Try
					btrBlockRef = acTrans.GetObject(btrBlockRefID, OpenMode.ForWrite)
					btrBlockRef.Name = btdRef
				End If

				Dim btrBlockRefObj As Autodesk.AutoCAD.DatabaseServices.BlockReference = New Autodesk.AutoCAD.DatabaseServices.BlockReference(insertionPoint, btrBlockRefID)
				acBlkTblRec.AppendEntity(btrBlockRefObj)
				acTrans.AddNewlyCreatedDBObject(btrBlockRefObj, True)

				'------------Change attribute -----------------'
				Dim attName As AttributeReference = Nothing
				Dim portLine As Line = Nothing

				'Update attribute of Port symbol

				Dim attEnumerator As BlockTableRecordEnumerator = btrBlockRef.GetEnumerator
				' A new BlockReference gets no attributes by itself, so each AttributeDefinition
				' becomes an AttributeReference placed by the reference's block transform.
				Do While attEnumerator.MoveNext
					Dim ent As Entity = acTrans.GetObject(attEnumerator.Current, OpenMode.ForWrite)
					If TypeOf ent Is Autodesk.AutoCAD.DatabaseServices.AttributeDefinition Then
						Dim attDef As AttributeDefinition = ent
						Dim newAttRef As New AttributeReference
						newAttRef.SetAttributeFromBlock(attDef, btrBlockRefObj.BlockTransform)
						Dim attID As ObjectId = btrBlockRefObj.AttributeCollection.AppendAttribute(newAttRef)
						acTrans.AddNewlyCreatedDBObject(newAttRef, True)
						' The tag is compared in upper case, so port_name also matches; only that
						' attribute receives the names.
						If (newAttRef.Tag.ToUpper = "PORT_NAME") Then
							attName = newAttRef
							Call SaveDualPortName(acTrans, newAttRef, portName, portOtherName)
						End If

					End If
				Loop

                ' The commit runs before Regen so the new block shows, and the grid row is added
                ' only after a successful commit.
                acTrans.Commit()
                acDoc.Editor.Regen()
                addNewPortToList(portName, portOtherName, btrBlockRefObj)
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
                TxtPortName.Text = portName
                TxtOtherName.Text = portOtherName
                MsgBox(ex.Message, vbOKOnly, msgboxCap)
            Finally
                lock.Dispose()
                acTrans.Dispose()
            End Try
        End If
    End Sub

    Private Sub addNewPortToList(ByVal PortName As String, ByVal OtherName As String, PortblkRef As BlockReference)
        Dim r = DataGridViewPorts.Rows.Add
        ' Column 0 shows a one-based number, so row index 0 shows 1.
        DataGridViewPorts.Rows(r).Cells(0).Value = r + 1
        DataGridViewPorts.Rows(r).Cells(1).Value = PortName
        DataGridViewPorts.Rows(r).Cells(1).Tag = PortName
        DataGridViewPorts.Rows(r).Cells(2).Value = OtherName
        DataGridViewPorts.Rows(r).Cells(2).Tag = OtherName

        ' The row Tag keeps the block reference's handle value, which links the row back to the
        ' inserted block; the cell Tags keep the names as entered.
        DataGridViewPorts.Rows(r).Tag = PortblkRef.Handle.Value
    End Sub
End Class
