''' <summary>
''' A property whose value is written as text beside the symbol, and whether that text is shown.
''' </summary>
Public Class DisplayPropertySpec

    Private mvarVisible As DisplayState = DisplayState.Hidden
    Friend Owner As DisplayProperties

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Visible is the PropertySpec's Boolean: True shows the text.
    ''' </summary>
    Public Sub New(ByVal InternalName As String, ByVal DispalyName As String, ByVal Visible As Boolean)
        Me.InternalName = InternalName
        Me.DispalyName = DispalyName
        mvarVisible = If(Visible, DisplayState.Visible, DisplayState.Hidden)
    End Sub

    Public Property InternalName As String = String.Empty
    Public Property DispalyName As String = String.Empty

    ''' <summary>
    ''' A change is passed on to the object's system as ObjectDisplayStateChanged.
    ''' </summary>
    Public Property Visible As DisplayState
        Get
            Return mvarVisible
        End Get
        Set(ByVal value As DisplayState)
            Dim OldValue As DisplayState = mvarVisible
            mvarVisible = value
            If OldValue <> value AndAlso Owner IsNot Nothing Then Owner.OnDisplayStateChanged(Me)
        End Set
    End Property

End Class
