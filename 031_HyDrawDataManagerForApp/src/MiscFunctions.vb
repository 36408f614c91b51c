''' <summary>
''' How SQL text is written for the data library in use: an Access (Jet/ACE) file by default, or a
''' SQL Server library when UseSQLLibrary is set (CUtility.UseSQLLibrary, given to the data
''' managers when they open their connection).
''' </summary>
Public Module MiscFunctions

    Public UseSQLLibrary As Boolean = False

    ''' <summary>
    ''' A quoted string literal, single quotes doubled. A SQL Server literal takes the N prefix so
    ''' it is sent as Unicode. For example, O'Ring gives 'O''Ring' or N'O''Ring'.
    ''' </summary>
    Public Function AddQuotes(ByVal Value As String) As String
        Dim sQuoted As String = "'" & Replace(CStr(Value), "'", "''") & "'"
        If UseSQLLibrary Then Return "N" & sQuoted
        Return sQuoted
    End Function

    ''' <summary>
    ''' A Boolean literal: 1 or 0 for a SQL Server bit, True or False for an Access Yes/No field.
    ''' </summary>
    Public Function GetBooleanValue(ByVal Value As Boolean) As String
        If UseSQLLibrary Then Return If(Value, "1", "0")
        Return If(Value, "True", "False")
    End Function

    ''' <summary>
    ''' The column type for CREATE TABLE, given by its Access name (Number, DOUBLE, LOGICAL,
    ''' TEXT(n)); a SQL Server library gets its own name for the same type.
    ''' </summary>
    Public Function GetDataType(ByVal AccessType As String) As String
        If Not UseSQLLibrary Then Return AccessType
        Select Case AccessType.ToUpperInvariant()
            Case "NUMBER"
                Return "INT"
            Case "DOUBLE"
                Return "FLOAT"
            Case "LOGICAL"
                Return "BIT"
            Case Else
                ' TEXT(50) becomes NVARCHAR(50).
                Return AccessType.ToUpperInvariant().Replace("TEXT", "NVARCHAR")
        End Select
    End Function

    ''' <summary>
    ''' The OLE DB connection string of a data library: the .mdb file in DataPath, or on a SQL
    ''' Server library the database of that name on the server that DataPath names.
    ''' </summary>
    Public Function GetConnectionString(ByVal DataPath As String, ByVal LibraryName As String) As String
        If UseSQLLibrary Then
            Return "Provider=SQLOLEDB;Data Source=" & DataPath & ";Initial Catalog=" & IO.Path.GetFileNameWithoutExtension(LibraryName) & ";Integrated Security=SSPI;"
        End If
        Return "Provider=Microsoft.ACE.OLEDB.16.0;Data Source=" & IO.Path.Combine(DataPath, LibraryName) & ";"
    End Function

End Module
