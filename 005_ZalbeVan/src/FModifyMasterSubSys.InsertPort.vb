' Places a port block into the active AutoCAD drawing from this dialog and lists it in the ports
' grid. The insert button hides the form, runs InsertPort and shows the form again whether or not
' that throws. InsertPort checks the name and the library symbol, asks for a point, makes sure a
' block definition named "Port" exists, adds a reference with its attributes to model space, and
' then adds a grid row keyed by the reference's handle. The file also enables the solenoid update
' button on key presses in a solenoid cell editor, stores a shared resource manager and creates
' the form through GetInstance.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_CommonFunction.MiscMethods

Partial Friend Class FModifyMasterSubSys
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InsertPort uses this document's Editor and Database without a null check, so it has to hold
    ''' a document before an insert runs.
    ''' </summary>
    Private WithEvents acDoc As Document

    Private Sub DataGridViewSolenoid_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DataGridViewSolenoid.EditingControlShowing
        ' The cast assumes every edited solenoid cell uses a text box editor; otherwise CType
        ' throws.
        TxtChange = CType(e.Control, DataGridViewTextBoxEditingControl)
    End Sub

    Private Sub TxtChange_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtChange.KeyDown
        If DataGridViewSolenoid.Rows.Count > 0 Then
            butAddUpdateSolInfo.Enabled = True
        End If
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResourceManager As RenneRo.ResManager)
        resManager = oResourceManager
    End Sub

    Friend Shared Function GetInstance() As FModifyMasterSubSys
        ' Only the call that finds myInstance empty gets a form; every later call returns Nothing,
        ' so callers must test the result.
        If myInstance Is Nothing Then
            myInstance = New FModifyMasterSubSys
            Return myInstance

        End If
        Return Nothing
    End Function

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        ' Escape alone sets ClosedFrmGUI to False and a plain cancel sets it to True; when both
        ' Escape and cancel are flagged, the form stays open and only the flag is reset.
        If PressedESC = True Then
            ClosedFrmGUI = False
        ElseIf PressedESCANDCancel <> True Then
            ClosedFrmGUI = True
        End If

        If PressedESCANDCancel <> True Then
            ReleasesMemory()
            Me.Close()
        End If
        PressedESCANDCancel = False


    End Sub

