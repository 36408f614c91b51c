' Reads and writes three kinds of component-type properties in the library database over the
' connection oConn: model properties (ComponentProperty), design properties
' (ComponentDesignProperty) and display properties (ComponentDisplayProperties). Properties reach
' a type through the link tables LinkComponentProperty, LinkComponentDesignProperty and
' LinkComponentDisplayProperty, while model properties flagged IsPermanent belong to every type
' without a link. Queries are built from fixed column lists and shared conditions with ?
' placeholders, and their values are passed in the order the placeholders appear, because OleDb
' binds parameters by position. ToPropertySpec and ToProperties turn rows of the model and design
' tables into PropertySpec objects for the property grids. Display properties are made of ordered
' parts, each naming a model or design property, and their writes either join a caller's
' OleDbTransaction or go through TransactedCommandExicuteNonQuery.
Imports System.Data.OleDb
Imports HyDrawSystem
Imports HyDrawSystem.Utilities

''' <summary>
''' The model, design and display properties of the component types.
''' </summary>
Partial Public Class ComponentData
    Implements IDisposable

    ''' <summary>
    ''' The model and design column lists name the same columns in the same order, so ToPropertySpec
    ''' can read a row from either table by column name.
    ''' </summary>
    Private Const PropertyColumns As String = "ComponentProperty.PropertyID, ComponentProperty.InternalName, ComponentProperty.DisplayName, ComponentProperty.PropertyDataType, ComponentProperty.UnitCategory, ComponentProperty.DisplayProperty, ComponentProperty.SortKey"
    Private Const DesignPropertyColumns As String = "ComponentDesignProperty.PropertyID, ComponentDesignProperty.InternalName, ComponentDesignProperty.DisplayName, ComponentDesignProperty.PropertyDataType, ComponentDesignProperty.UnitCategory, ComponentDesignProperty.DisplayProperty, ComponentDesignProperty.SortKey"

    ''' <summary>
    ''' The model properties of a type: the permanent ones that every model has and those linked
    ''' to it.
    ''' </summary>
    Private Const TypePropertiesCondition As String = "(ComponentProperty.IsPermanent <> 0 or ComponentProperty.PropertyID In (Select PropertyID From LinkComponentProperty Where ComponentTypeID = ?))"

    ''' <summary>
    ''' A property as the property grids show it, from a row of a property table: shown when the
    ''' library marks it displayable, without value, Yes/No properties offered as a list.
    ''' </summary>
    Friend Shared Function ToPropertySpec(ByVal oRow As DataRow, ByVal IsDesignProperty As Boolean) As PropertySpec
        ' Columns are read by name, so any row with these columns works, whatever else the query
        ' selected.
        Dim oSpec As New PropertySpec(CStr(oRow("InternalName")), CStr(oRow("DisplayName")))
        ' The stored integer is cast straight to the enum; Visual Basic does not check that the
        ' number is a defined member.
        oSpec.Datatype = CType(CInt(oRow("PropertyDataType")), PropertySpec.EnumDataType)
        ' A null UnitCategory or SortKey becomes 0, so a property without unit gets category 0.
        oSpec.UnitCategory = If(IsDBNull(oRow("UnitCategory")), 0, CInt(oRow("UnitCategory")))
        oSpec.SortKey = If(IsDBNull(oRow("SortKey")), 0, CInt(oRow("SortKey")))
        ' A null DisplayProperty counts as not displayable; only a stored true value makes the
        ' property visible in the grid.
        oSpec.Displayable = Not IsDBNull(oRow("DisplayProperty")) AndAlso CBool(oRow("DisplayProperty"))
        oSpec.Visible = oSpec.Displayable
        oSpec.DesignProperty = IsDesignProperty
        ' Only Yes/No properties get a drop-down list; every other data type is edited directly.
        oSpec.ShowList = (oSpec.Datatype = PropertySpec.EnumDataType.YesNo)
        Return oSpec
    End Function

    ''' <summary>
    ''' Builds the Properties collection from every row of the table, in the table's row order, so
    ''' the SortKey order of the query is the order in which the specs are added.
    ''' </summary>
    Private Shared Function ToProperties(ByVal oTable As DataTable, ByVal IsDesignProperty As Boolean) As Properties
        Dim oProperties As New Properties
        For Each oRow As DataRow In oTable.Rows
            oProperties.AddProperty(ToPropertySpec(oRow, IsDesignProperty))
        Next
        Return oProperties
    End Function

#Region "Model properties"

    Public Function GetProperties() As DataTable
        ' Every model property, linked or not, sorted by display name rather than SortKey.
        Return FillUsingAdapterAndReturnDataTable("Select " & PropertyColumns & " From ComponentProperty Order By ComponentProperty.DisplayName", "ComponentProperty")
    End Function

    ''' <summary>
    ''' The model properties of the type in SortKey order: PropertyID, InternalName, DisplayName,
    ''' PropertyDataType, UnitCategory, DisplayProperty and SortKey.
    ''' </summary>
    Public Function GetCompCustProperty(ByVal ComTypeId As String) As DataTable
        ' The type ID arrives as text and is converted with CInt, so a non-numeric value throws
        ' InvalidCastException before any query runs. Its single value fills the placeholder of
        ' TypePropertiesCondition.
        Return FillUsingAdapterAndReturnDataTable("Select " & PropertyColumns & " From ComponentProperty Where " & TypePropertiesCondition & " Order By ComponentProperty.SortKey", "ComponentProperty", CInt(ComTypeId))
    End Function

    ''' <summary>
    ''' The model properties that any of the types has.
    ''' </summary>
    Public Function GetComponentModelProperties(ByVal ComTypeId() As Integer) As DataTable
        ' The filter restricts the link rows to the given type IDs; the permanent properties are
        ' added by the Or, whatever the filter holds.
        Dim oFilter As New ModelFilter
        oFilter.AddIn("ComponentTypeID", ComTypeId)
        ' The filter's clause is appended right after LinkComponentProperty, so it applies to the
        ' link subquery alone. The result is the union of the types' properties: a property linked
        ' to just one of the types is included.
        Return FillUsingAdapterAndReturnDataTable("Select " & PropertyColumns & " From ComponentProperty Where ComponentProperty.IsPermanent <> 0 or ComponentProperty.PropertyID In (Select PropertyID From LinkComponentProperty" &
            oFilter.WhereClause & ") Order By ComponentProperty.SortKey", "ComponentProperty", oFilter.Values.ToArray())
    End Function

    ''' <summary>
    ''' The model properties that every component type (not accessory) of the application has.
    ''' </summary>
    Public Function GetCommonProperties(ByVal AppID As Integer) As DataTable
        ' Accessory types are left out of the set of types, so a property only needs links to the
        ' non-accessory types of the application to count as common.
        Return GetPropertiesCommonTo("Select ComponentTypeID From ComponentType Where ApplicationID = ? and IsAccessory = 0", AppID)
    End Function

    ''' <summary>
    ''' The model properties that every component type and accessory type of the application has.
    ''' </summary>
    Public Function GetAccesCommonProperties(ByVal AppID As Integer) As DataTable
        ' The same as GetCommonProperties but with accessory types counted, so a property must
        ' also be linked to each accessory type.
        Return GetPropertiesCommonTo("Select ComponentTypeID From ComponentType Where ApplicationID = ?", AppID)
    End Function

    ''' <summary>
    ''' The model properties that every type in the ComponentTypeID column of the table has.
    ''' </summary>
    Public Function GetAccesCommonProperties(ByVal CompIDTable As DataTable) As DataTable
        Dim oTypeIDs As New List(Of Object)
        ' Each value is converted with CInt and kept once, so 5 and "5" in the column give one ID
        ' and one placeholder.
        For Each oTypeID As Object In ColumnValues(CompIDTable, "ComponentTypeID")
            If Not oTypeIDs.Contains(CInt(oTypeID)) Then oTypeIDs.Add(CInt(oTypeID))
        Next
        ' With no type IDs the subquery selects no types, no link row matches, and only the
        ' permanent properties come back.
        If oTypeIDs.Count = 0 Then Return GetPropertiesCommonTo("Select ComponentTypeID From ComponentType Where 1 = 0")
        ' One placeholder per distinct ID is built and the IDs are passed in the same order.
        Return GetPropertiesCommonTo("Select ComponentTypeID From ComponentType Where ComponentTypeID In (" & Placeholders(oTypeIDs.Count) & ")", oTypeIDs.ToArray())
    End Function

    ''' <summary>
    ''' The permanent properties and those linked to each of the types that TypesSql selects.
    ''' </summary>
    Private Function GetPropertiesCommonTo(ByVal TypesSql As String, ByVal ParamArray Values() As Object) As DataTable
        ' TypesSql is used twice in the final statement, once in the In list and once in the
        ' count, so its parameter values are needed twice: for AppID = 4 the list becomes {4, 4}.
        Dim oValues As New List(Of Object)(Values)
        oValues.AddRange(Values)
        ' A linked property is kept when its link rows for the selected types number as many as
        ' the selected types. Example: with three types, a property linked to two of them gives
        ' Count(*) = 2 against 3 and is dropped unless it is permanent.
        Return FillUsingAdapterAndReturnDataTable("Select " & PropertyColumns & " From ComponentProperty Where ComponentProperty.IsPermanent <> 0 or ComponentProperty.PropertyID In" &
            " (Select PropertyID From LinkComponentProperty Where ComponentTypeID In (" & TypesSql & ") Group By PropertyID Having Count(*) = (" & TypesSql.Replace("Select ComponentTypeID", "Select Count(*)") & "))" &
            " Order By ComponentProperty.SortKey", "ComponentProperty", oValues.ToArray())
    End Function

    Public Function IsPropertyLinkedToComponentType(ByVal ComponentType As String, ByVal PropertyID As Integer, ByVal ApplicationID As Integer) As Boolean
        ' The type is found by its name within the application, and the values are passed as
        ' PropertyID, ComponentType, ApplicationID to match the three placeholders in order.
        Return GetIntegerValue(oConn, "Select Count(*) From LinkComponentProperty Where PropertyID = ? and ComponentTypeID =" &
            " (Select ComponentTypeID From ComponentType Where ComponentType = ? and ApplicationID = ?)", PropertyID, ComponentType, ApplicationID) > 0
    End Function

    ''' <summary>
    ''' The model's values of the permanent properties, one column each.
    ''' </summary>
    Public Function GetPermanentProperty(ByVal ModelCodeID As Integer) As DataTable
        ' Extends the model query ModelSql with a filter on the single model, so the table holds
        ' that model's row or none.
        Return FillUsingAdapterAndReturnDataTable(ModelSql & " Where ComponentModel.ModelCodeID = ?", "PermanentProperty", ModelCodeID)
    End Function

    ''' <summary>
    ''' The permanent properties, which the models of every type have.
    ''' </summary>
    Public Function GetPermanentProperty(ByVal CompType As String, ByVal ApplicationID As Integer) As DataTable
        ' The permanent properties are the same for every type, so the result is not narrowed by
        ' type or application.
        Return FillUsingAdapterAndReturnDataTable("Select " & PropertyColumns & " From ComponentProperty Where ComponentProperty.IsPermanent <> 0 Order By ComponentProperty.SortKey", "PermanentProperty")
    End Function

    ''' <summary>
    ''' The values that the models (of the type given, or of every type) have for the property,
    ''' each once, in column 0.
    ''' </summary>
    Public Function GetModelPropertyValues(ByVal PropInternalName As String, ByVal ComponentTypeID As String) As DataTable
        ' The filter is built first with the type condition, so the type value precedes any value
        ' added later, matching the placeholder order in the SQL.
        Dim oFilter As New ModelFilter
        oFilter.AddIn("ComponentModel.ComponentTypeID", {ComponentTypeID})
        ' Properties held as columns of ComponentModel are read from that column; all other
        ' properties are read from the ModelPropertyValue rows.
        If Array.IndexOf(ModelColumns, PropInternalName) >= 0 Then
            ' Manufacturer is stored on the model as an ID, so its values come from the joined
            ' Manufacturer table as names.
            Dim sColumn As String = If(PropInternalName = "Manufacturer", "Manufacturer.Manufacturer", "ComponentModel." & PropInternalName)
            Return FillUsingAdapterAndReturnDataTable("Select Distinct " & sColumn & " From ComponentModel Left Join Manufacturer On ComponentModel.ManufacturerID = Manufacturer.ManufacturerID" &
                oFilter.WhereClause & " Order By " & sColumn, PropInternalName, oFilter.Values.ToArray())
        End If
        ' Added after the type condition, so the property name is the last parameter, as its
        ' placeholder is the last in the Where clause.
        oFilter.Add("ModelPropertyValue.PropertyID = (Select PropertyID From ComponentProperty Where InternalName = ?)", PropInternalName)
        ' Distinct plus the sort gives each stored value once in ascending order; values are
        ' compared as stored text or column data, not as converted numbers.
        Return FillUsingAdapterAndReturnDataTable("Select Distinct ModelPropertyValue.PropertyValue From ModelPropertyValue Inner Join ComponentModel On ModelPropertyValue.ModelCodeID = ComponentModel.ModelCodeID" &
            oFilter.WhereClause & " Order By ModelPropertyValue.PropertyValue", PropInternalName, oFilter.Values.ToArray())
    End Function

    Public Function GetPropertyDisplayname(ByVal InternalName As String) As String
        ' Looks the model property up by internal name and returns its display name through
        ' GetStringValue.
        Return GetStringValue(oConn, "Select DisplayName From ComponentProperty Where InternalName = ?", InternalName)
    End Function

    ''' <summary>
    ''' The display name alone, as with no unit system: 009's ComponentData adds the unit of the
    ''' system in braces.
    ''' </summary>
    Public Function GetPropertyDisplayname(ByVal InternalName As String, ByVal UnitType As EnumUnitType) As String
        Return GetPropertyDisplayname(InternalName)
    End Function

    Public Function GetPropertyDisplayname(ByVal PropertyID As Integer, ByVal UnitType As EnumUnitType) As String
        ' Like the string overload, returns the display name alone, here looked up by property ID.
        Return GetStringValue(oConn, "Select DisplayName From ComponentProperty Where PropertyID = ?", PropertyID)
    End Function

    Public Function GetPropertyID(ByVal DisplayName As String) As Integer
        ' Looks up by display name, so the result depends on display names being distinct in
        ' ComponentProperty.
        Return GetIntegerValue(oConn, "Select PropertyID From ComponentProperty Where DisplayName = ?", DisplayName)
    End Function

    Public Function GetPropertyInternalName(ByVal PropertyID As Integer) As String
        Return GetStringValue(oConn, "Select InternalName From ComponentProperty Where PropertyID = ?", PropertyID)
    End Function

    Public Function GetPropertyDataTypeID(ByVal InternalName As String) As Integer
        Return GetIntegerValue(oConn, "Select PropertyDataType From ComponentProperty Where InternalName = ?", InternalName)
    End Function

    Public Function GetPropertyUnitCategoryID(ByVal InternalName As String) As Integer
        ' The unit category ID that GetPropertyUnits turns into a unit name.
        Return GetIntegerValue(oConn, "Select UnitCategory From ComponentProperty Where InternalName = ?", InternalName)
    End Function

    Public Function GetPropertyUnitCategoryID(ByVal PropertyID As Integer) As Integer
        Return GetIntegerValue(oConn, "Select UnitCategory From ComponentProperty Where PropertyID = ?", PropertyID)
    End Function

    ''' <summary>
    ''' The display name of the library's default unit for the property in the system; empty for a
    ''' property without unit.
    ''' </summary>
    Public Function GetPropertyUnits(ByVal InternalName As String, ByVal UnitType As EnumUnitType) As String
        ' Two steps: the property's unit category is read by internal name, then the general data
        ' gives the default unit of that category for the unit system.
        Return mvarHyDrawGenData.GetDefaultUnit(GetPropertyUnitCategoryID(InternalName), UnitType)
    End Function

    Public Function GetPropertyDetailsByID(ByVal PropertyID As Integer) As DataTable
        ' Returns every column of ComponentProperty, not just PropertyColumns, for the one
        ' property.
        Return FillUsingAdapterAndReturnDataTable("Select * From ComponentProperty Where PropertyID = ?", "ComponentProperty", PropertyID)
    End Function

    ''' <summary>
    ''' InternalName, UnitCategory and DisplayName of the properties named; blank names are left
    ''' out.
    ''' </summary>
    Public Function GetPropertyUnitCategoryIDFromInternalName(ByVal InternalName() As String) As DataTable
        Dim oFilter As New ModelFilter
        ' All names go into one In condition, one placeholder per name kept by the filter.
        oFilter.AddIn("InternalName", InternalName)
        ' When no condition is left, an empty table without columns is returned rather than
        ' running the query without a Where clause, which would list every property.
        If oFilter.WhereClause = String.Empty Then Return New DataTable("Unitcategory")
        Return FillUsingAdapterAndReturnDataTable("Select InternalName, UnitCategory, DisplayName From ComponentProperty" & oFilter.WhereClause, "Unitcategory", oFilter.Values.ToArray())
    End Function

    ''' <summary>
    ''' True when the property's data type is Number.
    ''' </summary>
    Public Function IsNumericProperty(ByVal InternalName As String) As Boolean
        ' The data type ID is mapped to its type name by the general data and compared in lower
        ' case, so "Number" and "NUMBER" both count as numeric.
        Return mvarHyDrawGenData.GetPropertyTypeByID(GetPropertyDataTypeID(InternalName)).ToLower() = "number"
    End Function

    Public Function IsNumericProperty(ByVal PropID As Integer) As Boolean
        ' The same test keyed by property ID, with the data type read inline instead of through
        ' GetPropertyDataTypeID.
        Return mvarHyDrawGenData.GetPropertyTypeByID(GetIntegerValue(oConn, "Select PropertyDataType From ComponentProperty Where PropertyID = ?", PropID)).ToLower() = "number"
    End Function

    Public Function IsPropertyCurencyType(ByVal InternalName As String) As Boolean
        ' Compared in lower case against "currency", like the numeric test.
        Return mvarHyDrawGenData.GetPropertyTypeByID(GetPropertyDataTypeID(InternalName)).ToLower() = "currency"
    End Function

    ''' <summary>
    ''' The type's model properties that the library marks displayable.
    ''' </summary>
    Public Function GetDisplayableModelProperties(ByVal ComponentTypeID As Integer) As DataTable
        ' Only displayable properties among the type's permanent and linked ones;
        ' TypePropertiesCondition is in parentheses, so the And applies to both of its branches.
        Return FillUsingAdapterAndReturnDataTable("Select " & PropertyColumns & " From ComponentProperty Where ComponentProperty.DisplayProperty <> 0 and " & TypePropertiesCondition &
            " Order By ComponentProperty.SortKey", "DisplayableModelProperties", ComponentTypeID)
    End Function

