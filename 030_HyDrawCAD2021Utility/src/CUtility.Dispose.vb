Partial Public Class CUtility

    ''' <summary>
    ''' Lets go of the path configuration read from the settings files; the object is not used
    ''' after this.
    ''' </summary>
    Public Sub Dispose()
        PathConfiguration = Nothing
    End Sub

End Class
