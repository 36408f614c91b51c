''' <summary>
''' One property of a component, port, connection, envelope or accessory, as a property grid
''' shows it: the internal name it is stored and looked up under, the name shown to the user, its
''' value and how it may be edited.
''' </summary>
Public Class PropertySpec

    ''' <summary>
    ''' The PropertyDataType IDs of the data base tables.
    ''' </summary>
    Public Enum EnumDataType
        Text = 1
        Numerical = 2
        IntegerNumerical = 3
        YesNo = 4
        ''' <summary>A value picked from a list of values.</summary>
        List = 5
        ''' <summary>A value picked from the pipe and tube data.</summary>
        PTPipeDataExt = 6
    End Enum

    Private mvarValue As Object = String.Empty

    ''' <summary>
    ''' The set or symbol that this spec was last put in; it is told of value changes.
    ''' </summary>
    Friend Owner As ISpecOwner

    Public Sub New()
    End Sub

    Public Sub New(ByVal InternalName As String, ByVal Name As String)
        Me.InternalName = InternalName
        Me.Name = Name
    End Sub

    Public Sub New(ByVal InternalName As String, ByVal Name As String, ByVal Value As String)
        Me.New(InternalName, Name)
        mvarValue = Value
    End Sub

    Public Property InternalName As String = String.Empty
    Public Property Name As String = String.Empty
    Public Property Datatype As EnumDataType = EnumDataType.Text
    Public Property UnitCategory As Integer
    Public Property SortKey As Integer
    Public Property Displayable As Boolean
    Public Property Visible As Boolean
    Public Property DesignProperty As Boolean
    Public Property InitalValue As String = String.Empty
    Public Property ShowList As Boolean
    Public Property SelectionList As String()
    Public Property ValueFromMasterList As Boolean
    Public Property IsReadonly As Boolean

    ''' <summary>
    ''' The value as the type it holds (text, or a Boolean flag as its callers test it). Setting a
    ''' value of different text tells the owning set, which passes the change on to the object
    ''' and its system as an event. Setting the same value again raises nothing.
    ''' </summary>
    Public Property Value As Object
        Get
            Return mvarValue
        End Get
        Set(ByVal value As Object)
            Dim OldValue As Object = mvarValue
            mvarValue = value
            If CStr(OldValue) <> CStr(value) AndAlso Owner IsNot Nothing Then
                Owner.OnSpecValueChanged(Me, OldValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' What a list of properties (024's purge and refresh lists) shows for the property: its name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function

End Class

''' <summary>
''' What holds a PropertySpec and hears of its value changes.
''' </summary>
Friend Interface ISpecOwner
    Sub OnSpecValueChanged(ByVal Prop As PropertySpec, ByVal OldValue As String)
End Interface
