''' <summary>
''' The drawing side of an object: the handle of its entity (ShapeID), the properties kept on the
''' symbol itself and its display properties.
''' </summary>
Public Class Symbol
    Implements ISpecOwner

    ''' <summary>
    ''' Each spec is kept in its own field so that OnSpecValueChanged can tell by reference which of
    ''' them changed.
    ''' </summary>
    Private mvarItemID As PropertySpec
    Private mvarAssemblyID As PropertySpec
    Private mvarBalloonType As PropertySpec
    Private mvarSymbolType As PropertySpec
    Private mvarPhysicalConnection As PropertySpec
    ''' <summary>
    ''' The display properties are tied to this symbol from the start, as the DisplayProperties
    ''' setter does for a replacement set.
    ''' </summary>
    Private mvarDisplayProperties As New DisplayProperties With {.Owner = Me}
    ''' <summary>
    ''' The symbol reaches its system only through Owner.System. Until the owner is added to a
    ''' system, no change here raises an event.
    ''' </summary>
    Friend Owner As ComponentBase

    ''' <summary>
    ''' The entity's handle, Handle.Value as text; the object's ID in its system.
    ''' </summary>
    Public Property ShapeID As String = String.Empty
    ''' <summary>
    ''' FerruleID is not passed through Adopt, so a change to its value raises no system event.
    ''' </summary>
    Public Property FerruleID As PropertySpec
    Public Property ConnectionNet As Object

    Public Property ItemID As PropertySpec
        Get
            Return mvarItemID
        End Get
        Set(ByVal value As PropertySpec)
            ' A spec replaced here keeps this symbol as its owner, but its changes match no field
            ' and so raise nothing.
            mvarItemID = Adopt(value)
        End Set
    End Property

    Public Property AssemblyID As PropertySpec
        Get
            Return mvarAssemblyID
        End Get
        Set(ByVal value As PropertySpec)
            mvarAssemblyID = Adopt(value)
        End Set
    End Property

    Public Property BalloonType As PropertySpec
        Get
            Return mvarBalloonType
        End Get
        Set(ByVal value As PropertySpec)
            mvarBalloonType = Adopt(value)
        End Set
    End Property

    Public Property SymbolType As PropertySpec
        Get
            Return mvarSymbolType
        End Get
        Set(ByVal value As PropertySpec)
            mvarSymbolType = Adopt(value)
        End Set
    End Property

    Public Property PhysicalConnection As PropertySpec
        Get
            Return mvarPhysicalConnection
        End Get
        Set(ByVal value As PropertySpec)
            mvarPhysicalConnection = Adopt(value)
        End Set
    End Property

    Public Property DisplayProperties As DisplayProperties
        Get
            Return mvarDisplayProperties
        End Get
        Set(ByVal value As DisplayProperties)
            mvarDisplayProperties = value
            If value IsNot Nothing Then value.Owner = Me
        End Set
    End Property

    ''' <summary>
    ''' A spec has one owner at a time, so adopting it here means a Properties set that held it no
    ''' longer hears of its changes.
    ''' </summary>
    Private Function Adopt(ByVal Prop As PropertySpec) As PropertySpec
        If Prop IsNot Nothing Then Prop.Owner = Me
        Return Prop
    End Function

    ''' <summary>
    ''' Tells the object's system which of the symbol's properties changed.
    ''' </summary>
    Private Sub OnSpecValueChanged(ByVal Prop As PropertySpec, ByVal OldValue As String) Implements ISpecOwner.OnSpecValueChanged
        ' An orphan symbol, or one whose object is not yet in a system, drops the change silently.
        If Owner Is Nothing OrElse Owner.System Is Nothing Then Exit Sub
        Dim e As New ObjectPropertyChangedEventArgs(Owner, Prop, OldValue)
        With Owner.System
            ' The comparison is by reference and the first match wins. For example, if one spec is
            ' both ItemID and SymbolType, only the ItemID event is raised.
            If Prop Is mvarItemID Then
                .OnObjectItemIDChanged(e)
            ElseIf Prop Is mvarAssemblyID Then
                .OnObjectAssemblyIDChanged(e)
            ElseIf Prop Is mvarBalloonType Then
                .OnObjectBalloonTypeChanged(e)
            ElseIf Prop Is mvarSymbolType Then
                .OnObjectSymbolTypeChanged(e)
            ElseIf Prop Is mvarPhysicalConnection Then
                .OnObjectPhysicalConnectionChanged(e)
            End If
        End With
    End Sub

    Friend Sub OnDisplayStateChanged(ByVal Prop As DisplayPropertySpec)
        If Owner Is Nothing OrElse Owner.System Is Nothing Then Exit Sub
        Owner.System.OnObjectDisplayStateChanged(New ObjectDiaplayStateChangedEventArgs(Owner, Prop))
    End Sub

End Class
