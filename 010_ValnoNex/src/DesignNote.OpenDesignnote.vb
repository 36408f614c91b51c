Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Partial Public Class DesignNote

    ''' <summary>
    ''' The command of the double-click macro that RegisterDCA and ChangeMacroCUI put in the menu: edits the
    ''' design note whose block was the implied selection when the editor last became quiescent.
    ''' </summary>
    <CommandMethod("OpenDesignnote")>
    Public Sub OpenDesignnote()
        If ImpliedSelection.ImpliedSelectedObjIDs.IsNull Then Exit Sub
        oDocument = Core.Application.DocumentManager.MdiActiveDocument
        Dim ent As BlockReference = TryCast(GetEntityFromHandle(ImpliedSelection.ImpliedSelectedObjIDs), BlockReference)
        If ent IsNot Nothing Then OpenAndEditDesignNote(ent)
    End Sub
End Class
