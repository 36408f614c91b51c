' Saves and exports the cavity data of the manifold in this browser control. The manifold can be
' written to an XML file chosen in a save dialog. Grid edits to a cavity's preferred face and
' stamping text are copied into the component, port and orifice entries whose CavityGUID matches
' the cavity. Saving writes QM xdata onto every one of those symbols inside one transaction on
' acDoc. The Save button runs PopulatePageSheet before the xdata is written.
Option Explicit On

Imports HyDrawDataStorageInterface
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports System.Windows.Forms
Imports System.Runtime.InteropServices.Marshal
Imports System.Data.OleDb
Imports VESTDatabaseutility
Imports VESTManifoldObject.ManifoldClass.Manifold
Imports SelsaRen
Imports System.Linq
Partial Public Class CavityBrowser
    Inherits System.Windows.Forms.UserControl

    Private mvarUpdateEnabled As Boolean = True
    Private SelectedCavity As New VESTManifoldObject.Cavity
    Dim UpdateReuiredforNewCavityHI As Boolean = False
    Dim SchematicDataPopulated As Boolean = False
    Dim IsCavityBrowserHI As Boolean = True
    Dim SkipUpdate As Boolean = False
    Dim BrowserLoaded As Boolean = False
    Dim StoredManifoldxml As String = String.Empty
    ''' <summary>
    ''' Set by the three mounting-hole radio buttons; each handler sets both IsThrough and
    ''' NoOfHoles, so the last handler to run decides the pair.
    ''' </summary>
    Dim MountingHole As New VESTManifoldObject.Manifold.MountingHole

    Private Sub ExportFileAsXML()
        Dim DefaultFileName As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & objManifoldHI.DWGNumber & "_Rev1.xml"
        Dim objSaveFileDialogMesh As New System.Windows.Forms.SaveFileDialog()

        objSaveFileDialogMesh.Filter = " (.xml)|*.xml"
        objSaveFileDialogMesh.Title = resManager.GetString("SaveInputFile")
        objSaveFileDialogMesh.RestoreDirectory = True
        objSaveFileDialogMesh.CheckPathExists = True
        objSaveFileDialogMesh.OverwritePrompt = True
        Dim filename As String
        ' The suggested name is the drawing's file name after its last backslash, with ".dwg"
        ' replaced, so "C:\Work\Block12.dwg" becomes "Block12.xml"; a name that contains "dwg" but
        ' not ".dwg" is left unchanged.
        filename = acDoc.Name
        Dim splitfileName = filename.Split("\")
        Dim text = splitfileName(splitfileName.Length - 1)
        If text.Contains("dwg") Then
            text = text.Replace(".dwg", ".xml")
        End If

        objSaveFileDialogMesh.FileName = text
        ' On first use the stored folder is empty, so the dialog starts on the desktop; that
        ' folder is only saved to settings once the user presses OK.
        If My.Settings.InitialDirectoryPath = String.Empty Then
            objSaveFileDialogMesh.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            My.Settings.InitialDirectoryPath = objSaveFileDialogMesh.InitialDirectory
        Else
            objSaveFileDialogMesh.InitialDirectory = My.Settings.InitialDirectoryPath
        End If

        If objSaveFileDialogMesh.ShowDialog() = DialogResult.OK Then
            ' The chosen file's folder is saved before writing, so the next dialog opens there
            ' even if the write below fails.
            My.Settings.InitialDirectoryPath = System.IO.Path.GetDirectoryName(objSaveFileDialogMesh.FileName)
            My.Settings.Save()
            ' Write errors are shown in a message box rather than passed on to the caller.
            Try
                objManifoldHI.WriteToXML(objSaveFileDialogMesh.FileName)
            Catch ex As Exception
                MsgBox(resManager.GetString("FollowingErrorOccurredWhileSavingTheFile") & Environment.NewLine & ex.Message, MsgBoxStyle.OkOnly, PublicFunctions.msgboxCaption)
            End Try

        End If

    End Sub
    Private Sub BtnReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnReport.Click
        ' The resource manager is set on the form class before the form is built, so the check
        ' dialog opens with the same localized strings.
        frmCheckDesign4Schematic.SetResourceManager(resManager)
        Dim FrmCheckDesign As New frmCheckDesign4Schematic(objManifoldHI, NetLists, EmbossTextCollHI)
        FrmCheckDesign.ShowDialog()
        FrmCheckDesign = Nothing
    End Sub
    ''' <summary>
    ''' None means zero holes that are not through; Threaded means two holes that are not through;
    ''' Thru means two holes that are through.
    ''' </summary>
    Private Sub NoneRdioBtn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoneRdioBtn.CheckedChanged
        MountingHole.IsThrough = False
        MountingHole.NoOfHoles = 0
    End Sub
    Private Sub ThrdedRdBtn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThrdedRdBtn.CheckedChanged
        MountingHole.IsThrough = False
        MountingHole.NoOfHoles = 2
    End Sub
    Private Sub thruRdBtn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles thruRdBtn.CheckedChanged
        MountingHole.IsThrough = True
        MountingHole.NoOfHoles = 2
    End Sub
    ''' <summary>
    ''' In each of the three collections, only the first entry whose CavityGUID equals the cavity's
    ''' ID gets the face preference. A collection with no match is left unchanged.
    ''' </summary>
    Private Sub UpdateFaceInHyDrawComponent(ByVal oCav As VESTManifoldObject.Cavity)
        For CompCnt As Integer = 0 To hydSysComp.Count - 1
            If oCav.CavityID = hydSysComp.Item(CompCnt).ModelData.Item("CavityGUID").Value Then
                hydSysComp.Item(CompCnt).InternalProperties.Item("FaceConstraints").Value = oCav.FacePreference
                Exit For
            End If
        Next

        For PortCnt As Integer = 0 To hydSysPort.Count - 1
            If oCav.CavityID = hydSysPort.Item(PortCnt).ModelData.Item("CavityGUID").Value Then
                hydSysPort.Item(PortCnt).InternalProperties.Item("FaceConstraints").Value = oCav.FacePreference
                Exit For
            End If
        Next

        For OriCnt As Integer = 0 To hydSysOrifice.Count - 1
            If oCav.CavityID = hydSysOrifice.Item(OriCnt).ModelData.Item("CavityGUID").Value Then
                hydSysOrifice.Item(OriCnt).InternalProperties.Item("FaceConstraints").Value = oCav.FacePreference
                Exit For
            End If
        Next

    End Sub
    ''' <summary>
    ''' Uses the same first-match-per-collection lookup as UpdateFaceInHyDrawComponent, but writes
    ''' StampingText instead of FaceConstraints.
    ''' </summary>
    Private Sub UpdateStampInHyDrawComponent(ByVal oCav As VESTManifoldObject.Cavity, ByVal stampingtext As String)
        For CompCnt As Integer = 0 To hydSysComp.Count - 1
            If oCav.CavityID = hydSysComp.Item(CompCnt).ModelData.Item("CavityGUID").Value Then
                hydSysComp.Item(CompCnt).InternalProperties.Item("StampingText").Value = stampingtext
                Exit For
            End If
        Next

        For PortCnt As Integer = 0 To hydSysPort.Count - 1
            If oCav.CavityID = hydSysPort.Item(PortCnt).ModelData.Item("CavityGUID").Value Then
                hydSysPort.Item(PortCnt).InternalProperties.Item("StampingText").Value = stampingtext
                Exit For
            End If
        Next

        For OriCnt As Integer = 0 To hydSysOrifice.Count - 1
            If oCav.CavityID = hydSysOrifice.Item(OriCnt).ModelData.Item("CavityGUID").Value Then
                hydSysOrifice.Item(OriCnt).InternalProperties.Item("StampingText").Value = stampingtext
                Exit For
            End If
        Next

    End Sub
    ''' <summary>
    ''' Only row 0 is read; column 2 holds the preferred face and column 1 the stamping text. The
    ''' cavity is found through PreferaedFace.Tag.
    ''' </summary>
    Private Sub DGVCavityInfo_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGVCavityInfo.CellValueChanged
        Dim NewFacesIndex As Integer
        If e.ColumnIndex = 2 And DGVCavityInfo.Rows.Count > 0 Then
            NewFacesIndex = GetNewPreferredFacesIndex(DGVCavityInfo.Rows(0).Cells(2).Value)
            Dim SelectdCavity As VESTManifoldObject.Cavity = objManifoldHI.GetCavity(PreferaedFace.Tag)
            SelectdCavity.FacePreference = NewFacesIndex
            UpdateFaceInHyDrawComponent(SelectdCavity)
            ' For a footprint cavity, every cavity with the same FootPrintID gets the same face
            ' index, and empty slots are skipped. Only the selected cavity is passed on to the
            ' symbol update above.
            If SelectdCavity.IsFootPrint Then
                For CavityCnt As Integer = 0 To objManifoldHI.NumberOfCavities - 1
                    Dim avaliableCav As VESTManifoldObject.Cavity = objManifoldHI.GetCavity(CavityCnt)
                    If Not avaliableCav Is Nothing Then
                        If SelectdCavity.FootPrintID = avaliableCav.FootPrintID Then
                            objManifoldHI.GetCavity(CavityCnt).FacePreference = NewFacesIndex
                        End If
                    End If
                Next
            End If


        ElseIf e.ColumnIndex = 1 And DGVCavityInfo.Rows.Count > 0 Then
            Dim cavityStamptext As String = DGVCavityInfo.Rows(0).Cells(1).Value
            ' The cell's Tag keeps the text from before this edit, so the next edit knows which
            ' emboss text to rename. On the first edit the Tag is Nothing, so no emboss text is
            ' renamed.
            Dim previousStamptext As String = DGVCavityInfo.Rows(0).Cells(1).Tag
            DGVCavityInfo.Rows(0).Cells(1).Tag = cavityStamptext
            DGVCavityInfo.Rows(0).Cells(1).Value = cavityStamptext
            UpdateStampInHyDrawComponent(objManifoldHI.GetCavity(PreferaedFace.Tag), cavityStamptext)

            ' The emboss collection is 1-based. The match ignores case, so with previous text "p1"
            ' and new text "P2", an emboss text "P1" becomes "P2". The Sub exits after the first
            ' match.
            For ctextcollNumber As Integer = 1 To (EmbossTextCollHI.Count)
                Dim oET As VESTManifoldObject.EmbossText = EmbossTextCollHI(ctextcollNumber)
                If Not previousStamptext Is Nothing Then
                    If Not oET.Text Is Nothing Then
                        If oET.Text.ToString.ToUpperInvariant = previousStamptext.ToUpperInvariant Then
                            oET.Text = cavityStamptext
                            EmbossTextCollHI(ctextcollNumber).Text = cavityStamptext
                            Exit Sub
                        End If
                    End If
                End If
            Next

        End If
    End Sub

    Private UseSQlParam As New VESTMDToolsSqlSetting
    Private UseMDToolsSQLDB As Boolean = False

    Private LineWeightDict As New Dictionary(Of Autodesk.AutoCAD.DatabaseServices.ObjectId, Autodesk.AutoCAD.DatabaseServices.LineWeight)
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        ' The document is captured when the control is built, so every later lock, transaction and
        ' handle lookup runs against the drawing that was active then.
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        oDocsManager = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
    End Sub
    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        ' The page sheet is filled in first, then the QM xdata is written onto the symbols.
        PopulatePageSheet()
        SaveQMDataToComponentPortAndOrificesymbol()
    End Sub

    Private Sub SaveQMDataToComponentPortAndOrificesymbol()

        Dim aclock As Autodesk.AutoCAD.ApplicationServices.DocumentLock

        ' A palette control works outside a command, so the drawing must be locked before its
        ' database is changed; the lock is released only after the transaction is disposed.
        aclock = acDoc.LockDocument()
        Using aTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
            Try
                ' Components, ports and orifices all go through the same transaction, so the
                ' commit below happens only after every symbol in all three collections has been
                ' processed.
                For CompCnt As Integer = 0 To hydSysComp.Count - 1
                    AddQMXdataToSymbol(aTrans, hydSysComp.Item(CompCnt))
                Next

                For PortCnt As Integer = 0 To hydSysPort.Count - 1
                    AddQMXdataToSymbol(aTrans, hydSysPort.Item(PortCnt))
                Next

                For OrificeCnt As Integer = 0 To hydSysOrifice.Count - 1
                    AddQMXdataToSymbol(aTrans, hydSysOrifice.Item(OrificeCnt))
                Next
                aTrans.Commit()
            Catch ex As Exception
                ' If any one symbol fails, the whole transaction is abandoned, so no symbol keeps
                ' partial data. The error is shown to the user.
                aTrans.Abort()
                MsgBox(resManager.GetString("FollowingErrorOccurredWhileSavingTheFile") & Environment.NewLine & ex.Message, MsgBoxStyle.OkOnly, PublicFunctions.msgboxCaption)
            End Try
        End Using
        aclock.Dispose()

    End Sub

    ''' <summary>
    ''' Builds a Handle from the string and looks up its ObjectId without creating one. Only the
    ''' GetObject call is guarded: if opening fails, or the object cannot be used as a
    ''' BlockReference, the function returns Nothing.
    ''' </summary>
    Private Function GetEntityFromHandle(ByVal oTrans As Transaction, ByVal EntityHandleValue As String) As BlockReference
        Dim objId As Autodesk.AutoCAD.DatabaseServices.ObjectId
        objId = acDoc.Database.GetObjectId(False, New Handle(EntityHandleValue), 0)
        Try
            Return oTrans.GetObject(objId, OpenMode.ForRead)
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

End Class
