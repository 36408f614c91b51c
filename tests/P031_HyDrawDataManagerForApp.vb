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

    Private Shared Function NewTable(ByVal ParamArray Columns() As String) As DataTable
        Dim oTable As New DataTable("Rows")
        For Each sColumn As String In Columns
            oTable.Columns.Add(sColumn, If(sColumn.EndsWith("ID"), GetType(Integer), If(sColumn = "IsWebFolder", GetType(Boolean), GetType(String))))
        Next
        Return oTable
    End Function

    ''' <summary>
    ''' The model searches' WHERE clause: each given input adds its condition and binds its value
    ''' in order; empty texts, blank names and type 0 ("all types") add nothing.
    ''' </summary>
    <Fact>
    Public Sub SearchConditionsBindTheGivenInputsInOrder()
        Dim oFilter As New ModelFilter
        oFilter.AddIn("ComponentModel.ComponentTypeID", {0})
        oFilter.AddIn("Manufacturer.Manufacturer", {"Contoso", "", Nothing, "Northwind"})
        oFilter.AddContains("ComponentModel.ModelCode", " CYL ")
        oFilter.AddContains("ComponentModel.PartNumber", "")
        oFilter.AddEqual("ComponentModel.BaseModel", "CYL-50")
        Assert.Equal(" Where Manufacturer.Manufacturer In (?, ?) and ComponentModel.ModelCode Like ? and ComponentModel.BaseModel = ?", oFilter.WhereClause)
        Assert.Equal(New Object() {"Contoso", "Northwind", "%CYL%", "CYL-50"}, oFilter.Values.ToArray())
        Assert.Equal(String.Empty, New ModelFilter().WhereClause)
    End Sub

    ''' <summary>
    ''' The rows of the model queries become one row a model: its columns, a column a property
    ''' with its value, and the path of its data sheet (the document so described, else the first).
    ''' </summary>
    <Fact>
    Public Sub ModelRowsBecomeOneRowAModelWithItsValuesAndDataSheet()
        Dim dtModels As DataTable = NewTable("ModelCodeID", "ModelCode", "BaseModel", "PartNumber", "Manufacturer", "Description", "ComponentTypeID")
        dtModels.Rows.Add(4, "CYL-50-30-200", "CYL-50", "C-3001", "Contoso", "Cylinder", 2)
        dtModels.Rows.Add(5, "CYL-63-36-300", "CYL-63", DBNull.Value, "Northwind", "Cylinder", 2)
        Dim dtValues As DataTable = NewTable("ModelCodeID", "InternalName", "PropertyValue")
        dtValues.Rows.Add(4, "Bore", "50")
        dtValues.Rows.Add(5, "Stroke", "300")
        Dim dtDocuments As DataTable = NewTable("ModelCodeID", "FileName", "Description", "FolderName", "FolderPath", "IsWebFolder")
        dtDocuments.Rows.Add(4, "c.dwg", "Drawing", "Cyl", "C:\Docs\", False)
        dtDocuments.Rows.Add(4, "c.pdf", "Data Sheet", "\Cyl", "C:\Docs", False)
        dtDocuments.Rows.Add(5, "d.pdf", "Manual", "pumps", "http://srv/docs", True)
        Dim oTable As DataTable = BuildModelTable(dtModels, dtValues, dtDocuments, True)
        Assert.Equal({"ModelCodeID", "ModelCode", "BaseModel", "PartNumber", "Manufacturer", "Description", "ComponentTypeID", "Bore", "Stroke", "DataSheet"},
                     oTable.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName).ToArray())
        Assert.Equal("50", oTable.Rows(0)("Bore"))
        Assert.True(IsDBNull(oTable.Rows(0)("Stroke")))
        Assert.Equal(String.Empty, oTable.Rows(1)("PartNumber"))
        Assert.Equal("C:\Docs\Cyl\c.pdf", oTable.Rows(0)("DataSheet"))
        Assert.Equal("http://srv/docs/pumps/d.pdf", oTable.Rows(1)("DataSheet"))
        Assert.True(HasMultipleModelFamilies(oTable))
        Assert.False(BuildModelTable(dtModels, dtValues, Nothing, False).Columns.Contains("DataSheet"))
    End Sub

    ''' <summary>
    ''' The search criteria come in triples (property, value, upper end of a range) with a
    ''' comparison each: numbers compare as numbers, a range keeps the values between its ends,
    ''' text is equal in any case, a criterion without value is skipped and one on a property no
    ''' model has leaves none.
    ''' </summary>
    <Fact>
    Public Sub PropertyCriteriaKeepTheModelsThatMeetThem()
        Dim NewModels = Function()
                            Dim oTable As DataTable = NewTable("ModelCodeID", "Pressure", "Voltage")
                            oTable.Rows.Add(1, "210", "24 VDC")
                            oTable.Rows.Add(2, "250", "230 VAC")
                            oTable.Rows.Add(3, "180", "")
                            Return oTable
                        End Function
        Dim Kept = Function(oTable As DataTable) oTable.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("ModelCodeID"))).ToArray()
        Assert.Equal({1, 2}, Kept(FilterModels(NewModels(), {"Pressure", "200", Nothing}, {" >="})))
        Assert.Equal({1, 3}, Kept(FilterModels(NewModels(), {"Pressure", "170", "220"}, {" >="})))
        Assert.Equal({2}, Kept(FilterModels(NewModels(), {"Pressure", "200", Nothing, "Voltage", "230 vac", Nothing}, {">=", "  ="})))
        Assert.Equal({1, 2, 3}, Kept(FilterModels(NewModels(), {"Pressure", "", Nothing, Nothing, "5", Nothing}, {"=", "="})))
        Assert.Empty(Kept(FilterModels(NewModels(), {"Flow", "10", Nothing}, {"="})))
        Assert.True(MatchesCriterion("2.5", "<", "3", Nothing))
        Assert.False(MatchesCriterion("abc", ">=", "3", Nothing))
    End Sub

    ''' <summary>
    ''' A row of a property table becomes a property as the grids show it, and a model's row
    ''' gives the properties their values by internal name.
    ''' </summary>
    <Fact>
    Public Sub PropertyRowsBecomePropertySpecsWithTheModelsValues()
        Dim dtProperties As DataTable = NewTable("PropertyID", "InternalName", "DisplayName", "PropertyDataType", "UnitCategory", "DisplayProperty", "SortKey")
        dtProperties.Rows.Add(1, "Pressure", "Pressure", "2", "2", "True", "1")
        dtProperties.Rows.Add(2, "WithOring", "With O-ring", "4", DBNull.Value, "False", DBNull.Value)
        Dim oPressure As HyDrawSystem.PropertySpec = ComponentData.ToPropertySpec(dtProperties.Rows(0), True)
        Dim oOring As HyDrawSystem.PropertySpec = ComponentData.ToPropertySpec(dtProperties.Rows(1), False)
        Assert.Equal(HyDrawSystem.PropertySpec.EnumDataType.Numerical, oPressure.Datatype)
        Assert.Equal(2, oPressure.UnitCategory)
        Assert.True(oPressure.Visible And oPressure.Displayable And oPressure.DesignProperty)
        Assert.False(oPressure.ShowList)
        Assert.Equal(0, oOring.UnitCategory)
        Assert.True(oOring.ShowList)
        Assert.False(oOring.Visible)
        Dim oProperties As New HyDrawSystem.Properties
        oProperties.AddProperty(oPressure)
        oProperties.AddProperty(oOring)
        Dim dtModel As DataTable = NewTable("ModelCodeID", "Pressure")
        dtModel.Rows.Add(7, "210")
        ComponentData.SetModelValues(oProperties, dtModel.Rows(0))
        Assert.Equal("210", oPressure.Value)
        Assert.Equal("210", oPressure.InitalValue)
        Assert.Equal(String.Empty, oOring.Value)
    End Sub

End Class
