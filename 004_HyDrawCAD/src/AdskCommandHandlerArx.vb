' Follows the same ribbon-to-command path as AdskCommandHandler. Here, though, the optional
' "Module|Command" prefix names an ObjectARX module loaded through DynamicLinker, and no implied
' selection is captured. A "CUSTOMLINE " menu item also stores its Id in
' CreateConnection.oConnectionName. The command string is sent unchanged after two cancel
' characters, so the CommandParameter must carry its own terminator.
Imports Autodesk.Windows
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Public Class AdskCommandHandlerArx
    Implements System.Windows.Input.ICommand

    Public Event CanExecuteChanged As EventHandler Implements System.Windows.Input.ICommand.CanExecuteChanged
    Private Declare Sub acedPostCommandPrompt Lib "accore.dll" ()

    Public Function CanExecute(ByVal parameter As Object) As Boolean Implements System.Windows.Input.ICommand.CanExecute
        Return True
    End Function

    Public Sub Execute(ByVal parameter As Object) Implements System.Windows.Input.ICommand.Execute
        Dim Command As String = String.Empty

        ' True only when the parameter is itself a RibbonMenuItem, because TryCast returns the same
        ' reference. A menu item is a RibbonButton too, so it is told apart first.
        If parameter Is TryCast(parameter, RibbonMenuItem) Then
            Dim ribmenu As RibbonMenuItem = TryCast(parameter, RibbonMenuItem)
            Command = ribmenu.CommandParameter.ToString()

            'For connection change mode alone
            If ribmenu.CommandParameter.ToString().ToUpperInvariant() = "CUSTOMLINE " Then
                HyDrawCAD_Connections.CreateConnection.oConnectionName = ribmenu.Id
            End If
        ElseIf parameter Is TryCast(parameter, RibbonButton) Then
            Dim RibbonButton As RibbonButton = TryCast(parameter, RibbonButton)
            Command = RibbonButton.CommandParameter.ToString()
        ElseIf parameter Is TryCast(parameter, RibbonMenuButton) Then
            Dim menuButton As RibbonMenuButton = TryCast(parameter, RibbonMenuButton)
            Command = menuButton.CommandParameter.ToString()
        Else
            Command = parameter.CommandParameter.ToString()
        End If

        Dim AssemblyName As String = String.Empty
        Dim CurrentCommand As String = String.Empty
        Dim IsLoadAssembly As Boolean = False
        ' Without "|" the whole parameter becomes the command. "Mod.arx|CMD" loads Mod.arx and
        ' runs "CMD".
        Dim Idx As Integer = Command.ToString.IndexOf("|")
        If Idx.CompareTo(-1) <> 0 Then
            Dim CommandArr As String() = Command.ToString.Split("|")
            AssemblyName = CommandArr(0)
            CurrentCommand = CommandArr(1)
            IsLoadAssembly = True
        Else
            CurrentCommand = Command
        End If
        If IsLoadAssembly Then
            LoadAssembly(AssemblyName)
        End If

        ' There is no Trim and no vbCr, so a trailing space in the parameter acts as Enter at the
        ' command line. This call activates the document and echoes the command.
        Application.DocumentManager.MdiActiveDocument.SendStringToExecute(Chr(3) & Chr(3) & CurrentCommand, True, False, True)
    End Sub

    Private Shared Sub LoadAssembly(ByRef AssemblyName As String)
        Try
            Dim strHelpPath As String = My.Application.Info.DirectoryPath & "\"
            ' LoadModule runs with print False and asCmd True. Any exception is swallowed, and
            ' Execute still sends the command afterwards.
            If Not Autodesk.AutoCAD.Runtime.SystemObjects.DynamicLinker.IsModuleLoaded(strHelpPath & AssemblyName) Then
                Autodesk.AutoCAD.Runtime.SystemObjects.DynamicLinker.LoadModule(strHelpPath & AssemblyName, False, True)
                acedPostCommandPrompt()
            End If
        Catch ex As System.Exception

        End Try

    End Sub
End Class
