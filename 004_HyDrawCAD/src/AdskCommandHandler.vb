' Turns a ribbon control click into an AutoCAD command. Execute reads the control's
' CommandParameter. When the parameter has the form "Assembly|Command", LoadAssembly first loads
' that .NET assembly from the application directory. With PICKFIRST on, the current implied
' selection is stored in ImpliedSelectedObjIDs and cleared from the editor. The command is then
' sent to the active document after two cancel characters.
Imports Autodesk.Windows
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput

Public Class AdskCommandHandler
    Implements System.Windows.Input.ICommand

    Public Event CanExecuteChanged As EventHandler Implements System.Windows.Input.ICommand.CanExecuteChanged
    Private Declare Sub acedPostCommandPrompt Lib "accore.dll" ()

    ''' <summary>
    ''' Always True, so the bound ribbon control stays enabled.
    ''' </summary>
    Public Function CanExecute(ByVal parameter As Object) As Boolean Implements System.Windows.Input.ICommand.CanExecute
        Return True
    End Function

    Public Sub Execute(ByVal parameter As Object) Implements System.Windows.Input.ICommand.Execute
        Dim Command As String = String.Empty
        ' Every branch reads CommandParameter; the last one uses late binding for any other
        ' object.
        If ((parameter Is TryCast(parameter, RibbonButton))) Then
            Dim RibbonButton As RibbonButton = TryCast(parameter, RibbonButton)
            Command = RibbonButton.CommandParameter.ToString()
        ElseIf (parameter Is TryCast(parameter, RibbonMenuItem)) Then
            Dim menu As RibbonMenuItem = TryCast(parameter, RibbonMenuItem)
            Command = menu.CommandParameter.ToString()
        ElseIf (parameter Is TryCast(parameter, RibbonMenuButton)) Then
            Dim ribmenuButton As RibbonMenuButton = TryCast(parameter, RibbonMenuButton)
            Command = ribmenuButton.CommandParameter.ToString()
        Else
            Command = parameter.CommandParameter.ToString()
        End If
        Dim AssemblyName As String = String.Empty
        Dim CurrentCommand As String = String.Empty
        Dim IsLoadAssembly As Boolean = False
        ' "Tools.dll|MYCMD" gives AssemblyName "Tools.dll" and CurrentCommand "MYCMD". Text after
        ' a second "|" is ignored.
        Dim Idx As Integer = Command.IndexOf("|")
        If (Idx.CompareTo(-1) <> 0) Then
            Dim CommandArr As String() = Command.Split("|")
            AssemblyName = CommandArr(0)
            CurrentCommand = CommandArr(1)
            IsLoadAssembly = True
        Else
            CurrentCommand = Command
        End If
        If (IsLoadAssembly) Then
            LoadAssembly(AssemblyName)
        End If
        ' This is reset first so an earlier click's selection is not reused. It stays Nothing when
        ' PICKFIRST is off, nothing is selected, or SelectImplied throws.
        ImpliedSelectedObjIDs = Nothing
        'Capture implied selected objects
        If (Application.GetSystemVariable("PICKFIRST") = 1) Then
            Try
                Dim selResult As PromptSelectionResult = Application.DocumentManager.MdiActiveDocument.Editor.SelectImplied()
                If (selResult.Status = PromptStatus.OK) Then
                    ImpliedSelectedObjIDs = selResult.Value.GetObjectIds()
                    Dim noIds As Autodesk.AutoCAD.DatabaseServices.ObjectId() = Nothing
                    Application.DocumentManager.MdiActiveDocument.Editor.SetImpliedSelection(noIds)
                End If
            Catch
            End Try
        End If
        ' The two Ctrl+C characters cancel any running command, and the carriage return submits
        ' the trimmed command. The document is not activated and the command is echoed.
        Application.DocumentManager.MdiActiveDocument.SendStringToExecute(Chr(3) & Chr(3) & CurrentCommand.Trim & vbCr, False, False, True)
    End Sub

    Private Shared Function GetRGB(ByRef RGBVal As Integer, ByRef Num As Short) As Integer
        If Num > 0 And Num < 4 And RGBVal > -1 And RGBVal < 16777216 Then
            ' And binds looser than \, so this shifts byte Num down and masks it. For 1193046
            ' (&H123456) with Num 2: 1193046 \ 256 = 4660, And 255 = 52. Values of 16777216 or
            ' more lose that amount on each recursion.
            Return RGBVal \ Math.Pow(256, Num - 1) And 255
        Else
            Return GetRGB(RGBVal - 16777216, Num)
        End If
    End Function
    Private Shared Sub LoadAssembly(ByRef AssemblyName As String)
        ' An assembly that is already loaded is skipped; otherwise it is loaded and
        ' acedPostCommandPrompt redisplays the prompt.
        Dim strHelpPath As String = My.Application.Info.DirectoryPath & "\"
        If ExtensionLoader.IsLoaded(strHelpPath & AssemblyName) = False Then
            ExtensionLoader.Load(strHelpPath & AssemblyName)
            acedPostCommandPrompt()
        End If
    End Sub

End Class
