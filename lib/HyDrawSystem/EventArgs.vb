''' <summary>
''' A property of an object in a system changed: the object, the property (with its new value)
''' and the value it had.
''' </summary>
Public Class ObjectPropertyChangedEventArgs
    Inherits EventArgs

    Public Sub New(ByVal ObjectChanged As ComponentBase, ByVal PropertyChanged As PropertySpec, ByVal OldValue As String)
        Me.ObjectChanged = ObjectChanged
        Me.PropertyChanged = PropertyChanged
        Me.OldValue = OldValue
    End Sub

    Public ReadOnly Property ObjectChanged As ComponentBase
    Public ReadOnly Property PropertyChanged As PropertySpec
    Public ReadOnly Property OldValue As String
End Class

''' <summary>
''' A display property of an object was shown or hidden.
''' </summary>
Public Class ObjectDiaplayStateChangedEventArgs
    Inherits EventArgs

    Public Sub New(ByVal ObjectChanged As ComponentBase, ByVal PropertyChanged As DisplayPropertySpec)
        Me.ObjectChanged = ObjectChanged
        Me.PropertyChanged = PropertyChanged
    End Sub

    Public ReadOnly Property ObjectChanged As ComponentBase
    Public ReadOnly Property PropertyChanged As DisplayPropertySpec
End Class

''' <summary>
''' A property of one of an object's accessories changed.
''' </summary>
Public Class ObjectAccesryChangedEventArgs
    Inherits EventArgs

    Public Sub New(ByVal ObjectChanged As ComponentBase, ByVal AccessryChanged As Accessory, ByVal PropertyChanged As PropertySpec)
        Me.ObjectChanged = ObjectChanged
        Me.AccessryChanged = AccessryChanged
        Me.PropertyChanged = PropertyChanged
    End Sub

    Public ReadOnly Property ObjectChanged As ComponentBase
    Public ReadOnly Property AccessryChanged As Accessory
    Public ReadOnly Property PropertyChanged As PropertySpec
End Class

''' <summary>
''' A property of a system accessory changed.
''' </summary>
Public Class AccesryPropertyChangedEventArgs
    Inherits EventArgs

    Public Sub New(ByVal AccessryChanged As Accessory, ByVal PropertyChanged As PropertySpec)
        Me.AccessryChanged = AccessryChanged
        Me.PropertyChanged = PropertyChanged
    End Sub

    Public ReadOnly Property AccessryChanged As Accessory
    Public ReadOnly Property PropertyChanged As PropertySpec
End Class
