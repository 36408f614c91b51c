''' <summary>
''' Holds the port ID, flow, connection type and net name for one net connection.
''' </summary>
Structure NetInfo
    Public PortID As String
    Public Flow As Double
    Public ConnType As String
    Public NetName As String
End Structure
