Imports Autodesk.AutoCAD.Windows

Namespace Global.HyDrawCAD_SymbolEditor

    ''' <summary>
    ''' The symbol editor's palette, shown while a library symbol is open in the block editor (the
    ''' ribbon's layout handler loads it from the drawing's "AddEditType" record): the symbol, how it is
    ''' edited (clsRibbonMenu.EditModeType: 1 edit master, 2 add master, 3 edit symbol, 4 build
    ''' symbol), its library and the blocks nested in it. The ISO building blocks come with it when the
    ''' settings load them with the symbol editor (ISOElementLoadAtStartup).
    ''' </summary>
    Public Class HyDrawSymbolEditor

        Private Shared EditorPalette As PaletteSet
        Private Shared SymbolInfo As Label

        Public Shared Sub LoadSymbolEditor(ByVal BlockName As String, ByVal AddEditType As Integer, ByVal FilePath As String, ByVal blockCount As Integer)
            Dim oResManager As New RenneRo.ResManager
            If EditorPalette Is Nothing Then
                EditorPalette = New PaletteSet(oResManager.GetString("EditSymbol"))
                SymbolInfo = New Label
                SymbolInfo.Name = "LblSymbolInfo"
                EditorPalette.Add(oResManager.GetString("EditSymbol"), SymbolInfo)
            End If
            Dim EditModes As String() = {"", "EditMasterSymbol", "AddNewMasterSymbol", "EditSymbol", "BuildSymbol"}
            SymbolInfo.Text = oResManager.GetString("Symbol") & ": " & BlockName & vbLf &
                              oResManager.GetString(EditModes(If(AddEditType >= 1 AndAlso AddEditType <= 4, AddEditType, 0))) & vbLf &
                              oResManager.GetString("Library") & ": " & FilePath & vbLf &
                              oResManager.GetString("EditNestedSubsystem") & ": " & blockCount
            EditorPalette.Visible = True
            If HyDrawCAD2021_Utility.CUtility.ReadData(Nothing).ISOElementLoadAtStartup Then HyDrawCAD_ISOBuidingBlocks.VESTCommands.LoadISOBuildingBlocks()
        End Sub

        Public Shared Sub PalleteHide()
            If EditorPalette IsNot Nothing Then EditorPalette.Visible = False
            HyDrawCAD_ISOBuidingBlocks.VESTCommands.HideISOBuildingBlocks()
        End Sub

    End Class

End Namespace
