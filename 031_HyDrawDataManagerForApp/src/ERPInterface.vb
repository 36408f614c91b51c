Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Windows.Forms

''' <summary>
''' Holds one OLE DB connection to an Excel workbook. It is opened in the constructor and closed by
''' CloseConnection or Dispose.
''' </summary>
Public Class ERPInterface
    Implements IDisposable
    Private oERPExcelPAth As String
    Private ODbConnection As OleDbConnection = Nothing

    Private disposed As Boolean = False
    'Implement IDisposable
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                ' Insert code to free managed resources.
                Me.disposed = True
            End If
        End If
        ' Insert code to free shared resources.
        CloseConnection()

    End Sub
    ' Do not make this method Overridable.
    ' A derived class should not be allowed
    ' to override this method.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    Public Function ReadExcel(sqlReadExcel As String) As DataTable
        Dim dtModelProperty As DataTable = Nothing
        Try

            ' A Nothing or empty query returns Nothing. A failed Fill passes its exception
            ' on to the caller.
            If sqlReadExcel <> Nothing Then
                dtModelProperty = New DataTable(("ModelProperties"))
                Dim oAdapter As OleDbDataAdapter = New OleDbDataAdapter(sqlReadExcel, ODbConnection)
                Try
                    oAdapter.Fill(dtModelProperty)
                Catch ex As Exception
                    Throw
                Finally
                    oAdapter.Dispose()
                    oAdapter = Nothing
                End Try

            End If
        Catch ex As Exception
            Throw
        End Try
        Return dtModelProperty
    End Function

    Public Sub New(ERPPath As String)

        Try
            oERPExcelPAth = ERPPath
            ' "OLE DB Services = -4" turns off provider session pooling and automatic transaction
            ' enlistment. ERPPath is placed into the string unchanged.
            Dim strConnectionString As String = "Provider=Microsoft.ACE.OLEDB.16.0;OLE DB Services = -4;Data Source=" & ERPPath & ";Extended Properties=excel 8.0;"
            ODbConnection = New OleDbConnection(strConnectionString)
            ' Any exception raised while opening is passed on to the caller.
            ODbConnection.Open()
        Catch ex As Exception
            Throw

        End Try


    End Sub
    Public Sub CloseConnection()
        Try
            If ODbConnection IsNot Nothing Then
                ODbConnection.Close()
                ' Clearing the field makes repeated Close or Dispose calls skip the Close.
                ODbConnection = Nothing

            End If
            ' This lets pooled OLE DB provider resources be freed once no connection still uses
            ' them.
            OleDbConnection.ReleaseObjectPool()
        Catch ex As Exception

        End Try
    End Sub
    Shared Sub Log(str As String)

    End Sub

End Class
