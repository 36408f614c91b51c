''' <summary>
''' A property set: PropertySpecs in the order they were added, looked up by position or by
''' internal name (case ignored).
''' </summary>
Public Class Properties
    Implements IEnumerable
    Implements ISpecOwner

    Private mvarList As New List(Of PropertySpec)

    ''' <summary>
    ''' The object that owns this set and hears of its value changes, and the kind of set it is
    ''' there (model, design or internal data).
    ''' </summary>
    Friend Owner As IPropertyOwner
    Friend Kind As PropertySetKind

    ''' <summary>
    ''' Adds the spec at the end. A spec whose internal name is already in the set takes the old
    ''' one's place.
    ''' </summary>
    Public Sub AddProperty(ByVal Prop As PropertySpec)
        Dim index As Integer = IndexOf(Prop.InternalName)
        If index >= 0 Then
            mvarList(index) = Prop
        Else
            mvarList.Add(Prop)
        End If
        Prop.Owner = Me
    End Sub

    Public Sub RemoveProperty(ByVal InternalName As String)
        Dim index As Integer = IndexOf(InternalName)
        If index >= 0 Then mvarList.RemoveAt(index)
    End Sub

    Public Sub Clear()
        mvarList.Clear()
    End Sub

    Public ReadOnly Property PropertyExists(ByVal InternalName As String) As Boolean
        Get
            Return IndexOf(InternalName) >= 0
        End Get
    End Property

    Public Function GetPropertyByInternalName(ByVal InternalName As String) As PropertySpec
        Dim index As Integer = IndexOf(InternalName)
        If index < 0 Then Return Nothing
        Return mvarList(index)
    End Function

    ''' <summary>
    ''' The first spec whose display name is this (case ignored), or Nothing.
    ''' </summary>
    Public Function GetPropertyByName(ByVal Name As String) As PropertySpec
        Return mvarList.Find(Function(p) String.Equals(p.Name, Name, StringComparison.OrdinalIgnoreCase))
    End Function

    Public ReadOnly Property PropertyCount As Integer
        Get
            Return mvarList.Count
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return mvarList.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As PropertySpec
        Get
            Return mvarList(Index)
        End Get
    End Property

    ''' <summary>
    ''' Nothing when no spec has this internal name.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal InternalName As String) As PropertySpec
        Get
            Return GetPropertyByInternalName(InternalName)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mvarList.GetEnumerator()
    End Function

    Private Function IndexOf(ByVal InternalName As String) As Integer
        Return mvarList.FindIndex(Function(p) String.Equals(p.InternalName, InternalName, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' Copies the specs themselves (not clones) into a new set of type T, so that a set read from
    ''' the data base can be held as the ModelData, DesignData or InternalProps of an object.
    ''' </summary>
    Friend Function AsSet(Of T As {Properties, New})() As T
        If TypeOf Me Is T Then Return CType(Me, T)
        Dim NewSet As New T
        For Each p As PropertySpec In mvarList
            NewSet.AddProperty(p)
        Next
        Return NewSet
    End Function

    Private Sub OnSpecValueChanged(ByVal Prop As PropertySpec, ByVal OldValue As String) Implements ISpecOwner.OnSpecValueChanged
        If Owner IsNot Nothing Then Owner.OnPropertyChanged(Me, Prop, OldValue)
    End Sub

End Class

''' <summary>
''' Which set of an object a changed property belongs to.
''' </summary>
Friend Enum PropertySetKind
    ModelData
    DesignData
    InternalProperties
End Enum

''' <summary>
''' An object that owns property sets and passes their value changes on.
''' </summary>
Friend Interface IPropertyOwner
    Sub OnPropertyChanged(ByVal PropSet As Properties, ByVal Prop As PropertySpec, ByVal OldValue As String)
End Interface
