' Blanks two kinds of symbol data in the active drawing when OK is pressed: properties whose
' internal name is "Price" and properties of YesNo type. The cleared values are saved back, and
' the dialog then shows the outcome in place of its prompt. The shared resource manager must be
' set through SetResourceManager before the form is constructed, because the constructor and the
' OK handler both read it. The OK handler first gathers symbol ids. Then, inside one transaction
' under a document lock, it clears each symbol's model data and accessories, and optionally the
' symbols nested in sub-system block definitions. Last come the system-level accessories. After
' the transaction it refreshes the parts list and turns the Cancel button into the closing OK
' button.
Imports RenneRo
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Partial Friend Class FStatus
#Region " Properties of the form "
    ''' <summary>
    ''' Shared by all instances of the form; the command assigns it before each form is created.
    ''' </summary>
    Private Shared resManager As ResManager
    ''' <summary>
    ''' Must be called before New, otherwise the constructor dereferences Nothing.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub
#Region "Constructor and Destructor of Form1"
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
        ' Runs after InitializeComponent so the controls and caption it localizes already exist.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub
#End Region
#Region "Events of Form FStatus"
    Private Sub butOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOk.Click
        ' The option is hidden once the run starts, but its Checked value is still read just
        ' below.
        chkSubItems.Visible = False
        ' Decides whether symbols nested inside sub-system block definitions are also processed.
        Dim bIncludeChildSymbols As Boolean = False
        If chkSubItems.Checked Then
            bIncludeChildSymbols = True
        Else
            bIncludeChildSymbols = False
        End If
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' Disabling OK stops a second click from starting another pass while the DoEvents calls
        ' below let the form process messages.
        butOk.Enabled = False
        ' One helper bound to the active document reads and saves symbol, envelope and accessory
        ' data for the entities below.
        Dim ObjSymProperty As New HyDrawCAD_InsertSymbol.SymbolProperty(doc)
        Label1.Text = resManager.GetString("UpdatingTheDrawing")
        PictureBox1.Visible = False
        ' Pumps pending window messages so the new label text and hidden picture are repainted
        ' before the long work begins.
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        ' The same id collection is passed to the parts-list refresh after the transaction has
        ' closed.
        Dim oSymbolColl As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection = HyDrawCAD_CommonFunction.CCommand.SelectAllSymbols(doc, True, True, True, True)
        Dim oTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = doc.Database.TransactionManager.StartTransaction
        ' Writing to the database from a dialog event, outside a command context, needs a document
        ' lock; it is released in Finally.
        Dim doclock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = doc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        ' Stays Nothing on success; the final label text depends on that.
        Dim sErrorMessage As String = Nothing
        Try
            Dim oAccessories As HyDrawSystem.Accessories
            For Each entid As Autodesk.AutoCAD.DatabaseServices.ObjectId In oSymbolColl
                ' Opened for write because the Save calls below store data back on the entity.
                Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity = oTrans.GetObject(entid, OpenMode.ForWrite)
                ' Looks up the in-memory item by the handle's numeric value as a string. When an
                ' item is found, its ModelData and Accessories are used; otherwise the data is
                ' read from the entity itself.
                Dim obj As Object = HyDrawCAD_ObjectsManager.HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(entid.Handle.Value.ToString())
                Dim oModelData As New HyDrawSystem.Properties
                If obj IsNot Nothing Then
                    oModelData = obj.ModelData
                Else
                    oModelData = ObjSymProperty.ReadModelProperties(ent)
                End If
                ' Entities with no model data skip the clearing and are not written back.
                If oModelData.Count > 0 Then
                    ' Example: a symbol with Price = 120 and a YesNo property set to Yes ends with
                    ' both values empty, while its other properties keep their values.
                    For PropIndex As Integer = 0 To oModelData.PropertyCount - 1
                        If oModelData(PropIndex).InternalName = "Price" Then
                            oModelData(PropIndex).Value = String.Empty
                        ElseIf oModelData(PropIndex).Datatype = HyDrawSystem.PropertySpec.EnumDataType.YesNo Then
                            oModelData(PropIndex).Value = String.Empty
                        End If
                    Next
                    ' Envelopes store model properties through a separate save method, so the
                    ' entity kind chooses the writer.
                    If ObjSymProperty.IsEnvelope(ent) Then
                        ObjSymProperty.SaveEnvelopeModelProperties(ent, oModelData)
                    Else
                        ObjSymProperty.SaveModelProperties(ent, oModelData)
                    End If
                End If
                ' Same source choice as for model data: the known item's accessories, or those
                ' read from the entity.
                If obj IsNot Nothing Then
                    oAccessories = obj.Accessories
                Else
                    oAccessories = ObjSymProperty.ReadAccessory(ent)
                End If
                ' Each accessory's ModelData is cleared with the same Price/YesNo rule, and the
                ' whole list is then saved once.
                If oAccessories.Count > 0 Then
                    For AccessIndex As Integer = 0 To oAccessories.Count - 1
                        For PropIndex As Integer = 0 To oAccessories(AccessIndex).ModelData.Count - 1
                            If oAccessories(AccessIndex).ModelData(PropIndex).InternalName = "Price" Then
                                oAccessories(AccessIndex).ModelData(PropIndex).Value = String.Empty
                            ElseIf oAccessories(AccessIndex).ModelData(PropIndex).Datatype = HyDrawSystem.PropertySpec.EnumDataType.YesNo Then
                                oAccessories(AccessIndex).ModelData(PropIndex).Value = String.Empty
                            End If
                        Next
                    Next
                    If ObjSymProperty.IsEnvelope(ent) Then
                        ObjSymProperty.SaveEnvelopeAccessories(ent, oAccessories)
                    Else
                        ObjSymProperty.SaveAccessories(ent, oAccessories)
                    End If
                End If

                ' Only sub-system entities are entered, and only when the sub-items option was
                ' ticked; ent is treated as a BlockReference on that basis.
                If bIncludeChildSymbols = True AndAlso ObjSymProperty.IsValidSubSystem(ent) Then
                    Dim oBlkRef As Autodesk.AutoCAD.DatabaseServices.BlockReference = ent
                    ' The definition itself is only read; the entities it contains are opened for
                    ' write one by one.
                    Dim oBlkT As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = oTrans.GetObject(oBlkRef.BlockTableRecord, OpenMode.ForRead)
                    Dim oBlkRefIter As Autodesk.AutoCAD.DatabaseServices.BlockTableRecordEnumerator = oBlkT.GetEnumerator
                    ' Entities in a block definition are shared by every reference to it. A
                    ' definition met through several references is therefore processed again for
                    ' each one.
                    While (oBlkRefIter.MoveNext())
                        Dim ObjectId As Autodesk.AutoCAD.DatabaseServices.ObjectId = oBlkRefIter.Current
                        Dim entSub As Autodesk.AutoCAD.DatabaseServices.Entity = oTrans.GetObject(ObjectId, OpenMode.ForWrite)
                        ' Nested valid symbols get the same model-data and accessory clearing as
                        ' top-level symbols.
                        If ObjSymProperty.IsValidSymbol(entSub) Then
                            obj = HyDrawCAD_ObjectsManager.HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(entSub.Handle.Value.ToString())
                            oModelData = New HyDrawSystem.Properties
                            If obj IsNot Nothing Then
                                oModelData = obj.ModelData
                            Else
                                oModelData = ObjSymProperty.ReadModelProperties(entSub)
                            End If
                            If oModelData.Count > 0 Then
                                For PropIndex As Integer = 0 To oModelData.PropertyCount - 1
                                    If oModelData(PropIndex).InternalName = "Price" Then
                                        oModelData(PropIndex).Value = String.Empty
                                    ElseIf oModelData(PropIndex).Datatype = HyDrawSystem.PropertySpec.EnumDataType.YesNo Then
                                        oModelData(PropIndex).Value = String.Empty
                                    End If
                                Next
                                If ObjSymProperty.IsEnvelope(entSub) Then
                                    ObjSymProperty.SaveEnvelopeModelProperties(entSub, oModelData)
                                Else
                                    ObjSymProperty.SaveModelProperties(entSub, oModelData)
                                End If
                            End If
                            If obj IsNot Nothing Then
                                oAccessories = obj.Accessories
                            Else
                                oAccessories = ObjSymProperty.ReadAccessory(entSub)
                            End If
                            If oAccessories.Count > 0 Then
                                For AccessIndex As Integer = 0 To oAccessories.Count - 1
                                    For PropIndex As Integer = 0 To oAccessories(AccessIndex).ModelData.Count - 1
                                        If oAccessories(AccessIndex).ModelData(PropIndex).InternalName = "Price" Then
                                            oAccessories(AccessIndex).ModelData(PropIndex).Value = String.Empty
                                        ElseIf oAccessories(AccessIndex).ModelData(PropIndex).Datatype = HyDrawSystem.PropertySpec.EnumDataType.YesNo Then
                                            oAccessories(AccessIndex).ModelData(PropIndex).Value = String.Empty
                                        End If
                                    Next
                                Next
                                If ObjSymProperty.IsEnvelope(entSub) Then
                                    ObjSymProperty.SaveEnvelopeAccessories(entSub, oAccessories)
                                Else
                                    ObjSymProperty.SaveAccessories(entSub, oAccessories)
                                End If
                            End If
                        ElseIf ObjSymProperty.IsEnvelope(entSub) Then
                            ' A nested entity that is not a valid symbol but is an envelope takes
                            ' the same clearing. Since IsEnvelope is already true here, the
                            ' envelope save methods are the ones reached.
                            obj = HyDrawCAD_ObjectsManager.HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(entSub.Handle.Value.ToString())
                            oModelData = New HyDrawSystem.Properties
                            If obj IsNot Nothing Then
                                oModelData = obj.ModelData
                            Else
                                oModelData = ObjSymProperty.ReadModelProperties(entSub)
                            End If
                            If oModelData.Count > 0 Then
                                For PropIndex As Integer = 0 To oModelData.PropertyCount - 1
                                    If oModelData(PropIndex).InternalName = "Price" Then
                                        oModelData(PropIndex).Value = String.Empty
                                    ElseIf oModelData(PropIndex).Datatype = HyDrawSystem.PropertySpec.EnumDataType.YesNo Then
                                        oModelData(PropIndex).Value = String.Empty
                                    End If
                                Next
                                If ObjSymProperty.IsEnvelope(entSub) Then
                                    ObjSymProperty.SaveEnvelopeModelProperties(entSub, oModelData)
                                Else
                                    ObjSymProperty.SaveModelProperties(entSub, oModelData)
                                End If
                            End If
                            If obj IsNot Nothing Then
                                oAccessories = obj.Accessories
                            Else
                                oAccessories = ObjSymProperty.ReadAccessory(entSub)
                            End If
                            If oAccessories.Count > 0 Then
                                For AccessIndex As Integer = 0 To oAccessories.Count - 1
                                    For PropIndex As Integer = 0 To oAccessories(AccessIndex).ModelData.Count - 1
                                        If oAccessories(AccessIndex).ModelData(PropIndex).InternalName = "Price" Then
                                            oAccessories(AccessIndex).ModelData(PropIndex).Value = String.Empty
                                        ElseIf oAccessories(AccessIndex).ModelData(PropIndex).Datatype = HyDrawSystem.PropertySpec.EnumDataType.YesNo Then
                                            oAccessories(AccessIndex).ModelData(PropIndex).Value = String.Empty
                                        End If
                                    Next
                                Next
                                If ObjSymProperty.IsEnvelope(entSub) Then
                                    ObjSymProperty.SaveEnvelopeAccessories(entSub, oAccessories)
                                Else
                                    ObjSymProperty.SaveAccessories(entSub, oAccessories)
                                End If
                            End If
                        End If
                    End While
                End If
            Next
            ' After all entities, the accessories held at system level are read once and cleared
            ' with the same rule.
            oAccessories = ObjSymProperty.ReadSystemAccessory
            If oAccessories.Count > 0 Then
                For AccessoryIndex As Integer = 0 To oAccessories.Count - 1
                    For APIndex As Integer = 0 To oAccessories(AccessoryIndex).ModelData.Count - 1
                        ' Keeps the dialog repainting during this per-property loop.
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Application.DoEvents()
                        System.Windows.Forms.Application.DoEvents()
                        If oAccessories(AccessoryIndex).ModelData(APIndex).InternalName = "Price" Then
                            oAccessories(AccessoryIndex).ModelData(APIndex).Value = String.Empty
                        ElseIf oAccessories(AccessoryIndex).ModelData(APIndex).Datatype = HyDrawSystem.PropertySpec.EnumDataType.YesNo Then
                            oAccessories(AccessoryIndex).ModelData(APIndex).Value = String.Empty
                        End If
                    Next
                Next
                ' Saved inside the transaction; the objects manager is then told to refresh its
                ' copy of the system accessories.
                ObjSymProperty.SaveSystemAccessory(oAccessories)
                HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateSystsemAccessories()
            End If
            ' Reached only when every entity and the system accessories were processed without an
            ' exception.
            oTrans.Commit()
        Catch ex As Exception
            ' Any exception rolls back this transaction's database changes. It is not rethrown: its
            ' message is shown below in place of the success text, after the parts-list refresh.
            oTrans.Abort()
            sErrorMessage = ex.Message
        Finally
            ' The lock is released before the transaction is disposed, whether the work committed
            ' or aborted.
            doclock.Dispose()
            oTrans.Dispose()
        End Try
        ' Runs after both success and failure, using the symbol ids gathered at the start.
        HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdatePartListTableforActiveSystem(oSymbolColl, True)
        ' Turns the dialog into a result view: OK hidden, Cancel moved into its place, relabelled
        ' OK and made the Enter-key button.
        butOk.Visible = False
        Me.AcceptButton = Me.butCancel
        butCancel.Left = 109
        butCancel.Text = resManager.GetString("OK")
        ' The success text is shown only when no exception was caught; otherwise the caught
        ' message is shown.
        If sErrorMessage Is Nothing Then
            Label1.Text = resManager.GetString("PriceDataRemovedSuccessfully")
        Else
            Label1.Text = sErrorMessage
        End If
    End Sub
    Private Sub FStatus_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Called on Shown so the form is placed once it is displayed.
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub
#End Region
#End Region
End Class
