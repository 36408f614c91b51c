' Reads and edits the subsystem library over one OLE DB connection opened in the constructor, with
' a second data manager on the data library for application names, units and property types.
' Subsystems are read through one joined query, and PopulateOptionalProperties then widens the
' result with a string column for each optional property found in the value table. Mandatory
' values therefore sit in SubSystem columns, while optional ones sit in SubSystemPropertyValue
' rows. Writers keep that split: IsMandatoryProperty decides whether a value goes to a column or
' replaces a value row, and the master-value methods make the same test. Table and column names
' built from property names pass through Bracket, and values are passed as ? parameters.
Imports System.Data.OleDb
Imports HyDrawSystem
Imports HyDrawSystem.Utilities

''' <summary>
''' The subsystem library (CUtility.SubsystemDatabaseName in the subsystem data folder): drawings
''' saved as subsystems, their categories and properties. Tables: SubSystem (SubSystemID,
''' ModelCode, Description, Manufacturer, DrawingName, CategoryID, ApplicationID), the mandatory
''' properties being its columns; SubSystemCategory (CategoryID, Category); SubSystemProperty
''' (PropertyID, InternalName, DisplayName, PropertyDataType, UnitCategory, SortKey, IsMandatory,
''' UsedWithHydraulic, UsedWithPneumatic, UsedWithElectrical); SubSystemPropertyValue
''' (SubSystemID, PropertyID, PropertyValue), the values of the optional properties; SubSystemInfo
''' (CurrentUnitType); and a master table of values for a property, named as the property, with
''' the columns Name and NameID (such as Manufacturer and ManufacturerID). Applications and units
''' are those of the data library.
''' </summary>
Public Class SubSystemsData
    Implements IDisposable

    ''' <summary>
    ''' Connection to the subsystem database, opened in the constructor and closed by Dispose; every
    ''' query of this class except those in DeleteSubSystemFolder uses it.
    ''' </summary>
    Private oConn As OleDbConnection
    ''' <summary>
    ''' Data library manager, used to turn application names into IDs and back, and to look up
    ''' default units and property type names.
    ''' </summary>
    Private mvarHyDrawGenData As HyDrawGenData
    ''' <summary>
    ''' Kept only so that DeleteSubSystemFolder can open the menu database of a symbol library on
    ''' its own connection.
    ''' </summary>
    Private mvarUtility As HyDrawCAD2021_Utility.CUtility

    ''' <summary>
    ''' Uses a Left Join so that a subsystem whose CategoryID matches no category is still listed,
    ''' with a null Category. GetSubSystems appends its Where clause to this text, and
    ''' GetSubSystemProperties appends its own.
    ''' </summary>
    Private Const SubSystemSql As String = "Select SubSystem.SubSystemID, SubSystem.ModelCode, SubSystem.Description, SubSystem.Manufacturer, SubSystem.DrawingName, SubSystemCategory.Category" &
        " From SubSystem Left Join SubSystemCategory On SubSystem.CategoryID = SubSystemCategory.CategoryID"

    Public Sub New(ByVal SubSystemDataPath As String, ByVal DataPath As String, ByVal oUtility As HyDrawCAD2021_Utility.CUtility)
        mvarUtility = oUtility
        ' The database file name comes from the utility object rather than from a parameter, so
        ' SubSystemDataPath only gives the folder.
        oConn = OpenConnection(SubSystemDataPath, oUtility, oUtility.SubsystemDatabaseName)
        ' Opens its own connection to the data library; Dispose releases it together with oConn.
        mvarHyDrawGenData = New HyDrawGenData(DataPath, oUtility)
    End Sub

    ''' <summary>
    ''' Each member is set to Nothing after release, so calling Dispose a second time does nothing.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If oConn IsNot Nothing Then
            oConn.Close()
            oConn = Nothing
        End If
        If mvarHyDrawGenData IsNot Nothing Then
            mvarHyDrawGenData.Dispose()
            mvarHyDrawGenData = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Every table or column name that is built from a property name goes through this before it is
    ''' joined into SQL text; only names can't be passed as ? parameters.
    ''' </summary>
    Private Shared Function Bracket(ByVal Name As String) As String
        Return ConnectionLineData.BracketName(Name)
    End Function

#Region "Subsystems"

    ''' <summary>
    ''' The subsystems of the category, manufacturer, application and model code text given (an
    ''' empty or 0 input selects all): SubSystemID, ModelCode, Description, Manufacturer,
    ''' DrawingName, Category and a column for each optional property that one of them has.
    ''' </summary>
    Public Function GetSubSystems(ByVal Category As String, ByVal Manufacturer As String, ByVal ModelCode As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawCAD2021_Utility.Settings.EnumUnitType) As DataTable
        Dim oFilter As New ModelFilter
        oFilter.AddEqual("SubSystemCategory.Category", Category)
        oFilter.AddEqual("SubSystem.Manufacturer", Manufacturer)
        oFilter.AddContains("SubSystem.ModelCode", ModelCode)
        ' An ApplicationID of 0 or below adds no condition, so subsystems of all applications are
        ' read.
        If ApplicationID > 0 Then oFilter.Add("SubSystem.ApplicationID = ?", ApplicationID)
        ' The filter's Where text goes in front of Order By, and its collected values fill the ?
        ' placeholders. With no conditions, the query reads every subsystem ordered by model code.
        Dim oTable As DataTable = FillDataTable(oConn, SubSystemSql & oFilter.WhereClause & " Order By SubSystem.ModelCode", "SubSystem", oFilter.Values.ToArray())
        ' The optional properties are added after the query, because they are rows of the value
        ' table rather than columns of SubSystem.
        PopulateOptionalProperties(oTable)
        Return oTable
    End Function

    ''' <summary>
    ''' As GetSubSystems, keeping the subsystems whose values meet the three criteria (a property,
    ''' a value and, for a range, its upper end).
    ''' </summary>
    Public Function SearchSubSystemsForCAD(ByVal CategoryName As String, ByVal Manufacturer As String, ByVal ModelCode As String, ByVal ApplicationID As Integer, ByVal UnitType As EnumUnitType,
                                           ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String,
                                           ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String,
                                           ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String) As DataTable
        ' UnitType is passed on unchanged. The three filters below then narrow this one table.
        Dim oTable As DataTable = GetSubSystems(CategoryName, Manufacturer, ModelCode, ApplicationID, UnitType)
        ' The three calls act on the same table one after another, so a subsystem is kept only
        ' when it passes every criterion that is given.
        FilterDataByPropertyValue(oTable, param1, param1value1, param1value2)
        FilterDataByPropertyValue(oTable, param2, param2value1, param2value2)
        FilterDataByPropertyValue(oTable, param3, param3value1, param3value2)
        Return oTable
    End Function

    ''' <summary>
    ''' Adds to a table of subsystems (with SubSystemID) a column for each optional property that
    ''' one of them has, holding their values.
    ''' </summary>
    Public Sub PopulateOptionalProperties(ByRef tempTable As DataTable)
        ' A table without SubSystemID can't be matched to value rows, so it is returned unchanged.
        If Not tempTable.Columns.Contains("SubSystemID") Then Exit Sub
        ' Reads the values of all subsystems at once, ordered by SortKey, so that new columns are
        ' added in sort-key order of first appearance.
        Dim dtValues As DataTable = FillDataTable(oConn, "Select SubSystemPropertyValue.SubSystemID, SubSystemProperty.InternalName, SubSystemPropertyValue.PropertyValue" &
            " From SubSystemPropertyValue Inner Join SubSystemProperty On SubSystemPropertyValue.PropertyID = SubSystemProperty.PropertyID Order By SubSystemProperty.SortKey", "SubSystemPropertyValue")
        For Each oValue As DataRow In dtValues.Rows
            ' Finds the row of the value's subsystem in the table; values of subsystems that the
            ' table doesn't hold are skipped on the next line.
            Dim oRows() As DataRow = tempTable.Select("SubSystemID = " & CInt(oValue("SubSystemID")))
            If oRows.Length = 0 Then Continue For
            ' A column is added only when some subsystem in the table has a value for it; rows
            ' without a value stay DBNull in that column. Columns are always of type String,
            ' whatever the property's data type.
            If Not tempTable.Columns.Contains(CStr(oValue("InternalName"))) Then tempTable.Columns.Add(CStr(oValue("InternalName")), GetType(String))
            ' Only the first matching row is written, since each SubSystemID appears once in the
            ' query result.
            oRows(0)(CStr(oValue("InternalName"))) = oValue("PropertyValue")
        Next
    End Sub

    ''' <summary>
    ''' Keeps the subsystems whose value of the property equals param1value1, or lies between it and
    ''' param1value2; an empty property or value keeps them all.
    ''' </summary>
    Public Sub FilterDataByPropertyValue(ByRef DataToFilter As DataTable, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String)
        ' An upper end that is blank or whitespace is turned into Nothing, so FilterModels gets no
        ' upper end rather than blank text. The operator list holds only "=".
        If param1value2 IsNot Nothing AndAlso param1value2.Trim() = String.Empty Then param1value2 = Nothing
        FilterModels(DataToFilter, {param1, param1value1, param1value2}, {"="})
    End Sub

    ''' <summary>
    ''' The row of GetSubSystems of one subsystem.
    ''' </summary>
    Public Function GetSubSystemProperties(ByVal SubsystemId As String) As DataTable
        ' CInt on the text ID throws for text that isn't a number. An unknown ID gives a table
        ' with no rows.
        Dim oTable As DataTable = FillDataTable(oConn, SubSystemSql & " Where SubSystem.SubSystemID = ?", "SubSystem", CInt(SubsystemId))
        PopulateOptionalProperties(oTable)
        Return oTable
    End Function

    ''' <summary>
    ''' The properties of the subsystem's application with the subsystem's values; SubsystemTypeProp
    ''' gets its Application and Category.
    ''' </summary>
    Public Function GetSubSystemProperties(ByVal CompleteModelcode As String, ByVal UnitType As EnumUnitType, ByRef SubsystemTypeProp As Properties) As Properties
        ' An unknown model code gives the ID 0, and the queries below then find no subsystem row.
        Dim iSubSystemID As Integer = GetSubsystemID(CompleteModelcode)
        ' GetApplicationID returns the ID as text, and CInt turns it back into a number for the
        ' name lookup.
        Dim sApplication As String = mvarHyDrawGenData.GetApplicationName(CInt(GetApplicationID(iSubSystemID)))
        ' This call replaces SubsystemTypeProp with a new object, so the values must be set after
        ' it, not before.
        Dim oProperties As Properties = GetHyDrawSubSystemProperties(sApplication, SubsystemTypeProp, UnitType)
        Dim oSubSystem As DataTable = GetSubSystemProperties(CStr(iSubSystemID))
        ' Without a subsystem row, both property sets are returned without values.
        If oSubSystem.Rows.Count > 0 Then
            ComponentData.SetModelValues(oProperties, oSubSystem.Rows(0))
            ComponentData.SetModelValues(SubsystemTypeProp, oSubSystem.Rows(0))
        End If
        Return oProperties
    End Function

    ''' <summary>
    ''' The properties of subsystems of the application, without values; SubsystemTypeProp gets the
    ''' subsystem's Application (read-only, one of the applications) and its Category (from the
    ''' master list).
    ''' </summary>
    Public Function GetHyDrawSubSystemProperties(ByVal Application As String, ByRef SubsystemTypeProp As Properties, ByVal UnitType As EnumUnitType) As Properties
        Dim oResManager As New RenneRo.ResManager
        ' The caller's object is discarded and replaced, so SubsystemTypeProp only ever holds the
        ' Application and Category specs built here.
        SubsystemTypeProp = New Properties
        Dim oApplication As New PropertySpec("Application", oResManager.GetString("Application"), Application)
        oApplication.InitalValue = Application
        oApplication.IsReadonly = True
        ' The selection list holds every application of the data library, although the spec is
        ' read-only.
        oApplication.SelectionList = mvarHyDrawGenData.GetApplicationList()
        SubsystemTypeProp.AddProperty(oApplication)
        Dim oCategory As New PropertySpec("Category", oResManager.GetString("Category"))
        oCategory.ValueFromMasterList = True
        SubsystemTypeProp.AddProperty(oCategory)
        Dim oProperties As New Properties
        ' Only the properties flagged for this application are turned into specs; an application
        ' name other than the three known ones gives all properties, as GetProperties(String)
        ' shows.
        For Each oRow As DataRow In GetProperties(Application).Rows
            Dim oSpec As PropertySpec = ComponentData.ToPropertySpec(oRow, False)
            oSpec.Visible = True
            oProperties.AddProperty(oSpec)
        Next
        Return oProperties
    End Function

    ''' <summary>
    ''' Adds a subsystem with the values given (ModelCode, Description and Manufacturer are its
    ''' mandatory properties); False when its model code is taken or it could not be written.
    ''' </summary>
    Public Function AddSubSystem(ByVal SubsystemData As Properties, ByVal DrawingName As String, ByVal Application As String, ByVal Category As String, ByVal UnitType As EnumUnitType) As Boolean
        ' A value missing from the Properties becomes empty text; an empty model code then makes
        ' the insert below return False.
        Dim sModelCode As String = If(SubsystemData.PropertyExists("ModelCode"), SubsystemData("ModelCode").Value, String.Empty)
        Dim sDescription As String = If(SubsystemData.PropertyExists("Description"), SubsystemData("Description").Value, String.Empty)
        Dim sManufacturer As String = If(SubsystemData.PropertyExists("Manufacturer"), SubsystemData("Manufacturer").Value, String.Empty)
        ' The mandatory values go into the SubSystem row first, because the optional values need
        ' the new SubSystemID.
        If Not AddSubSystem(DrawingName, Category, sModelCode, sDescription, sManufacturer, Application) Then Return False
        ' The insert returns no ID, so it is looked up by model code; this relies on model codes
        ' being unique, which the check in the other AddSubSystem keeps. If the optional values
        ' fail, the SubSystem row already written stays.
        Return SaveOptionalValues(GetSubsystemID(sModelCode), SubsystemData)
    End Function

    Public Function AddSubSystem(ByVal DrawingName As String, ByVal Category As String, ByVal ModelCode As String, ByVal Description As String, ByVal Manufacturer As String, ByVal Application As String) As Boolean
        ' Refuses both an empty model code and one that is already taken, so GetSubsystemID can
        ' find a single row by model code.
        If ModelCode = String.Empty OrElse IsModelCodeExist(ModelCode) Then Return False
        ' An unknown category name or application name is written as whatever ID the lookup gives;
        ' IsCategoryExist treats a category ID of 0 as absent.
        Return ExecuteNonQuery(oConn, "Insert Into SubSystem (ModelCode, Description, Manufacturer, DrawingName, CategoryID, ApplicationID) Values (?, ?, ?, ?, ?, ?)",
                               ModelCode, Description, Manufacturer, DrawingName, GetCategoryID(Category), mvarHyDrawGenData.GetApplicationID(Application))
    End Function

    ''' <summary>
    ''' Writes the values given, and the category, over those of the subsystem.
    ''' </summary>
    Public Function UpdatesubSystem(ByVal SubsystemData As Properties, ByVal IDModelCode As Integer, ByVal Category As String, ByVal UnitType As EnumUnitType) As Boolean
        ' IDModelCode is a SubSystemID, not a model code. The category is written first, and its
        ' result starts the running flag.
        Dim bDone As Boolean = ExecuteNonQuery(oConn, "Update SubSystem Set CategoryID = ? Where SubSystemID = ?", GetCategoryID(Category), IDModelCode)
        For Each oSpec As PropertySpec In SubsystemData
            ' The call sits left of And, so every update is attempted even after one fails, and
            ' any failure leaves the result False.
            If IsMandatoryProperty(oSpec.InternalName) Then bDone = UpdateMandatoryProperty(oSpec.InternalName, CStr(IDModelCode), oSpec.Value) And bDone
        Next
        Return SaveOptionalValues(IDModelCode, SubsystemData) And bDone
    End Function

    Private Function SaveOptionalValues(ByVal SubSystemID As Integer, ByVal SubsystemData As Properties) As Boolean
        Dim bDone As Boolean = True
        For Each oSpec As PropertySpec In SubsystemData
            ' Specs that aren't subsystem properties, such as Application or Category, are
            ' skipped, and so are mandatory ones, whose values live in SubSystem columns.
            If IsSubSysPropertyExist(oSpec.InternalName) AndAlso Not IsMandatoryProperty(oSpec.InternalName) Then
                bDone = UpdateOptionalProperty(oSpec.InternalName, CStr(SubSystemID), oSpec.Value) And bDone
            End If
        Next
        Return bDone
    End Function

    ''' <summary>
    ''' Sets a mandatory property, which is a column of SubSystem.
    ''' </summary>
    Public Function UpdateMandatoryProperty(ByVal PropertyInternalName As String, ByVal SubsystemID As String, ByVal Value As String) As Boolean
        ' Only names of mandatory properties may become the column name, so this method can't
        ' write a column that isn't flagged as mandatory.
        If Not IsMandatoryProperty(PropertyInternalName) Then Return False
        Return ExecuteNonQuery(oConn, "Update SubSystem Set " & Bracket(PropertyInternalName) & " = ? Where SubSystemID = ?", Value, CInt(SubsystemID))
    End Function

    Public Function UpdateOptionalProperty(ByVal InternalName As String, ByVal SubSystemID As String, ByVal Value As String) As Boolean
        ' The old value row is deleted before the insert, so this path never leaves two values for
        ' one property; if the insert then fails, the old value is already gone.
        DeleteOptionalProperty(InternalName, SubSystemID)
        ' The PropertyID is found by a subquery on InternalName, so the caller only needs the
        ' internal name.
        Return ExecuteNonQuery(oConn, "Insert Into SubSystemPropertyValue (SubSystemID, PropertyID, PropertyValue) Values (?, (Select PropertyID From SubSystemProperty Where InternalName = ?), ?)",
                               CInt(SubSystemID), InternalName, Value)
    End Function

    Public Function DeleteOptionalProperty(ByVal InternalName As String, ByVal SubSystemID As String) As Boolean
        Return ExecuteNonQuery(oConn, "Delete From SubSystemPropertyValue Where SubSystemID = ? and PropertyID = (Select PropertyID From SubSystemProperty Where InternalName = ?)", CInt(SubSystemID), InternalName)
    End Function

    ''' <summary>
    ''' The subsystem's value of a property, mandatory or optional.
    ''' </summary>
    Public Function GetCustPropDataBySubSystemID(ByVal SubsystemID As String, ByVal PropName As String) As String
        ' Reuses the full subsystem row, so PropName must be one of the columns of SubSystemSql or
        ' an optional property the subsystem has a value for.
        Dim oSubSystem As DataTable = GetSubSystemProperties(SubsystemID)
        ' An unknown subsystem, an unknown column and a null value all give empty text.
        If oSubSystem.Rows.Count = 0 OrElse Not oSubSystem.Columns.Contains(PropName) OrElse IsDBNull(oSubSystem.Rows(0)(PropName)) Then Return String.Empty
        Return CStr(oSubSystem.Rows(0)(PropName))
    End Function

    Public Function DeleteSubSystem(ByVal SubsystemID As Integer) As Boolean
        ' The value rows are removed first and the result of this delete is ignored; only the
        ' SubSystem delete decides the result.
        ExecuteNonQuery(oConn, "Delete From SubSystemPropertyValue Where SubSystemID = ?", SubsystemID)
        Return ExecuteNonQuery(oConn, "Delete From SubSystem Where SubSystemID = ?", SubsystemID)
    End Function

    ''' <summary>
    ''' Deletes the subsystem with its symbol in the subsystem symbol library (the menu database
    ''' SymbolLibrary) and the symbol's drawing and preview under SymbolLibraryPath.
    ''' </summary>
    Public Function DeleteSubSystemFolder(ByVal SubsystemID As Integer, ByVal SymbolLibraryPath As String, ByVal SymbolLibrary As String) As Boolean
        ' The drawing name is read before the subsystem row is deleted, since that row is where it
        ' comes from.
        Dim sDrawingName As String = GetDrawingName(SubsystemID)
        ' SymbolLibrary is the full path of the menu database, split into folder and file name for
        ' OpenConnection, as the LibrariesData constructor does.
        Dim oMenu As OleDbConnection = OpenConnection(IO.Path.GetDirectoryName(SymbolLibrary), mvarUtility, IO.Path.GetFileName(SymbolLibrary))
        Try
            ' The symbol's Path is needed to find its drawing and preview files in the library
            ' folder.
            Dim dtSymbol As DataTable = FillDataTable(oMenu, "Select Path From Symbols Where DrawingName = ?", "Symbols", sDrawingName)
            ' Files are removed only when a symbol row exists; DeleteSymbolFiles skips files that
            ' are not there.
            If dtSymbol.Rows.Count > 0 Then LibrariesData.DeleteSymbolFiles(SymbolLibraryPath, CStr(dtSymbol.Rows(0)("Path")), sDrawingName)
            ' The symbol row is deleted even when no files were found.
            ExecuteNonQuery(oMenu, "Delete From Symbols Where DrawingName = ?", sDrawingName)
        Finally
            ' The Finally block closes this extra connection even when a query above throws.
            If oMenu IsNot Nothing Then oMenu.Close()
        End Try
        ' Only the result of deleting the subsystem itself is returned; the symbol steps don't
        ' change it.
        Return DeleteSubSystem(SubsystemID)
    End Function

    ''' <summary>
    ''' 0 when no subsystem has the model code.
    ''' </summary>
    Public Function GetSubsystemID(ByVal ModelCode As String) As Integer
        Return GetIntegerValue(oConn, "Select SubSystemID From SubSystem Where ModelCode = ?", ModelCode)
    End Function

    Public Function GetDrawingName(ByVal SubSystemID As Integer) As String
        Return GetStringValue(oConn, "Select DrawingName From SubSystem Where SubSystemID = ?", SubSystemID)
    End Function

    Public Function IsModelCodeExist(ByVal ModelCode As String) As Boolean
        ' Relies on GetSubsystemID giving 0 for a model code that no subsystem has.
        Return GetSubsystemID(ModelCode) <> 0
    End Function

    ''' <summary>
    ''' The subsystem's application ID as text.
    ''' </summary>
    Public Function GetApplicationID(ByVal SubsystemID As Integer) As String
        Return CStr(GetIntegerValue(oConn, "Select ApplicationID From SubSystem Where SubSystemID = ?", SubsystemID))
    End Function

    Public Function GetApplicationName(ByVal ApplicationID As Integer) As String
        Return mvarHyDrawGenData.GetApplicationName(ApplicationID)
    End Function

    Public Function GetCurrentDataUnitType() As EnumUnitType
        ' Reads CurrentUnitType without a Where, so it assumes SubSystemInfo holds one row; the
        ' integer is cast straight to the enum.
        Return CType(GetIntegerValue(oConn, "Select CurrentUnitType From SubSystemInfo"), EnumUnitType)
    End Function

    Public Function SetCurrentUnit(ByVal UnitType As EnumUnitType) As Boolean
        ' No Where clause, so every row of SubSystemInfo gets the unit type.
        Return ExecuteNonQuery(oConn, "Update SubSystemInfo Set CurrentUnitType = ?", CInt(UnitType))
    End Function

#End Region

#Region "Categories"

    Public Function GetCategory() As DataTable
        Return FillDataTable(oConn, "Select CategoryID, Category From SubSystemCategory Order By Category", "SubSystemCategory")
    End Function

    Public Function GetCategoryID(ByVal CategoryName As String) As Integer
        Return GetIntegerValue(oConn, "Select CategoryID From SubSystemCategory Where Category = ?", CategoryName)
    End Function

    Public Function IsCategoryExist(ByVal CategoryName As String) As Boolean
        ' Treats the ID 0 as "no such category".
        Return GetCategoryID(CategoryName) <> 0
    End Function

    ''' <summary>
    ''' True when a subsystem is in the category.
    ''' </summary>
    Public Function IsCategoryUsed(ByVal CategoryName As String) As Boolean
        ' Counts by ID, so the category name is first turned into its ID.
        Return GetIntegerValue(oConn, "Select Count(*) From SubSystem Where CategoryID = ?", GetCategoryID(CategoryName)) > 0
    End Function

    Public Function AddCategory(ByVal CategoryName As String) As Boolean
        ' Refuses a name that already exists, so category names stay unique through this method.
        If IsCategoryExist(CategoryName) Then Return False
        Return ExecuteNonQuery(oConn, "Insert Into SubSystemCategory (Category) Values (?)", CategoryName)
    End Function

    ''' <summary>
    ''' Neither rename checks whether the new name is already taken.
    ''' </summary>
    Public Function UpdateCategory(ByVal CategoryID As Integer, ByVal CategoryName As String) As Boolean
        Return ExecuteNonQuery(oConn, "Update SubSystemCategory Set Category = ? Where CategoryID = ?", CategoryName, CategoryID)
    End Function

    Public Function UpdateCategory(ByVal OldName As String, ByVal NewName As String) As Boolean
        ' Renames by name, so every category with OldName gets the new name.
        Return ExecuteNonQuery(oConn, "Update SubSystemCategory Set Category = ? Where Category = ?", NewName, OldName)
    End Function

    Public Function DeleteCategory(ByVal CategoryID As Integer) As Boolean
        ' Subsystems in the category keep its CategoryID; because of the Left Join in SubSystemSql
        ' they are then listed with no Category. IsCategoryUsed tells whether any exist.
        Return ExecuteNonQuery(oConn, "Delete From SubSystemCategory Where CategoryID = ?", CategoryID)
    End Function

#End Region

#Region "Properties"

    Public Function GetProperties() As DataTable
        Return FillDataTable(oConn, "Select * From SubSystemProperty Order By SortKey", "SubSystemProperty")
    End Function

    ''' <summary>
    ''' The properties used with the application (Hydraulic, Pneumatic or Electrical); every one for
    ''' another application.
    ''' </summary>
    Public Function GetProperties(ByVal Application As String) As DataTable
        ' The match is case-sensitive: "Hydraulic" reads column UsedWithHydraulic, while
        ' "hydraulic" falls to Case Else and returns every property.
        Select Case Application
            Case "Hydraulic", "Pneumatic", "Electrical"
                ' The column name is built from Application only after it has matched one of the
                ' three names, so only the three UsedWith columns can appear here.
                Return FillDataTable(oConn, "Select * From SubSystemProperty Where UsedWith" & Application & " <> 0 Order By SortKey", "SubSystemProperty")
            Case Else
                Return GetProperties()
        End Select
    End Function

    Public Function GetInternalName(ByVal PropertyID As Integer) As String
        Return GetStringValue(oConn, "Select InternalName From SubSystemProperty Where PropertyID = ?", PropertyID)
    End Function

    Public Function GetInternalName(ByVal DisplayName As String) As String
        Return GetStringValue(oConn, "Select InternalName From SubSystemProperty Where DisplayName = ?", DisplayName)
    End Function

    Public Function GetPropertyDisplayName(ByVal InternalName As String) As String
        Return GetStringValue(oConn, "Select DisplayName From SubSystemProperty Where InternalName = ?", InternalName)
    End Function

    ''' <summary>
    ''' The display name without unit; the callers add the unit of the system.
    ''' </summary>
    Public Function GetPropertyDisplayName(ByVal InternalName As String, ByVal UnitType As EnumUnitType) As String
        Return GetPropertyDisplayName(InternalName)
    End Function

    Public Function GetPropertyUnitCategoryID(ByVal InternalName As String) As Integer
        Return GetIntegerValue(oConn, "Select UnitCategory From SubSystemProperty Where InternalName = ?", InternalName)
    End Function

    Public Function GetPropertyDataTypeID(ByVal InternalName As String) As Integer
        Return GetIntegerValue(oConn, "Select PropertyDataType From SubSystemProperty Where InternalName = ?", InternalName)
    End Function

    Public Function GetPropertyUnits(ByVal InternalName As String, ByVal UnitType As EnumUnitType) As String
        ' The unit depends on the property's unit category and on the unit system asked for, both
        ' resolved by the data library.
        Return mvarHyDrawGenData.GetDefaultUnit(GetPropertyUnitCategoryID(InternalName), UnitType)
    End Function

    Public Function IsNumericProperty(ByVal InternalName As String) As Boolean
        Return IsNumericProperty(GetPropertyDataTypeID(InternalName))
    End Function

    ''' <summary>
    ''' True when the data type is Number.
    ''' </summary>
    Public Function IsNumericProperty(ByVal PropertyDataTypeID As Integer) As Boolean
        ' The type name is lowered before the compare, so "Number" and "NUMBER" both count as
        ' numeric.
        Return mvarHyDrawGenData.GetPropertyTypeByID(PropertyDataTypeID).ToLower() = "number"
    End Function

    Public Function IsYesNoProperty(ByVal PropertyDataTypeID As Integer) As Boolean
        Return mvarHyDrawGenData.GetPropertyTypeByID(PropertyDataTypeID).ToLower() = "yes/no"
    End Function

    Public Function IsPropertyExist(ByVal DisplayName As String) As Boolean
        Return GetIntegerValue(oConn, "Select Count(*) From SubSystemProperty Where DisplayName = ?", DisplayName) > 0
    End Function

    Public Function IsSubSysPropertyExist(ByVal InternalName As String) As Boolean
        Return GetIntegerValue(oConn, "Select Count(*) From SubSystemProperty Where InternalName = ?", InternalName) > 0
    End Function

    Public Function IsMandatoryProperty(ByVal PropInternalName As String) As Boolean
        Return GetIntegerValue(oConn, "Select Count(*) From SubSystemProperty Where InternalName = ? and IsMandatory <> 0", PropInternalName) > 0
    End Function

    ''' <summary>
    ''' True when a subsystem of the application has a value of the property.
    ''' </summary>
    Public Function IsPropertyUsed(ByVal PropInternalName As String, ByVal AppID As Integer) As Boolean
        ' Only the value table is searched, so a mandatory property, stored as a SubSystem column,
        ' is never reported as used here.
        Return GetIntegerValue(oConn, "Select Count(*) From SubSystemPropertyValue Inner Join SubSystem On SubSystemPropertyValue.SubSystemID = SubSystem.SubSystemID" &
            " Where SubSystem.ApplicationID = ? and SubSystemPropertyValue.PropertyID = (Select PropertyID From SubSystemProperty Where InternalName = ?)", AppID, PropInternalName) > 0
    End Function

    Public Function UpdateProperty(ByVal InternalName As String, ByVal DisplayName As String, ByVal DataType As Integer, ByVal UnitCategoryId As Integer, ByVal UsedWithHydraulic As Boolean, ByVal UsedWithPneumatic As Boolean, ByVal UsedWithElectrical As Boolean) As Boolean
        ' InternalName is the key and is not changed; IsMandatory is not touched, and SortKey is
        ' set by UpdateSortKey.
        Return ExecuteNonQuery(oConn, "Update SubSystemProperty Set DisplayName = ?, PropertyDataType = ?, UnitCategory = ?, UsedWithHydraulic = ?, UsedWithPneumatic = ?, UsedWithElectrical = ? Where InternalName = ?",
                               DisplayName, DataType, UnitCategoryId, UsedWithHydraulic, UsedWithPneumatic, UsedWithElectrical, InternalName)
    End Function

    Public Function UpdateSortKey(ByVal InternalName As String, ByVal SortKey As Integer) As Boolean
        Return ExecuteNonQuery(oConn, "Update SubSystemProperty Set SortKey = ? Where InternalName = ?", SortKey, InternalName)
    End Function

#End Region

#Region "Master values"

    ''' <summary>
    ''' The values of the property's master table in column 0; without master table, the values
    ''' that the subsystems have.
    ''' </summary>
    Public Function GetModelPropertyValues(ByVal PropInternalName As String) As DataTable
        ' The master table and its value column both carry the property's name; for Manufacturer
        ' this reads column Manufacturer of table Manufacturer, the same table GetManufacturers
        ' reads. Order By 1 sorts by the first column.
        Dim oTable As DataTable = FillDataTable(oConn, "Select " & Bracket(PropInternalName) & " From " & Bracket(PropInternalName) & " Order By 1", PropInternalName)
        ' A result without columns is taken to mean that the property has no master table, so the
        ' values are collected from the subsystems instead.
        If oTable.Columns.Count > 0 Then Return oTable
        If IsMandatoryProperty(PropInternalName) Then
            ' A mandatory property is a SubSystem column, so its distinct values are read from
            ' there.
            Return FillDataTable(oConn, "Select Distinct " & Bracket(PropInternalName) & " From SubSystem Order By 1", PropInternalName)
        End If
        ' The first PropInternalName names the result table and the second fills the ? of the
        ' subquery.
        Return FillDataTable(oConn, "Select Distinct PropertyValue From SubSystemPropertyValue Where PropertyID = (Select PropertyID From SubSystemProperty Where InternalName = ?) Order By 1", PropInternalName, PropInternalName)
    End Function

    Public Function GetManufacturers() As DataTable
        Return FillDataTable(oConn, "Select ManufacturerID, Manufacturer From Manufacturer Order By Manufacturer", "Manufacturer")
    End Function

    Public Function InsertMasterPropertyValue(ByVal InternalName As String, ByVal PropertyValue As String) As Boolean
        ' Only the value column is written; the row's ID column is not given here.
        Return ExecuteNonQuery(oConn, "Insert Into " & Bracket(InternalName) & " (" & Bracket(InternalName) & ") Values (?)", PropertyValue)
    End Function

    Public Function DeletePropertyValueFromMaster(ByVal InternalName As String, ByVal ValueData As String) As Boolean
        ' Removes every master row with this value; subsystems that have the value keep it, and
        ' IsMasterPropValueUsed tells whether any do.
        Return ExecuteNonQuery(oConn, "Delete From " & Bracket(InternalName) & " Where " & Bracket(InternalName) & " = ?", ValueData)
    End Function

    ''' <summary>
    ''' Renames a master value, in the master table and in the subsystems that have it.
    ''' </summary>
    Public Function UpdateMasterPropertyValue(ByVal InternalName As String, ByVal OldPropertyValue As String, ByVal NewPropertyValue As String) As Boolean
        ' The master table is renamed first; if that fails, the subsystems are left as they are.
        If Not ExecuteNonQuery(oConn, "Update " & Bracket(InternalName) & " Set " & Bracket(InternalName) & " = ? Where " & Bracket(InternalName) & " = ?", NewPropertyValue, OldPropertyValue) Then Return False
        ' The rename follows the value to wherever it is stored: the SubSystem column for a
        ' mandatory property, otherwise the value rows of that property only.
        If IsMandatoryProperty(InternalName) Then
            Return ExecuteNonQuery(oConn, "Update SubSystem Set " & Bracket(InternalName) & " = ? Where " & Bracket(InternalName) & " = ?", NewPropertyValue, OldPropertyValue)
        End If
        Return ExecuteNonQuery(oConn, "Update SubSystemPropertyValue Set PropertyValue = ? Where PropertyValue = ? and PropertyID = (Select PropertyID From SubSystemProperty Where InternalName = ?)",
                               NewPropertyValue, OldPropertyValue, InternalName)
    End Function

    ''' <summary>
    ''' True when a subsystem has the value for the property.
    ''' </summary>
    Public Function IsMasterPropValueUsed(ByVal PropertyName As String, ByVal Value As String) As Boolean
        ' The same mandatory or optional split as in UpdateMasterPropertyValue decides where the
        ' value is looked for.
        If IsMandatoryProperty(PropertyName) Then
            Return GetIntegerValue(oConn, "Select Count(*) From SubSystem Where " & Bracket(PropertyName) & " = ?", Value) > 0
        End If
        Return GetIntegerValue(oConn, "Select Count(*) From SubSystemPropertyValue Where PropertyValue = ? and PropertyID = (Select PropertyID From SubSystemProperty Where InternalName = ?)", Value, PropertyName) > 0
    End Function

    Public Function IsMasterPropertyValueExists(ByVal TableName As String, ByVal FiledName As String, ByVal Value As String) As Boolean
        ' Unlike the other master methods, the table and the field are both given by the caller
        ' instead of being derived from one property name.
        Return GetIntegerValue(oConn, "Select Count(*) From " & Bracket(TableName) & " Where " & Bracket(FiledName) & " = ?", Value) > 0
    End Function

    ''' <summary>
    ''' The ID (column NameID) of the value in the master table.
    ''' </summary>
    Public Function GetMasterPropertyID(ByVal PropertyTableName As String, ByVal ColumnName As String, ByVal PropertyData As String) As Integer
        ' The ID column name is the value column name with "ID" appended, so ColumnName
        ' Manufacturer reads ManufacturerID from the table given.
        Return GetIntegerValue(oConn, "Select " & Bracket(ColumnName & "ID") & " From " & Bracket(PropertyTableName) & " Where " & Bracket(ColumnName) & " = ?", PropertyData)
    End Function

#End Region

End Class
