Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows

''' <summary>
''' The property palette: the PropertyManager control in a palette set. The PropertyManager command
''' (which 004 starts when a drawing opens) shows it; once open, it shows the symbol that the common
''' commands ask for (GartaLix.HyDrawPropertyManager.ShowSymbolProperty) and hides when another
''' palette opens (GartaLix.HyDrawPropertyManager.PalleteHide).
''' </summary>
Public Class PropertyPaletteClass

    Private Shared PropertyPalette As PaletteSet
    Private Shared Manager As PropertyManager

    <CommandMethod("PropertyManager")>
    Public Sub ShowPropertyManager()
        If PropertyPalette Is Nothing Then
            Dim oResManager As New RenneRo.ResManager
            PropertyManager.SetResourceManager(oResManager)
            Manager = New PropertyManager
            PropertyPalette = New PaletteSet(oResManager.GetString("HyDrawPropertyManager"))
            PropertyPalette.Add(oResManager.GetString("HyDrawPropertyManager"), Manager)
            AddHandler HyDrawPropertyManager.SymbolPropertyShown, AddressOf ShowSymbolProperty
            AddHandler HyDrawPropertyManager.PaletteHidden, Sub() PropertyPalette.Visible = False
        End If
        PropertyPalette.Visible = True
        Manager.ShowPropertyMngr()
    End Sub

    Private Shared Sub ShowSymbolProperty(ByVal SymbolID As ObjectId)
        PropertyPalette.Visible = True
        Manager.RefreshPropertyManager(SymbolID, True)
    End Sub

End Class
