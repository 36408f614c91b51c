''' <summary>
''' What 004's HyDrawSchematicCheck command starts: the schematic check window, shown modeless
''' beside the drawing; its Check button checks the active drawing.
''' </summary>
Public Class ClsSchematicsCheck

    Public Sub ClsHyDrawSchematicsCheck()
        SchematicCheck.FillResourceManger(New RenneRo.ResManager)
        Dim oSchematicCheck As SchematicCheck = SchematicCheck.GetInstance()
        ' No second window opens while one is open.
        If oSchematicCheck Is Nothing Then Exit Sub
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(oSchematicCheck)
    End Sub

End Class
