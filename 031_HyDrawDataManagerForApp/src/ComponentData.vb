Imports System.Data.OleDb
Imports HyDrawSystem
Imports HyDrawSystem.Utilities

''' <summary>
''' The component library of the data library: component types and their groups, manufacturers,
''' the models with their property values, the model, design and display properties, and what the
''' models are linked to (symbols, accessories, documents). Tables:
''' ComponentType (ComponentTypeID, ComponentType, ApplicationID, ComponentCode,
''' ComponentTypeGroupID, IsAccessory, IsSubSystem); ComponentTypeGroup (ComponentTypeGroupID,
''' ComponentTypeGroup, InternalName, MediumCode, ApplicationID, IsAccessory, IsSubSystem);
''' ComponentCategory (CategoryID, Category); Manufacturer (ManufacturerID, Manufacturer);
''' ComponentModel (ModelCodeID, ModelCode, BaseModel, PartNumber, Description, ManufacturerID,
''' ComponentTypeID, ApplicationID); ComponentProperty (PropertyID, InternalName, DisplayName,
''' PropertyDataType, UnitCategory, DisplayProperty, SortKey, IsPermanent), the model properties,
''' the permanent ones being the columns of ComponentModel that every model has;
''' LinkComponentProperty (ComponentTypeID, PropertyID, SortKey); ModelPropertyValue (ModelCodeID,
''' PropertyID, PropertyValue); ComponentDesignProperty (PropertyID, InternalName, DisplayName,
''' PropertyDataType, UnitCategory, DisplayProperty, SortKey, LinkedModelPropertyID,
''' SearchOperator, SearchDeviation); LinkComponentDesignProperty (ComponentTypeID, PropertyID,
''' SortKey); ComponentDisplayProperties (PropertyID, InternalName, DisplayName);
''' ComponentDisplayPropertyInfo (DisplayPropID, PropertyID, isDesignProperty, Prefix, Suffix,
''' ShowUnit, PropIndex); LinkComponentDisplayProperty (ComponentTypeID, PropertyID, isVisible);
''' LinkedSymbols (ModelCodeID, SymbolName, LibraryID); LinkedAccessories (ModelCodeID,
''' AccessoryModelCodeID, Qty); Documents (DocumentID, FileName, Description, FolderName,
''' FolderID), LinkedDocuments (ModelCodeID, DocumentID) and Folders (FolderID, FolderPath,
''' IsWebFolder); Cavity (CavityID, CavityName, Category); LibraryInfo (Migrated, MigratedIn700,
''' CADVersion). Values are kept in the library's units; the callers convert them.
''' </summary>
Partial Public Class ComponentData
    Implements IDisposable

    Private oConn As OleDbConnection
    Private mvarHyDrawGenData As HyDrawGenData
    Private mvarDataPath As String
    Private mvarUtility As HyDrawCAD2021_Utility.CUtility

    Public Sub New(ByVal DataPath As String, ByVal oUtility As HyDrawCAD2021_Utility.CUtility)
        mvarDataPath = DataPath
        mvarUtility = oUtility
        oConn = OpenConnection(DataPath, oUtility)
        mvarHyDrawGenData = New HyDrawGenData(DataPath, oUtility)
    End Sub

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
    ''' True when the data library could not be opened.
    ''' </summary>
    Public ReadOnly Property ErrorInDataConnection As Boolean
        Get
            Return oConn Is Nothing
        End Get
    End Property

    Private Function FillUsingAdapterAndReturnDataTable(ByVal sSql As String, ByVal TableName As String, ByVal ParamArray Values() As Object) As DataTable
        Return FillDataTable(oConn, sSql, TableName, Values)
    End Function

    Private Function TransactedCommandExicuteNonQuery(ByVal sSql As String, ByVal ParamArray Values() As Object) As Boolean
        Return ExecuteNonQuery(oConn, sSql, Values)
    End Function

    Private Function GetBooleanValueUsingCommandExecuteScalar(ByVal sSql As String, ByVal ParamArray Values() As Object) As Boolean
        Dim oValue As Object = ExecuteScalar(oConn, sSql, Values)
        If oValue Is Nothing OrElse IsDBNull(oValue) Then Return False
        Return CBool(oValue)
    End Function

    ''' <summary>
    ''' An application given by name, or by its ID as text, as the callers pass it.
    ''' </summary>
    Private Function GetApplicationID(ByVal Application As String) As Integer
        If IsNumeric(Application) Then Return CInt(Application)
        Return mvarHyDrawGenData.GetApplicationID(Application)
    End Function

#Region "Component types"

    Private Const ComponentTypeColumns As String = "Select ComponentTypeID, ComponentType From ComponentType"

    ''' <summary>
    ''' The component types of the application that have a model linked to a symbol.
    ''' </summary>
    Public Function GetComponentTypesWithSymbol(ByVal ApplicationID As Integer, ByVal IsSubSystem As Boolean) As DataTable
        Return FillUsingAdapterAndReturnDataTable(ComponentTypeColumns & " Where ApplicationID = ? and IsSubSystem = ? and ComponentTypeID In" &
            " (Select ComponentModel.ComponentTypeID From ComponentModel, LinkedSymbols Where ComponentModel.ModelCodeID = LinkedSymbols.ModelCodeID) Order By ComponentType",
            "ComponentTypes", ApplicationID, IsSubSystem)
    End Function

    ''' <summary>
    ''' The component types of the application, those of subsystems or the others, whose names
    ''' start with PartialCompType (every one when it is empty).
    ''' </summary>
    Public Function GetComponentType(ByVal ApplicationID As Integer, ByVal IsSubSystem As Boolean, ByVal PartialCompType As String) As DataTable
        Return FillUsingAdapterAndReturnDataTable(ComponentTypeColumns & " Where ApplicationID = ? and IsSubSystem = ? and ComponentType Like ? Order By ComponentType",
            "ComponentTypes", ApplicationID, IsSubSystem, PartialCompType & "%")
    End Function

    Public Function GetComponentTypeWithPartialName(ByVal ApplicationID As Integer, ByVal IsSubSystem As Boolean, ByVal PartialCompType As String) As DataTable
        Return GetComponentType(ApplicationID, IsSubSystem, PartialCompType)
    End Function

    ''' <summary>
    ''' As the other overload, in every application.
    ''' </summary>
    Public Function GetComponentTypeWithPartialName(ByVal IsSubSystem As Boolean, ByVal PartialCompType As String) As DataTable
        Return FillUsingAdapterAndReturnDataTable(ComponentTypeColumns & " Where IsSubSystem = ? and ComponentType Like ? Order By ComponentType",
            "ComponentTypes", IsSubSystem, PartialCompType & "%")
    End Function

    ''' <summary>
    ''' The accessory types of the application.
    ''' </summary>
    Public Function GetComponentTypeAcce(ByVal AppID As Integer) As DataTable
        Return FillUsingAdapterAndReturnDataTable(ComponentTypeColumns & " Where ApplicationID = ? and IsAccessory <> 0 Order By ComponentType", "ComponentTypes", AppID)
    End Function

    ''' <summary>
    ''' The types whose IDs stand in the ComponentTypeID column of the table given.
    ''' </summary>
    Public Function GetComponentTypeNames(ByVal ComponentTypeID As DataTable) As DataTable
        Dim oFilter As New ModelFilter
        oFilter.AddIn("ComponentTypeID", ColumnValues(ComponentTypeID, "ComponentTypeID"))
        If oFilter.WhereClause = String.Empty Then Return New DataTable("ComponentTypes")
        Return FillUsingAdapterAndReturnDataTable(ComponentTypeColumns & oFilter.WhereClause & " Order By ComponentType", "ComponentTypes", oFilter.Values.ToArray())
    End Function

    ''' <summary>
    ''' 0 when the application has no type of that name.
    ''' </summary>
    Public Function GetCompTypeIDFromCompType(ByVal CompType As String, ByVal ApplicationID As Integer) As Integer
        Return GetIntegerValue(oConn, "Select ComponentTypeID From ComponentType Where ComponentType = ? and ApplicationID = ?", CompType, ApplicationID)
    End Function

    ''' <summary>
    ''' The ID of the first of the names that is a type of the application; 0 when none is.
    ''' </summary>
    Public Function GetCompTypeIDFromCompType(ByVal CompType() As String, ByVal ApplicationID As Integer) As Integer
        For Each sCompType As String In CompType
            Dim iID As Integer = GetCompTypeIDFromCompType(sCompType, ApplicationID)
            If iID <> 0 Then Return iID
        Next
        Return 0
    End Function

    Public Function GetCompTypeFromCompTypeID(ByVal CompID As Integer) As String
        Return GetStringValue(oConn, "Select ComponentType From ComponentType Where ComponentTypeID = ?", CompID)
    End Function

    Public Function GetCompTypeIdByModelCodeID(ByVal ModelCodeID As String) As Integer
        Return GetIntegerValue(oConn, "Select ComponentTypeID From ComponentModel Where ModelCodeID = ?", CInt(ModelCodeID))
    End Function

    Public Function GetComponentCode(ByVal ComponentTypeID As Integer) As String
        Return GetStringValue(oConn, "Select ComponentCode From ComponentType Where ComponentTypeID = ?", ComponentTypeID)
    End Function

    Public Function GetComponentCodeFromComponentType(ByVal ComponentType As String) As String
        Return GetStringValue(oConn, "Select ComponentCode From ComponentType Where ComponentType = ?", ComponentType)
    End Function

    Public Function GetComponentCategories() As DataTable
        Return FillUsingAdapterAndReturnDataTable("Select Category, CategoryID From ComponentCategory Order By Category", "ComponentCategory")
    End Function

#End Region

#Region "Component type groups"

    Public Function GetComponentTypeGroup() As DataTable
        Return FillUsingAdapterAndReturnDataTable("Select * From ComponentTypeGroup Order By ComponentTypeGroup", "ComponentTypeGroup")
    End Function

    Public Function GetComponentTypeGroup(ByVal ApplicationID As Integer, ByVal IsAccessory As Boolean, ByVal IsSubSystem As Boolean) As DataTable
        Return FillUsingAdapterAndReturnDataTable("Select * From ComponentTypeGroup Where ApplicationID = ? and IsAccessory = ? and IsSubSystem = ? Order By ComponentTypeGroup",
            "ComponentTypeGroup", ApplicationID, IsAccessory, IsSubSystem)
    End Function

    ''' <summary>
    ''' The name of the group that the component type belongs to.
    ''' </summary>
    Public Function GetComponentTypeGroupName(ByVal CompType As String) As String
        Return GetStringValue(oConn, "Select ComponentTypeGroup.ComponentTypeGroup From ComponentTypeGroup, ComponentType" &
            " Where ComponentTypeGroup.ComponentTypeGroupID = ComponentType.ComponentTypeGroupID and ComponentType.ComponentType = ?", CompType)
    End Function

    Public Function GetComponentTypeGroupInternalName(ByVal CompType As String) As String
        Return GetStringValue(oConn, "Select ComponentTypeGroup.InternalName From ComponentTypeGroup, ComponentType" &
            " Where ComponentTypeGroup.ComponentTypeGroupID = ComponentType.ComponentTypeGroupID and ComponentType.ComponentType = ?", CompType)
    End Function

    ''' <summary>
    ''' The internal name of the group of that name.
    ''' </summary>
    Public Function GetComponentTypeGroupFromCompGroupInternalName(ByVal CompGroupName As String) As String
        Return GetStringValue(oConn, "Select InternalName From ComponentTypeGroup Where ComponentTypeGroup = ?", CompGroupName)
    End Function

    ''' <summary>
    ''' The ID, as text, of the group of that internal name.
    ''' </summary>
    Public Function GetIdByComponentTypeGroupInternalName(ByVal CompType As String) As String
        Return CStr(GetIntegerValue(oConn, "Select ComponentTypeGroupID From ComponentTypeGroup Where InternalName = ?", CompType))
    End Function

    Public Function GetCompTypeIdByCompTypeGroupId(ByVal CompGrpId As Integer) As DataTable
        Return FillUsingAdapterAndReturnDataTable("Select ComponentTypeID From ComponentType Where ComponentTypeGroupID = ?", "ComponentTypes", CompGrpId)
    End Function

    ''' <summary>
    ''' The component types of the group of that internal name.
    ''' </summary>
    Public Function GetComponentTypeFromComponentGroup(ByVal ComponentGroupInternalName As String) As DataTable
        Return FillUsingAdapterAndReturnDataTable("Select ComponentType.ComponentTypeID, ComponentType.ComponentType From ComponentType, ComponentTypeGroup" &
            " Where ComponentType.ComponentTypeGroupID = ComponentTypeGroup.ComponentTypeGroupID and ComponentTypeGroup.InternalName = ? Order By ComponentType.ComponentType",
            "ComponentTypes", ComponentGroupInternalName)
    End Function

    Public Function GetCompTypeFromCompGroupAndAppID(ByVal ComponentGroupInternalName As String, ByVal ApplicationID As Integer) As DataTable
        Return FillUsingAdapterAndReturnDataTable("Select ComponentType.ComponentTypeID, ComponentType.ComponentType From ComponentType, ComponentTypeGroup" &
            " Where ComponentType.ComponentTypeGroupID = ComponentTypeGroup.ComponentTypeGroupID and ComponentTypeGroup.InternalName = ? and ComponentType.ApplicationID = ?" &
            " Order By ComponentType.ComponentType", "ComponentTypes", ComponentGroupInternalName, ApplicationID)
    End Function

    ''' <summary>
    ''' The code of the medium (such as the letter of hydraulic oil) of the group of that internal
    ''' name.
    ''' </summary>
    Public Function GetMediumCode(ByVal ComponentGroup As String) As String
        Return GetStringValue(oConn, "Select MediumCode From ComponentTypeGroup Where InternalName = ?", ComponentGroup)
    End Function

#End Region

#Region "Manufacturers, cavities and library version"

    Public Function GetManufacturers() As DataTable
        Return FillUsingAdapterAndReturnDataTable("Select ManufacturerID, Manufacturer From Manufacturer Order By Manufacturer", "Manufacturer")
    End Function

    ''' <summary>
    ''' The manufacturers that have a model in the library.
    ''' </summary>
    Public Function GetManufacturersWithComponentData() As DataTable
        Return FillUsingAdapterAndReturnDataTable("Select ManufacturerID, Manufacturer From Manufacturer Where ManufacturerID In (Select ManufacturerID From ComponentModel) Order By Manufacturer", "Manufacturer")
    End Function

    ''' <summary>
    ''' The cavities of a category (every one when it is empty) whose names start with Name.
    ''' </summary>
    Public Function GetCavities(ByVal Definedby As String, ByVal Name As String) As DataTable
        Dim oFilter As New ModelFilter
        oFilter.AddEqual("Category", Definedby)
        oFilter.Add("CavityName Like ?", Name & "%")
        Return FillUsingAdapterAndReturnDataTable("Select CavityName, Category From Cavity" & oFilter.WhereClause & " Order By CavityName", "Cavity", oFilter.Values.ToArray())
    End Function

    Public Function GetCavitiesDefinedBy() As DataTable
        Return FillUsingAdapterAndReturnDataTable("Select Distinct Category From Cavity Order By Category", "Cavity")
    End Function

    Public Function isDataAlreadyMigrated() As Boolean
        Return GetBooleanValueUsingCommandExecuteScalar("Select Migrated From LibraryInfo")
    End Function

    Public Function isDataAlreadyMigratedIn700() As Boolean
        Return GetBooleanValueUsingCommandExecuteScalar("Select MigratedIn700 From LibraryInfo")
    End Function

    ''' <summary>
    ''' Records that the library in the data folder oPath (this one when empty) is used by the
    ''' 2018 release.
    ''' </summary>
    Public Function UpdatetoCAD2018(ByVal oPath As String) As Boolean
        Return UpdateCADVersion(oPath, 2018)
    End Function

    Public Function UpdatetoCAD2019(ByVal oPath As String) As Boolean
        Return UpdateCADVersion(oPath, 2019)
    End Function

    Private Function UpdateCADVersion(ByVal oPath As String, ByVal CADVersion As Integer) As Boolean
        If oPath = String.Empty OrElse oPath = mvarDataPath Then
            Return TransactedCommandExicuteNonQuery("Update LibraryInfo Set CADVersion = ? Where CADVersion < ?", CADVersion, CADVersion)
        End If
        Dim oOtherConn As OleDbConnection = OpenConnection(oPath, mvarUtility)
        Try
            Return ExecuteNonQuery(oOtherConn, "Update LibraryInfo Set CADVersion = ? Where CADVersion < ?", CADVersion, CADVersion)
        Finally
            If oOtherConn IsNot Nothing Then oOtherConn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Every row of a table of the library, such as a master table of property values.
    ''' </summary>
    Public Function GetTableData(ByVal TableName As String) As DataTable
        Return FillUsingAdapterAndReturnDataTable("Select * From " & ConnectionLineData.BracketName(TableName), TableName)
    End Function

    ''' <summary>
    ''' Sets the type and size of a column, as TEXT with 100 gives TEXT(100).
    ''' </summary>
    Public Function UpdateTableSize(ByVal TableName As String, ByVal ColumnName As String, ByVal DataType As String, ByVal Size As Double) As Boolean
        Return TransactedCommandExicuteNonQuery("Alter Table " & ConnectionLineData.BracketName(TableName) & " Alter Column " & ConnectionLineData.BracketName(ColumnName) & " " & GetDataType(DataType & "(" & CInt(Size) & ")"))
    End Function

#End Region

End Class
