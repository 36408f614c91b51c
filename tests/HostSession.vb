Imports System.IO
Imports Autodesk.AutoCAD.StandIn

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the add-in as the stand-in host does: a new drawing becomes the active document, and a
''' command reads its answers from the given lines. The output of the command line is returned.
''' </summary>
Public Module HostSession

    Public Function NewDrawing() As Document
        Return Host.Open()
    End Function

    Public Function Run(ByVal command As String, ParamArray answers() As String) As String
        Dim output As New StringWriter()
        HostIO.In = New StringReader(String.Join(vbLf, answers) & vbLf)
        HostIO.Out = output
        Host.Run(command)
        Return output.ToString()
    End Function

End Module
