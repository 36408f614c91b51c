' Merges the string resources of a user-chosen .resx file into a fixed localization .resx. The
' browse button puts the chosen path into TextBox1, and the merge button reads it from there. The
' merge first backs up the main file under a timestamped name. It then streams the main file's
' string entries and the chosen file's new keys into one in-memory writer, and finally overwrites
' the main file. The keyValues collection carries the main file's keys from the first read loop to
' the second.
Imports System.IO
Imports System.Resources
Public Class AddExternalResource


    Private Sub BtnBrowse_Click(sender As Object, e As EventArgs) Handles BtnBrowse.Click
        OpenFileDialog1.Title = "Select Resource File"
        OpenFileDialog1.FileName = String.Empty
        ' TextBox1 changes only when the dialog returns OK with a non-empty name; on cancel the
        ' earlier path stays.
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK AndAlso OpenFileDialog1.FileName <> String.Empty Then
            TextBox1.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub BtnMerge_Click(sender As Object, e As EventArgs) Handles BtnMerge.Click
        Dim counter As Int32 = 0
        Try
            Dim path As String = "D:\HyDraw V600 Series\SourceCode\RenneRo\RenneRo\HyDrawV600Localization.resx"
            ' File.Copy overwrites a fixed-name copy that a failed rename left behind; the rename
            ' below moves it aside.
            File.Copy(path, "D:\HyDraw V600 Series\SourceCode\HyDraw ResourceBackup\HyDrawV600Localization.resx", True)
            ' On 3 May 2024 at 14:05:09 this gives HyDrawV600Localization_20240503_14_5_9.resx; the time has no zero padding.
            Dim BackupName As String = "HyDrawV600Localization_" & Now.ToString("yyyyMMdd") & "_" & Now.Hour & "_" & Now.Minute & "_" & Now.Second & ".resx"
            My.Computer.FileSystem.RenameFile("D:\HyDraw V600 Series\SourceCode\HyDraw ResourceBackup\HyDrawV600Localization.resx", BackupName)
            ' The writer targets memory, so the main file is rewritten at the end only after both
            ' readers have closed.
            Dim resBuffer As MemoryStream = New MemoryStream()
            Dim resWriter As ResXResourceWriter = New ResXResourceWriter(resBuffer)
            Dim keyValues As Collection = Nothing
            ' The main file is read here before the merged result rewrites that same path.
            Dim rSXResourceReader As ResXResourceReader = New ResXResourceReader(path)
            Try
                keyValues = New Collection
                Dim counterValue As IDictionaryEnumerator = rSXResourceReader.GetEnumerator()
                While (counterValue.MoveNext())
                    'Dismiss encoded data such as the icon
                    If (counterValue.Value IsNot Nothing AndAlso counterValue.Value.GetType() Is GetType(String)) Then
                        resWriter.AddResource(counterValue.Key, counterValue.Value)
                        ' The collection is keyed by resource name, and the Contains check keeps a
                        ' repeated key from raising on Add.
                        If Not keyValues.Contains(CType(counterValue.Key, String)) Then keyValues.Add(counterValue.Value, CType(counterValue.Key, String))
                    End If
                End While
            Catch ex As Exception
                MsgBox(ex.Message)
                ' The Finally still closes the reader, and the main file is left untouched apart
                ' from the backup already made.
                Exit Sub
            Finally
                rSXResourceReader.Close()
            End Try
            Dim recenrnfile As String = TextBox1.Text
            Dim rxReader As ResXResourceReader = New ResXResourceReader(recenrnfile)
            Try
                Dim FileEnumrator As IDictionaryEnumerator = rxReader.GetEnumerator
                While (FileEnumrator.MoveNext)
                    ' Keys already taken from the main file win: if both files define "Save", the
                    ' external value is skipped. External values of any type are added here,
                    ' unlike the main file's string-only filter.
                    If (Not (keyValues.Contains(FileEnumrator.Key)) And FileEnumrator.Key <> String.Empty) Then
                        resWriter.AddResource(FileEnumrator.Key, FileEnumrator.Value)
                    End If
                End While
            Finally
                rxReader.Close()
            End Try
            ' Generate writes the XML into the memory stream; ToArray still returns the bytes
            ' after Close.
            resWriter.Generate()
            resWriter.Close()
            File.WriteAllBytes(path, resBuffer.ToArray())
            resWriter = Nothing
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub AddExternalResource_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
