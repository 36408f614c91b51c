''' <summary>
''' The display properties of a symbol, looked up by position or internal name (case ignored).
''' </summary>
Public Class DisplayProperties
    Implements IEnumerable

    Private mvarList As New List(Of DisplayPropertySpec)
    Friend Owner As Symbol

    ''' <summary>
    ''' A spec whose internal name is already there takes the old one's place.
    ''' </summary>
    Public Sub Add(ByVal Prop As DisplayPropertySpec)
        Dim index As Integer = IndexOf(Prop.InternalName)
        If index >= 0 Then
            mvarList(index) = Prop
        Else
            mvarList.Add(Prop)
        End If
        Prop.Owner = Me
    End Sub

    Public Sub Add(ByVal InternalName As String, ByVal DispalyName As String, ByVal Visible As DisplayState)
        Add(New DisplayPropertySpec(InternalName, DispalyName, Visible = DisplayState.Visible))
    End Sub

    Public Sub Clear()
        mvarList.Clear()
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return mvarList.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As DisplayPropertySpec
        Get
            Return mvarList(Index)
        End Get
    End Property

    ''' <summary>
    ''' Nothing when no display property has this internal name.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal InternalName As String) As DisplayPropertySpec
        Get
            Dim index As Integer = IndexOf(InternalName)
            If index < 0 Then Return Nothing
            Return mvarList(index)
        End Get
    End Property

    ''' <summary>
    ''' True only when the property is there and Visible.
    ''' </summary>
    Public Function PropertyVisible(ByVal InternalName As String) As Boolean
        Dim Prop As DisplayPropertySpec = Item(InternalName)
        Return Prop IsNot Nothing AndAlso Prop.Visible = DisplayState.Visible
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mvarList.GetEnumerator()
    End Function

    Private Function IndexOf(ByVal InternalName As String) As Integer
        Return mvarList.FindIndex(Function(p) String.Equals(p.InternalName, InternalName, StringComparison.OrdinalIgnoreCase))
    End Function

    Friend Sub OnDisplayStateChanged(ByVal Prop As DisplayPropertySpec)
        If Owner IsNot Nothing Then Owner.OnDisplayStateChanged(Prop)
    End Sub

End Class
