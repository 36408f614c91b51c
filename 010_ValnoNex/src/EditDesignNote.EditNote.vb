Imports RenneRo

''' <summary>
''' The design note form as the property palette (021) opens it: with its resource manager, for a
''' note alone.
''' </summary>
Partial Public Class EditDesignNote

    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        oResManager = oResourceManager
    End Sub

    Public Function EditNote(ByRef DesignNote As String) As Boolean
        Return EditNote(DesignNote, Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument, Cursor.Position)
    End Function

End Class
