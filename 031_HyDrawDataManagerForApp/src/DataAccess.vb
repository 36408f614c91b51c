Imports System.Data.OleDb

''' <summary>
''' The queries that the data managers run on their open connection. A failed query, or one with
''' no connection, gives an empty table, Nothing or False; a failed write is rolled back. Values
''' are bound in order to the ? placeholders of the SQL, so no value is written into its text.
''' </summary>
Friend Module DataAccess

    ''' <summary>
    ''' Opens a connection to the data library in DataPath, or to the library of another name
    ''' there (a symbol library's menu data, the subsystem library); Nothing when it cannot be
    ''' opened (a missing file or server, or a runtime without OLE DB).
    ''' </summary>
    Friend Function OpenConnection(ByVal DataPath As String, ByVal oUtility As HyDrawCAD2021_Utility.CUtility, Optional ByVal LibraryName As String = Nothing) As OleDbConnection
        Try
            MiscFunctions.UseSQLLibrary = oUtility.UseSQLLibrary
            Dim oConn As New OleDbConnection(GetConnectionString(DataPath, If(LibraryName, oUtility.LibraryName)))
            oConn.Open()
            Return oConn
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Adds the values as the command's positional parameters; Nothing is sent as a null.
    ''' </summary>
    Friend Sub AddParameters(ByVal oCmd As OleDbCommand, ByVal Values() As Object)
        For Each oValue As Object In Values
            oCmd.Parameters.AddWithValue("?", If(oValue Is Nothing, DBNull.Value, oValue))
        Next
    End Sub

    ''' <summary>
    ''' The placeholders of an IN list of Count values: 3 gives "?, ?, ?".
    ''' </summary>
    Friend Function Placeholders(ByVal Count As Integer) As String
        Return String.Join(", ", Enumerable.Repeat("?", Count))
    End Function

    Friend Function FillDataTable(ByVal oConn As OleDbConnection, ByVal sSql As String, ByVal TableName As String, ByVal ParamArray Values() As Object) As DataTable
        Dim oTable As New DataTable(TableName)
        If oConn Is Nothing Then Return oTable
        Try
            Using oAdapter As New OleDbDataAdapter(sSql, oConn)
                AddParameters(oAdapter.SelectCommand, Values)
                oAdapter.Fill(oTable)
            End Using
        Catch ex As Exception
        End Try
        Return oTable
    End Function

    Friend Function ExecuteScalar(ByVal oConn As OleDbConnection, ByVal sSql As String, ByVal ParamArray Values() As Object) As Object
        If oConn Is Nothing Then Return Nothing
        Try
            Using oCmd As New OleDbCommand(sSql, oConn)
                AddParameters(oCmd, Values)
                Return oCmd.ExecuteScalar()
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The query's value as a number; 0 when it gives none.
    ''' </summary>
    Friend Function GetIntegerValue(ByVal oConn As OleDbConnection, ByVal sSql As String, ByVal ParamArray Values() As Object) As Integer
        Dim oValue As Object = ExecuteScalar(oConn, sSql, Values)
        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return 0
        Return CInt(oValue)
    End Function

    ''' <summary>
    ''' The query's value as text; "" when it gives none.
    ''' </summary>
    Friend Function GetStringValue(ByVal oConn As OleDbConnection, ByVal sSql As String, ByVal ParamArray Values() As Object) As String
        Dim oValue As Object = ExecuteScalar(oConn, sSql, Values)
        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return String.Empty
        Return CStr(oValue)
    End Function

    ''' <summary>
    ''' Runs the statement in a transaction of its own: committed when it succeeds, rolled back
    ''' when it fails.
    ''' </summary>
    Friend Function ExecuteNonQuery(ByVal oConn As OleDbConnection, ByVal sSql As String, ByVal ParamArray Values() As Object) As Boolean
        Dim oTrans As OleDbTransaction = Nothing
        If oConn Is Nothing Then Return False
        Try
            oTrans = oConn.BeginTransaction()
            Using oCmd As New OleDbCommand(sSql, oConn, oTrans)
                AddParameters(oCmd, Values)
                oCmd.ExecuteNonQuery()
            End Using
            oTrans.Commit()
            Return True
        Catch ex As Exception
            If oTrans IsNot Nothing Then oTrans.Rollback()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs the statement in the caller's transaction, which the caller commits or rolls back;
    ''' without one it runs in a transaction of its own, as ExecuteNonQuery.
    ''' </summary>
    Friend Function ExecuteNonQueryIn(ByVal oConn As OleDbConnection, ByVal oTrans As OleDbTransaction, ByVal sSql As String, ByVal ParamArray Values() As Object) As Boolean
        If oTrans Is Nothing Then Return ExecuteNonQuery(oConn, sSql, Values)
        Try
            Using oCmd As New OleDbCommand(sSql, oTrans.Connection, oTrans)
                AddParameters(oCmd, Values)
                oCmd.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The parts of the display properties whose IDs stand in the first column of the table, in
    ''' PropIndex order, from the tables of the kind named (Component or Port): DisplayPropID,
    ''' isDesignProperty, Prefix, Suffix, ShowUnit and PropIndex, with the InternalName,
    ''' DisplayName, PropertyDataType and UnitCategory of their model property, or
    ''' DesignInternalName, DesignDispName and DesignUnitCat of their design property.
    ''' </summary>
    Friend Function GetDisplayPropertyInfoWithDetails(ByVal oConn As OleDbConnection, ByVal Kind As String, ByVal DisplayPropIDs As DataTable) As DataTable
        Dim oFilter As New ModelFilter
        oFilter.AddIn(Kind & "DisplayPropertyInfo.DisplayPropID", ColumnValues(DisplayPropIDs, DisplayPropIDs.Columns(0).ColumnName))
        If oFilter.WhereClause = String.Empty Then Return New DataTable("DisplayPropertyInfo")
        Dim sInfo As String = Kind & "DisplayPropertyInfo", sProperty As String = Kind & "Property", sDesign As String = Kind & "DesignProperty"
        Dim sSql As String = "Select " & sInfo & ".DisplayPropID, " & sInfo & ".isDesignProperty, " & sInfo & ".Prefix, " & sInfo & ".Suffix, " & sInfo & ".ShowUnit, " & sInfo & ".PropIndex," &
            " " & sProperty & ".InternalName, " & sProperty & ".DisplayName, " & sProperty & ".PropertyDataType, " & sProperty & ".UnitCategory," &
            " " & sDesign & ".InternalName As DesignInternalName, " & sDesign & ".DisplayName As DesignDispName, " & sDesign & ".UnitCategory As DesignUnitCat" &
            " From (" & sInfo & " Left Join " & sProperty & " On " & sInfo & ".PropertyID = " & sProperty & ".PropertyID)" &
            " Left Join " & sDesign & " On " & sInfo & ".PropertyID = " & sDesign & ".PropertyID" & oFilter.WhereClause & " Order By " & sInfo & ".PropIndex"
        Return FillDataTable(oConn, sSql, "DisplayPropertyInfo", oFilter.Values.ToArray())
    End Function

End Module
