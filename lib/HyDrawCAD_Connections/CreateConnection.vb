''' <summary>
''' Drawing a connection line of a chosen kind.
''' </summary>
Public Class CreateConnection

    ''' <summary>
    ''' The kind of connection line that the next line is drawn as, set by the ribbon's custom
    ''' line menu before it starts the command.
    ''' </summary>
    Public Shared oConnectionName As String = String.Empty

End Class
