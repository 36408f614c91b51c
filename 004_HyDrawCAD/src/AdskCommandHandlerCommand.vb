' Dispatches a ribbon click on the clicked control's id, read by late binding. Only "About" is
' matched, which calls ShowAbout; any other id does nothing.
Imports Autodesk.Windows
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core

Public Class AdskCommandHandlerCommand
    Implements System.Windows.Input.ICommand

    Public Event CanExecuteChanged As EventHandler Implements System.Windows.Input.ICommand.CanExecuteChanged
    Private Declare Sub acedPostCommandPrompt Lib "accore.dll" ()

    Public Function CanExecute(ByVal parameter As Object) As Boolean Implements System.Windows.Input.ICommand.CanExecute
        Return True
    End Function
    Public Sub Execute(ByVal parameter As Object) Implements System.Windows.Input.ICommand.Execute
        ' Late-bound, so a parameter with no id member throws at run time.
        Dim Id As String = CStr(parameter.id)
        Select Case Id
            Case "About"
                ShowAbout()
        End Select
    End Sub
    Private Sub ShowAbout()
    End Sub
End Class
