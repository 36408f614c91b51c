''' <summary>
''' What components, ports, envelopes and connections share: the symbol in the drawing, the
''' property sets, the accessories and linked data. Value changes in any of them are passed on to
''' the system that the object was added to, as that system's events.
''' </summary>
Public MustInherit Class ComponentBase
    Implements IPropertyOwner

    Private mvarSymbol As Symbol
    Private mvarModelData As Properties
    Private mvarDesignData As Properties
    Private mvarInternalProperties As Properties
    Private mvarAccessories As Accessories

    ''' <summary>
    ''' The system that this object was added to, or Nothing. An object read again into the system
    ''' leaves the collection but keeps its system, so that an edit of it (the palette's) still
    ''' reaches the system's events.
    ''' </summary>
    Friend System As HyDSystem

    Protected Sub New()
        Symbol = New Symbol
        ModelData = New ModelData
        DesignData = New DesignData
        InternalProperties = New InternalProps
        Accessories = New Accessories
        LinkedData = New LinkedData
    End Sub

    Public Property ComponentType As String = String.Empty
    Public Property Application As String = String.Empty
    Public Property LinkedData As LinkedData

    Public Property Symbol As Symbol
        Get
            Return mvarSymbol
        End Get
        Set(ByVal value As Symbol)
            mvarSymbol = value
            If value IsNot Nothing Then value.Owner = Me
        End Set
    End Property

    ''' <summary>
    ''' Any property set may be given; it is held as a ModelData with the same specs.
    ''' </summary>
    Public Property ModelData As Properties
        Get
            Return mvarModelData
        End Get
        Set(ByVal value As Properties)
            mvarModelData = Adopt(value?.AsSet(Of ModelData)(), PropertySetKind.ModelData)
        End Set
    End Property

    Public Property DesignData As Properties
        Get
            Return mvarDesignData
        End Get
        Set(ByVal value As Properties)
            mvarDesignData = Adopt(value?.AsSet(Of DesignData)(), PropertySetKind.DesignData)
        End Set
    End Property

    Public Property InternalProperties As Properties
        Get
            Return mvarInternalProperties
        End Get
        Set(ByVal value As Properties)
            mvarInternalProperties = Adopt(value?.AsSet(Of InternalProps)(), PropertySetKind.InternalProperties)
        End Set
    End Property

    Public Property Accessories As Accessories
        Get
            Return mvarAccessories
        End Get
        Set(ByVal value As Accessories)
            mvarAccessories = value
            If value IsNot Nothing Then value.OwnerObject = Me
        End Set
    End Property

    Private Function Adopt(ByVal PropSet As Properties, ByVal Kind As PropertySetKind) As Properties
        If PropSet IsNot Nothing Then
            PropSet.Owner = Me
            PropSet.Kind = Kind
        End If
        Return PropSet
    End Function

    Private Sub OnPropertyChanged(ByVal PropSet As Properties, ByVal Prop As PropertySpec, ByVal OldValue As String) Implements IPropertyOwner.OnPropertyChanged
        If System Is Nothing Then Exit Sub
        Dim e As New ObjectPropertyChangedEventArgs(Me, Prop, OldValue)
        If PropSet.Kind = PropertySetKind.ModelData Then
            System.OnObjectModelDataValeChanged(e)
        ElseIf PropSet.Kind = PropertySetKind.DesignData Then
            System.OnObjectDesignDataValeChanged(e)
        End If
    End Sub

End Class
