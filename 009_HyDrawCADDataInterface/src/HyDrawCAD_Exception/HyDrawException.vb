Namespace Global.HyDrawCAD_Exception

    ''' <summary>
    ''' Reports the errors of the data services to the user.
    ''' </summary>
    Public Class HyDrawException
        Private Const MsgCaption As String = "HyDraw CAD"

        ''' <summary>
        ''' A service that cannot be reached gets the connection message; any other error shows its
        ''' own text, with the exception's type when ShowDetails is True.
        ''' </summary>
        Public Sub ProcessServiceException(ByVal Ex As Exception, ByVal ShowDetails As Boolean)
            Dim oResManager As New RenneRo.ResManager
            Dim Message As String
            If TypeOf Ex Is System.ServiceModel.EndpointNotFoundException OrElse TypeOf Ex Is System.TimeoutException Then
                Message = oResManager.GetString("FollowingErrorOccurredWhileConnectingToTheServer") & vbNewLine & Ex.Message & vbNewLine & oResManager.GetString("TheFluidpowertoolsComServerMayBeDownAndOrUndergoingMaintenanceIfYouStillCannotConnectToTheFluidpowertoolsComServerPleaseContact")
            ElseIf ShowDetails Then
                Message = Ex.GetType().Name & ": " & Ex.Message
            Else
                Message = Ex.Message
            End If
            MsgBox(Message, MsgBoxStyle.Exclamation, MsgCaption)
        End Sub

        Public Sub ProcessServiceExceptioneFAST(ByVal Ex As Exception, ByVal ShowDetails As Boolean)
            ProcessServiceException(Ex, ShowDetails)
        End Sub

        ''' <summary>
        ''' Shows the product's name and version.
        ''' </summary>
        Public Sub ShowHyDrawInformation()
            Dim oAssembly As Reflection.AssemblyName = Reflection.Assembly.GetExecutingAssembly().GetName()
            MsgBox(MsgCaption & " " & oAssembly.Version.ToString(), MsgBoxStyle.Information, MsgCaption)
        End Sub
    End Class
End Namespace
