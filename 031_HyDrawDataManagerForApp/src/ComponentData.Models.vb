Imports HyDrawSystem
Imports HyDrawSystem.Utilities

''' <summary>
''' The models of the component library: the searches, the model data, saving models and what they
''' are linked to. A search gives one row a model (see ComponentModelSearch.BuildModelTable) with
''' the model's property values in the library's units.
''' </summary>
Partial Public Class ComponentData
    Implements IDisposable

    Private Const ModelFrom As String = " From ComponentModel Left Join Manufacturer On ComponentModel.ManufacturerID = Manufacturer.ManufacturerID"
    Private Const ModelSql As String = "Select ComponentModel.ModelCodeID, ComponentModel.ModelCode, ComponentModel.BaseModel, ComponentModel.PartNumber, Manufacturer.Manufacturer, ComponentModel.Description, ComponentModel.ComponentTypeID" & ModelFrom
    Private Const AccessoryTypes As String = "ComponentModel.ComponentTypeID In (Select ComponentTypeID From ComponentType Where IsAccessory <> 0)"
    Private Const ComponentTypes As String = "ComponentModel.ComponentTypeID In (Select ComponentTypeID From ComponentType Where IsAccessory = 0)"

#Region "Model tables"

    ''' <summary>
    ''' The models that the filter selects, with their property values and, when asked for, their
    ''' data sheet.
    ''' </summary>
    Private Function GetModelTable(ByVal oFilter As ModelFilter, ByVal WithComponentTypeID As Boolean, ByVal WithDataSheet As Boolean) As DataTable
        Dim oValues() As Object = oFilter.Values.ToArray()
        Dim sModelIDs As String = "Select ComponentModel.ModelCodeID" & ModelFrom & oFilter.WhereClause
        Dim dtModels As DataTable = FillUsingAdapterAndReturnDataTable(ModelSql & oFilter.WhereClause & " Order By ComponentModel.ModelCode", "ComponentModel", oValues)
        Dim dtValues As DataTable = FillUsingAdapterAndReturnDataTable("Select ModelPropertyValue.ModelCodeID, ComponentProperty.InternalName, ModelPropertyValue.PropertyValue" &
            " From ModelPropertyValue Inner Join ComponentProperty On ModelPropertyValue.PropertyID = ComponentProperty.PropertyID" &
            " Where ModelPropertyValue.ModelCodeID In (" & sModelIDs & ") Order By ComponentProperty.SortKey", "ModelPropertyValue", oValues)
        ' A query that failed gives a table without columns, and no models.
        If dtModels.Columns.Count = 0 OrElse dtValues.Columns.Count = 0 Then Return New DataTable("ComponentModel")
        Dim dtDocuments As DataTable = Nothing
        If WithDataSheet Then
            dtDocuments = GetDocumentTable(" Where LinkedDocuments.ModelCodeID In (" & sModelIDs & ")", "LinkedDocuments", oValues)
            If dtDocuments.Columns.Count = 0 Then dtDocuments = Nothing
        End If
        Return BuildModelTable(dtModels, dtValues, dtDocuments, WithComponentTypeID)
    End Function

    ''' <summary>
    ''' A search: the models that the filter selects and that meet the property criteria.
    ''' </summary>
    Private Function SearchModels(ByVal oFilter As ModelFilter, ByVal SearchCriteria() As String, ByVal SearchCondition() As String, Optional ByVal WithComponentTypeID As Boolean = False) As DataTable
        Return FilterModels(GetModelTable(oFilter, WithComponentTypeID, True), SearchCriteria, SearchCondition)
    End Function

    ''' <summary>
    ''' The filter of the searches on type, manufacturers and the text of the model code (or of the
    ''' part number). Zero or empty inputs select every model.
    ''' </summary>
    Private Shared Function NewModelFilter(ByVal ComponentTypeIDs As IEnumerable, ByVal Manufacturers As IEnumerable, ByVal ModelCode As String, Optional ByVal PartNumber As String = "") As ModelFilter
        Dim oFilter As New ModelFilter
        oFilter.AddIn("ComponentModel.ComponentTypeID", ComponentTypeIDs)
        oFilter.AddIn("Manufacturer.Manufacturer", Manufacturers)
        oFilter.AddContains("ComponentModel.ModelCode", ModelCode)
        oFilter.AddContains("ComponentModel.PartNumber", PartNumber)
        Return oFilter
    End Function

    ''' <summary>
    ''' Keeps the models linked to the symbol in the library (in any library when LibraryID is 0);
    ''' an empty symbol name keeps every model.
    ''' </summary>
    Private Shared Sub AddSymbolFilter(ByVal oFilter As ModelFilter, ByVal SymbolName As String, ByVal LibraryID As Integer)
        If SymbolName Is Nothing OrElse SymbolName.Trim() = String.Empty Then Exit Sub
        If LibraryID > 0 Then
            oFilter.Add("ComponentModel.ModelCodeID In (Select ModelCodeID From LinkedSymbols Where SymbolName = ? and LibraryID = ?)", SymbolName, LibraryID)
        Else
            oFilter.Add("ComponentModel.ModelCodeID In (Select ModelCodeID From LinkedSymbols Where SymbolName = ?)", SymbolName)
        End If
    End Sub

    Private Shared Sub AddApplicationFilter(ByVal oFilter As ModelFilter, ByVal ApplicationID As Integer)
        If ApplicationID > 0 Then oFilter.Add("ComponentModel.ApplicationID = ?", ApplicationID)
    End Sub

#End Region

#Region "Searches"

    Public Function GetLinkedCompData(ByVal CompTypeId As String, ByVal Manufacturer As String, ByVal ModelCode As String, ByVal SymbolName As String, ByVal LibraryID As Integer, ByVal UnitType As EnumUnitType) As DataTable
        Dim oFilter As ModelFilter = NewModelFilter({CompTypeId}, {Manufacturer}, ModelCode)
        AddSymbolFilter(oFilter, SymbolName, LibraryID)
        Return SearchModels(oFilter, Nothing, Nothing)
    End Function

    Public Function GetLinkedCompData(ByVal CompTypeId As String, ByVal Manufacturers() As String, ByVal ModelCode As String, ByVal SymbolName As String, ByVal LibraryID As Integer, ByVal SearchCriteria() As String, ByVal SearchCondition() As String, ByVal UnitType As EnumUnitType) As DataTable
        Dim oFilter As ModelFilter = NewModelFilter({CompTypeId}, Manufacturers, ModelCode)
        AddSymbolFilter(oFilter, SymbolName, LibraryID)
        Return SearchModels(oFilter, SearchCriteria, SearchCondition)
    End Function

    Public Function GetLinkedCompDataForApplicatoion(ByVal CompTypeId As String, ByVal Manufacturer As String, ByVal ModelCode As String, ByVal SymbolName As String, ByVal LibraryID As Integer, ByVal SearchCriteria() As String, ByVal SearchCondition() As String, ByVal UnitType As EnumUnitType) As DataTable
        Return GetLinkedCompData(CompTypeId, {Manufacturer}, ModelCode, SymbolName, LibraryID, SearchCriteria, SearchCondition, UnitType)
    End Function

    ''' <summary>
    ''' As GetLinkedCompData, searching the text in the part numbers.
    ''' </summary>
    Public Function GetLinkedCompDataForApplicatoionByPartNumber(ByVal CompTypeId As String, ByVal Manufacturers() As String, ByVal PartNumber As String, ByVal SymbolName As String, ByVal LibraryID As Integer, ByVal SearchCriteria() As String, ByVal SearchCondition() As String, ByVal UnitType As EnumUnitType) As DataTable
        Dim oFilter As ModelFilter = NewModelFilter({CompTypeId}, Manufacturers, String.Empty, PartNumber)
        AddSymbolFilter(oFilter, SymbolName, LibraryID)
        Return SearchModels(oFilter, SearchCriteria, SearchCondition)
    End Function

    Public Function GetLinkedCompDataForApplicatoionByPartNumber(ByVal CompTypeId As String, ByVal Manufacturer As String, ByVal PartNumber As String, ByVal SymbolName As String, ByVal LibraryID As Integer, ByVal SearchCriteria() As String, ByVal SearchCondition() As String, ByVal UnitType As EnumUnitType) As DataTable
        Return GetLinkedCompDataForApplicatoionByPartNumber(CompTypeId, {Manufacturer}, PartNumber, SymbolName, LibraryID, SearchCriteria, SearchCondition, UnitType)
    End Function

    ''' <summary>
    ''' The models of the model family (BaseModel).
    ''' </summary>
    Public Function GetModelsLinkedByModelFamily(ByVal ComponentTypeIds() As Integer, ByVal Manufacturers() As String, ByVal BaseModel As String, ByVal SearchCriteria() As String, ByVal ApplicationID As Integer, ByVal UnitType As EnumUnitType, ByVal SearchCondition() As String) As DataTable
        Dim oFilter As ModelFilter = NewModelFilter(ComponentTypeIds, Manufacturers, String.Empty)
        oFilter.AddEqual("ComponentModel.BaseModel", BaseModel)
        AddApplicationFilter(oFilter, ApplicationID)
        Return SearchModels(oFilter, SearchCriteria, SearchCondition)
    End Function

    Public Function GetModelsLinkedByModelFamily(ByVal ComponentTypeIds() As Integer, ByVal Manufacturer As String, ByVal BaseModel As String, ByVal SearchCriteria() As String, ByVal ApplicationID As Integer, ByVal UnitType As EnumUnitType, ByVal SearchCondition() As String) As DataTable
        Return GetModelsLinkedByModelFamily(ComponentTypeIds, {Manufacturer}, BaseModel, SearchCriteria, ApplicationID, UnitType, SearchCondition)
    End Function

    ''' <summary>
    ''' Searches the text in the part numbers when SearchBy is PARTNUMBER, in the model codes
    ''' otherwise. IsMultipleModelFamily tells whether the models found belong to more than one
    ''' model family.
    ''' </summary>
    Public Function GetSearchDataBaseModel(ByVal ComponentTypeIds() As Integer, ByVal Manufacturers() As String, ByVal ModelCode As String, ByVal SearchBy As String, ByVal ApplicationID As Integer, ByVal UnitType As EnumUnitType, ByVal SearchCriteria() As String, ByVal SearchCondition() As String, ByRef IsMultipleModelFamily As Boolean) As DataTable
        Dim oFilter As ModelFilter
        If SearchBy IsNot Nothing AndAlso SearchBy.ToUpperInvariant() = "PARTNUMBER" Then
            oFilter = NewModelFilter(ComponentTypeIds, Manufacturers, String.Empty, ModelCode)
        Else
            oFilter = NewModelFilter(ComponentTypeIds, Manufacturers, ModelCode)
        End If
        AddApplicationFilter(oFilter, ApplicationID)
        Dim oTable As DataTable = SearchModels(oFilter, SearchCriteria, SearchCondition)
        IsMultipleModelFamily = HasMultipleModelFamilies(oTable)
        Return oTable
    End Function

    Public Function GetSearchDataBaseModel(ByVal ComponentTypeIds() As Integer, ByVal Manufacturer As String, ByVal ModelCode As String, ByVal SearchCriteria() As String, ByVal SearchBy As String, ByVal ApplicationID As Integer, ByVal UnitType As EnumUnitType, ByVal SearchCondition() As String, ByRef IsMultipleModelFamily As Boolean) As DataTable
        Return GetSearchDataBaseModel(ComponentTypeIds, {Manufacturer}, ModelCode, SearchBy, ApplicationID, UnitType, SearchCriteria, SearchCondition, IsMultipleModelFamily)
    End Function

    Public Function GetModelsLinkedByPartNumber(ByVal ComponentTypeId As Integer, ByVal Manufacturer As String, ByVal PartNumber As String, ByVal SearchCriteria() As String, ByVal ApplicationID As Integer, ByVal UnitType As EnumUnitType, ByVal SearchCondition() As String) As DataTable
        Dim oFilter As ModelFilter = NewModelFilter({ComponentTypeId}, {Manufacturer}, String.Empty, PartNumber)
        AddApplicationFilter(oFilter, ApplicationID)
        Return SearchModels(oFilter, SearchCriteria, SearchCondition)
    End Function

    ''' <summary>
    ''' Models of component types (not accessories) to add as accessories, with their
    ''' ComponentTypeID.
    ''' </summary>
    Public Function GetComponentListAsAccessory(ByVal ComponentTypeId As Integer, ByVal Manufacturer As String, ByVal ModelCode As String, ByVal SearchCriteria() As String, ByVal ApplicationID As Integer, ByVal UnitType As EnumUnitType, ByVal SearchCondition() As String) As DataTable
        Dim oFilter As ModelFilter = NewModelFilter({ComponentTypeId}, {Manufacturer}, ModelCode)
        oFilter.Add(ComponentTypes)
        AddApplicationFilter(oFilter, ApplicationID)
        Return SearchModels(oFilter, SearchCriteria, SearchCondition, True)
    End Function

    ''' <summary>
    ''' Models of accessory types, with their ComponentTypeID.
    ''' </summary>
    Public Function GetAcessoryList(ByVal ApplicationID As Integer, ByVal CompTypeId As Integer, ByVal ModelCode As String, ByVal Manufacturer As String, ByVal SearchCriteria() As String, ByVal UnitType As EnumUnitType, ByVal SearchCondition() As String) As DataTable
        Dim oFilter As ModelFilter = NewModelFilter({CompTypeId}, {Manufacturer}, ModelCode)
        oFilter.Add(AccessoryTypes)
        AddApplicationFilter(oFilter, ApplicationID)
        Return SearchModels(oFilter, SearchCriteria, SearchCondition, True)
    End Function

    ''' <summary>
    ''' The models (without property values) of the type, or of the subsystem types, that match
    ''' the texts given; with ModelsWithSymbols only those linked to a symbol.
    ''' </summary>
    Public Function GetModelList(ByVal ApplicationID As Integer, ByVal CompTypeId As Integer, ByVal Manufacturer As String, ByVal ModelCode As String, ByVal ModelsWithSymbols As Boolean, ByVal IsSubsystem As Boolean, ByVal BaseModel As String, ByVal PartNumber As String) As DataTable
        Dim oFilter As ModelFilter = NewModelFilter({CompTypeId}, {Manufacturer}, ModelCode, PartNumber)
        oFilter.AddContains("ComponentModel.BaseModel", BaseModel)
        AddApplicationFilter(oFilter, ApplicationID)
        oFilter.Add("ComponentModel.ComponentTypeID In (Select ComponentTypeID From ComponentType Where IsSubSystem = ?)", IsSubsystem)
        If ModelsWithSymbols Then oFilter.Add("ComponentModel.ModelCodeID In (Select ModelCodeID From LinkedSymbols)")
        Return FillUsingAdapterAndReturnDataTable(ModelSql & oFilter.WhereClause & " Order By ComponentModel.ModelCode", "ComponentModel", oFilter.Values.ToArray())
    End Function

    Public Function GetComponentData(ByVal ApplicationID As Integer, ByVal CompTypeId As String, ByVal Manufacturer As String, ByVal ModelCode As String, ByVal UnitType As EnumUnitType, ByVal WithDataSheet As Boolean) As DataTable
        Return GetComponentData(ApplicationID, CompTypeId, Manufacturer, ModelCode, String.Empty, UnitType, WithDataSheet, String.Empty)
    End Function

    ''' <summary>
    ''' The models of the type that match the texts given, with their property values.
    ''' </summary>
    Public Function GetComponentData(ByVal ApplicationID As Integer, ByVal CompTypeId As String, ByVal Manufacturer As String, ByVal ModelCode As String, ByVal ModelFamily As String, ByVal UnitType As EnumUnitType, ByVal WithDataSheet As Boolean, ByVal PartNumber As String) As DataTable
        Dim oFilter As ModelFilter = NewModelFilter({CompTypeId}, {Manufacturer}, ModelCode, PartNumber)
        oFilter.AddContains("ComponentModel.BaseModel", ModelFamily)
        AddApplicationFilter(oFilter, ApplicationID)
        Return GetModelTable(oFilter, False, WithDataSheet)
    End Function

    ''' <summary>
    ''' The row of the model with that code (of that type when CompTypeId is not 0). An accessory's
    ''' row has its property values only, without data sheet.
    ''' </summary>
    Public Function GetModelDataForApp(ByVal CompTypeId As Integer, ByVal ModelCode As String, ByVal UnitType As EnumUnitType, ByVal IsAccessory As Boolean) As DataTable
        Dim oFilter As ModelFilter = NewModelFilter({CompTypeId}, Nothing, String.Empty)
        oFilter.Add("ComponentModel.ModelCode = ?", ModelCode)
        Return GetModelTable(oFilter, False, Not IsAccessory)
    End Function

    Public Function GetModelDataLinkedToSymbol(ByVal SymbolName As String, ByVal LibraryID As Integer) As DataTable
        Dim oFilter As New ModelFilter
        AddSymbolFilter(oFilter, SymbolName, LibraryID)
        Return GetModelTable(oFilter, False, True)
    End Function

    Public Function GetModelDataLinkedToSymbolMultModelFamily(ByVal SymbolName As String, ByVal LibraryID As Integer, ByRef IsmultFamily As Boolean) As DataTable
        Dim oTable As DataTable = GetModelDataLinkedToSymbol(SymbolName, LibraryID)
        IsmultFamily = HasMultipleModelFamilies(oTable)
        Return oTable
    End Function

    ''' <summary>
    ''' The motor pump adapters (group MotorPumpAdapter) of the application for the motor frame
    ''' size and pump mount, at least as long (Length) as the two shafts together (FTFLength).
    ''' </summary>
    Public Function SelectPumpMotorAdaptor(ByVal FTFLength As Double, ByVal Framesize As String, ByVal Pumpmount As String, ByVal AppID As Integer) As DataTable
        Dim oFilter As New ModelFilter
        oFilter.Add("ComponentModel.ComponentTypeID In (Select ComponentType.ComponentTypeID From ComponentType, ComponentTypeGroup Where ComponentType.ComponentTypeGroupID = ComponentTypeGroup.ComponentTypeGroupID and ComponentTypeGroup.InternalName = ?)", "MotorPumpAdapter")
        AddApplicationFilter(oFilter, AppID)
        Return SearchModels(oFilter, {"FrameSize", Framesize, Nothing, "PumpMount", Pumpmount, Nothing, "Length", CStr(FTFLength), Nothing}, {"=", "=", ">="})
    End Function

    Public Function GetPumpMount() As DataTable
        Return GetModelPropertyValues("PumpMount", Nothing)
    End Function

    Public Function GetMotorFrameSize() As DataTable
        Return GetModelPropertyValues("FrameSize", Nothing)
    End Function

    ''' <summary>
    ''' The orifice models of the type.
    ''' </summary>
    Public Function SelectOrificeData(ByVal ApplicationID As Integer, ByVal CompTypeID As Integer, ByVal UnitType As EnumUnitType) As DataTable
        Dim oFilter As ModelFilter = NewModelFilter({CompTypeID}, Nothing, String.Empty)
        AddApplicationFilter(oFilter, ApplicationID)
        Return GetModelTable(oFilter, False, False)
    End Function

    ''' <summary>
    ''' The rows of the master table (whose column bears the table's name) that the models of the
    ''' family have as their value of the property of that name.
    ''' </summary>
    Public Function GetMasterTableByModelFamily(ByVal ModelFamily As String, ByVal TableName As String) As DataTable
        Dim oFilter As New ModelFilter
        oFilter.AddEqual("ComponentModel.BaseModel", ModelFamily)
        Return GetMasterTable(TableName, oFilter)
    End Function

    Public Function GetMasterTableByComponentType(ByVal CompType As String, ByVal TableName As String) As DataTable
        Dim oFilter As New ModelFilter
        oFilter.Add("ComponentModel.ComponentTypeID In (Select ComponentTypeID From ComponentType Where ComponentType = ?)", CompType)
        Return GetMasterTable(TableName, oFilter)
    End Function

    Private Function GetMasterTable(ByVal TableName As String, ByVal oFilter As ModelFilter) As DataTable
        Dim oUsed As New HashSet(Of String)
        For Each oRow As DataRow In GetModelTable(oFilter, False, False).Rows
            If oRow.Table.Columns.Contains(TableName) Then oUsed.Add(oRow(TableName).ToString())
        Next
        Dim oMaster As DataTable = FillUsingAdapterAndReturnDataTable("Select " & ConnectionLineData.BracketName(TableName) & " From " & ConnectionLineData.BracketName(TableName) & " Order By 1", TableName)
        For Each oRow As DataRow In oMaster.Select()
            If Not oUsed.Contains(oRow(0).ToString()) Then oMaster.Rows.Remove(oRow)
        Next
        Return oMaster
    End Function

#End Region

#Region "Model properties with values"

    ''' <summary>
    ''' The model properties of the type; with a model code, each holds that model's value.
    ''' </summary>
    Public Function GetPropertiesInsertSymbolByID(ByVal ComonentID As Integer, ByVal ApplicationID As Integer, ByVal UnitType As EnumUnitType, ByVal ModelCode As String) As Properties
        Dim oFilter As ModelFilter = Nothing
        If ModelCode IsNot Nothing AndAlso ModelCode <> String.Empty Then
            oFilter = NewModelFilter({ComonentID}, Nothing, String.Empty)
            oFilter.Add("ComponentModel.ModelCode = ?", ModelCode)
        End If
        Return GetTypePropertiesWithValues(ComonentID, oFilter)
    End Function

    Public Function GetPropertiesInsertSymbol(ByVal ComponentType As String, ByVal ApplicationID As Integer, ByVal UnitType As EnumUnitType, ByVal ModelCode As String) As Properties
        Return GetPropertiesInsertSymbolByID(GetCompTypeIDFromCompType(ComponentType, ApplicationID), ApplicationID, UnitType, ModelCode)
    End Function

    ''' <summary>
    ''' The application is given by name or by its ID as text.
    ''' </summary>
    Public Function GetPropertiesInsertSymbol(ByVal ComponentType As String, ByVal ApplicationType As String, ByVal UnitType As EnumUnitType, ByVal ModelCode As String) As Properties
        Return GetPropertiesInsertSymbol(ComponentType, GetApplicationID(ApplicationType), UnitType, ModelCode)
    End Function

    ''' <summary>
    ''' As GetPropertiesInsertSymbol, the model given by its part number.
    ''' </summary>
    Public Function GetPropertiesInsertSymbolByPartNumber(ByVal ComponentType As String, ByVal ApplicationType As String, ByVal UnitType As EnumUnitType, ByVal PartNumber As String) As Properties
        Dim iTypeID As Integer = GetCompTypeIDFromCompType(ComponentType, GetApplicationID(ApplicationType))
        Dim oFilter As ModelFilter = NewModelFilter({iTypeID}, Nothing, String.Empty)
        oFilter.Add("ComponentModel.PartNumber = ?", PartNumber)
        Return GetTypePropertiesWithValues(iTypeID, oFilter)
    End Function

    ''' <summary>
    ''' The properties of the model of that code with their values.
    ''' </summary>
    Public Function GetModelPropertiesForApplication(ByVal CompleteModelcode As String, ByVal UnitType As EnumUnitType) As Properties
        Dim oFilter As New ModelFilter
        oFilter.Add("ComponentModel.ModelCode = ?", CompleteModelcode)
        Return GetTypePropertiesWithValues(GetIntegerValue(oConn, "Select ComponentTypeID From ComponentModel Where ModelCode = ?", CompleteModelcode), oFilter)
    End Function

    Private Function GetTypePropertiesWithValues(ByVal ComponentTypeID As Integer, ByVal oModelFilter As ModelFilter) As Properties
        Dim oProperties As Properties = ToProperties(GetCompCustProperty(CStr(ComponentTypeID)), False)
        If oModelFilter Is Nothing Then Return oProperties
        Dim oModel As DataTable = GetModelTable(oModelFilter, False, False)
        If oModel.Rows.Count > 0 Then SetModelValues(oProperties, oModel.Rows(0))
        Return oProperties
    End Function

    ''' <summary>
    ''' Gives each property the model's value of the column of its internal name, also as its
    ''' initial value.
    ''' </summary>
    Friend Shared Sub SetModelValues(ByVal oProperties As Properties, ByVal oModel As DataRow)
        For Each oSpec As PropertySpec In oProperties
            If oModel.Table.Columns.Contains(oSpec.InternalName) AndAlso Not IsDBNull(oModel(oSpec.InternalName)) Then
                oSpec.Value = CStr(oModel(oSpec.InternalName))
                oSpec.InitalValue = oSpec.Value
            End If
        Next
    End Sub

#End Region

#Region "Saving models"

    ''' <summary>
    ''' 0 when no model has that code.
    ''' </summary>
    Public Function getModelCodeIDbyModelCode(ByVal ModelCode As String) As Integer
        Return GetIntegerValue(oConn, "Select ModelCodeID From ComponentModel Where ModelCode = ?", ModelCode)
    End Function

    ''' <summary>
    ''' Adds the model whose ModelCode, BaseModel, PartNumber, Description, Manufacturer and other
    ''' property values are given, as a model of the type; False when any part of it could not
    ''' be written.
    ''' </summary>
    Public Function InsertCompData(ByVal oCompData As Properties, ByVal CompTypeID As Integer, ByVal ApplicationID As Integer, ByVal UnitType As EnumUnitType) As Boolean
        If Not TransactedCommandExicuteNonQuery("Insert Into ComponentModel (ModelCode, BaseModel, PartNumber, Description, ManufacturerID, ComponentTypeID, ApplicationID) Values (?, ?, ?, ?, ?, ?, ?)",
                PropertyValue(oCompData, "ModelCode"), PropertyValue(oCompData, "BaseModel"), PropertyValue(oCompData, "PartNumber"), PropertyValue(oCompData, "Description"),
                GetManufacturerID(PropertyValue(oCompData, "Manufacturer")), CompTypeID, ApplicationID) Then Return False
        Return SavePropertyValues(getModelCodeIDbyModelCode(PropertyValue(oCompData, "ModelCode")), oCompData) = String.Empty
    End Function

    ''' <summary>
    ''' Writes the values given over those of the model. strMsg names, separated by "; ", the
    ''' properties whose values could not be written.
    ''' </summary>
    Public Function UpdateComponentData(ByVal oCompData As Properties, ByVal IDModelCode As Integer, ByRef strMsg As String, ByVal UnitType As EnumUnitType) As Boolean
        Dim oFailed As New List(Of String)
        For Each sColumn As String In ModelColumns
            If Not oCompData.PropertyExists(sColumn) Then Continue For
            Dim bDone As Boolean
            If sColumn = "Manufacturer" Then
                bDone = TransactedCommandExicuteNonQuery("Update ComponentModel Set ManufacturerID = ? Where ModelCodeID = ?", GetManufacturerID(oCompData(sColumn).Value), IDModelCode)
            Else
                bDone = TransactedCommandExicuteNonQuery("Update ComponentModel Set " & sColumn & " = ? Where ModelCodeID = ?", oCompData(sColumn).Value, IDModelCode)
            End If
            If Not bDone Then oFailed.Add(oCompData(sColumn).Name)
        Next
        Dim sFailedValues As String = SavePropertyValues(IDModelCode, oCompData)
        If sFailedValues <> String.Empty Then oFailed.Add(sFailedValues)
        strMsg = String.Join("; ", oFailed)
        Return oFailed.Count = 0
    End Function

    Private Shared Function PropertyValue(ByVal oProperties As Properties, ByVal InternalName As String) As String
        If Not oProperties.PropertyExists(InternalName) Then Return String.Empty
        Return oProperties(InternalName).Value
    End Function

    ''' <summary>
    ''' The ID of the manufacturer of that name, added to the library when it is not there.
    ''' </summary>
    Private Function GetManufacturerID(ByVal Manufacturer As String) As Integer
        Dim iID As Integer = GetIntegerValue(oConn, "Select ManufacturerID From Manufacturer Where Manufacturer = ?", Manufacturer)
        If iID = 0 AndAlso Manufacturer <> String.Empty AndAlso TransactedCommandExicuteNonQuery("Insert Into Manufacturer (Manufacturer) Values (?)", Manufacturer) Then
            iID = GetIntegerValue(oConn, "Select ManufacturerID From Manufacturer Where Manufacturer = ?", Manufacturer)
        End If
        Return iID
    End Function

    ''' <summary>
    ''' Replaces the model's values of the library properties given (the permanent ones are columns
    ''' of the model and are left out); gives the names of those that could not be written.
    ''' </summary>
    Private Function SavePropertyValues(ByVal ModelCodeID As Integer, ByVal oCompData As Properties) As String
        Dim oFailed As New List(Of String)
        For Each oSpec As PropertySpec In oCompData
            If Array.IndexOf(ModelColumns, oSpec.InternalName) >= 0 Then Continue For
            Dim iPropertyID As Integer = GetIntegerValue(oConn, "Select PropertyID From ComponentProperty Where InternalName = ?", oSpec.InternalName)
            If iPropertyID = 0 Then Continue For
            TransactedCommandExicuteNonQuery("Delete From ModelPropertyValue Where ModelCodeID = ? and PropertyID = ?", ModelCodeID, iPropertyID)
            If Not TransactedCommandExicuteNonQuery("Insert Into ModelPropertyValue (ModelCodeID, PropertyID, PropertyValue) Values (?, ?, ?)", ModelCodeID, iPropertyID, oSpec.Value) Then oFailed.Add(oSpec.Name)
        Next
        Return String.Join("; ", oFailed)
    End Function

    ''' <summary>
    ''' Saves the accessory's model data as a model of its component type: a new model, or over the
    ''' model of the same code. False when the type is not in the application or the data could
    ''' not be written.
    ''' </summary>
    Public Function SaveAccessory(ByVal oAccessory As Accessory, ByVal Application As String, ByVal UnitType As EnumUnitType) As Boolean
        Dim iApplicationID As Integer = GetApplicationID(Application)
        Dim iTypeID As Integer = GetCompTypeIDFromCompType(oAccessory.ComponentType, iApplicationID)
        If iTypeID = 0 Then Return False
        Dim iModelCodeID As Integer = getModelCodeIDbyModelCode(PropertyValue(oAccessory.ModelData, "ModelCode"))
        If iModelCodeID = 0 Then Return InsertCompData(oAccessory.ModelData, iTypeID, iApplicationID, UnitType)
        Return UpdateComponentData(oAccessory.ModelData, iModelCodeID, String.Empty, UnitType)
    End Function

    Public Function SaveAccessories(ByVal oAccessories As Accessories, ByVal Application As String, ByVal UnitType As EnumUnitType) As Boolean
        Dim bSaved As Boolean = True
        If oAccessories Is Nothing Then Return False
        For Each oAccessory As Accessory In oAccessories
            bSaved = SaveAccessory(oAccessory, Application, UnitType) And bSaved
        Next
        Return bSaved
    End Function

#End Region

#Region "Symbols, accessories and documents linked to models"

    Private Const SymbolSql As String = "Select LinkedSymbols.SymbolName, LinkedSymbols.LibraryID, ComponentModel.ModelCode, ComponentModel.ModelCodeID From (LinkedSymbols Inner Join ComponentModel On LinkedSymbols.ModelCodeID = ComponentModel.ModelCodeID)" &
        " Left Join Manufacturer On ComponentModel.ManufacturerID = Manufacturer.ManufacturerID"

    ''' <summary>
    ''' Links the model to the symbol of the library, once.
    ''' </summary>
    Public Sub LinkComponentToSymbol(ByVal SymbolName As String, ByVal ModelCodeID As Integer, ByVal LibraryID As Integer)
        If GetIntegerValue(oConn, "Select Count(*) From LinkedSymbols Where SymbolName = ? and ModelCodeID = ? and LibraryID = ?", SymbolName, ModelCodeID, LibraryID) > 0 Then Exit Sub
        TransactedCommandExicuteNonQuery("Insert Into LinkedSymbols (ModelCodeID, SymbolName, LibraryID) Values (?, ?, ?)", ModelCodeID, SymbolName, LibraryID)
    End Sub

    Public Function DeleteModelCodeSymbolLink(ByVal ModelCodeID As Integer) As Boolean
        Return TransactedCommandExicuteNonQuery("Delete From LinkedSymbols Where ModelCodeID = ?", ModelCodeID)
    End Function

    Public Function DeleteModelCodeSymbolLink(ByVal SymbolName As String, ByVal LibraryID As Integer) As Boolean
        Return TransactedCommandExicuteNonQuery("Delete From LinkedSymbols Where SymbolName = ? and LibraryID = ?", SymbolName, LibraryID)
    End Function

    ''' <summary>
    ''' The symbols (SymbolName, LibraryID) that models of that code are linked to.
    ''' </summary>
    Public Function GetSymbolNamesFromModelCode(ByVal ModelCode As String) As DataTable
        Return FillUsingAdapterAndReturnDataTable(SymbolSql & " Where ComponentModel.ModelCode = ?", "LinkedSymbols", ModelCode)
    End Function

    Public Function GetSymbolNamesFromBaseModel(ByVal BaseModel As String) As DataTable
        Return FillUsingAdapterAndReturnDataTable(SymbolSql & " Where ComponentModel.BaseModel = ?", "LinkedSymbols", BaseModel)
    End Function

    Public Function GetSymbolNamesFromPartNumber(ByVal PartNumber As String) As DataTable
        Return FillUsingAdapterAndReturnDataTable(SymbolSql & " Where ComponentModel.PartNumber = ?", "LinkedSymbols", PartNumber)
    End Function

    Public Function GetSymbolNamesFromPartialModelCode(ByVal ModelCode As String) As DataTable
        Return FillUsingAdapterAndReturnDataTable(SymbolSql & " Where ComponentModel.ModelCode Like ?", "LinkedSymbols", ModelCode & "%")
    End Function

    Public Function GetSymbolsLinkedToModelCodeAndCompType(ByVal ModelCode As String, ByVal ComponentTypeID As String) As DataTable
        Return FillUsingAdapterAndReturnDataTable(SymbolSql & " Where ComponentModel.ModelCode = ? and ComponentModel.ComponentTypeID = ?", "LinkedSymbols", ModelCode, CInt(ComponentTypeID))
    End Function

    Public Function GetSymbolsLinkedToModelCodeAndCompType(ByVal ModelCode As String, ByVal ComponentTypeID As String, ByVal LibraryID As Integer) As DataTable
        Return FillUsingAdapterAndReturnDataTable(SymbolSql & " Where ComponentModel.ModelCode = ? and ComponentModel.ComponentTypeID = ? and LinkedSymbols.LibraryID = ?", "LinkedSymbols", ModelCode, CInt(ComponentTypeID), LibraryID)
    End Function

    ''' <summary>
    ''' The symbols linked to models of the family by the manufacturer, of any of the types.
    ''' </summary>
    Public Function GetSymbolsLinkedToBaseModelManufacturerNCompTypeID(ByVal Manfacturer As String, ByVal CompTypeID() As Integer, ByVal BaseModel As String) As DataTable
        Dim oFilter As ModelFilter = NewModelFilter(CompTypeID, {Manfacturer}, String.Empty)
        oFilter.AddEqual("ComponentModel.BaseModel", BaseModel)
        Return FillUsingAdapterAndReturnDataTable(SymbolSql & oFilter.WhereClause, "LinkedSymbols", oFilter.Values.ToArray())
    End Function

    ''' <summary>
    ''' The accessories linked to the model: ModelCode, Description, Manufacturer,
    ''' AccessoryModelCodeID, ComponentTypeID and Qty, in that order.
    ''' </summary>
    Public Function GetLinkAccessoryData(ByVal ModelCodeID As Integer) As DataTable
        Return FillUsingAdapterAndReturnDataTable(LinkedAccessorySql & " Order By ComponentModel.ModelCode", "LinkedAccessories", ModelCodeID)
    End Function

    ''' <summary>
    ''' As GetLinkAccessoryData, the accessories of one component type following each other.
    ''' </summary>
    Public Function GetLinkedAccessoryofSameComponentType(ByVal ModelCodeID As Integer) As DataTable
        Return FillUsingAdapterAndReturnDataTable(LinkedAccessorySql & " Order By ComponentModel.ComponentTypeID, ComponentModel.ModelCode", "LinkedAccessories", ModelCodeID)
    End Function

    Private Const LinkedAccessorySql As String = "Select ComponentModel.ModelCode, ComponentModel.Description, Manufacturer.Manufacturer, LinkedAccessories.AccessoryModelCodeID, ComponentModel.ComponentTypeID, LinkedAccessories.Qty" &
        " From (LinkedAccessories Inner Join ComponentModel On LinkedAccessories.AccessoryModelCodeID = ComponentModel.ModelCodeID)" &
        " Left Join Manufacturer On ComponentModel.ManufacturerID = Manufacturer.ManufacturerID Where LinkedAccessories.ModelCodeID = ?"

    ''' <summary>
    ''' Documents with DocumentID (or the ModelCodeID they are linked to), FileName, Description,
    ''' FolderName, FolderPath and IsWebFolder, in that order.
    ''' </summary>
    Private Function GetDocumentTable(ByVal Where As String, ByVal TableName As String, ByVal ParamArray Values() As Object) As DataTable
        Dim sKey As String = If(TableName = "LinkedDocuments", "LinkedDocuments.ModelCodeID", "Documents.DocumentID")
        Dim sFrom As String = If(TableName = "LinkedDocuments", " From (LinkedDocuments Inner Join Documents On LinkedDocuments.DocumentID = Documents.DocumentID) Inner Join Folders On Documents.FolderID = Folders.FolderID",
                                 " From Documents Inner Join Folders On Documents.FolderID = Folders.FolderID")
        Return FillUsingAdapterAndReturnDataTable("Select " & sKey & ", Documents.FileName, Documents.Description, Documents.FolderName, Folders.FolderPath, Folders.IsWebFolder" & sFrom & Where, TableName, Values)
    End Function

    ''' <summary>
    ''' The documents linked to the model: DocumentID, FileName, Description, FolderName,
    ''' FolderPath and IsWebFolder.
    ''' </summary>
    Public Function GetLinkDocs(ByVal ModelCodeID As Integer) As DataTable
        Return GetDocumentTable(" Where Documents.DocumentID In (Select DocumentID From LinkedDocuments Where ModelCodeID = ?)", "Documents", ModelCodeID)
    End Function

    ''' <summary>
    ''' The documents described as DocCategory (any when it is empty) whose file names contain
    ''' FileName.
    ''' </summary>
    Public Function GetDocuments(ByVal DocCategory As String, ByVal FileName As String) As DataTable
        Dim oFilter As New ModelFilter
        oFilter.AddEqual("Documents.Description", DocCategory)
        oFilter.Add("Documents.FileName Like ?", "%" & FileName & "%")
        Return GetDocumentTable(oFilter.WhereClause & " Order By Documents.FileName", "Documents", oFilter.Values.ToArray())
    End Function

    Public Function GetDocumentDescriptions() As DataTable
        Return FillUsingAdapterAndReturnDataTable("Select Distinct Description From Documents Order By Description", "Documents")
    End Function

    ''' <summary>
    ''' The document's folder path, folder name and file name; Nothing when there is no such
    ''' document.
    ''' </summary>
    Public Function GetDocPath(ByVal DocumentID As Integer) As String()
        Dim oDocument As DataTable = GetDocumentTable(" Where Documents.DocumentID = ?", "Documents", DocumentID)
        If oDocument.Rows.Count = 0 Then Return Nothing
        Return {CStr(oDocument.Rows(0)("FolderPath")), CStr(oDocument.Rows(0)("FolderName")), CStr(oDocument.Rows(0)("FileName"))}
    End Function

#End Region

End Class
