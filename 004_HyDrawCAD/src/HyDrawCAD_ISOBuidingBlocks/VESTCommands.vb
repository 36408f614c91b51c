Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Windows

Namespace Global.HyDrawCAD_ISOBuidingBlocks

    ''' <summary>
    ''' The ISO 1219 building blocks: a palette of the elements that symbols are drawn from, the
    ''' drawings of the symbol library's folder "ISO Building Blocks". A double-click on an element
    ''' inserts it into the current space, at the point asked for.
    ''' </summary>
    Public Class VESTCommands

        Private Shared ISOPalette As PaletteSet
        Private Shared ElementList As ListBox

        Public Shared ReadOnly Property ElementsFolder As String
            Get
                Return New HyDrawCAD2021_Utility.CUtility().SymbolLibraryPath & "\ISO Building Blocks"
            End Get
        End Property

        ''' <summary>
        ''' Shows the palette, its list read again from the folder.
        ''' </summary>
        Public Shared Sub LoadISOBuildingBlocks()
            If ISOPalette Is Nothing Then
                Dim oResManager As New RenneRo.ResManager
                ISOPalette = New PaletteSet(oResManager.GetString("ISOBuildingBlocks"))
                ElementList = New ListBox
                ElementList.Name = "LstISOElements"
                AddHandler ElementList.DoubleClick, Sub() If ElementList.SelectedItem IsNot Nothing Then InsertElement(CStr(ElementList.SelectedItem))
                ISOPalette.Add(oResManager.GetString("IsoElements"), ElementList)
            End If
            ElementList.Items.Clear()
            If IO.Directory.Exists(ElementsFolder) Then
                For Each ElementFile As String In IO.Directory.GetFiles(ElementsFolder, "*.dwg").OrderBy(Function(f) f)
                    ElementList.Items.Add(IO.Path.GetFileNameWithoutExtension(ElementFile))
                Next
            End If
            ISOPalette.Visible = True
        End Sub

        Public Shared Sub HideISOBuildingBlocks()
            If ISOPalette IsNot Nothing Then ISOPalette.Visible = False
        End Sub

        ''' <summary>
        ''' Inserts the element, its drawing as a block of its name, at the point asked for; returns the
        ''' block reference (Null when the point is not given).
        ''' </summary>
        Public Shared Function InsertElement(ByVal ElementName As String) As ObjectId
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim oPoint As PromptPointResult = acDoc.Editor.GetPoint(vbLf & New RenneRo.ResManager().GetString("InsertElementsFromIsoBuildingBlocks") & ": " & ElementName)
            If oPoint.Status <> PromptStatus.OK Then Return ObjectId.Null
            Using oLock As DocumentLock = acDoc.LockDocument()
                Dim BlockID As ObjectId
                Using oElement As New Database(False, True)
                    oElement.ReadDwgFile(ElementsFolder & "\" & ElementName & ".dwg", IO.FileShare.Read, True, "")
                    BlockID = acDoc.Database.Insert(ElementName, oElement, False)
                End Using
                Using acTrans As Transaction = acDoc.TransactionManager.StartTransaction()
                    Dim oSpace As BlockTableRecord = acTrans.GetObject(acDoc.Database.CurrentSpaceId, OpenMode.ForWrite)
                    Dim oBlock As New BlockReference(oPoint.Value, BlockID)
                    oSpace.AppendEntity(oBlock)
                    acTrans.AddNewlyCreatedDBObject(oBlock, True)
                    acTrans.Commit()
                    Return oBlock.ObjectId
                End Using
            End Using
        End Function

    End Class

End Namespace
