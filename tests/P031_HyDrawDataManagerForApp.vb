Imports HyDrawDataManagerForApp

Public Class P031_HyDrawDataManagerForApp

    <Fact>
    Public Sub SqlIsWrittenForTheLibraryInUse()
        Try
            MiscFunctions.UseSQLLibrary = False
            Assert.Equal("'O''Ring'", MiscFunctions.AddQuotes("O'Ring"))
            Assert.Equal("True", MiscFunctions.GetBooleanValue(True))
            Assert.Equal("TEXT(50)", MiscFunctions.GetDataType("TEXT(50)"))
            Assert.EndsWith("Data Source=" & IO.Path.Combine("/lib", "HyDrawData.mdb") & ";", MiscFunctions.GetConnectionString("/lib", "HyDrawData.mdb"))
            MiscFunctions.UseSQLLibrary = True
            Assert.Equal("N'O''Ring'", MiscFunctions.AddQuotes("O'Ring"))
            Assert.Equal("0", MiscFunctions.GetBooleanValue(False))
            Assert.Equal("NVARCHAR(50)", MiscFunctions.GetDataType("TEXT(50)"))
            Assert.Equal("BIT", MiscFunctions.GetDataType("LOGICAL"))
            Assert.Contains("Data Source=server1;Initial Catalog=HyDrawData;", MiscFunctions.GetConnectionString("server1", "HyDrawData.mdb"))
        Finally
            MiscFunctions.UseSQLLibrary = False
        End Try
    End Sub

End Class
