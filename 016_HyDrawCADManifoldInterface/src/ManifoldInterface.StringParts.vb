' Splits a trimmed string into a text part and a number part, so the digits at its start or end
' can be separated from the rest. The splitter relies on the string checks and the two substring
' helpers below, which cut characters from the left or right end. If the string begins with a
' number, that number goes into FirstPart. Otherwise a number at the end goes into SecondPart. If
' there is no number at either end, the whole string is returned in FirstPart.
Option Strict Off
Option Explicit On

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports HyDrawCAD2021_Utility.UtilityFunctions
Imports VESTManifoldObject.VESTManifoldServerClass

Partial Public Class ManifoldInterface

    Private Sub SplitToTextAndNumberPart(ByVal TextToSplit As String, ByRef FirstPart As String, ByRef SecondPart As String)
        Dim i As Integer
        Dim TextLength As Integer

        FirstPart = ""
        SecondPart = ""

        TextToSplit = Trim(TextToSplit)
        TextLength = Len(TextToSplit)

        ' An empty string passes this check because the loop in the callee never runs, so both
        ' parts come back empty.
        If IsCompleteStringNumeric(TextToSplit) = True Then
            FirstPart = TextToSplit
        ElseIf IsNumeric(SubStringFromLeft(TextToSplit, 1)) = True Then
            For i = 1 To TextLength
                ' Grows the prefix while it stays numeric, e.g. "12A": "1" and "12" pass, "12A"
                ' fails, giving FirstPart "12" and SecondPart "A".
                If IsNumeric(SubStringFromLeft(TextToSplit, i)) = True And IsNumeric(SubStringFromRight(SubStringFromLeft(TextToSplit, i), 1)) = True Then
                    FirstPart = SubStringFromLeft(TextToSplit, i)
                    SecondPart = SubStringFromRight(TextToSplit, TextLength - i)
                Else
                    Exit For
                End If
            Next
        ElseIf IsNumeric(SubStringFromRight(TextToSplit, 1)) = True Then
            For i = 1 To TextLength
                ' Mirrors the prefix loop from the right, e.g. "AB12": "2" and "12" pass, "B12"
                ' fails, giving FirstPart "AB" and SecondPart "12".
                If IsNumeric(SubStringFromRight(TextToSplit, i)) = True And IsNumeric(SubStringFromLeft(SubStringFromRight(TextToSplit, i), 1)) = True Then
                    SecondPart = SubStringFromRight(TextToSplit, i)
                    FirstPart = SubStringFromLeft(TextToSplit, TextLength - i)
                Else
                    Exit For
                End If
            Next
        Else
            FirstPart = TextToSplit
        End If

    End Sub

    ''' <summary>
    ''' Requires every prefix, not only the whole string, to be numeric.
    ''' </summary>
    Private Function IsCompleteStringNumeric(ByRef StrToCheck As String) As Boolean
        Dim i As Integer
        Dim TextLength As Integer

        TextLength = Len(StrToCheck)

        For i = 1 To TextLength
            If IsNumeric(SubStringFromLeft(StrToCheck, i)) = False Then
                Return False
            End If
        Next

        Return True

    End Function
    Private Function SubStringFromLeft(ByVal Text As String, ByVal Length As Integer) As String
        Return Text.Substring(0, Length)
    End Function
    ''' <summary>
    ''' String.Substring throws if Length exceeds the text length, so callers keep Length within 0
    ''' to Text.Length.
    ''' </summary>
    Private Function SubStringFromRight(ByVal Text As String, ByVal Length As Integer) As String
        Return Text.Substring(Text.Length - Length, Length)
    End Function

    Public Enum ShapeSelectionOption As Integer
        ActivePage = 1
        UserSelection = 2
    End Enum

End Class