#End Region

#Region "Design properties"

    ''' <summary>
    ''' Every design property with the ID of its model property (ModelPropertyID).
    ''' </summary>
    Public Function GetDesignProperties() As DataTable
        ' The shared design column list plus ModelPropertyID, the model property that a search on
        ' the design property compares with.
        Return FillUsingAdapterAndReturnDataTable("Select " & DesignPropertyColumns & ", ComponentDesignProperty.ModelPropertyID From ComponentDesignProperty Order By ComponentDesignProperty.DisplayName", "ComponentDesignProperty")
    End Function

    Public Function GetDesignProperties(ByVal InternalName As String) As DataTable
        ' Every column of the matching design property rows.
        Return FillUsingAdapterAndReturnDataTable("Select * From ComponentDesignProperty Where InternalName = ?", "ComponentDesignProperty", InternalName)
    End Function

    Public Function isDesignProperty(ByVal InternalName As String) As Boolean
        ' True when at least one design property has the internal name.
        Return GetIntegerValue(oConn, "Select Count(*) From ComponentDesignProperty Where InternalName = ?", InternalName) > 0
    End Function

    Public Function GetDesignPropertyDataTypeID(ByVal InternalName As String) As Integer
        Return GetIntegerValue(oConn, "Select PropertyDataType From ComponentDesignProperty Where InternalName = ?", InternalName)
    End Function

    Public Function GetDesignPropertyDisplayName(ByVal PropID As Integer) As String
        Return GetStringValue(oConn, "Select DisplayName From ComponentDesignProperty Where PropertyID = ?", PropID)
    End Function

    Public Function GetDesignPropertyDisplayName(ByVal InternalName As String) As String
        Return GetStringValue(oConn, "Select DisplayName From ComponentDesignProperty Where InternalName = ?", InternalName)
    End Function

    Public Function GetDesignPropertyInternalName(ByVal DisplayName As String) As String
        Return GetStringValue(oConn, "Select InternalName From ComponentDesignProperty Where DisplayName = ?", DisplayName)
    End Function

    Public Function GetDesignPropertyInternalName(ByVal PropID As Integer) As String
        Return GetStringValue(oConn, "Select InternalName From ComponentDesignProperty Where PropertyID = ?", PropID)
    End Function

    Public Function GetDesignPropertyUnitCategoryID(ByVal InternalName As String) As Integer
        Return GetIntegerValue(oConn, "Select UnitCategory From ComponentDesignProperty Where InternalName = ?", InternalName)
    End Function

    Public Function GetDesignPropertyUnits(ByVal InternalName As String, ByVal UnitType As EnumUnitType) As String
        ' Same two steps as GetPropertyUnits, but the unit category is read from the design
        ' property table.
        Return mvarHyDrawGenData.GetDefaultUnit(GetDesignPropertyUnitCategoryID(InternalName), UnitType)
    End Function

    ''' <summary>
    ''' The comparison (such as &gt;=) that a search on the design property's value uses.
    ''' </summary>
    Public Function GetDesignPropSearchOperator(ByVal DesignPropInternalName As String) As String
        Return GetStringValue(oConn, "Select SearchOperator From ComponentDesignProperty Where InternalName = ?", DesignPropInternalName)
    End Function

    ''' <summary>
    ''' The deviation, in percent, that a search on the design property's value allows.
    ''' </summary>
    Public Function GetDesignPropSearchDeviation(ByVal DesignPropInternalName As String) As Double
        ' The raw scalar is read so that a missing row or a null deviation can both be caught and
        ' turned into 0 percent.
        Dim oValue As Object = ExecuteScalar(oConn, "Select SearchDeviation From ComponentDesignProperty Where InternalName = ?", DesignPropInternalName)
        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return 0
        Return CDbl(oValue)
    End Function

    ''' <summary>
    ''' The model property that a search on the design property compares with.
    ''' </summary>
    Public Function GetDesignPropLinkedModelPropertyID(ByVal DesignPropInternalName As String) As Integer
        ' Links the design property to a model property; its ID can be resolved with
        ' GetPropertyInternalName.
        Return GetIntegerValue(oConn, "Select ModelPropertyID From ComponentDesignProperty Where InternalName = ?", DesignPropInternalName)
    End Function

    Public Function GetDisplayableDesignProperties(ByVal ComponentTypeID As Integer) As DataTable
        ' The comma join with the equality condition keeps only design properties linked to the
        ' type and marked displayable, in SortKey order.
        Return FillUsingAdapterAndReturnDataTable("Select " & DesignPropertyColumns & " From ComponentDesignProperty, LinkComponentDesignProperty" &
            " Where ComponentDesignProperty.PropertyID = LinkComponentDesignProperty.PropertyID and ComponentDesignProperty.DisplayProperty <> 0 and LinkComponentDesignProperty.ComponentTypeID = ?" &
            " Order By ComponentDesignProperty.SortKey", "DisplayableDesignProperties", ComponentTypeID)
    End Function

    ''' <summary>
    ''' The design properties of the type, without values, in SortKey order.
    ''' </summary>
    Public Function GetComponentDesignPropertiesInsertSymbolByID(ByVal ComponentTypeID As Integer, ByVal ApplicationTypeID As Integer, ByVal UnitType As EnumUnitType) As Properties
        ' The type's linked design properties are read in SortKey order and converted with
        ' IsDesignProperty set, so every spec is flagged as a design property.
        Return ToProperties(FillUsingAdapterAndReturnDataTable("Select " & DesignPropertyColumns & " From ComponentDesignProperty, LinkComponentDesignProperty" &
            " Where ComponentDesignProperty.PropertyID = LinkComponentDesignProperty.PropertyID and LinkComponentDesignProperty.ComponentTypeID = ? Order By ComponentDesignProperty.SortKey",
            "ComponentDesignProperty", ComponentTypeID), True)
    End Function

    Public Function GetComponentDesignPropertiesInsertSymbol(ByVal ComponentType As String, ByVal ApplicationID As Integer, ByVal UnitType As EnumUnitType) As Properties
        ' The type name is resolved to its ID within the application before the lookup.
        Return GetComponentDesignPropertiesInsertSymbolByID(GetCompTypeIDFromCompType(ComponentType, ApplicationID), ApplicationID, UnitType)
    End Function

    ''' <summary>
    ''' The application is given by name or by its ID as text.
    ''' </summary>
    Public Function GetComponentDesignPropertiesInsertSymbol(ByVal ComponentType As String, ByVal ApplicationType As String, ByVal UnitType As EnumUnitType) As Properties
        ' The application text is turned into an ID by GetApplicationID, then the call follows the
        ' ID overload.
        Return GetComponentDesignPropertiesInsertSymbol(ComponentType, GetApplicationID(ApplicationType), UnitType)
    End Function

    Public Function GetComponentDesignProperties(ByVal ComponentType As String, ByVal ApplicationID As Integer, ByVal UnitType As EnumUnitType) As Properties
        ' The same as GetComponentDesignPropertiesInsertSymbol with the application ID.
        Return GetComponentDesignPropertiesInsertSymbol(ComponentType, ApplicationID, UnitType)
    End Function

    Public Function GetComponentDesignProperties(ByVal ComponentType As String, ByVal ApplicationType As String, ByVal UnitType As EnumUnitType) As Properties
        Return GetComponentDesignPropertiesInsertSymbol(ComponentType, GetApplicationID(ApplicationType), UnitType)
    End Function

