''' <summary>
''' Stores ApplicationType objects in a Collection keyed by their type name. It exposes them by
''' 1-based position through the default item property, and finds an application's ID by scanning
''' for a matching type name.
''' </summary>
Friend Class Application

    Private mvarApplicationColl As New Collection 'local copy
    Public ReadOnly Property ApplicationCount() As Object
        Get
            ApplicationCount = mvarApplicationColl.Count
        End Get
    End Property

    Public WriteOnly Property Addapplications() As ApplicationType
        Set(ByVal value As ApplicationType)
            ' Collection keys must be unique, so adding a second object with the same type name
            ' makes Collection.Add throw.
            mvarApplicationColl.Add(value, value.ApplicationType)

        End Set
    End Property
    Default Public ReadOnly Property item(ByVal index As Integer) As ApplicationType
        Get
            item = CType(mvarApplicationColl(index), ApplicationType)
        End Get
    End Property

    ReadOnly Property GetApplicationID(ByVal AppType As String) As Integer
        Get
            Dim i As Integer
            For i = 1 To Me.mvarApplicationColl.Count
                If Me.mvarApplicationColl(i).ApplicationType = AppType Then
                    GetApplicationID = Me.mvarApplicationColl(i).ApplicationID
                    Exit For
                End If
            Next
        End Get
    End Property
End Class
