''' <summary>
''' Holds the details that link one item ID to a drawing entity: component type, model code, entity
''' handle and ObjectId, plus an accessory flag, an accessory ID and a sequence number. Each
''' property only reads or writes its own private backing field, with no checks. Nothing keeps the
''' handle and ObjectId in step with each other.
''' </summary>
Public Class ItemIDObjectDetails
    ''' <summary>
    ''' Leaves every field at its declared default.
    ''' </summary>
    Sub New()

    End Sub
    ''' <summary>
    ''' Fills only item ID, component type, model code and handle. ObjectId, the accessory fields
    ''' and the sequence number keep their defaults until set through properties.
    ''' </summary>
    Sub New(ByVal ItemID As String, ByVal ComponentType As String, ByVal ModelCode As String, ByVal EntityHandle As String)
        ItemIDField = ItemID
        ComponentTypeField = ComponentType
        ModelCodeField = ModelCode
        EntityHandleField = EntityHandle
    End Sub

    Public Property ItemIDSeqNumber As Integer
        Get
            Return ItemIDSeqNumField
        End Get
        Set(value As Integer)
            ItemIDSeqNumField = value
        End Set
    End Property
    Public Property IsAccessory As Boolean
        Get
            Return IsAccessoryField
        End Get
        Set(value As Boolean)
            IsAccessoryField = value
        End Set
    End Property

    Public Property AccessoryID As String
        Get
            Return AccessoryIDField
        End Get
        Set(value As String)
            AccessoryIDField = value
        End Set
    End Property

    Public Property ObjectID As Autodesk.AutoCAD.DatabaseServices.ObjectId
        Get
            Return EntityObjectIDField
        End Get
        Set(value As Autodesk.AutoCAD.DatabaseServices.ObjectId)
            EntityObjectIDField = value
        End Set
    End Property

    Public Property Handle As String
        Get
            Return EntityHandleField
        End Get
        Set(value As String)
            EntityHandleField = value
        End Set
    End Property

    Public Property ModelCode As String
        Get
            Return ModelCodeField
        End Get
        Set(value As String)
            ModelCodeField = value
        End Set
    End Property

    Public Property ComponentType As String
        Get
            Return ComponentTypeField
        End Get
        Set(value As String)
            ComponentTypeField = value
        End Set
    End Property

    Public Property ItemID As String
        Get
            Return ItemIDField
        End Get
        Set(value As String)
            ItemIDField = value
        End Set
    End Property

    ''' <summary>
    ''' Has no initializer, so ItemID is Nothing after the parameterless constructor, while the
    ''' other string fields start empty.
    ''' </summary>
    Private ItemIDField As String
    Private ComponentTypeField As String = String.Empty
    Private ModelCodeField As String = String.Empty
    Private EntityHandleField As String = String.Empty
    ''' <summary>
    ''' New on this structure gives its default value, so ObjectID holds the null id until assigned.
    ''' </summary>
    Private EntityObjectIDField As New Autodesk.AutoCAD.DatabaseServices.ObjectId
    Private AccessoryIDField As String = String.Empty
    Private IsAccessoryField As Boolean = False
    Private ItemIDSeqNumField As Integer

End Class
