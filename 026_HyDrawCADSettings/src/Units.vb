''' <summary>
''' Holds a unit's name and numeric ID; the ID is stored as text and converted on every get and set.
''' </summary>
Friend Class Units
    Private mvarUnitID As String 'local copy
    Private mvarUnitName As String 'local copy
    Public Property unitName() As String
        Get
            unitName = mvarUnitName
        End Get
        Set(ByVal value As String)
            mvarUnitName = value
        End Set
    End Property


    Public Property UnitID() As Integer
        Get
            UnitID = mvarUnitID
        End Get
        Set(ByVal value As Integer)
            mvarUnitID = CStr(value)
        End Set
    End Property

End Class
