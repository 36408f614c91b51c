''' <summary>
''' The accessories of an object, or the system accessories of a HyDSystem.
''' </summary>
Public Class Accessories
    Implements IEnumerable

    Private mvarList As New List(Of Accessory)

    ''' <summary>
    ''' The object that owns these accessories, or the system for system accessories.
    ''' </summary>
    Friend OwnerObject As ComponentBase
    Friend OwnerSystem As HyDSystem

    ''' <summary>
    ''' Appends the accessory. With RenameID it is given the NameID of its position, such as
    ''' "AccessoryID2" for the third; otherwise it keeps its own.
    ''' </summary>
    Public Sub Add(ByVal Item As Accessory, Optional ByVal RenameID As Boolean = False)
        mvarList.Add(Item)
        Item.Parent = Me
        If RenameID Then Item.NameID = "AccessoryID" & (mvarList.Count - 1)
    End Sub

    Public Sub RemoveItem(ByVal Item As Accessory)
        mvarList.Remove(Item)
    End Sub

    Public Sub RemoveAll()
        mvarList.Clear()
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return mvarList.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Accessory
        Get
            Return mvarList(Index)
        End Get
    End Property

    ''' <summary>
    ''' The accessory with this NameID, or Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal NameID As String) As Accessory
        Get
            Return mvarList.Find(Function(a) a.NameID = NameID)
        End Get
    End Property

    ''' <summary>
    ''' Orders the accessories by item ID, text order, so the list follows the IDs shown in the
    ''' drawing; equal IDs keep their order. With RenameID the NameIDs are given anew in the new
    ''' order; otherwise each keeps its own.
    ''' </summary>
    Public Sub Sort(Optional ByVal RenameID As Boolean = False)
        mvarList = mvarList.OrderBy(Function(a) If(a.ItemID Is Nothing, "", a.ItemID.Value), StringComparer.Ordinal).ToList()
        If RenameID Then
            For i As Integer = 0 To mvarList.Count - 1
                mvarList(i).NameID = "AccessoryID" & i
            Next
        End If
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return mvarList.GetEnumerator()
    End Function

    ''' <summary>
    ''' Passes an accessory's change to the system: as an object accessory change when the
    ''' accessories belong to an object, else as a system accessory change.
    ''' </summary>
    Friend Sub OnAccessoryChanged(ByVal Item As Accessory, ByVal Prop As PropertySpec, ByVal IsItemID As Boolean)
        If OwnerObject IsNot Nothing Then
            If OwnerObject.System Is Nothing Then Exit Sub
            Dim e As New ObjectAccesryChangedEventArgs(OwnerObject, Item, Prop)
            If IsItemID Then
                OwnerObject.System.OnObjectAccesryItemIDChanged(e)
            Else
                OwnerObject.System.OnObjectAccesryModelDataChanged(e)
            End If
        ElseIf OwnerSystem IsNot Nothing Then
            Dim e As New AccesryPropertyChangedEventArgs(Item, Prop)
            If IsItemID Then
                OwnerSystem.OnSystemAccesryItemIDChanged(e)
            Else
                OwnerSystem.OnSystemAccesryModelDataChanged(e)
            End If
        End If
    End Sub

End Class
