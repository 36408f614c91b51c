''' <summary>
''' Describes one units category: its name, an ID stored as text, a default unit name, and an
''' unkeyed Collection of Units read by 1-based position. UnitID scans that collection for a unit
''' name and returns the first match's ID.
''' </summary>
Friend Class UnitsCategory
    Private unitCategoryName As String 'local copy
    Private unitCategoryID As String 'local copy
    Private unitCollection As New Collection 'local copy
    Public Property DefaultUnit() As String
        Get
            DefaultUnit = mvarDefaultUnit
        End Get
        Set(ByVal value As String)
            mvarDefaultUnit = value
        End Set
    End Property

    ''' <summary>
    ''' Starts empty, so a category with no default set returns an empty string.
    ''' </summary>
    Private mvarDefaultUnit As String = String.Empty

    Public ReadOnly Property UnitCount() As Integer
        Get
            UnitCount = unitCollection.Count
        End Get
    End Property

    Public Property CategoryID() As Integer
        Get
            CategoryID = CInt(unitCategoryID)
        End Get
        Set(ByVal value As Integer)
            unitCategoryID = CStr(value)
        End Set
    End Property

    Public Property UnitCategory() As String
        Get
            UnitCategory = unitCategoryName
        End Get
        Set(ByVal value As String)
            unitCategoryName = value
        End Set
    End Property

    Public WriteOnly Property AddUnits() As Units
        Set(ByVal value As Units)
            ' Units are added without a key, so duplicate unit names are allowed and UnitID finds
            ' only the first one.
            unitCollection.Add(value)
        End Set
    End Property

    Default Public ReadOnly Property item(ByVal index As Integer) As Units
        Get
            item = CType(unitCollection(index), Units)
        End Get
    End Property

    ''' <summary>
    ''' Returns 0 when no unit has the given name.
    ''' </summary>
    ReadOnly Property UnitID(ByVal unitName As String) As Integer
        Get
            Dim i As Integer
            For i = 1 To Me.unitCollection.Count
                If Me.unitCollection(i).unitName = unitName Then
                    UnitID = Me.unitCollection(i).UnitID
                    Exit For
                End If
            Next
        End Get
    End Property

End Class
