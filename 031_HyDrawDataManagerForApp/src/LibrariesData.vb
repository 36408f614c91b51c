Imports System.Data.OleDb

''' <summary>
''' The menu data of one symbol library (its MenuData database): the folder tree of the library and
''' the symbols in its folders. Tables: Menu (NodeID, ParentNodeID, NodeName, DisplayOrder) and
''' Symbols (DrawingName, NodeID, Path, ComponentTypeID, ApplicationID, IsStackable, DateModified,
''' DisplayOrder). The component types, applications and symbol links are those of the data
''' library. A symbol's drawing and preview lie in the library's symbol folder as
''' Path\Pathdwg\DrawingName.dwg and Path\Pathgif\DrawingName.gif.
''' </summary>
Public Class LibrariesData
    Implements IDisposable

    Private oConn As OleDbConnection
    Private oComponentData As ComponentData
    Private mvarHyDrawGenData As HyDrawGenData

    ''' <summary>
    ''' LibraryDataPath is the full path of the library's menu database; DataPath the folder of the
    ''' data library.
    ''' </summary>
    Public Sub New(ByVal LibraryDataPath As String, ByVal DataPath As String, ByVal oUtility As HyDrawCAD2021_Utility.CUtility)
        oConn = OpenConnection(IO.Path.GetDirectoryName(LibraryDataPath), oUtility, IO.Path.GetFileName(LibraryDataPath))
        oComponentData = New ComponentData(DataPath, oUtility)
        mvarHyDrawGenData = New HyDrawGenData(DataPath, oUtility)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If oConn IsNot Nothing Then
            oConn.Close()
            oConn = Nothing
        End If
        If oComponentData IsNot Nothing Then
            oComponentData.Dispose()
            oComponentData = Nothing
        End If
        If mvarHyDrawGenData IsNot Nothing Then
            mvarHyDrawGenData.Dispose()
            mvarHyDrawGenData = Nothing
        End If
    End Sub

#Region "Folders"

    ''' <summary>
    ''' The folder tree: NodeID, ParentNodeID, NodeName and DisplayOrder, each folder's children in
    ''' their order.
    ''' </summary>
    Public Function GetMenuData() As DataTable
        Return FillDataTable(oConn, "Select NodeID, ParentNodeID, NodeName, DisplayOrder From Menu Order By ParentNodeID, DisplayOrder", "Menu")
    End Function

    ''' <summary>
    ''' The folders that hold symbols of any of the types, with the folders above them.
    ''' </summary>
    Public Function GetCompleteManuDataWithComponentType(ByVal ComponentTypeID() As Integer) As DataTable
        Dim dtMenu As DataTable = GetMenuData()
        Dim oKept As New HashSet(Of Integer)
        For Each oSymbol As DataRow In SearchSymbols(ComponentTypeID).Rows
            Dim oNode() As DataRow = dtMenu.Select("NodeID = " & CInt(oSymbol("NodeID")))
            While oNode.Length = 1 AndAlso oKept.Add(CInt(oNode(0)("NodeID")))
                oNode = dtMenu.Select("NodeID = " & CInt(oNode(0)("ParentNodeID")))
            End While
        Next
        For Each oRow As DataRow In dtMenu.Select()
            If Not oKept.Contains(CInt(oRow("NodeID"))) Then dtMenu.Rows.Remove(oRow)
        Next
        Return dtMenu
    End Function

    Public Function GetMenuItemID(ByVal ParentNodeID As Integer, ByVal NodeName As String) As Integer
        Return GetIntegerValue(oConn, "Select NodeID From Menu Where ParentNodeID = ? and NodeName = ?", ParentNodeID, NodeName)
    End Function

    Public Function IsMenuItemExist(ByVal ParentNodeID As Integer, ByVal NodeName As String) As Boolean
        Return GetIntegerValue(oConn, "Select Count(*) From Menu Where ParentNodeID = ? and NodeName = ?", ParentNodeID, NodeName) > 0
    End Function

    ''' <summary>
    ''' True when another folder than NodeID under the parent has the name.
    ''' </summary>
    Public Function IsMenuItemExist(ByVal ParentNodeID As Integer, ByVal NodeID As Integer, ByVal NodeName As String) As Boolean
        Return GetIntegerValue(oConn, "Select Count(*) From Menu Where ParentNodeID = ? and NodeName = ? and NodeID <> ?", ParentNodeID, NodeName, NodeID) > 0
    End Function

    ''' <summary>
    ''' Adds a folder last under the parent; False when the parent already has one of that name.
    ''' </summary>
    Public Function AddMenuItem(ByVal ParentNodeID As Integer, ByVal NodeName As String) As Boolean
        If IsMenuItemExist(ParentNodeID, NodeName) Then Return False
        Dim iOrder As Integer = GetIntegerValue(oConn, "Select Max(DisplayOrder) From Menu Where ParentNodeID = ?", ParentNodeID) + 1
        Return ExecuteNonQuery(oConn, "Insert Into Menu (ParentNodeID, NodeName, DisplayOrder) Values (?, ?, ?)", ParentNodeID, NodeName, iOrder)
    End Function

    Public Function EditMenuItem(ByVal NodeID As Integer, ByVal NodeName As String) As Boolean
        Return ExecuteNonQuery(oConn, "Update Menu Set NodeName = ? Where NodeID = ?", NodeName, NodeID)
    End Function

    Public Sub ChangeParentFolder(ByVal NewParentID As String, ByVal NodeID As String)
        ExecuteNonQuery(oConn, "Update Menu Set ParentNodeID = ? Where NodeID = ?", CInt(NewParentID), CInt(NodeID))
    End Sub

    ''' <summary>
    ''' Swaps the places of two folders in their parent's order.
    ''' </summary>
    Public Sub ChangeNodeOrder(ByVal FirstNodeID As Integer, ByVal SecondNodeID As Integer)
        Dim iFirstOrder As Integer = GetIntegerValue(oConn, "Select DisplayOrder From Menu Where NodeID = ?", FirstNodeID)
        Dim iSecondOrder As Integer = GetIntegerValue(oConn, "Select DisplayOrder From Menu Where NodeID = ?", SecondNodeID)
        ExecuteNonQuery(oConn, "Update Menu Set DisplayOrder = ? Where NodeID = ?", iSecondOrder, FirstNodeID)
        ExecuteNonQuery(oConn, "Update Menu Set DisplayOrder = ? Where NodeID = ?", iFirstOrder, SecondNodeID)
    End Sub

    Public Sub DeleteFolderAndSymbol(ByVal FolderID As Integer, ByVal SymbolLibraryPath As String)
        DeleteFolderAndSymbol(FolderID, SymbolLibraryPath, String.Empty)
    End Sub

    ''' <summary>
    ''' Deletes the folder with the folders below it and their symbols, with the symbols' drawing
    ''' and preview files under SymbolLibraryPath; with the library's name, also the links of
    ''' models to those symbols.
    ''' </summary>
    Public Sub DeleteFolderAndSymbol(ByVal FolderID As Integer, ByVal SymbolLibraryPath As String, ByVal SymbolLibrary As String)
        For Each oChild As DataRow In FillDataTable(oConn, "Select NodeID From Menu Where ParentNodeID = ?", "Menu", FolderID).Rows
            DeleteFolderAndSymbol(CInt(oChild("NodeID")), SymbolLibraryPath, SymbolLibrary)
        Next
        For Each oSymbol As DataRow In GetPageData(FolderID).Rows
            DeleteSymbolFiles(SymbolLibraryPath, CStr(oSymbol("Path")), CStr(oSymbol("DrawingName")))
            If SymbolLibrary <> String.Empty Then oComponentData.DeleteModelCodeSymbolLink(CStr(oSymbol("DrawingName")), mvarHyDrawGenData.GetLibraryID(SymbolLibrary))
        Next
        ExecuteNonQuery(oConn, "Delete From Symbols Where NodeID = ?", FolderID)
        ExecuteNonQuery(oConn, "Delete From Menu Where NodeID = ?", FolderID)
    End Sub

    ''' <summary>
    ''' Deletes the drawing and the preview of a symbol.
    ''' </summary>
    Friend Shared Sub DeleteSymbolFiles(ByVal SymbolLibraryPath As String, ByVal Path As String, ByVal DrawingName As String)
        For Each sKind As String In {"dwg", "gif"}
            Dim sFile As String = IO.Path.Combine(SymbolLibraryPath, Path, Path & sKind, IO.Path.GetFileNameWithoutExtension(DrawingName) & "." & sKind)
            If IO.File.Exists(sFile) Then IO.File.Delete(sFile)
        Next
    End Sub

#End Region

#Region "Symbols"

    ''' <summary>
    ''' The symbols of the folder in their order.
    ''' </summary>
    Public Function GetPageData(ByVal NodeID As Integer) As DataTable
        Return FillDataTable(oConn, "Select * From Symbols Where NodeID = ? Order By DisplayOrder", "Symbols", NodeID)
    End Function

    Public Function GetSymbolDetailsByDrawingName(ByVal DrawingName As String) As DataTable
        Return FillDataTable(oConn, "Select * From Symbols Where DrawingName = ?", "Symbols", DrawingName)
    End Function

    Public Function GetSymbolNodeID(ByVal DrawingName As String) As Integer
        Return GetIntegerValue(oConn, "Select NodeID From Symbols Where DrawingName = ?", DrawingName)
    End Function

    ''' <summary>
    ''' Adds a symbol last in the folder; its component type given by name and its application
    ''' (symbol type) by name.
    ''' </summary>
    Public Function AddNewSymbolData(ByVal DrawingName As String, ByVal NodeID As Integer, ByVal Path As String, ByVal CompType As String, ByVal SymbolType As String, ByVal IsStackable As Boolean) As Boolean
        Dim iApplicationID As Integer = mvarHyDrawGenData.GetApplicationID(SymbolType)
        Dim iOrder As Integer = GetIntegerValue(oConn, "Select Max(DisplayOrder) From Symbols Where NodeID = ?", NodeID) + 1
        Return ExecuteNonQuery(oConn, "Insert Into Symbols (DrawingName, NodeID, Path, ComponentTypeID, ApplicationID, IsStackable, DateModified, DisplayOrder) Values (?, ?, ?, ?, ?, ?, ?, ?)",
                               DrawingName, NodeID, Path, oComponentData.GetCompTypeIDFromCompType(CompType, iApplicationID), iApplicationID, IsStackable, Now, iOrder)
    End Function

    Public Function UpdateSymbolPropery(ByVal SymbolName As String, ByVal ComponentType As String, ByVal Application As String, ByVal IsStackable As Boolean) As Boolean
        Dim iApplicationID As Integer = mvarHyDrawGenData.GetApplicationID(Application)
        Return ExecuteNonQuery(oConn, "Update Symbols Set ComponentTypeID = ?, ApplicationID = ?, IsStackable = ?, DateModified = ? Where DrawingName = ?",
                               oComponentData.GetCompTypeIDFromCompType(ComponentType, iApplicationID), iApplicationID, IsStackable, Now, SymbolName)
    End Function

    ''' <summary>
    ''' Records that the symbol's drawing was changed now.
    ''' </summary>
    Public Function UpdateDateModified(ByVal SymbolName As String, ByVal IsSubSystem As Boolean) As Boolean
        Return ExecuteNonQuery(oConn, "Update Symbols Set DateModified = ? Where DrawingName = ?", Now, SymbolName)
    End Function

    Public Function DeleteSymbolDrawingName(ByVal DrawingName As String) As Boolean
        Return ExecuteNonQuery(oConn, "Delete From Symbols Where DrawingName = ?", DrawingName)
    End Function

    ''' <summary>
    ''' 1 when the symbol's place in its folder was set, 0 otherwise.
    ''' </summary>
    Public Function UpdateDisplayOrder(ByVal DrawingOrder As Integer, ByVal DrawingName As String) As Integer
        Return If(ExecuteNonQuery(oConn, "Update Symbols Set DisplayOrder = ? Where DrawingName = ?", DrawingOrder, DrawingName), 1, 0)
    End Function

    ''' <summary>
    ''' Moves the symbol into the folder Node (its NodeID as text).
    ''' </summary>
    Public Function UpdateSymbolFolder(ByVal SymbolName As String, ByVal Node As String) As Boolean
        Return ExecuteNonQuery(oConn, "Update Symbols Set NodeID = ? Where DrawingName = ?", CInt(Node), SymbolName)
    End Function

    ''' <summary>
    ''' The symbols of any of the component types.
    ''' </summary>
    Public Function SearchSymbols(ByVal ComponentTypeID() As Integer) As DataTable
        Dim oFilter As New ModelFilter
        oFilter.AddIn("ComponentTypeID", ComponentTypeID)
        If oFilter.WhereClause = String.Empty Then Return New DataTable("Symbols")
        Return FillDataTable(oConn, "Select * From Symbols" & oFilter.WhereClause & " Order By DrawingName", "Symbols", oFilter.Values.ToArray())
    End Function

    ''' <summary>
    ''' DrawingName and Path of the symbols of the types in the collection.
    ''' </summary>
    Public Function GetDwgNameAndPathbyCompID(ByVal ComponentTypeIDs As Collection) As DataTable
        Dim oFilter As New ModelFilter
        oFilter.AddIn("ComponentTypeID", ComponentTypeIDs)
        If oFilter.WhereClause = String.Empty Then Return New DataTable("Symbols")
        Return FillDataTable(oConn, "Select DrawingName, Path From Symbols" & oFilter.WhereClause, "Symbols", oFilter.Values.ToArray())
    End Function

    Public Function GetDwgNameAndPathbyCompID(ByVal ComponentTypeID As Integer) As DataTable
        Return FillDataTable(oConn, "Select DrawingName, Path From Symbols Where ComponentTypeID = ?", "Symbols", ComponentTypeID)
    End Function

    Public Function GetComponentTypeIDsUsed() As DataTable
        Return FillDataTable(oConn, "Select Distinct ComponentTypeID From Symbols", "Symbols")
    End Function

    Public Function GetComponentTypeIDFromNode(ByVal NodeID As Integer) As DataTable
        Return FillDataTable(oConn, "Select Distinct ComponentTypeID From Symbols Where NodeID = ?", "Symbols", NodeID)
    End Function

#End Region

End Class