#End Region

#Region "Display properties"

    Public Function GetDisplayProperties() As DataTable
        ' Every display property, sorted by display name.
        Return FillUsingAdapterAndReturnDataTable("Select PropertyID, InternalName, DisplayName From ComponentDisplayProperties Order By DisplayName", "ComponentDisplayProperties")
    End Function

    ''' <summary>
    ''' The display properties linked to the type: PropertyID, InternalName, DisplayName and
    ''' isVisible.
    ''' </summary>
    Public Function GetComponentDisplayProperties(ByVal ComTypeId As Integer) As DataTable
        ' isVisible comes from the link row, so the same display property can be visible for one
        ' type and hidden for another.
        Return FillUsingAdapterAndReturnDataTable("Select ComponentDisplayProperties.PropertyID, ComponentDisplayProperties.InternalName, ComponentDisplayProperties.DisplayName, LinkComponentDisplayProperty.isVisible" &
            " From ComponentDisplayProperties, LinkComponentDisplayProperty Where ComponentDisplayProperties.PropertyID = LinkComponentDisplayProperty.PropertyID and LinkComponentDisplayProperty.ComponentTypeID = ?",
            "ComponentDisplayProperties", ComTypeId)
    End Function

    Public Function GetComponentDisplayProperties(ByVal ComponentType As String, ByVal ApplicationID As Integer) As DataTable
        ' Resolves the type name within the application, then uses the ID overload.
        Return GetComponentDisplayProperties(GetCompTypeIDFromCompType(ComponentType, ApplicationID))
    End Function

    Public Function GetDisplayPropertyID(ByVal DisplayName As String) As Integer
        ' Looks up by display name, so the result depends on display names being distinct; the
        ' name overload of LinkDisplayPropertyToComponent uses this lookup.
        Return GetIntegerValue(oConn, "Select PropertyID From ComponentDisplayProperties Where DisplayName = ?", DisplayName)
    End Function

    Public Function GetDisplayPropertyIDByInternalName(ByVal InternalName As String) As Integer
        Return GetIntegerValue(oConn, "Select PropertyID From ComponentDisplayProperties Where InternalName = ?", InternalName)
    End Function

    Public Function GetDisplayPropertyInternalName(ByVal DisplayName As String) As String
        Return GetStringValue(oConn, "Select InternalName From ComponentDisplayProperties Where DisplayName = ?", DisplayName)
    End Function

    Public Function GetDisplayPropertyDisplayName(ByVal InternalName As String) As String
        Return GetStringValue(oConn, "Select DisplayName From ComponentDisplayProperties Where InternalName = ?", InternalName)
    End Function

    ''' <summary>
    ''' The parts that a display property is made of, in PropIndex order.
    ''' </summary>
    Public Function GetDisplayPropertyInfo(ByVal DisplayPropID As Integer) As DataTable
        ' The parts come back in PropIndex order, the order in which a display property is built
        ' from them.
        Return FillUsingAdapterAndReturnDataTable("Select * From ComponentDisplayPropertyInfo Where DisplayPropID = ? Order By PropIndex", "DisplayPropertyInfo", DisplayPropID)
    End Function

    ''' <summary>
    ''' The parts of the display properties whose IDs stand in the first column of the table, with
    ''' the details of their model or design property (see DataAccess.GetDisplayPropertyInfoWithDetails).
    ''' </summary>
    Public Function GetDisplayPropertyInfoWithPropDetails(ByVal DisplayPropIDs As DataTable) As DataTable
        ' Passes this class's connection and "Component" to the shared DataAccess helper, which
        ' reads the IDs from the table.
        Return GetDisplayPropertyInfoWithDetails(oConn, "Component", DisplayPropIDs)
    End Function

    Public Function AddDisplayProperty(ByVal Name As String, ByVal IntName As String) As Boolean
        ' Passes Nothing as the transaction, so the insert runs without a caller's transaction.
        Return AddDisplayProperty(Name, IntName, Nothing)
    End Function

    ''' <summary>
    ''' Adds a display property; in the caller's transaction when one is given.
    ''' </summary>
    Public Function AddDisplayProperty(ByVal Name As String, ByVal IntName As String, ByVal oTrans As OleDbTransaction) As Boolean
        ' PropertyID is not supplied by this insert; a caller who needs it can look it up by
        ' display name with GetDisplayPropertyID.
        Return ExecuteNonQueryIn(oConn, oTrans, "Insert Into ComponentDisplayProperties (DisplayName, InternalName) Values (?, ?)", Name, IntName)
    End Function

    Public Function UpdateDisplayProperty(ByVal Name As String, ByVal PropertyID As Integer) As Boolean
        ' Renames the display property only; its internal name and its parts stay as they are.
        Return TransactedCommandExicuteNonQuery("Update ComponentDisplayProperties Set DisplayName = ? Where PropertyID = ?", Name, PropertyID)
    End Function

    Public Function AddDisplayPropertyInfo(ByVal DisplayPropID As Integer, ByVal PropertyID As Integer, ByVal isDesignProp As Boolean, ByVal Prefix As String, ByVal Suffix As String, ByVal ShowUnit As Boolean, ByVal PropIndex As Integer) As Boolean
        Return AddDisplayPropertyInfo(DisplayPropID, PropertyID, isDesignProp, Prefix, Suffix, ShowUnit, PropIndex, Nothing)
    End Function

    Public Function AddDisplayPropertyInfo(ByVal DisplayPropID As Integer, ByVal PropertyID As Integer, ByVal isDesignProp As Boolean, ByVal Prefix As String, ByVal Suffix As String, ByVal ShowUnit As Boolean, ByVal PropIndex As Integer, ByVal oTrans As OleDbTransaction) As Boolean
        ' Values are passed in the column order of the insert, one for each of the seven
        ' placeholders.
        Return ExecuteNonQueryIn(oConn, oTrans, "Insert Into ComponentDisplayPropertyInfo (DisplayPropID, PropertyID, isDesignProperty, Prefix, Suffix, ShowUnit, PropIndex) Values (?, ?, ?, ?, ?, ?, ?)",
                                 DisplayPropID, PropertyID, isDesignProp, Prefix, Suffix, ShowUnit, PropIndex)
    End Function

    Public Function UpdateDisplayPropertyInfo(ByVal DisplayPropID As Integer, ByVal PropertyID As Integer, ByVal isDesignProp As Boolean, ByVal Prefix As String, ByVal Suffix As String, ByVal ShowUnit As Boolean, ByVal PropIndex As Integer) As Boolean
        ' The part is identified by DisplayPropID and PropIndex, which the update does not change;
        ' they come last in the values because their placeholders are in the Where clause.
        Return TransactedCommandExicuteNonQuery("Update ComponentDisplayPropertyInfo Set PropertyID = ?, isDesignProperty = ?, Prefix = ?, Suffix = ?, ShowUnit = ? Where DisplayPropID = ? and PropIndex = ?",
                                                PropertyID, isDesignProp, Prefix, Suffix, ShowUnit, DisplayPropID, PropIndex)
    End Function

    Public Function DeleteDisplayPropertyInfo(ByVal DisplayPropID As Integer, ByVal PropertyIndex As Integer) As Boolean
        ' Removes the one part at that index; the indexes of the remaining parts are not shifted.
        Return TransactedCommandExicuteNonQuery("Delete From ComponentDisplayPropertyInfo Where DisplayPropID = ? and PropIndex = ?", DisplayPropID, PropertyIndex)
    End Function

    Public Function DisplayPropertyInfoExist(ByVal DisplayPropID As Integer, ByVal PropertyIndex As Integer) As Boolean
        ' True when the display property already has a part at that index, the pair that
        ' identifies a part.
        Return GetIntegerValue(oConn, "Select Count(*) From ComponentDisplayPropertyInfo Where DisplayPropID = ? and PropIndex = ?", DisplayPropID, PropertyIndex) > 0
    End Function

    ''' <summary>
    ''' Links the display property of that name to the type.
    ''' </summary>
    Public Function LinkDisplayPropertyToComponent(ByVal ComTypeId As Integer, ByVal DisplayName As String, ByVal isVisible As Boolean, ByVal oTrans As OleDbTransaction) As Boolean
        ' The display name is turned into its ID first, then the link is inserted through the ID
        ' overload in the caller's transaction.
        Return LinkDisplayPropertyToComponent(GetDisplayPropertyID(DisplayName), ComTypeId, isVisible, oTrans)
    End Function

    Public Function LinkDisplayPropertyToComponent(ByVal DisplayPropID As Integer, ByVal ComponentTypeID As Integer, ByVal isVisible As Boolean, ByVal oTrans As OleDbTransaction) As Boolean
        ' The method takes the display property ID first, but the insert's column order puts the
        ' type ID first, so the values are passed as ComponentTypeID, DisplayPropID, isVisible.
        Return ExecuteNonQueryIn(oConn, oTrans, "Insert Into LinkComponentDisplayProperty (ComponentTypeID, PropertyID, isVisible) Values (?, ?, ?)", ComponentTypeID, DisplayPropID, isVisible)
    End Function

    Public Function AddComponentDisplayProperty(ByVal DisplayPropID As Integer, ByVal ComponentTypeID As Integer, ByVal isVisible As Boolean) As Boolean
        ' Links without a caller's transaction by passing Nothing.
        Return LinkDisplayPropertyToComponent(DisplayPropID, ComponentTypeID, isVisible, Nothing)
    End Function

    Public Function DeleteDisplayPropertyCompTypelink(ByVal CompTypeID As Integer, ByVal PropertyID As Integer) As Boolean
        ' Removes the link only; the display property and its parts stay in place.
        Return TransactedCommandExicuteNonQuery("Delete From LinkComponentDisplayProperty Where ComponentTypeID = ? and PropertyID = ?", CompTypeID, PropertyID)
    End Function

    Public Function IsDisplayPropertyLinkedToComponentType(ByVal ComptypeID As Integer, ByVal PropertyID As Integer) As Boolean
        ' True when at least one link row joins the type to the display property.
        Return GetIntegerValue(oConn, "Select Count(*) From LinkComponentDisplayProperty Where ComponentTypeID = ? and PropertyID = ?", ComptypeID, PropertyID) > 0
    End Function

#End Region

End Class
