Imports Autodesk.AutoCAD.ApplicationServices

''' <summary>
''' The add-in's handlers of AutoCAD's events, made once the ribbon is set up. Objects picked in a
''' drawing (its pickfirst set) are kept in ImpliedSelectedObjIDs, so that a command started from a
''' menu or from the double-click macro (HyDrawEditDialog) works on them; a command clears it when
''' it has used them. The add-in's right-click menus are added to AutoCAD's.
''' </summary>
Public Class HyDrawEventHandler
    Private oContextMenu As New HyDrawContextMenu

    Public Sub New()
        For Each oDocument As Document In Application.DocumentManager
            AddHandler oDocument.ImpliedSelectionChanged, AddressOf ImpliedSelectionChanged
        Next
        AddHandler Application.DocumentManager.DocumentCreated, AddressOf DocumentCreated

        oContextMenu.AttachBlkContextMenu()
        oContextMenu.AttachStackContextMenu()
        oContextMenu.AttachJumpingReferenceContextMenu()
        oContextMenu.AttachConnContextMenu()
        oContextMenu.AttachAutoUpdatePartListContextMenu()
    End Sub

    Private Sub DocumentCreated(ByVal sender As Object, ByVal e As DocumentCollectionEventArgs)
        AddHandler e.Document.ImpliedSelectionChanged, AddressOf ImpliedSelectionChanged
    End Sub

    ''' <summary>
    ''' An emptied pickfirst set leaves the kept objects as they are: the double-click macro cancels
    ''' (^C^C) before its command reads them.
    ''' </summary>
    Private Sub ImpliedSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim oDocument As Document = CType(sender, Document)
        Dim oResult As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = oDocument.Editor.SelectImplied()
        If oResult.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            ImpliedSelectedObjIDs = oResult.Value.GetObjectIds()
        End If
    End Sub
End Class
