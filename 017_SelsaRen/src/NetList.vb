''' <summary>
''' The nets of a drawing as CNetList builds or reads them: a list of NetList in scan order,
''' reached by position (from 0) or by net name (any case; Nothing when no net has it).
''' </summary>
Public Class NetLists
    Implements IEnumerable

    Private mvarNets As New List(Of NetList)

    Default Public Property Item(ByVal Index As Integer) As NetList
        Get
            Return mvarNets(Index)
        End Get
        Set(ByVal value As NetList)
            mvarNets(Index) = value
        End Set
    End Property

    Default Public ReadOnly Property Item(ByVal NetName As String) As NetList
        Get
            Return mvarNets.Find(Function(n) String.Equals(n.NetName, NetName, StringComparison.OrdinalIgnoreCase))
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return mvarNets.Count
        End Get
    End Property

    Public ReadOnly Property NetCount() As Integer
        Get
            Return mvarNets.Count
        End Get
    End Property

    ''' <summary>
    ''' Adds an empty net; OldName is the name the drawing held for it before.
    ''' </summary>
    Public Function AddNewNet(ByVal NetName As String, ByVal OldName As String) As NetList
        Dim oNet As New NetList
        oNet.NetName = NetName
        oNet.OldName = OldName
        mvarNets.Add(oNet)
        Return oNet
    End Function

    Public Sub RemoveAt(ByVal Index As Integer)
        mvarNets.RemoveAt(Index)
    End Sub

    ''' <summary>
    ''' Gives each new net the name that its lines or ports held before, so that a recreated list
    ''' keeps the names the user gave; a name that another net already has is not taken twice.
    ''' </summary>
    Public Sub UpdateNetNameWithOldName()
        For Each oNet As NetList In mvarNets
            If oNet.OldName <> String.Empty AndAlso Item(oNet.OldName) Is Nothing Then oNet.NetName = oNet.OldName
        Next
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mvarNets.GetEnumerator()
    End Function
End Class

''' <summary>
''' One net: its connection lines and the symbol ports they reach, its name, pressure and unit.
''' </summary>
Public Class NetList
    Implements IEnumerable

    Private mvarElements As New List(Of NetElement)

    Public Property NetName As String = String.Empty
    Public Property OldName As String = String.Empty
    Public Property NetPressure As String
    Public Property NetUnit As String
    Public Property ErrorInNet As Boolean

    Default Public ReadOnly Property Item(ByVal Index As Integer) As NetElement
        Get
            Return mvarElements(Index)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return mvarElements.Count
        End Get
    End Property

    Public ReadOnly Property ElementCount() As Integer
        Get
            Return mvarElements.Count
        End Get
    End Property

    Public Sub AddElement(ByVal Element As NetElement)
        mvarElements.Add(Element)
    End Sub

    Public Sub AddElementAt(ByVal Index As Integer, ByVal Element As NetElement)
        mvarElements.Insert(Index, Element)
    End Sub

    ''' <summary>
    ''' The ports of the net as the list shows them: "DisplayID-PortName" of each element that has
    ''' a port name, in element order, joined by ", " (e.g. "V1-A, P1-P").
    ''' </summary>
    Public ReadOnly Property NetListString() As String
        Get
            Return String.Join(", ", mvarElements.Where(Function(e) e.PortName <> "").Select(Function(e) e.DisplayID & "-" & e.PortName))
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mvarElements.GetEnumerator()
    End Function
End Class

''' <summary>
''' A member of a net: a connection line (IsConnectorElement) or one port of a symbol.
''' </summary>
Public Class NetElement
    Private mvarDisplayID As String

    Public Property ItemID As String = String.Empty
    ''' <summary>
    ''' The handle value of the port block in the symbol's definition.
    ''' </summary>
    Public Property PortID As Long
    Public Property PortName As String = String.Empty
    Public Property PortInternalName As String = String.Empty
    Public Property ObjectID As ObjectId
    ''' <summary>
    ''' The handle of the symbol or line (hexadecimal text).
    ''' </summary>
    Public Property ComponentHandle As String = String.Empty
    Public Property IsConnectorElement As Boolean
    Public Property ComponentType As String = String.Empty
    Public Property ComponentTypeGroup As String = String.Empty
    Public Property ShapeName As String = String.Empty

    ''' <summary>
    ''' The ID shown in the net list: the item ID, or "insert&amp;cover" for a slip-in cartridge.
    ''' </summary>
    Public Property DisplayID As String
        Get
            Return If(mvarDisplayID, ItemID)
        End Get
        Set(ByVal value As String)
            mvarDisplayID = value
        End Set
    End Property

    ''' <summary>
    ''' A slip-in cartridge insert or cover, by its component type group.
    ''' </summary>
    Public ReadOnly Property IsSlipInCartridgeSymbol As Boolean
        Get
            Return ComponentTypeGroup.Contains("Insert") OrElse ComponentTypeGroup.Contains("Cover")
        End Get
    End Property
End Class

''' <summary>
''' Why a net list cannot be made: the message for the user and the kind of fault.
''' </summary>
Public Class CreateNetException
    Inherits System.Exception

    Public ReadOnly Property ErrorID As CNetList.NetListErrorID

    Public Sub New(ByVal Message As String, ByVal ErrorID As CNetList.NetListErrorID)
        MyBase.New(Message)
        Me.ErrorID = ErrorID
    End Sub
End Class