#Region "Insert Ports Event Handler"

    Private Sub cmdInsert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInsert.Click
        ' The form is hidden so the user can pick a point in the drawing, and Finally makes it
        ' visible again.
        Me.Visible = False
        Try
            InsertPort()
            acedPostCommandPrompt()
        Catch Excp As Autodesk.AutoCAD.Runtime.Exception
        Finally
            Me.Visible = True
        End Try
    End Sub

    Public Sub InsertPort()

        If TxtPortName.Text.Trim = "" Then
            MsgBox(resManager.GetString("EnterPortName"), MsgBoxStyle.OkOnly, msgboxCap)
            Exit Sub
        End If
        Dim ObjectInsertionUtility As New CUtility
        Dim DWGFilePath = ObjectInsertionUtility.SymbolLibraryPath & "\Miscellaneous Symbols\dwg\Port.dwg"
        If Not System.IO.File.Exists(DWGFilePath) Then
            MsgBox(resManager.GetString("PortSymbolNotExistInLibrary"), MsgBoxStyle.OkOnly, msgboxCap)
            Exit Sub
        End If

        Dim PortNameOfInsertedPort = TxtPortName.Text
        Dim OtherNameOfInsertedPort = TxtOtherName.Text
        Dim BlockName = "Port"
        ' The boxes are cleared before the prompt; the saved values are written back only in the
        ' AutoCAD exception path below.
        TxtPortName.Text = String.Empty
        TxtOtherName.Text = String.Empty

        Dim pPtRes As PromptPointResult

        pPtRes = acDoc.Editor.GetPoint(New PromptPointOptions(resManager.GetString("SpecifyPortInsertionPoint")))

        If pPtRes.Status = PromptStatus.OK Then
            ' Start a transaction
            Dim PtInsert As Point3d = pPtRes.Value
            Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

            ' The lock allows writing to the drawing from a form event; Finally disposes the lock
            ' first and then the transaction.
            Dim acLockDoc As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Try
                ' Open the Block table for read
                Dim acBlkTbl As BlockTable = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)

                ' Open the Block table record Model space for write
                Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject( _
                       acBlkTbl(BlockTableRecord.ModelSpace), _
                       OpenMode.ForWrite)

                Dim BlockId As ObjectId
                Dim acBlkTblRecTemp As BlockTableRecord

                ' An existing "Port" definition is reused, so the library drawing is read only for
                ' the first insert.
                If acBlkTbl.Has(BlockName) Then
                    acBlkTblRecTemp = acTrans.GetObject(acBlkTbl(BlockName), OpenMode.ForRead)
                    BlockId = acBlkTblRecTemp.Id
                Else
                    Dim acDbBlk As New Database(False, True)
                    Try
                        acDbBlk.ReadDwgFile(DWGFilePath, System.IO.FileShare.Read, True, "")
                        ' Database.Insert copies the side database's model space into this drawing
                        ' as a new block definition and returns its id.
                        BlockId = acDoc.Database.Insert(String.Empty, acDbBlk, True)
                    Finally
                        ' The side database is released once its contents are copied into this
                        ' drawing, or when reading or inserting it fails.
                        acDbBlk.Dispose()
                    End Try
                    acBlkTblRecTemp = acTrans.GetObject(BlockId, OpenMode.ForWrite)
                    ' Renaming the definition lets the Has check above find it on later inserts.
                    acBlkTblRecTemp.Name = BlockName
                End If


                ' Insert Port
                Dim acBlkRef As BlockReference = New BlockReference(PtInsert, BlockId)
                acBlkTblRec.AppendEntity(acBlkRef)
                acTrans.AddNewlyCreatedDBObject(acBlkRef, True)

                Dim atrefPortName As AttributeReference = Nothing
                Dim LstLayer As Line = Nothing


                ' Each attribute definition in the block becomes an attribute reference on the new
                ' block reference; other entities are skipped.
                For Each objId As ObjectId In acBlkTblRecTemp

                    Dim ent As Entity = CType(acTrans.GetObject(objId, OpenMode.ForWrite), Entity)

                    If TypeOf ent Is AttributeDefinition Then
                        Dim attrDef As AttributeDefinition = CType(ent, AttributeDefinition)

                        ' Create new attribute reference from attribute definition
                        Dim attrRef As New AttributeReference()
                        ' BlockTransform places the attribute relative to the reference's
                        ' insertion point, for example a definition offset of (2,0) lands at the
                        ' pick point plus (2,0).
                        attrRef.SetAttributeFromBlock(attrDef, acBlkRef.BlockTransform)
                        Dim aId As ObjectId = acBlkRef.AttributeCollection.AppendAttribute(attrRef)
                        acTrans.AddNewlyCreatedDBObject(attrRef, True)

                        ' The tag match ignores case, so "port_name" also receives both names.
                        If attrRef.Tag.ToUpper = "PORT_NAME" Then
                            atrefPortName = attrRef
                            SaveDualPortName(acTrans, attrRef, PortNameOfInsertedPort, OtherNameOfInsertedPort)
                        End If
                    End If
                Next

                ' Committing before the grid update means a row is added only for a block that was
                ' saved.
                acTrans.Commit()

                acDoc.Editor.Regen()

                'add inserted Port To list
                addNewPortToList(PortNameOfInsertedPort, OtherNameOfInsertedPort, acBlkRef)

            Catch Excp As Autodesk.AutoCAD.Runtime.Exception
                ' Aborting discards the reference and any imported definition, and the names go
                ' back into the boxes so the user can try again.
                acTrans.Abort()
                TxtPortName.Text = PortNameOfInsertedPort
                TxtOtherName.Text = OtherNameOfInsertedPort
                MsgBox(Excp.Message, MsgBoxStyle.OkOnly, msgboxCap)
            Finally
                acLockDoc.Dispose()
                acTrans.Dispose()
            End Try

        End If

    End Sub

    Private Sub addNewPortToList(ByVal PortName As String, ByVal OtherName As String, ByVal PortblkRef As BlockReference)

        Dim index = DataGridViewPorts.Rows.Add()

        ' The first cell shows a one-based serial number: the row at index 0 shows 1.
        DataGridViewPorts.Rows(index).Cells(0).Value = index + 1

        DataGridViewPorts.Rows(index).Cells(1).Value = PortName
        ' The cell Tag keeps the name as first entered alongside the displayed value.
        DataGridViewPorts.Rows(index).Cells(1).Tag = PortName

        DataGridViewPorts.Rows(index).Cells(2).Value = OtherName
        DataGridViewPorts.Rows(index).Cells(2).Tag = OtherName


        DataGridViewPorts.Rows(index).Cells(6).ToolTipText = resManager.GetString("DeletePort")
        ' The row Tag holds the block reference's handle value, linking the row to the inserted
        ' block.
        DataGridViewPorts.Rows(index).Tag = PortblkRef.Handle.Value
    End Sub
#End Region

End Class
