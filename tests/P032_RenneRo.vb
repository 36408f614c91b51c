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

End Class
