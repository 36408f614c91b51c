''' <summary>
''' An accessory of an object, or of the whole system. NameID is its key on the object, such as
''' "AccessoryID3".
''' </summary>
Public Class Accessory
    Implements IPropertyOwner
    Implements ISpecOwner

    Private mvarModelData As Properties
    Private mvarItemID As PropertySpec
    ''' <summary>
    ''' The collection told of this accessory's changes; while it is Nothing, changes made through
    ''' the model go nowhere.
    ''' </summary>
    Friend Parent As Accessories

    Public Sub New()
        ModelData = New ModelData
        ItemID = New PropertySpec("ItemID", "Item ID")
        LinkedData = New LinkedData
    End Sub

    Public Property NameID As String = String.Empty
    Public Property ComponentType As String = String.Empty
    Public Property ComponentCode As String = String.Empty
    Public Property Application As String = String.Empty
    Public Property Quantity As New PropertySpec("Quantity", "Quantity", "1")
    Public Property ShowItemID As Boolean = True
    Public Property LinkedData As LinkedData

    Public Property ModelData As Properties
        Get
            Return mvarModelData
        End Get
        Set(ByVal value As Properties)
            ' The set is converted with AsSet(Of ModelData) and claimed with Owner = Me, so its
            ' changes come back through OnPropertyChanged; Nothing is stored as Nothing and
            ' nothing is claimed.
            mvarModelData = value?.AsSet(Of ModelData)()
            If mvarModelData IsNot Nothing Then mvarModelData.Owner = Me
        End Set
    End Property

    Public Property ItemID As PropertySpec
        Get
            Return mvarItemID
        End Get
        Set(ByVal value As PropertySpec)
            mvarItemID = value
            If value IsNot Nothing Then value.Owner = Me
        End Set
    End Property

    ''' <summary>
    ''' A change in the model data reaches Parent with the flag False, while an ItemID change
    ''' arrives through OnSpecValueChanged with True.
    ''' </summary>
    Private Sub OnPropertyChanged(ByVal PropSet As Properties, ByVal Prop As PropertySpec, ByVal OldValue As String) Implements IPropertyOwner.OnPropertyChanged
        If Parent IsNot Nothing Then Parent.OnAccessoryChanged(Me, Prop, False)
    End Sub

    Private Sub OnSpecValueChanged(ByVal Prop As PropertySpec, ByVal OldValue As String) Implements ISpecOwner.OnSpecValueChanged
        If Parent IsNot Nothing Then Parent.OnAccessoryChanged(Me, Prop, True)
    End Sub

End Class
