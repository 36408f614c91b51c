''' <summary>
''' Holds the data for one port: a name, an integer index, connection size, maximum pressure and
''' maximum flow kept as text, two flags, and an optional AutoCAD block reference for its name
''' shape. Each property reads or writes its backing field directly with no validation, and ToString
''' returns the name, so a Port shown as text displays as its name.
''' </summary>
Friend Class Port

    ''' <summary>
    ''' Stays Nothing until PortNameShape is assigned.
    ''' </summary>
    Dim mvarPortNameShape As Autodesk.AutoCAD.DatabaseServices.BlockReference
    ''' <summary>
    ''' Remains 0 until PortIndex is set, because the constructor assigns only the name.
    ''' </summary>
    Dim mvarIndex As Integer
    Dim mvarName As String
    ''' <summary>
    ''' These text fields start empty rather than Nothing, so reading them before assignment is safe
    ''' for string operations.
    ''' </summary>
    Dim mvarConnSize As String = String.Empty
    Dim mvarMaxPressure As String = String.Empty
    Dim mvarMaxFlow As String = String.Empty
    Dim mvarIsConnSizeVisible As Boolean = False
    Dim mvarRenamePortNameShape As Boolean = False

    Property PortNameShape() As Autodesk.AutoCAD.DatabaseServices.BlockReference
        Set(value As Autodesk.AutoCAD.DatabaseServices.BlockReference)
            mvarPortNameShape = value
        End Set

        Get
            Return mvarPortNameShape
        End Get
    End Property

    Property RenamePortNameShape() As Boolean
        Set(value As Boolean)
            mvarRenamePortNameShape = value
        End Set

        Get
            Return mvarRenamePortNameShape
        End Get
    End Property

    Property IsConnectionSizeVisible() As Boolean
        Set(value As Boolean)
            mvarIsConnSizeVisible = value
        End Set

        Get
            Return mvarIsConnSizeVisible
        End Get
    End Property

    Property MaxFlow() As String
        Set(value As String)
            mvarMaxFlow = value
        End Set

        Get
            Return mvarMaxFlow
        End Get
    End Property

    Property MaxPressure() As String
        Set(value As String)
            mvarMaxPressure = value
        End Set

        Get
            Return mvarMaxPressure
        End Get
    End Property

    Property ConnectionSize() As String
        Set(value As String)
            mvarConnSize = value
        End Set

        Get
            Return mvarConnSize
        End Get
    End Property

    Property PortName() As String
        Set(value As String)
            mvarName = value
        End Set

        Get
            Return mvarName
        End Get
    End Property

    Property PortIndex() As Integer
        Set(value As Integer)
            mvarIndex = value
        End Set

        Get
            Return mvarIndex
        End Get
    End Property

    Overrides Function ToString() As String
        ' Gives Nothing if New received Nothing.
        Return mvarName
    End Function


    Sub New(ByVal Name As String)
        mvarName = Name
    End Sub
End Class
