''' <summary>
''' A hydraulic system: the components, ports, envelopes and connections of a drawing (or of a
''' sub-system block) and the system accessories. Each member is found by its item ID, the
''' handle of its symbol. A change of a member's properties made through the model is raised as
''' one of the events below, for the add-in to write it back to the drawing.
''' </summary>
Public Class HyDSystem

    Private mvarAccessories As New Accessories

    Public Event ObjectModelDataValeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event ObjectDesignDataValeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event ObjectItemIDChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event ObjectAssemblyIDChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event ObjectBalloonTypeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event ObjectSymbolTypeChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event ObjectPhysicalConnectionChanged(ByVal sender As Object, ByVal e As ObjectPropertyChangedEventArgs)
    Public Event ObjectDisplayStateChanged(ByVal sender As Object, ByVal e As ObjectDiaplayStateChangedEventArgs)
    Public Event ObjectAccesryItemIDChanged(ByVal sender As Object, ByVal e As ObjectAccesryChangedEventArgs)
    Public Event ObjectAccesryModelDataChanged(ByVal sender As Object, ByVal e As ObjectAccesryChangedEventArgs)
    Public Event SystemAccesryItemIDChanged(ByVal sender As Object, ByVal e As AccesryPropertyChangedEventArgs)
    Public Event SystemAccesryModelDataChanged(ByVal sender As Object, ByVal e As AccesryPropertyChangedEventArgs)

    Public Sub New()
        Components = New Components With {.Owner = Me}
        Ports = New Ports With {.Owner = Me}
        Envelopes = New Envelopes With {.Owner = Me}
        Connections = New Connections With {.Owner = Me}
        mvarAccessories.OwnerSystem = Me
    End Sub

    Public ReadOnly Property Components As Components
    Public ReadOnly Property Ports As Ports
    Public ReadOnly Property Envelopes As Envelopes
    Public ReadOnly Property Connections As Connections

    ''' <summary>
    ''' The system accessories, which belong to no object.
    ''' </summary>
    Public ReadOnly Property Accessories As Accessories
        Get
            Return mvarAccessories
        End Get
    End Property

    ''' <summary>
    ''' The component, port, envelope or connection whose symbol has this ID (the entity's
    ''' Handle.Value as text, as ShapeID holds it), or Nothing.
    ''' </summary>
    Public Function GetItembyID(ByVal ID As String) As Object
        Return If(CType(Components.ItembyNameID(ID), ComponentBase),
               If(CType(Ports.ItembyNameID(ID), ComponentBase),
               If(CType(Envelopes.ItembyNameID(ID), ComponentBase), Connections.ItembyNameID(ID))))
    End Function

    ''' <summary>
    ''' Removes the member whose symbol has this handle from whichever collection holds it.
    ''' </summary>
    Public Sub RemoveItembyID(ByVal ID As String)
        If Not Components.RemoveItembyNameID(ID) AndAlso Not Ports.RemoveItembyNameID(ID) _
            AndAlso Not Envelopes.RemoveItembyNameID(ID) Then
            Connections.RemoveItembyNameID(ID)
        End If
    End Sub

    Friend Sub OnObjectModelDataValeChanged(ByVal e As ObjectPropertyChangedEventArgs)
        RaiseEvent ObjectModelDataValeChanged(Me, e)
    End Sub
    Friend Sub OnObjectDesignDataValeChanged(ByVal e As ObjectPropertyChangedEventArgs)
        RaiseEvent ObjectDesignDataValeChanged(Me, e)
    End Sub
    Friend Sub OnObjectItemIDChanged(ByVal e As ObjectPropertyChangedEventArgs)
        RaiseEvent ObjectItemIDChanged(Me, e)
    End Sub
    Friend Sub OnObjectAssemblyIDChanged(ByVal e As ObjectPropertyChangedEventArgs)
        RaiseEvent ObjectAssemblyIDChanged(Me, e)
    End Sub
    Friend Sub OnObjectBalloonTypeChanged(ByVal e As ObjectPropertyChangedEventArgs)
        RaiseEvent ObjectBalloonTypeChanged(Me, e)
    End Sub
    Friend Sub OnObjectSymbolTypeChanged(ByVal e As ObjectPropertyChangedEventArgs)
        RaiseEvent ObjectSymbolTypeChanged(Me, e)
    End Sub
    Friend Sub OnObjectPhysicalConnectionChanged(ByVal e As ObjectPropertyChangedEventArgs)
        RaiseEvent ObjectPhysicalConnectionChanged(Me, e)
    End Sub
    Friend Sub OnObjectDisplayStateChanged(ByVal e As ObjectDiaplayStateChangedEventArgs)
        RaiseEvent ObjectDisplayStateChanged(Me, e)
    End Sub
    Friend Sub OnObjectAccesryItemIDChanged(ByVal e As ObjectAccesryChangedEventArgs)
        RaiseEvent ObjectAccesryItemIDChanged(Me, e)
    End Sub
    Friend Sub OnObjectAccesryModelDataChanged(ByVal e As ObjectAccesryChangedEventArgs)
        RaiseEvent ObjectAccesryModelDataChanged(Me, e)
    End Sub
    Friend Sub OnSystemAccesryItemIDChanged(ByVal e As AccesryPropertyChangedEventArgs)
        RaiseEvent SystemAccesryItemIDChanged(Me, e)
    End Sub
    Friend Sub OnSystemAccesryModelDataChanged(ByVal e As AccesryPropertyChangedEventArgs)
        RaiseEvent SystemAccesryModelDataChanged(Me, e)
    End Sub

End Class
