''' <summary>
''' Describes one application: its type name, an ID, and a Collection of UnitsCategory objects keyed
''' by category ID. Categories are read by 1-based position. The two lookups scan them in order for
''' a category name and return either its ID or its position, and that position can then be passed
''' to item.
''' </summary>
Friend Class ApplicationType
    Private mvarApplicationType As String 'local copy
    Private mvarApplicationID As String 'local copy
    Private categoryColl As New Collection 'local copy

    Public WriteOnly Property AddCategory() As UnitsCategory
        Set(ByVal value As UnitsCategory)
            ' The key is the category ID as text, so two categories sharing an ID cannot both be
            ' added.
            categoryColl.Add(value, CStr(value.CategoryID))
        End Set
    End Property

    Public ReadOnly Property CategoryCount() As Integer
        Get
            CategoryCount = categoryColl.Count
        End Get
    End Property

    Default Public ReadOnly Property item(ByVal index As Integer) As UnitsCategory
        Get
            item = CType(categoryColl(index), UnitsCategory)
        End Get
    End Property

    Public Property ApplicationType() As String
        Get
            ApplicationType = mvarApplicationType
        End Get
        Set(ByVal value As String)
            mvarApplicationType = value
        End Set
    End Property

    ReadOnly Property GetCategoryID(ByVal unitCategoryName As String) As Integer
        Get
            Dim i As Integer
            For i = 1 To Me.categoryColl.Count
                If Me.categoryColl(i).UnitCategory = unitCategoryName Then
                    GetCategoryID = Me.categoryColl(i).CategoryID
                    Exit For
                End If
            Next
        End Get
    End Property

    ''' <summary>
    ''' Returns 0 when no name matches, which is not a valid position for item.
    ''' </summary>
    ReadOnly Property GetCategoryIndex(ByVal unitCategoryName As String) As Integer
        Get
            Dim i As Integer
            For i = 1 To Me.categoryColl.Count
                If Me.categoryColl(i).UnitCategory = unitCategoryName Then
                    GetCategoryIndex = i
                    Exit For
                End If
            Next
        End Get
    End Property

    Public Property ApplicationID() As Integer
        Get
            ApplicationID = CInt(mvarApplicationID)
        End Get
        Set(ByVal value As Integer)
            ' The ID is kept as text and converted back with CInt on every read.
            mvarApplicationID = CStr(value)
        End Set
    End Property
End Class
