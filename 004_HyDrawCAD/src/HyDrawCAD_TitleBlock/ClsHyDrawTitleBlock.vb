Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD2021_Utility

Namespace Global.HyDrawCAD_TitleBlock

    ''' <summary>
    ''' The drawing's title block (InsertTitleBlock, EditTitleBlock). The drawing templates of the
    ''' settings (ConfigTitle) name a template file for each sheet size, "size@file;size@file", kept in
    ''' the folder TitleBlockPath: TitleInchSize for inch drawings, TitleMMSize for the others. A
    ''' template's model space holds the border and the title block, block references named
    ''' TitleBoderName and TitleBlockName; the title block's attributes hold the drawing's title
    ''' information.
    ''' </summary>
    Public Class ClsHyDrawTitleBlock

        Private oResManager As New RenneRo.ResManager

        Public Sub ClsInsertTitleBlock()
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            If Not CheckLicense(acDoc) Then Exit Sub
            InsertTitleBlock(acDoc)
        End Sub

        Public Sub ClsEditTitleBlock()
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            If Not CheckLicense(acDoc) Then Exit Sub
            EditTitleBlock(acDoc)
        End Sub

        ''' <summary>
        ''' Asks for the sheet size, puts the template of that size in model space (in place of a title
        ''' block and border already there) and asks for the title block's values.
        ''' </summary>
        Public Function InsertTitleBlock(ByVal acDoc As Document) As Boolean
            Dim oSettings As Settings = CUtility.ReadData(acDoc)
            Dim Templates As Dictionary(Of String, String) = GetTemplates(oSettings)
            If Templates.Count = 0 Then
                acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("TitleBlockIsNotAssignedFor") & " " & oResManager.GetString("SheetSize"))
                Return False
            End If
            Dim oOptions As New PromptKeywordOptions(vbLf & oResManager.GetString("SelectTitleBlockSize"))
            For Each Size As String In Templates.Keys
                oOptions.Keywords.Add(Size)
            Next
            oOptions.Keywords.Default = Templates.Keys.First
            Dim oResult As PromptResult = acDoc.Editor.GetKeywords(oOptions)
            If oResult.Status <> PromptStatus.OK Then Return False
            Dim TemplateFile As String = oSettings.TitleBlockPath & "\" & Templates(oResult.StringResult)
            If Not IO.File.Exists(TemplateFile) Then
                acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("TemplateDoesnotExistInTheLibrary") & ": " & TemplateFile)
                Return False
            End If
            Using oTemplate As New Database(False, True)
                oTemplate.ReadDwgFile(TemplateFile, IO.FileShare.Read, True, "")
                Using acTrans As Transaction = acDoc.TransactionManager.StartTransaction()
                    For Each BlockID As ObjectId In FindBlocks(acTrans, acDoc.Database, oSettings.TitleBlockName, oSettings.TitleBoderName)
                        acTrans.GetObject(BlockID, OpenMode.ForWrite).Erase()
                    Next
                    acTrans.Commit()
                End Using
                acDoc.Database.Insert(Matrix3d.Identity, oTemplate, False)
            End Using
            Return EditTitleBlock(acDoc)
        End Function

        ''' <summary>
        ''' Asks for each value of the title block in model space, its attribute's prompt and present
        ''' value shown; an empty answer keeps the value, a cancel keeps them all.
        ''' </summary>
        Public Function EditTitleBlock(ByVal acDoc As Document) As Boolean
            Dim oSettings As Settings = CUtility.ReadData(acDoc)
            Using acTrans As Transaction = acDoc.TransactionManager.StartTransaction()
                Dim BlockIDs As List(Of ObjectId) = FindBlocks(acTrans, acDoc.Database, oSettings.TitleBlockName)
                If BlockIDs.Count = 0 Then
                    acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("ThereIsNoHydrawTitleBlockInTheDrawing"))
                    Return False
                End If
                Dim oTitleBlock As BlockReference = acTrans.GetObject(BlockIDs(0), OpenMode.ForRead)
                Dim Prompts As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                For Each EntityID As ObjectId In CType(acTrans.GetObject(oTitleBlock.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                    Dim oAttDef As AttributeDefinition = TryCast(acTrans.GetObject(EntityID, OpenMode.ForRead), AttributeDefinition)
                    If oAttDef IsNot Nothing AndAlso oAttDef.Prompt <> "" Then Prompts(oAttDef.Tag) = oAttDef.Prompt
                Next
                acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("TitleBlockInformation"))
                For Each AttributeID As ObjectId In oTitleBlock.AttributeCollection
                    Dim oAttribute As AttributeReference = acTrans.GetObject(AttributeID, OpenMode.ForWrite)
                    Dim oOptions As New PromptStringOptions(vbLf & If(Prompts.ContainsKey(oAttribute.Tag), Prompts(oAttribute.Tag), oAttribute.Tag))
                    oOptions.AllowSpaces = True
                    oOptions.DefaultValue = oAttribute.TextString
                    oOptions.UseDefaultValue = True
                    Dim oResult As PromptResult = acDoc.Editor.GetString(oOptions)
                    If oResult.Status <> PromptStatus.OK Then Return False
                    oAttribute.TextString = oResult.StringResult
                Next
                acTrans.Commit()
            End Using
            Return True
        End Function

        ''' <summary>
        ''' Sheet size and template file of each size that has a file, for the drawing's unit.
        ''' </summary>
        Private Function GetTemplates(ByVal oSettings As Settings) As Dictionary(Of String, String)
            Dim Templates As New Dictionary(Of String, String)
            Dim strSizes As String = If(oSettings.DrawingUnit = Settings.EnumUnitType.kImperial, oSettings.TitleInchSize, oSettings.TitleMMSize)
            If strSizes Is Nothing Then Return Templates
            For Each strSize As String In strSizes.Split(";"c)
                Dim Values As String() = strSize.Split("@"c)
                If Values.Length = 2 AndAlso Values(1).Trim <> "" Then Templates(Values(0)) = Values(1)
            Next
            Return Templates
        End Function

        Private Function FindBlocks(ByVal acTrans As Transaction, ByVal acDb As Database, ByVal ParamArray Names As String()) As List(Of ObjectId)
            Dim BlockIDs As New List(Of ObjectId)
            Dim oBlockTable As BlockTable = acTrans.GetObject(acDb.BlockTableId, OpenMode.ForRead)
            For Each EntityID As ObjectId In CType(acTrans.GetObject(oBlockTable(BlockTableRecord.ModelSpace), OpenMode.ForRead), BlockTableRecord)
                Dim oBlock As BlockReference = TryCast(acTrans.GetObject(EntityID, OpenMode.ForRead), BlockReference)
                If oBlock IsNot Nothing AndAlso Names.Contains(oBlock.Name, StringComparer.OrdinalIgnoreCase) Then BlockIDs.Add(EntityID)
            Next
            Return BlockIDs
        End Function

    End Class

End Namespace
