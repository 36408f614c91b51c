' Turns caption text into resource keys: CreateKey title-cases the text with the invariant culture
' and strips spaces, then RemoveSpecialCharsFromKey removes punctuation, turns "&&" into "AND",
' and prefixes "k" to keys that start with a digit or equal one of seven Visual Basic keywords.
' The constructor also derives a log path beside the executing assembly.
Option Explicit On
Imports System.IO
Imports System.Globalization
Imports System.Security.Permissions
Imports System.Resources

Public Class Utility

    ''' <summary>
    ''' Set by the constructor; left String.Empty if that fails.
    ''' </summary>
    Private mLogFilePath As String = String.Empty


    Private mvarTextInfo As TextInfo

    Sub New()
        Try
            ' Invariant rules keep keys independent of the user's culture, so one caption gives
            ' the same key on every machine.
            mvarTextInfo = CultureInfo.InvariantCulture.TextInfo

            Dim LogInstallpath As String = Reflection.Assembly.GetExecutingAssembly.CodeBase

            ' Replace is case-sensitive, so "RenneRo.dll" is not matched.
            LogInstallpath = LogInstallpath.Replace("RenneRo.DLL", "RenneRo.log")

            Me.mLogFilePath = LogInstallpath.Remove(0, 8)
        Catch ex As Exception


        End Try
    End Sub

    Public Sub WriteLog(info As String)
        Try

        Catch ex As Exception

        End Try

    End Sub

    Private Sub CreateDir(path As String)
        Try
            Dim di As DirectoryInfo = New DirectoryInfo(path)

            If di.Exists = False Then
                Directory.CreateDirectory(path)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Example: "save as..." becomes "Save As...", then "SaveAs...", and RemoveSpecialCharsFromKey
    ''' drops the dots to give "SaveAs".
    ''' </summary>
    Public Function CreateKey(value As String) As String
        Dim pascalVersion As String = String.Empty

        Try
            ' ToTitleCase capitalises each word and lowercases the rest, but leaves all-uppercase
            ' words alone: "open FILE" becomes "Open FILE".
            pascalVersion = mvarTextInfo.ToTitleCase(value)
            pascalVersion = pascalVersion.Replace(" ", "")


        Catch ex As Exception
            ' A Nothing value makes ToTitleCase throw; pascalVersion then stays String.Empty and
            ' the returned key is empty, which callers treat as no key.
            If mLogFilePath IsNot String.Empty Then
                WriteLog("CreateKey - key not created for " & value)
            End If
        End Try
        Return FunctionsAndMethods.RemoveSpecialCharsFromKey(pascalVersion)
    End Function


End Class
Public Module FunctionsAndMethods

    Public Function RemoveSpecialCharsFromKey(TextString As String) As String
        'NOTE: The following statements replace any text string found with a blank string ("").

        Dim TextStringTemp As String
        TextStringTemp = TextString
        ' Blank input comes back unchanged, which is how an empty caption yields an empty key.
        If TextString.Trim = String.Empty Then
            Return TextString
        End If

        ' The test sees the text before punctuation is stripped: "3 points" reaches here as
        ' "3Points" and becomes "k3Points".
        If IsNumeric(TextString.Substring(0, 1)) Then
            TextString = "k" & TextString
        End If
        TextString = TextString.Replace("-", String.Empty)
        TextString = TextString.Replace("%", String.Empty)
        TextString = TextString.Replace("(", String.Empty)
        TextString = TextString.Replace(")", String.Empty)
        TextString = TextString.Replace("}", String.Empty)
        TextString = TextString.Replace("{", String.Empty)
        TextString = TextString.Replace("*", String.Empty)
        TextString = TextString.Replace("'", String.Empty)
        TextString = TextString.Replace(".", String.Empty)
        TextString = TextString.Replace("...", String.Empty)
        TextString = TextString.Replace(":", String.Empty)
        TextString = TextString.Replace("?", String.Empty)
        TextString = TextString.Replace("+/-", String.Empty)
        TextString = TextString.Replace("<<", String.Empty)
        TextString = TextString.Replace(">>", String.Empty)
        TextString = TextString.Replace("©", String.Empty)
        TextString = TextString.Replace("@", String.Empty)
        TextString = TextString.Replace("/", String.Empty)
        TextString = TextString.Replace("!", String.Empty)
        TextString = TextString.Replace(",", String.Empty)
        TextString = TextString.Replace(";", String.Empty)
        TextString = TextString.Replace(Chr(34), String.Empty)
        TextString = TextString.Replace("±", String.Empty)
        ' Runs after the single characters are gone; "Save && Exit" arrives as "Save&&Exit" and
        ' becomes "SaveANDExit".
        TextString = TextString.Replace("&&", "AND")

        TextString = TextString.Replace(Environment.NewLine, String.Empty)
        ' Whole-key, case-insensitive match only: "next" arrives as "Next" and becomes "kNext",
        ' while "NextPage" is left alone.
        If TextString.ToUpperInvariant = "Function".ToUpperInvariant Then

            TextString = "k" + TextString
        ElseIf TextString.ToUpperInvariant = "New".ToUpperInvariant Then
            TextString = "k" + TextString
        ElseIf TextString.ToUpperInvariant = "Next".ToUpperInvariant Then
            TextString = "k" + TextString
        ElseIf TextString.ToUpperInvariant = "Operator".ToUpperInvariant Then
            TextString = "k" + TextString
        ElseIf TextString.ToUpperInvariant = "Return".ToUpperInvariant Then
            TextString = "k" + TextString
        ElseIf TextString.ToUpperInvariant = "Select".ToUpperInvariant Then

            TextString = "k" + TextString

        ElseIf TextString.ToUpperInvariant = "String".ToUpperInvariant Then
            TextString = "k" + TextString
        End If
        ' If every character was stripped, the text as passed in is returned instead: "..." comes
        ' back as "...", not empty.
        If TextString.Trim <> String.Empty Then
            Return TextString
        End If
        Return TextStringTemp

    End Function
End Module
