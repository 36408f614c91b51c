Imports System.Globalization

Partial Public Class Columns
    ''' <summary>
    ''' Matching is case-insensitive. LEFT, CENTER and RIGHT give 0, 1 and 2, and anything else
    ''' gives 0. ColAlignment must be set.
    ''' </summary>
    Public ReadOnly Property IntColAlignment As String
        Get
            Dim oculInfo As CultureInfo = New CultureInfo("en-US")
            If mvrcolAlignment.ToUpper(oculInfo) = "CENTER" Then
                Return 1
            ElseIf mvrcolAlignment.ToUpper(oculInfo) = "RIGHT" Then
                Return 2
            Else
                Return 0
            End If
        End Get
    End Property
End Class
