' Orders TreeNodes by text, except that root nodes whose names both start with NET are compared by
' length first.
Imports System.Collections.Generic
Imports System.Windows.Forms

Public Class NodeSorter
    Inherits Comparer(Of TreeNode)

    Public Overrides Function Compare(ByVal x As TreeNode, ByVal y As TreeNode) As Integer
        'Compare x and y
        If x.Parent Is Nothing And y.Parent Is Nothing Then
            If x.Text.StartsWith("NET") And y.Text.StartsWith("NET") Then
                ' Shorter names sort first, so NET2 precedes NET10; names of equal length fall
                ' back to text order.
                If Not x.Text.Length = y.Text.Length Then
                    Return x.Text.Length - y.Text.Length
                Else
                    Return String.Compare(x.Text, y.Text)
                End If
            End If
        Else

        End If
        Return String.Compare(x.Text, y.Text)
    End Function

End Class
