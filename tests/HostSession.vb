Imports System.IO
Imports Autodesk.AutoCAD.StandIn

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the add-in as the stand-in host does: a new drawing becomes the active document, and a
''' command reads its answers from the given lines. The output of the command line is returned.
''' </summary>
Public Module HostSession

    Public Function NewDrawing() As Document
        ' The test runner's synchronization context is taken off: in the host every command runs on one
        ' thread, while with the runner's the next test may run on another, and a window that an earlier
        ' test opened then waits for ever under Mono when it is shown or hidden.
        Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
        ' What an earlier test's dialog sent to the command line runs first, as it would when the
        ' application goes idle, in the drawing it was sent to.
        Dim Input As TextReader = HostIO.In, Output As TextWriter = HostIO.Out
        Run("")
        HostIO.In = Input
        HostIO.Out = Output
        Return Host.Open()
    End Function

    ''' <summary>
    ''' The settings of a user who has just installed the add-in: the user's settings file, which other
    ''' tests save, is removed, and the add-in writes the shipped one again when it next reads it; so is
    ''' the user's file of connection lines, whose shipped types are read in its place.
    ''' </summary>
    Public Sub ShippedSettings()
        File.Delete(New HyDrawCAD2021_Utility.CUtility().SettingsFile)
        File.Delete(New HyDrawCAD2021_Utility.CUtility().LocalSettingsPath & "\ConnectionLineProperty.xml")
    End Sub

    Public Function Run(ByVal command As String, ParamArray answers() As String) As String
        Dim output As New StringWriter()
        HostIO.In = New StringReader(String.Join(vbLf, answers) & vbLf)
        HostIO.Out = output
        Host.Run(command)
        Return output.ToString()
    End Function

End Module
