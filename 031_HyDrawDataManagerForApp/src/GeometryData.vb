Imports System.Data.OleDb

''' <summary>
''' The CAD files (geometry) of the data library and the models they are linked to. Tables:
''' Geometry (GeometryID, FileName, CategoryID, FolderName, FolderID), GeometryCategory
''' (CategoryID, CategoryName), LinkedGeometry (ModelCodeID, GeometryID) and Folders (FolderID,
''' FolderPath, IsWebFolder), the base folders or web addresses that files lie under.
''' </summary>
Public Class GeometryData
    Implements IDisposable

    Private oConn As OleDbConnection

    Public Sub New(ByVal DataPath As String, ByVal oUtility As HyDrawCAD2021_Utility.CUtility)
        oConn = OpenConnection(DataPath, oUtility)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If oConn IsNot Nothing Then
            oConn.Close()
            oConn = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The CAD files linked to the model: GeometryID, FileName, CategoryName, FolderName,
    ''' FolderPath and IsWebFolder, in that order.
    ''' </summary>
    Public Function GetLinkDataByModelCodeID(ByVal ModelCodeID As Integer) As DataTable
        Dim sSql As String = "Select Geometry.GeometryID, Geometry.FileName, GeometryCategory.CategoryName, Geometry.FolderName, Folders.FolderPath, Folders.IsWebFolder" &
            " From ((LinkedGeometry Inner Join Geometry On LinkedGeometry.GeometryID = Geometry.GeometryID)" &
            " Inner Join GeometryCategory On Geometry.CategoryID = GeometryCategory.CategoryID)" &
            " Inner Join Folders On Geometry.FolderID = Folders.FolderID Where LinkedGeometry.ModelCodeID = ?"
        Return FillDataTable(oConn, sSql, "LinkedGeometry", ModelCodeID)
    End Function

    Public Function GetFileDataByID(ByVal ID As Short) As DataTable
        Return FillDataTable(oConn, "Select * From Geometry Where GeometryID = ?", "Geometry", ID)
    End Function

    Public Function GetFileNameByID(ByVal ID As Short) As String
        Dim oValue As Object = ExecuteScalar(oConn, "Select FileName From Geometry Where GeometryID = ?", ID)
        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return String.Empty
        Return CStr(oValue)
    End Function

    ''' <summary>
    ''' Sets FolderPath to the path of folder PathID; False, leaving both as given, when there is
    ''' no such folder.
    ''' </summary>
    Public Function GetFolderPathByFolderID(ByRef PathID As Integer, ByRef FolderPath As String) As Boolean
        Dim oValue As Object = ExecuteScalar(oConn, "Select FolderPath From Folders Where FolderID = ?", PathID)
        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return False
        FolderPath = CStr(oValue)
        Return True
    End Function

    ''' <summary>
    ''' True when the base folder is a web address, whose parts are joined with "/".
    ''' </summary>
    Public Function isWebFolder(ByVal FolderPath As String) As Boolean
        Dim oValue As Object = ExecuteScalar(oConn, "Select IsWebFolder From Folders Where FolderPath = ?", FolderPath)
        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return False
        Return CBool(oValue)
    End Function

    ''' <summary>
    ''' The categories, CategoryName in column 0.
    ''' </summary>
    Public Function GetCategories() As DataTable
        Return FillDataTable(oConn, "Select CategoryName, CategoryID From GeometryCategory Order By CategoryName", "GeometryCategory")
    End Function

    Public Function GetCategoryID(ByVal Category As String) As Integer
        Dim oValue As Object = ExecuteScalar(oConn, "Select CategoryID From GeometryCategory Where CategoryName = ?", Category)
        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return 0
        Return CInt(oValue)
    End Function

    ''' <summary>
    ''' The CAD files of a category (every category when it is empty) whose names contain FileName:
    ''' columns FileName, CategoryName, FolderPath and FolderName, as the file list shows them.
    ''' </summary>
    Public Function GetGeometry(ByVal Category As String, ByVal FileName As String) As DataTable
        Dim sSql As String = "Select Geometry.FileName, GeometryCategory.CategoryName, Folders.FolderPath, Geometry.FolderName" &
            " From (Geometry Inner Join GeometryCategory On Geometry.CategoryID = GeometryCategory.CategoryID)" &
            " Inner Join Folders On Geometry.FolderID = Folders.FolderID Where Geometry.FileName Like ?"
        Dim oValues As New List(Of Object) From {"%" & FileName & "%"}
        If Category <> String.Empty Then
            sSql = sSql & " and GeometryCategory.CategoryName = ?"
            oValues.Add(Category)
        End If
        Return FillDataTable(oConn, sSql & " Order By Geometry.FileName", "Geometry", oValues.ToArray())
    End Function

End Class
