Imports System.IO
Imports System.Resources
Public Class AddExternalResource


    Private Sub BtnBrowse_Click(sender As Object, e As EventArgs) Handles BtnBrowse.Click
        OpenFileDialog1.Title = "Select Resource File"
        OpenFileDialog1.FileName = String.Empty
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK AndAlso OpenFileDialog1.FileName <> String.Empty Then
            TextBox1.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub BtnMerge_Click(sender As Object, e As EventArgs) Handles BtnMerge.Click
        Dim counter As Int32 = 0
        Try
            Dim path As String = "D:\HyDraw V600 Series\SourceCode\RenneRo\RenneRo\HyDrawV600Localization.resx"
            ' File.Copy does not overwrite, so the fixed backup name must not already exist; the
            ' rename below moves it aside.
            File.Copy(path, "D:\HyDraw V600 Series\SourceCode\HyDraw ResourceBackup\HyDrawV600Localization.resx")
            ' At 14:05:09 this gives HyDrawV600Localization_14_5_9.resx, with no zero padding.
            Dim BackupName As String = "HyDrawV600Localization_" & Now.Hour & "_" & Now.Minute & "_" & Now.Second & ".resx"
            My.Computer.FileSystem.RenameFile("D:\HyDraw V600 Series\SourceCode\HyDraw ResourceBackup\HyDrawV600Localization.resx", BackupName)
            Dim resWriter As ResXResourceWriter = New ResXResourceWriter(path)
            Dim keyValues As Collection = Nothing
            Try
                keyValues = New Collection
                ' The main file is read here before Generate rewrites that same path.
                Dim rSXResourceReader As ResXResourceReader = New ResXResourceReader(path)
                Dim counterValue As IDictionaryEnumerator = rSXResourceReader.GetEnumerator()
                While (counterValue.MoveNext())
                    'Dismiss encoded data such as the icon
                    If (counterValue.Value.GetType() Is GetType(String)) Then
                        ' Only string entries are rewritten; non-string entries are absent from
                        ' the regenerated file, and their keys stay out of keyValues.
                        resWriter.AddResource(counterValue.Key, counterValue.Value)
                        ' Collection keys compare without regard to case, so an external key
                        ' differing only in case from a kept key is skipped below.
                        keyValues.Add(counterValue.Value, CType(counterValue.Key, String))
                    End If
                End While
                rSXResourceReader.Close()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            Dim recenrnfile As String = TextBox1.Text
            Dim rxReader As ResXResourceReader = New ResXResourceReader(recenrnfile)
            Dim FileEnumrator As IDictionaryEnumerator = rxReader.GetEnumerator
            While (FileEnumrator.MoveNext)
                If (Not (keyValues.Contains(FileEnumrator.Key)) And FileEnumrator.Key <> String.Empty) Then
                    resWriter.AddResource(FileEnumrator.Key, FileEnumrator.Value)
                End If
            End While
            rxReader.Close()
            resWriter.Generate()
            resWriter.Close()
            resWriter = Nothing
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub AddExternalResource_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
