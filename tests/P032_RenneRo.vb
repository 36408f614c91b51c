Imports RenneRo

Public Class P032_RenneRo

    <Fact>
    Public Sub GetStringOfAMissingKeyIsEmpty()
        Assert.Equal("", New ResManager().GetString("NoSuchKeyAnywhere"))
    End Sub

End Class
