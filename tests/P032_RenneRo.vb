Imports RenneRo

Public Class P032_RenneRo

    <Fact>
    Public Sub KeysThatCommandsAskForReturnTheirText()
        Dim res As New ResManager()
        ' The selection prompt of HyDrawCommands, and a keyword of HyDrawChangeTextHeight that the
        ' command compares with the text of the key "Item".
        Assert.Equal("Select symbols", res.GetString("SelectSymbols"))
        Assert.Equal("Item", res.GetString("PromptoptionItemID"))
        Assert.Equal(res.GetString("Item"), res.GetString("PromptoptionItemID"))
        ' Special characters are left out of the key, as 015 asks with a full stop.
        Assert.Equal("Drawing file not exist or using demo version.", res.GetString("DrawingFileNotExistOrUsingDemoVersion."))
    End Sub

    <Fact>
    Public Sub UpdateFromResourceFileTranslatesAFormsCaptions()
        Using form As New AddExternalResource()
            form.Label1.Text = "no item selected"
            form.TextBox1.Text = "no item selected"
            form.BtnBrowse.Text = "no item selected"
            form.BtnBrowse.Tag = "N/A"
            Dim title As String = "no item selected"
            Dim res As New ResManager()
            res.UpdateFromResourceFile(form.Controls, title)
            Assert.Equal("No item selected", form.Label1.Text)
            Assert.Equal("No item selected", title)
            ' Text boxes hold the user's input, and a control tagged N/A keeps its text.
            Assert.Equal("no item selected", form.TextBox1.Text)
            Assert.Equal("no item selected", form.BtnBrowse.Text)
        End Using
    End Sub

    <Fact>
    Public Sub GetStringOfAMissingKeyIsEmpty()
        ' Nothing comes back for a missing key; callers compare it with String.Empty.
        Assert.True(New ResManager().GetString("NoSuchKeyAnywhere") = String.Empty)
    End Sub

    ''' <summary>
    ''' Runs Action in a new folder that stands for the developer's drives: under Mono the resource
    ''' tools' fixed paths (D:\..., E:\...) land below the current folder. Message boxes are closed;
    ''' their texts come back.
    ''' </summary>
    Private Shared Function InDrives(ByVal Action As Action) As List(Of String)
        Dim shown As New List(Of String)
        Dim was As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        Dim tm As Timer = P017_SelsaRen.CloseMessages(shown)
        Try
            Action()
        Finally
            tm.Dispose()
            Environment.CurrentDirectory = was
        End Try
        Return shown
    End Function

    Private Shared Sub WriteResx(ByVal FileName As String, ByVal ParamArray KeysAndValues() As String)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(FileName))
        Using w As New Resources.ResXResourceWriter(FileName)
            For i As Integer = 0 To KeysAndValues.Length - 1 Step 2
                w.AddResource(KeysAndValues(i), KeysAndValues(i + 1))
            Next
        End Using
    End Sub

    ''' <summary>The names of a resource file's entries, sorted, each as often as it is written.</summary>
    Private Shared Function Keys(ByVal FileName As String) As String()
        Return XDocument.Load(FileName).Root.Elements("data").Select(Function(d) d.Attribute("name").Value).OrderBy(Function(k) k).ToArray()
    End Function

    <Fact>
    Public Sub MergeAddsNewKeysAndAnEmptyFileBoxLeavesTheMainFileWhole()
        Dim main As String = "D:/HyDraw V600 Series/SourceCode/RenneRo/RenneRo/HyDrawV600Localization.resx"
        Dim shown As List(Of String) = InDrives(
            Sub()
                IO.Directory.CreateDirectory("D:/HyDraw V600 Series/SourceCode/HyDraw ResourceBackup")
                WriteResx(main, "Save", "Save")
                WriteResx("external/more.resx", "save", "Save", "Open", "Open")
                Using form As New AddExternalResource()
                    form.Show()
                    form.TextBox1.Text = "external/more.resx"
                    form.BtnMerge.PerformClick()
                    Assert.Equal({"Open", "Save"}, Keys(main))
                    ' Each merge keeps a backup named by its second.
                    Threading.Thread.Sleep(1100)
                    form.TextBox1.Text = ""
                    form.BtnMerge.PerformClick()
                End Using
                Assert.Equal({"Open", "Save"}, Keys(main))
            End Sub)
        Assert.Equal(1, shown.Count)
    End Sub

    <Fact>
    Public Sub SaveToResourceFileWritesACaptionMetTwiceOnce()
        Dim main As String = "E:/HyDraw CAD2019 Series/SourceCode/RenneRo/RenneRo/HyDrawCADLocalization.resx"
        InDrives(
            Sub()
                IO.Directory.CreateDirectory("E:/HyDraw CAD2019 Series/SourceCode/HyDraw ResourceBackup")
                WriteResx(main, "Close", "Close")
                Using form As New Form()
                    form.Controls.Add(New Label() With {.Text = "Save file"})
                    form.Controls.Add(New Label() With {.Text = "Save file"})
                    Dim strip As New ToolStrip()
                    strip.Items.Add(New ToolStripButton("Open") With {.ToolTipText = "Open"})
                    form.Controls.Add(strip)
                    Call New ResWriter().SaveToResourceFile(form.Controls, "Main")
                End Using
                Assert.Equal({"Close", "Main", "Open", "SaveFile"}, Keys(main))
            End Sub)
    End Sub

End Class
