' Declares the client side of a WCF data service contract: every member is a request-reply
' operation, and its explicit Action tells the service which method to run. A caller gets an
' object implementing this interface from a channel or proxy whose endpoint names the contract by
' its ConfigurationName. Each call then serializes its arguments, blocks until the reply or a
' fault arrives, and deserializes the result. DataTables and PropertySpec arrays that come back
' are new objects built from the reply. The OpenConnection operations take a path and their
' CloseConnection partners take none, so what they open is held by the service between calls.
Namespace HyDraw32BitDataService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="HyDraw32BitDataService.IHyDrawCAD80032BitDataService")>  _
    Public Interface IHyDrawCAD80032BitDataService
        
        ''' <summary>
        ''' The property array is sent ByVal, so any change the service makes to its copy never
        ''' reaches the caller. Beyond the Boolean, the only detail returned is MissingDataNames.
        ''' Being ByRef, that string is sent with the request and then overwritten by the value in
        ''' the reply. Text placed in it before the call does not survive unless the service returns
        ''' it.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/ValidateForRequiredData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/ValidateForRequiredDataResponse")>  _
        Function ValidateForRequiredData(ByVal oCompDataPropArray() As HyDrawSystem.PropertySpec, ByRef MissingDataNames As String) As Boolean
        
        ''' <summary>
        ''' Both arguments are Strings, with the property's internal name first and the value
        ''' second, so a swapped call still compiles. InsertMasterPropertyValue and
        ''' UpdateMasterPropertyValue keep the internal name in the same first slot.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/DeletePropertyValueFromMaster", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/DeletePropertyValueFromMasterResponse")>  _
        Function DeletePropertyValueFromMaster(ByVal internalName As String, ByVal valueData As String) As Boolean
        
        ''' <summary>
        ''' This returns only success. The new category's ID is obtained afterwards through
        ''' GetCategoryID with the same name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/AddCategory", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/AddCategoryResponse")>  _
        Function AddCategory(ByVal CategoryName As String) As Boolean
        
        ''' <summary>
        ''' This renames a category by ID. UpdateCategory does the same keyed by the old name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateCategory_CategoryID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateCategory_CategoryIDResponse")>  _
        Function UpdateCategory_CategoryID(ByVal CategoryID As Integer, ByVal CategoryName As String) As Boolean
        
        ''' <summary>
        ''' OldName comes before NewName and both are Strings. Reversed arguments compile and ask
        ''' the service to rename in the opposite direction. IsCategoryExist takes a single name, so
        ''' a caller can test NewName before making this call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateCategory", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateCategoryResponse")>  _
        Function UpdateCategory(ByVal OldName As String, ByVal NewName As String) As Boolean
        
        ''' <summary>
        ''' UsedWithHydraulic, UsedWithPneumatic and UsedWithElectrical are three consecutive
        ''' Booleans. dataType and UnitCategoryId are adjacent Integers. A swap within either group
        ''' compiles.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateProperty", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdatePropertyResponse")>  _
        Function UpdateProperty(ByVal InternalName As String, ByVal DisplayName As String, ByVal dataType As Integer, ByVal UnitCategoryId As Integer, ByVal UsedWithHydraulic As Boolean, ByVal UsedWithPneumatic As Boolean, ByVal UsedWithElectrical As Boolean) As Boolean
        
        ''' <summary>
        ''' The sort key is an Integer keyed by the property's internal name. Apart from a fault,
        ''' the Boolean is the only report of whether the service applied it.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateSortKey", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateSortKeyResponse")>  _
        Function UpdateSortKey(ByVal InternalName As String, ByVal sortKey As Integer) As Boolean
        
        ''' <summary>
        ''' Deletion here is by numeric ID, while AddCategory and UpdateCategory work by name.
        ''' GetCategoryID turns a category name into the Integer this operation needs.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/DeleteCategory", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/DeleteCategoryResponse")>  _
        Function DeleteCategory(ByVal CategoryID As Integer) As Boolean
        
        ''' <summary>
        ''' subsystemID is an Integer here. The Integer that GetSubsystemID returns for a model code
        ''' can be passed straight in without conversion.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/DeleteSubSystem", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/DeleteSubSystemResponse")>  _
        Function DeleteSubSystem(ByVal subsystemID As Integer) As Boolean
        
        ''' <summary>
        ''' All three arguments are Strings, in the order table name, column name, then value.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetMasterPropertyID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetMasterPropertyIDResponse")>  _
        Function GetMasterPropertyID(ByVal PropertyTableName As String, ByVal columnName As String, ByVal propertyData As String) As Integer
        
        ''' <summary>
        ''' subsystemID is a String here, while DeleteSubSystem and GetApplicationID_SubSystem take
        ''' it as Integer. An ID of 15 is passed as "15".
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateMandatoryProperty", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateMandatoryPropertyResponse")>  _
        Function UpdateMandatoryProperty(ByVal PropertyInternalName As String, ByVal subsystemID As String, ByVal Value As String) As Boolean
        
        ''' <summary>
        ''' SubSystemID is passed as text, as in UpdateMandatoryProperty. The three String
        ''' parameters are checked only by position.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateOptionalProperty", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateOptionalPropertyResponse")>  _
        Function UpdateOptionalProperty(ByVal InternalName As String, ByVal SubSystemID As String, ByVal Value As String) As Boolean
        
        ''' <summary>
        ''' SubSystemID is a String here, so an Integer ID must be converted to text first.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/DeleteOptionalProperty", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/DeleteOptionalPropertyResponse")>  _
        Function DeleteOptionalProperty(ByVal InternalName As String, ByVal SubSystemID As String) As Boolean
        
        ''' <summary>
        ''' Lookup is by display name, while IsSubSysPropertyExist takes an internal name. Both are
        ''' Strings, so passing the wrong kind of name compiles and simply asks a different
        ''' question.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsPropertyExist", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsPropertyExistResponse")>  _
        Function IsPropertyExist(ByVal DisplayName As String) As Boolean
        
        ''' <summary>
        ''' This takes the internal name, the same key that UpdateProperty, UpdateSortKey and
        ''' IsMandatoryProperty use, so one String can drive all of them.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsSubSysPropertyExist", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsSubSysPropertyExistResponse")>  _
        Function IsSubSysPropertyExist(ByVal InternalName As String) As Boolean
        
        ''' <summary>
        ''' The category is named as text, just as AddCategory takes it, so the same string can be
        ''' checked here and then added.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsCategoryExist", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsCategoryExistResponse")>  _
        Function IsCategoryExist(ByVal CategoryName As String) As Boolean
        
        ''' <summary>
        ''' The model code travels as text. getModelCodeIDbyModelCode and GetSubsystemID take the
        ''' same kind of string and return Integer IDs instead of a Boolean.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsModelCodeExist", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsModelCodeExistResponse")>  _
        Function IsModelCodeExist(ByVal modelcode As String) As Boolean
        
        ''' <summary>
        ''' Both arguments are Strings, name first and value second, in the same order as
        ''' DeletePropertyValueFromMaster and InsertMasterPropertyValue.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsMasterPropValueUsed", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsMasterPropValueUsedResponse")>  _
        Function IsMasterPropValueUsed(ByVal PropertyName As String, ByVal Value As String) As Boolean
        
        ''' <summary>
        ''' The unit category comes back as an Integer of the kind that GetDefaultUnit_categoryID,
        ''' GetDefaultUnitID_ByCategoryID and GetUnitsByCategoryID_HydrawData accept. The signature
        ''' reserves no Integer to mean that the name was not found.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyUnitCategoryID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyUnitCategoryIDResponse")>  _
        Function GetPropertyUnitCategoryID(ByVal InternalName As String) As Integer
        
        ''' <summary>
        ''' The Integer result is the kind of data type ID that IsYesNoDataType_SubSystem and
        ''' IsNumericDataType_SubSystem take. A caller can classify a property with this call
        ''' followed by one of those.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDataTypeID_SubSystem", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDataTypeID_SubSystemResponse")>  _
        Function GetPropertyDataTypeID_SubSystem(ByVal InternalName As String) As Integer
        
        ''' <summary>
        ''' This takes no argument, so the value comes from state held by the service rather than
        ''' from the request. The reply must name an EnumUnitType member that the client also
        ''' defines.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCurrentDataUnitType_SubSystem", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCurrentDataUnitType_SubSystemResponse")>  _
        Function GetCurrentDataUnitType_SubSystem() As HyDrawSystem.Utilities.EnumUnitType
        
        ''' <summary>
        ''' This is the only setter for a current unit type in this contract. GetCurrentDataUnitType
        ''' and GetCurrentDataUnitType_HyDrawGen are separate reads.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/SetCurrentUnit_SubSystem", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/SetCurrentUnit_SubSystemResponse")>  _
        Function SetCurrentUnit_SubSystem(ByVal unitType As HyDrawSystem.Utilities.EnumUnitType) As Boolean
        
        ''' <summary>
        ''' This takes the table name, the field name and the value, all as Strings.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsMasterPropertyValueExists", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsMasterPropertyValueExistsResponse")>  _
        Function IsMasterPropertyValueExists(ByVal TableName As String, ByVal FiledName As String, ByVal Value As String) As Boolean
        
        ''' <summary>
        ''' The result is a String, while GetApplicationID returns an Integer. Operations that take
        ''' ApplicationID as Integer need the text converted first, for example "3" to 3, and a
        ''' non-numeric reply makes that conversion throw on the client.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetApplicationID_SubSystem", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetApplicationID_SubSystemResponse")>  _
        Function GetApplicationID_SubSystem(ByVal SubsystemID As Integer) As String
        
        ''' <summary>
        ''' subsystemID is a String here, while GetApplicationID_SubSystem takes an Integer.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCustPropDataBySubSystemID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCustPropDataBySubSystemIDResponse")>  _
        Function GetCustPropDataBySubSystemID(ByVal subsystemID As String, ByVal PropName As String) As String
        
        ''' <summary>
        ''' This name differs from GetModelPropertyValues_SubSystems only by the final letter. Both
        ''' take one String and return a DataTable, and each has its own Action, so the compiler
        ''' cannot flag a call to the wrong one.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetModelPropertyValues_SubSystem", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetModelPropertyValues_SubSystemResponse")>  _
        Function GetModelPropertyValues_SubSystem(ByVal PropInternalName As String) As System.Data.DataTable
        
        ''' <summary>
        ''' The application is passed as an Integer ID, not a name. GetApplicationID converts a name
        ''' to that ID, which costs one extra round trip.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsPropertyUsed", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsPropertyUsedResponse")>  _
        Function IsPropertyUsed(ByVal PropInternalName As String, ByVal AppID As Integer) As Boolean
        
        ''' <summary>
        ''' This takes only the internal name and no subsystem ID. UpdateMandatoryProperty, by
        ''' contrast, is keyed by both a property and a subsystem.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsMandatoryProperty", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsMandatoryPropertyResponse")>  _
        Function IsMandatoryProperty(ByVal PropInternalName As String) As Boolean
        
        ''' <summary>
        ''' UnitType is an EnumUnitType and is sent by member name, so the service must define the
        ''' same members. A value the receiving side does not know fails deserialization.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetSubSystems", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetSubSystemsResponse")>  _
        Function GetSubSystems(ByVal Category As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As System.Data.DataTable
        
        ''' <summary>
        ''' ApplicationID is an Integer here. The String that GetApplicationID_SubSystem returns
        ''' must be converted before it can be passed in.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetApplicationName_SubSystem", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetApplicationName_SubSystemResponse")>  _
        Function GetApplicationName_SubSystem(ByVal ApplicationID As Integer) As String
        
        ''' <summary>
        ''' The DataTable travels serialized, in both directions, because the parameter is ByRef. On
        ''' return the caller's variable is replaced by a new table deserialized from the reply.
        ''' Other references to the table passed in still see the old contents. The table must have
        ''' a TableName, because DataTable serialization throws InvalidOperationException for an
        ''' unnamed table before the request is sent.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/PopulateOptionalProperties", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/PopulateOptionalPropertiesResponse")>  _
        Sub PopulateOptionalProperties(ByRef tempTable As System.Data.DataTable)
        
        ''' <summary>
        ''' DataToFilter is ByRef, so the filtered result arrives as a new table that replaces the
        ''' caller's variable. Any other reference keeps the unfiltered original. The outgoing table
        ''' needs a TableName or serialization throws before the call. param1 and its two values are
        ''' consecutive Strings, so their order is checked only by position.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/FilterDataByPropertyValue", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/FilterDataByPropertyValueResponse")>  _
        Sub FilterDataByPropertyValue(ByRef DataToFilter As System.Data.DataTable, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String)
        
        ''' <summary>
        ''' This takes the internal name directly. The alternative is
        ''' GetPropertyDataTypeID_SubSystem followed by IsNumericDataType_SubSystem, which costs two
        ''' round trips instead of one.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsNumericProperty_SubSystem", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsNumericProperty_SubSystemResponse")>  _
        Function IsNumericProperty_SubSystem(ByVal InternalName As String) As Boolean
        
        ''' <summary>
        ''' The argument is a data type ID, not a property ID. Property IDs and unit category IDs
        ''' are Integer too, so passing one of them here compiles without complaint.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsYesNoDataType_SubSystem", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsYesNoDataType_SubSystemResponse")>  _
        Function IsYesNoDataType_SubSystem(ByVal PropertyDataTypeID As Integer) As Boolean
        
        ''' <summary>
        ''' This takes the same kind of Integer as IsYesNoDataType_SubSystem. Each test is its own
        ''' round trip, so checking both costs two calls.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsNumericDataType_SubSystem", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsNumericDataType_SubSystemResponse")>  _
        Function IsNumericDataType_SubSystem(ByVal PropertyDataTypeID As Integer) As Boolean
        
        ''' <summary>
        ''' The subsystem data array is ByVal, so only the Boolean result returns to the caller.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdatesubSystem", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdatesubSystemResponse")>  _
        Function UpdatesubSystem(ByVal SubsystemDataArr() As HyDrawSystem.PropertySpec, ByVal IDModelCode As Integer, ByVal Category As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As Boolean
        
        ''' <summary>
        ''' This has the same parameter list as SearchSubSystems but a different Action, so the
        ''' compiler cannot catch a call to the wrong one. The three filters are a name and two
        ''' values each, nine consecutive String parameters. A value shifted by one slot still
        ''' compiles, and named arguments at the call site keep each triple together.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/SearchSubSystemsForCAD", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/SearchSubSystemsForCADResponse")>  _
        Function SearchSubSystemsForCAD(ByVal CategoryName As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String) As System.Data.DataTable
        
        ''' <summary>
        ''' The unit is returned as text for the given EnumUnitType, so the same property can yield
        ''' different text under different unit types. The parameter is named PortInternalName, and
        ''' that name is also the request element the service reads.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyUnits_SubSystem", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyUnits_SubSystemResponse")>  _
        Function GetPropertyUnits_SubSystem(ByVal PortInternalName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String
        
        ''' <summary>
        ''' This has the same shape as GetDesignPropertyUnits_Connection: an internal name and an
        ''' EnumUnitType in, a String out. Each has its own Action, so the compiler cannot catch a
        ''' call to the wrong one.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyUnits_Connection", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyUnits_ConnectionResponse")>  _
        Function GetPropertyUnits_Connection(ByVal InternalName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String
        
        ''' <summary>
        ''' This is the design-property counterpart of GetPropertyUnits_Connection. It takes the
        ''' internal name first and the unit type second, in the same order.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyUnits_Connection", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyUnits_ConnectionResponse")>  _
        Function GetDesignPropertyUnits_Connection(ByVal InternalName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String
        
        ''' <summary>
        ''' The connection type is identified by an Integer ID here. GetConnectionTypeID turns a
        ''' connection internal name into that ID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetConnectionLinkedDisplayProperties", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetConnectionLinkedDisplayPropertiesResponse")>  _
        Function GetConnectionLinkedDisplayProperties(ByVal ConnTypeID As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' This is keyed by display property ID, which
        ''' GetDisplayPropertyIDByInternalName_Connection supplies from an internal name. The
        ''' returned table is a new copy built from each reply.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayPropertyInfo_Connection", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayPropertyInfo_ConnectionResponse")>  _
        Function GetDisplayPropertyInfo_Connection(ByVal displayPropID As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' This returns a data type ID for a connection design property. The Integer can be
        ''' confused with property or unit category IDs, because the types give no protection.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyDataTypeID_Connection_ByInternalName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyDataTypeID_Connection_ByInternalNameResponse")>  _
        Function GetDesignPropertyDataTypeID_Connection_ByInternalName(ByVal InternalName As String) As Integer
        
        ''' <summary>
        ''' The parameter is named oInternalName. In this contract the parameter name is the element
        ''' name in the request body, so renaming it here alone changes what the service receives.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyDisplayName_Connection_ByInternalName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyDisplayName_Connection_ByInternalNameResponse")>  _
        Function GetDesignPropertyDisplayName_Connection_ByInternalName(ByVal oInternalName As String) As String
        
        ''' <summary>
        ''' The Integer returned is a unit category ID, the kind that GetDefaultUnit_categoryID and
        ''' GetUnitsByCategoryID_HydrawData take.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyUnitCategoryID_Connection_ByInternalName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyUnitCategoryID_Connection_ByInternalNameResponse")>  _
        Function GetDesignPropertyUnitCategoryID_Connection_ByInternalName(ByVal InternalName As String) As Integer
        
        ''' <summary>
        ''' This is parameterless, and the table is rebuilt from the reply on every call. A copy
        ''' held from an earlier call does not see later changes on the service.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayableDesignProperties_Connection", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayableDesignProperties_ConnectionResponse")>  _
        Function GetDisplayableDesignProperties_Connection() As System.Data.DataTable
        
        ''' <summary>
        ''' This is the model-property counterpart of GetDisplayableDesignProperties_Connection and
        ''' is also parameterless. GetDisplayableModelProperties for components instead requires a
        ''' ComponentTypeID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayableModelProperties_Connection", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayableModelProperties_ConnectionResponse")>  _
        Function GetDisplayableModelProperties_Connection() As System.Data.DataTable
        
        ''' <summary>
        ''' This returns the data type ID of a connection model property.
        ''' GetDesignPropertyDataTypeID_Connection_ByInternalName has the identical signature for
        ''' design properties.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDataTypeID_Connection_ByInternalName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDataTypeID_Connection_ByInternalNameResponse")>  _
        Function GetPropertyDataTypeID_Connection_ByInternalName(ByVal InternalName As String) As Integer
        
        ''' <summary>
        ''' The signature matches GetDesignPropertyUnitCategoryID_Connection_ByInternalName, so only
        ''' the method name and Action separate model from design lookups.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyUnitCategoryID_Connection_ByInternalName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyUnitCategoryID_Connection_ByInternalNameResponse")>  _
        Function GetPropertyUnitCategoryID_Connection_ByInternalName(ByVal InternalName As String) As Integer
        
        ''' <summary>
        ''' This is parameterless, and the whole table of external port properties arrives in one
        ''' reply.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetProperties_ExternalPort", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetProperties_ExternalPortResponse")>  _
        Function GetProperties_ExternalPort() As System.Data.DataTable
        
        ''' <summary>
        ''' The port types come back as a table. GetPortSizeData, GetPortSizeforPortType and
        ''' GetPortSizeDataByPortType each take a PortType as a String.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPortType", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPortTypeResponse")>  _
        Function GetPortType() As System.Data.DataTable
        
        ''' <summary>
        ''' PortType, maxPressure and maxFlow are three consecutive Strings, so the numeric limits
        ''' travel as text and their order is checked only by position.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPortSizeData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPortSizeDataResponse")>  _
        Function GetPortSizeData(ByVal pressureLine As Boolean, ByVal PortType As String, ByVal maxPressure As String, ByVal maxFlow As String, ByVal unitType As HyDrawSystem.Utilities.EnumUnitType) As System.Data.DataTable
        
        ''' <summary>
        ''' This maps a port property's internal name to a display name. Unlike the port unit
        ''' lookups, it takes no EnumUnitType, so the result does not vary by unit system.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPortPropertyDisplayName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPortPropertyDisplayNameResponse")>  _
        Function GetPortPropertyDisplayName(ByVal internalName As String) As String
        
        ''' <summary>
        ''' The port size is passed as a String, matching the PortSize parameter of
        ''' GetPortSizeDataByPortType.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsPortExists", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsPortExistsResponse")>  _
        Function IsPortExists(ByVal portSize As String) As Boolean
        
        ''' <summary>
        ''' This has the same signature as SavePortDataToLibrary, with a different Action. The array
        ''' is ByVal in both.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdatePortData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdatePortDataResponse")>  _
        Function UpdatePortData(ByVal portData() As HyDrawSystem.PropertySpec, ByVal unitType As HyDrawSystem.Utilities.EnumUnitType) As Boolean
        
        ''' <summary>
        ''' This has the same signature as UpdatePortData, so the compiler cannot catch a call to
        ''' the wrong one.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/SavePortDataToLibrary", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/SavePortDataToLibraryResponse")>  _
        Function SavePortDataToLibrary(ByVal portData() As HyDrawSystem.PropertySpec, ByVal unitType As HyDrawSystem.Utilities.EnumUnitType) As Boolean
        
        ''' <summary>
        ''' The result is a new PropertySpec array built from the reply. Editing its elements has no
        ''' effect on the service unless the array is sent back through an update operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPortDesignProperties", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPortDesignPropertiesResponse")>  _
        Function GetPortDesignProperties(ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.PropertySpec()
        
        ''' <summary>
        ''' This has the same parameter and return shape as GetPortDesignProperties and
        ''' GetPortPropertiesInsertSymbol. The three are separated only by name and Action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPortProperties", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPortPropertiesResponse")>  _
        Function GetPortProperties(ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.PropertySpec()
        
        ''' <summary>
        ''' This is the parameterless external-port counterpart of GetDisplayProperties and
        ''' GetConnectionDisplayProperties.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayProperties_ExternalPort", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayProperties_ExternalPortResponse")>  _
        Function GetDisplayProperties_ExternalPort() As System.Data.DataTable
        
        ''' <summary>
        ''' This looks up an internal name from a display name.
        ''' GetPropertyInternalName_ExternalPort_DispID reaches the same kind of result from an
        ''' Integer ID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyInternalName_ExternalPort_DisplayName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyInternalName_ExternalPort_DisplayNameResponse")>  _
        Function GetPropertyInternalName_ExternalPort_DisplayName(ByVal DisplayName As String) As String
        
        ''' <summary>
        ''' DispID is an Integer display property ID. GetDisplayPropertyIDByInternalName goes the
        ''' other way, from an internal name to an Integer ID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyInternalName_ExternalPort_DispID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyInternalName_ExternalPort_DispIDResponse")>  _
        Function GetPropertyInternalName_ExternalPort_DispID(ByVal DispID As Integer) As String
        
        ''' <summary>
        ''' This returns an Integer ID for an internal name.
        ''' GetDisplayPropertyIDByInternalName_Connection has the same signature, and nothing in the
        ''' types stops one being called for the other.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayPropertyIDByInternalName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayPropertyIDByInternalNameResponse")>  _
        Function GetDisplayPropertyIDByInternalName(ByVal InternalName As String) As Integer
        
        ''' <summary>
        ''' This is keyed by the display property ID, the Integer that
        ''' GetDisplayPropertyIDByInternalName returns. The table arrives as a new instance.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayPropertyInfo_ExternalPort", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayPropertyInfo_ExternalPortResponse")>  _
        Function GetDisplayPropertyInfo_ExternalPort(ByVal displayPropID As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' This is keyed by an Integer PropertyID.
        ''' GetPropertyDisplayName_ExternalPort_ByInternalName returns the same kind of String from
        ''' an internal name instead.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDisplayName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDisplayNameResponse")>  _
        Function GetPropertyDisplayName(ByVal PropertyID As Integer) As String
        
        ''' <summary>
        ''' This is the design-property counterpart of GetPropertyDisplayName, also keyed by an
        ''' Integer PropertyID. A model property's ID passed here still compiles.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyDisplayName_ExternalPort", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyDisplayName_ExternalPortResponse")>  _
        Function GetDesignPropertyDisplayName_ExternalPort(ByVal PropertyID As Integer) As String
        
        ''' <summary>
        ''' This maps a display name to an internal name for an external port design property. Model
        ''' and design properties have separate lookups, and both take a single String.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyInternalName_displayName_ExternalPort", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyInternalName_displayName_ExternalPortResponse")>  _
        Function GetDesignPropertyInternalName_displayName_ExternalPort(ByVal DisplayName As String) As String
        
        ''' <summary>
        ''' PropID is an Integer. The String returned is the internal name that the ByInternalName
        ''' lookups for external ports take.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyInternalName_PropID_ExternalPort", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyInternalName_PropID_ExternalPortResponse")>  _
        Function GetDesignPropertyInternalName_PropID_ExternalPort(ByVal PropID As Integer) As String
        
        ''' <summary>
        ''' This returns unit text for an external port property in the given unit type. A different
        ''' EnumUnitType can produce different text for the same internal name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyUnits_ExternalPort", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyUnits_ExternalPortResponse")>  _
        Function GetPropertyUnits_ExternalPort(ByVal InternalName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String
        
        ''' <summary>
        ''' This is the design-property counterpart of GetPropertyUnits_ExternalPort, with identical
        ''' parameters in the same order.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyUnits_ExternalPort", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyUnits_ExternalPortResponse")>  _
        Function GetDesignPropertyUnits_ExternalPort(ByVal InternalName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String
        
        ''' <summary>
        ''' This returns its own PropertySpec array, separate from GetPortProperties and
        ''' GetPortDesignProperties, although all three take the same single EnumUnitType.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPortPropertiesInsertSymbol", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPortPropertiesInsertSymbolResponse")>  _
        Function GetPortPropertiesInsertSymbol(ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.PropertySpec()
        
        ''' <summary>
        ''' This is the design-property display name lookup for external ports by internal name.
        ''' GetPropertyDisplayName_ExternalPort_ByInternalName does the same for model properties
        ''' with an identical signature.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyDisplayName_ExternalPort_ByInternalName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyDisplayName_ExternalPort_ByInternalNameResponse")>  _
        Function GetDesignPropertyDisplayName_ExternalPort_ByInternalName(ByVal oInternalName As String) As String
        
        ''' <summary>
        ''' This returns the unit category ID of an external port design property. It shares its
        ''' signature with GetPropertyUnitCategoryID_ExternalPort_ByInternalName.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyUnitCategoryID_ExternalPort_ByInternalName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyUnitCategoryID_ExternalPort_ByInternalNameResponse")>  _
        Function GetDesignPropertyUnitCategoryID_ExternalPort_ByInternalName(ByVal InternalName As String) As Integer
        
        ''' <summary>
        ''' The Integer returned is a data type ID. Because it is an Integer like every other ID
        ''' here, nothing stops it being passed where a property ID is expected.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDataTypeID_ExternalPort_ByInternalName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDataTypeID_ExternalPort_ByInternalNameResponse")>  _
        Function GetPropertyDataTypeID_ExternalPort_ByInternalName(ByVal InternalName As String) As Integer
        
        ''' <summary>
        ''' This is the model-property counterpart of
        ''' GetDesignPropertyDisplayName_ExternalPort_ByInternalName, with the parameter named
        ''' oInternalName in both.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDisplayName_ExternalPort_ByInternalName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDisplayName_ExternalPort_ByInternalNameResponse")>  _
        Function GetPropertyDisplayName_ExternalPort_ByInternalName(ByVal oInternalName As String) As String
        
        ''' <summary>
        ''' This looks up by display name and returns an Integer ID. GetPropertyDisplayName goes the
        ''' opposite way.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyID_ExternalPort_ByDisplayName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyID_ExternalPort_ByDisplayNameResponse")>  _
        Function GetPropertyID_ExternalPort_ByDisplayName(ByVal displayName As String) As Integer
        
        ''' <summary>
        ''' This returns the unit category ID of an external port model property. The Integer can be
        ''' passed to GetDefaultUnit_categoryID with an EnumUnitType to get a default unit.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyUnitCategoryID_ExternalPort_ByInternalName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyUnitCategoryID_ExternalPort_ByInternalNameResponse")>  _
        Function GetPropertyUnitCategoryID_ExternalPort_ByInternalName(ByVal InternalName As String) As Integer
        
        ''' <summary>
        ''' Unlike GetPortSizeData, this filters only by port type and unit type, with no pressure
        ''' line flag or pressure and flow limits.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPortSizeforPortType", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPortSizeforPortTypeResponse")>  _
        Function GetPortSizeforPortType(ByVal PortType As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As System.Data.DataTable
        
        ''' <summary>
        ''' This is parameterless and returns port design property internal names as a table, rather
        ''' than the PropertySpec array GetPortDesignProperties returns.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPortDesignProperties_InternalName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPortDesignProperties_InternalNameResponse")>  _
        Function GetPortDesignProperties_InternalName() As System.Data.DataTable
        
        ''' <summary>
        ''' Port type comes before port size, and both are Strings, so reversing them compiles. No
        ''' EnumUnitType is passed here, unlike GetPortSizeforPortType.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPortSizeDataByPortType", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPortSizeDataByPortTypeResponse")>  _
        Function GetPortSizeDataByPortType(ByVal PortType As String, ByVal PortSize As String) As System.Data.DataTable
        
        ''' <summary>
        ''' modelCodeID is a Short, which holds at most 32,767, while most other operations take
        ''' model code IDs as Integer. Converting an Integer ID of 40000 with CShort throws
        ''' OverflowException on the client, before anything is sent.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLinkDataByModelCodeID_CAD", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLinkDataByModelCodeID_CADResponse")>  _
        Function GetLinkDataByModelCodeID_CAD(ByVal modelCodeID As Short) As System.Data.DataTable
        
        ''' <summary>
        ''' ID is a Short, so an ID above 32,767 cannot be passed. For example, CShort(40000) throws
        ''' OverflowException before the call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetFileDetailByID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetFileDetailByIDResponse")>  _
        Function GetFileDetailByID(ByVal ID As Short) As System.Data.DataTable
        
        ''' <summary>
        ''' Both parameters are ByRef. The request carries their current values, and the reply
        ''' overwrites both caller variables with whatever the service returns. PathID therefore may
        ''' not hold the value passed in after the call. The folder path itself comes back through
        ''' FolderPath, alongside the Boolean result.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetFolderPathByFolderID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetFolderPathByFolderIDResponse")>  _
        Function GetFolderPathByFolderID(ByRef PathID As Integer, ByRef FolderPath As String) As Boolean
        
        ''' <summary>
        ''' ID is a Short with the same 32,767 ceiling as GetFileDetailByID. Callers holding the ID
        ''' as Integer must narrow it, and the narrowing conversion throws for larger values.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetFileNameByID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetFileNameByIDResponse")>  _
        Function GetFileNameByID(ByVal ID As Short) As String
        
        ''' <summary>
        ''' This is parameterless and returns the geometry categories as a table. Its category
        ''' values are the kind of String GetGeometry_GeometryData and GetCategoryID_GeometryData
        ''' take.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCategories_GeometryData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCategories_GeometryDataResponse")>  _
        Function GetCategories_GeometryData() As System.Data.DataTable
        
        ''' <summary>
        ''' Category comes before FileName, and both are Strings, so a swapped call compiles and
        ''' asks for a different lookup.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetGeometry_GeometryData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetGeometry_GeometryDataResponse")>  _
        Function GetGeometry_GeometryData(ByVal Category As String, ByVal FileName As String) As System.Data.DataTable
        
        ''' <summary>
        ''' This is separate from GetCategoryID and GetCategoryID_ModelCode. All three return an
        ''' Integer, so a category ID from one must not be assumed valid for another.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCategoryID_GeometryData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCategoryID_GeometryDataResponse")>  _
        Function GetCategoryID_GeometryData(ByVal Category As String) As Integer
        
        ''' <summary>
        ''' The folder path is passed as a String, and only a Boolean comes back. No detail is
        ''' returned about why a path does or does not qualify.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/isWebFolder_GeometryData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/isWebFolder_GeometryDataResponse")>  _
        Function isWebFolder_GeometryData(ByVal folderPath As String) As Boolean
        
        ''' <summary>
        ''' This is parameterless and returns the menu as one table. The node IDs it carries are the
        ''' Integers that GetPageData, AddMenuItem and EditMenuItem take.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetMenuData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetMenuDataResponse")>  _
        Function GetMenuData() As System.Data.DataTable
        
        ''' <summary>
        ''' This is keyed by an Integer node ID, the same kind of ID AddNewSymbolData takes as
        ''' NodeID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPageData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPageDataResponse")>  _
        Function GetPageData(ByVal NodeID As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' This is keyed by drawing name as a String. AddNewSymbolData and DeleteSymbolDrawingName
        ''' take the same kind of name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetSymbolDetailsByDrawingName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetSymbolDetailsByDrawingNameResponse")>  _
        Function GetSymbolDetailsByDrawingName(ByVal oDrawingName As String) As System.Data.DataTable
        
        ''' <summary>
        ''' path, compType and symbolType are three consecutive Strings, checked only by position.
        ''' The call returns success only.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/AddNewSymbolData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/AddNewSymbolDataResponse")>  _
        Function AddNewSymbolData(ByVal DrawingName As String, ByVal NodeID As Integer, ByVal path As String, ByVal compType As String, ByVal symbolType As String, ByVal IsStackable As Boolean) As Boolean
        
        ''' <summary>
        ''' This returns only success, not the new node's ID. GetMenuItemID with the same parent ID
        ''' and name retrieves that ID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/AddMenuItem", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/AddMenuItemResponse")>  _
        Function AddMenuItem(ByVal ParentNodeID As Integer, ByVal NodeName As String) As Boolean
        
        ''' <summary>
        ''' This renames by node ID alone. IsMenuItemExist_withNodeID takes the parent ID, this
        ''' node's ID and the new name, so a caller can test for a clash first.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/EditMenuItem", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/EditMenuItemResponse")>  _
        Function EditMenuItem(ByVal NodeID As Integer, ByVal NodeName As String) As Boolean
        
        ''' <summary>
        ''' This takes the node's own ID in addition to the parent ID and name that IsMenuItemExist
        ''' uses.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsMenuItemExist_withNodeID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsMenuItemExist_withNodeIDResponse")>  _
        Function IsMenuItemExist_withNodeID(ByVal ParentNodeID As Integer, ByVal NodeID As Integer, ByVal NodeName As String) As Boolean
        
        ''' <summary>
        ''' This is keyed by the pair of parent node ID and name. The same name under two different
        ''' parents is a different pair.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsMenuItemExist", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsMenuItemExistResponse")>  _
        Function IsMenuItemExist(ByVal ParentNodeID As Integer, ByVal NodeName As String) As Boolean
        
        ''' <summary>
        ''' This takes the same parent ID and name pair as IsMenuItemExist and returns an Integer.
        ''' The signature reserves no value for a pair that is absent.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetMenuItemID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetMenuItemIDResponse")>  _
        Function GetMenuItemID(ByVal ParentNodeID As Integer, ByVal NodeName As String) As Integer
        
        ''' <summary>
        ''' This Sub has no result value. Because the operation is request-reply, a failure on the
        ''' service reaches the caller only as an exception from this call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/DeleteFolderAndSymbol", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/DeleteFolderAndSymbolResponse")>  _
        Sub DeleteFolderAndSymbol(ByVal FolderID As Integer, ByVal SymbolLibraryPath As String)
        
        ''' <summary>
        ''' The drawing name is passed as strDrawingName, a String, and the Boolean is the only
        ''' result apart from a fault.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/DeleteSymbolDrawingName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/DeleteSymbolDrawingNameResponse")>  _
        Function DeleteSymbolDrawingName(ByVal strDrawingName As String) As Boolean
        
        ''' <summary>
        ''' No date is passed, so whatever time the service stores is not supplied by the caller.
        ''' The symbol is identified only by name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateDateModified", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateDateModifiedResponse")>  _
        Function UpdateDateModified(ByVal SymbolName As String) As Boolean
        
        ''' <summary>
        ''' This maps a category name to the Integer ID that DeleteCategory and
        ''' UpdateCategory_CategoryID take.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCategoryID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCategoryIDResponse")>  _
        Function GetCategoryID(ByVal CategoryName As String) As Integer
        
        ''' <summary>
        ''' This takes a model code instead of a category name but returns the same kind of Integer
        ''' as GetCategoryID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCategoryID_ModelCode", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCategoryID_ModelCodeResponse")>  _
        Function GetCategoryID_ModelCode(ByVal ModelCode As String) As Integer
        
        ''' <summary>
        ''' This is parameterless and returns every category row as a new table on each call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCategory", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCategoryResponse")>  _
        Function GetCategory() As System.Data.DataTable
        
        ''' <summary>
        ''' This maps a model code to an Integer subsystem ID, the type DeleteSubSystem and
        ''' GetDrawingName_SubSystemID take. Operations taking subsystemID as String need it
        ''' converted to text first.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetSubsystemID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetSubsystemIDResponse")>  _
        Function GetSubsystemID(ByVal ModelCode As String) As Integer
        
        ''' <summary>
        ''' This is the same signature as SearchSubSystemsForCAD, dispatched to a different
        ''' operation by its Action. Here UnitType comes before the nine filter Strings, whereas
        ''' GetAcessoryList and the part-number searches place it after them.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/SearchSubSystems", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/SearchSubSystemsResponse")>  _
        Function SearchSubSystems(ByVal CategoryName As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String) As System.Data.DataTable
        
        ''' <summary>
        ''' This takes an Integer PropertyID and returns the internal name. GetPropertyInternalName
        ''' has the same signature with a separate Action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetInternalName_PropertyID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetInternalName_PropertyIDResponse")>  _
        Function GetInternalName_PropertyID(ByVal PropertyID As Integer) As String
        
        ''' <summary>
        ''' This maps display name to internal name. GetPropertyID takes a display name too but
        ''' returns an Integer.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetInternalName_DisplayName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetInternalName_DisplayNameResponse")>  _
        Function GetInternalName_DisplayName(ByVal DisplayName As String) As String
        
        ''' <summary>
        ''' The application is passed as text rather than an ID. The parameter and operation names
        ''' are also element names on the wire, so their spelling is kept exactly as the service
        ''' expects.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetProperties_SubSystemsData_Apllication", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetProperties_SubSystemsData_ApllicationResponse")>  _
        Function GetProperties_SubSystemsData_Apllication(ByVal Apllication As String) As System.Data.DataTable
        
        ''' <summary>
        ''' This is the parameterless form of GetProperties_SubSystemsData_Apllication and returns a
        ''' table without any application filter in the request.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetProperties_SubSystemsData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetProperties_SubSystemsDataResponse")>  _
        Function GetProperties_SubSystemsData() As System.Data.DataTable
        
        ''' <summary>
        ''' This differs from GetSubSystemProperties by one letter. This one takes a subsystem ID as
        ''' text and returns a DataTable, while that one takes a model code and returns PropertySpec
        ''' arrays.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetSubSystemsProperties", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetSubSystemsPropertiesResponse")>  _
        Function GetSubSystemsProperties(ByVal SubsystemId As String) As System.Data.DataTable
        
        ''' <summary>
        ''' This call has two results: the returned array, and SubsystemTypePropArray, which is
        ''' ByRef and is replaced by the array in the reply. Elements of the array passed in are not
        ''' updated in place, so callers read both outputs after the call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetSubSystemProperties", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetSubSystemPropertiesResponse")>  _
        Function GetSubSystemProperties(ByVal CompleteModelcode As String, ByVal unitType As HyDrawSystem.Utilities.EnumUnitType, ByRef SubsystemTypePropArray() As HyDrawSystem.PropertySpec) As HyDrawSystem.PropertySpec()
        
        ''' <summary>
        ''' This is parameterless. GetManufacturers and GetManufacturersWithComponentData are
        ''' separate operations with the same shape.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetManufacturers_SubSystemsData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetManufacturers_SubSystemsDataResponse")>  _
        Function GetManufacturers_SubSystemsData() As System.Data.DataTable
        
        ''' <summary>
        ''' This takes the internal name only.
        ''' GetPropertyDisplayName_SubSystemsData_InternalNameUnit adds an EnumUnitType, so the two
        ''' can return different text for the same name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDisplayName_SubSystemsData_InternalName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDisplayName_SubSystemsData_InternalNameResponse")>  _
        Function GetPropertyDisplayName_SubSystemsData_InternalName(ByVal InternalName As String) As String
        
        ''' <summary>
        ''' This adds an EnumUnitType to the lookup by internal name, so the display name returned
        ''' can differ between unit types.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDisplayName_SubSystemsData_InternalNameUnit", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDisplayName_SubSystemsData_InternalNameUnitResponse")>  _
        Function GetPropertyDisplayName_SubSystemsData_InternalNameUnit(ByVal InternalName As String, ByVal unitType As HyDrawSystem.Utilities.EnumUnitType) As String
        
        ''' <summary>
        ''' This takes an Integer PropertyID together with an EnumUnitType.
        ''' GetInternalName_PropertyID takes the same ID without a unit type.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDisplayName_SubSystemsData_PropertyID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDisplayName_SubSystemsData_PropertyIDResponse")>  _
        Function GetPropertyDisplayName_SubSystemsData_PropertyID(ByVal PropertyID As Integer, ByVal unitType As HyDrawSystem.Utilities.EnumUnitType) As String
        
        ''' <summary>
        ''' SubSystemID is an Integer here, the type GetSubsystemID returns, so no conversion is
        ''' needed.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDrawingName_SubSystemID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDrawingName_SubSystemIDResponse")>  _
        Function GetDrawingName_SubSystemID(ByVal SubSystemID As Integer) As String
        
        ''' <summary>
        ''' This takes the model code directly. It saves the round trip of GetSubsystemID followed
        ''' by GetDrawingName_SubSystemID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDrawingName_ModelCode", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDrawingName_ModelCodeResponse")>  _
        Function GetDrawingName_ModelCode(ByVal ModelCode As String) As String
        
        ''' <summary>
        ''' This returns only success. The new subsystem's ID is obtained through GetSubsystemID by
        ''' model code.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/AddSubSystem_subsystemData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/AddSubSystem_subsystemDataResponse")>  _
        Function AddSubSystem_subsystemData(ByVal SubsystemTypePropArray() As HyDrawSystem.PropertySpec, ByVal DrawingName As String, ByVal Application As String, ByVal Category As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As Boolean
        
        ''' <summary>
        ''' All six parameters are Strings, so a misordered call compiles. The order is drawing
        ''' name, category, model code, description, manufacturer, application.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/AddSubSystem_DrawingName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/AddSubSystem_DrawingNameResponse")>  _
        Function AddSubSystem_DrawingName(ByVal DrawingName As String, ByVal Category As String, ByVal ModelCode As String, ByVal Description As String, ByVal Manufacturer As String, ByVal Application As String) As Boolean
        
        ''' <summary>
        ''' This is parameterless and separate from GetCurrentDataUnitType_SubSystem and
        ''' GetCurrentDataUnitType_HyDrawGen. All three return EnumUnitType, and each is its own
        ''' round trip.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCurrentDataUnitType", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCurrentDataUnitTypeResponse")>  _
        Function GetCurrentDataUnitType() As HyDrawSystem.Utilities.EnumUnitType
        
        ''' <summary>
        ''' Like GetSubSystemProperties, this returns one PropertySpec array and replaces the
        ''' caller's ByRef SubsystemTypePropArray with a second one from the reply. Here unitType
        ''' comes after the array rather than before it.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetHyDrawSubSystemProperties", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetHyDrawSubSystemPropertiesResponse")>  _
        Function GetHyDrawSubSystemProperties(ByVal Application As String, ByRef SubsystemTypePropArray() As HyDrawSystem.PropertySpec, ByVal unitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.PropertySpec()
        
        ''' <summary>
        ''' This operation is separate from GetModelPropertyValues_SubSystem and from
        ''' GetModelPropertyValues. Callers choose by the exact name, because all three accept the
        ''' same argument.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetModelPropertyValues_SubSystems", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetModelPropertyValues_SubSystemsResponse")>  _
        Function GetModelPropertyValues_SubSystems(ByVal PropInternalName As String) As System.Data.DataTable
        
        ''' <summary>
        ''' The internal name comes first and the value second, and both are Strings.
        ''' IsMasterPropertyValueExists takes a table, a field and a value rather than this pair.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/InsertMasterPropertyValue", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/InsertMasterPropertyValueResponse")>  _
        Function InsertMasterPropertyValue(ByVal internalName As String, ByVal PropertyValue As String) As Boolean
        
        ''' <summary>
        ''' Three Strings are passed in the order internal name, old value, new value. Exchanging
        ''' the last two compiles and asks for the reverse replacement.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateMasterPropertyValue", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateMasterPropertyValueResponse")>  _
        Function UpdateMasterPropertyValue(ByVal internalName As String, ByVal oldPropertyValue As String, ByVal newPropertyValue As String) As Boolean
        
        ''' <summary>
        ''' The reply is typed as Object. The client can deserialize it only as a type the
        ''' serializer already knows: the primitives, plus the ServiceKnownType entries listed here
        ''' (PropertySpec, a PropertySpec array, PropertySpec.EnumDataType, EnumUnitType and a
        ''' String array). A reply of any other type fails on the client after the service has
        ''' already applied the update. Callers test the result with TypeOf before casting it. If
        ''' the service starts returning a new type, this list needs a matching entry.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateDisplayProperty", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateDisplayPropertyResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HyDrawSystem.PropertySpec)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HyDrawSystem.PropertySpec())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HyDrawSystem.PropertySpec.EnumDataType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HyDrawSystem.Utilities.EnumUnitType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(String()))>  _
        Function UpdateDisplayProperty(ByVal Name As String, ByVal PropertyID As Integer) As Object
        
        ''' <summary>
        ''' comptypeID comes before PropertyID, and both are Integer, so reversed arguments compile.
        ''' DeleteDisplayPropertyCompTypelink uses the same order.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsDisplayPropertyLinkedToComponentType", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsDisplayPropertyLinkedToComponentTypeResponse")>  _
        Function IsDisplayPropertyLinkedToComponentType(ByVal comptypeID As Integer, ByVal PropertyID As Integer) As Boolean
        
        ''' <summary>
        ''' The reply is typed as Object and is limited to the same known types as
        ''' UpdateDisplayProperty, so callers check the runtime type before casting. The parameter
        ''' list matches AddDisplayPropertyInfo exactly. displayPropID and PropertyID are adjacent
        ''' Integers, and Prefix and Suffix are adjacent Strings, so swapped arguments in either
        ''' pair still compile.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateDisplayPropertyInfo", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateDisplayPropertyInfoResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HyDrawSystem.PropertySpec)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HyDrawSystem.PropertySpec())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HyDrawSystem.PropertySpec.EnumDataType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HyDrawSystem.Utilities.EnumUnitType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(String()))>  _
        Function UpdateDisplayPropertyInfo(ByVal displayPropID As Integer, ByVal PropertyID As Integer, ByVal isDesignProp As Boolean, ByVal Prefix As String, ByVal Suffix As String, ByVal ShowUnit As Boolean, ByVal PropIndex As Integer) As Object
        
        ''' <summary>
        ''' This is keyed by the same DisplayPropID and PropertyIndex pair as
        ''' DisplayPropertyInfoExist. Both are Integer, so reversed arguments compile.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/DeleteDisplayPropertyInfo", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/DeleteDisplayPropertyInfoResponse")>  _
        Function DeleteDisplayPropertyInfo(ByVal DisplayPropID As Integer, ByVal PropertyIndex As Integer) As Boolean
        
        ''' <summary>
        ''' This is keyed by the same pair as DeleteDisplayPropertyInfo, with display property ID
        ''' first and property index second.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/DisplayPropertyInfoExist", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/DisplayPropertyInfoExistResponse")>  _
        Function DisplayPropertyInfoExist(ByVal DisplayPropID As Integer, ByVal PropertyIndex As Integer) As Boolean
        
        ''' <summary>
        ''' This is keyed by display property ID. It is separate from
        ''' GetDisplayPropertyInfo_Connection and GetDisplayPropertyInfo_ExternalPort, which take
        ''' the same Integer.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayPropertyInfo", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayPropertyInfoResponse")>  _
        Function GetDisplayPropertyInfo(ByVal displayPropID As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' This is a parameterless Boolean check, and the service decides the answer entirely from
        ''' its own state.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/isDataAlreadyMigrated", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/isDataAlreadyMigratedResponse")>  _
        Function isDataAlreadyMigrated() As Boolean
        
        ''' <summary>
        ''' componentType and applicationType are adjacent Strings, so their order is checked only
        ''' by position. GetComponentDesignProperties has the identical signature.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentDesignPropertiesInsertSymbol", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentDesignPropertiesInsertSymbolResponse")>  _
        Function GetComponentDesignPropertiesInsertSymbol(ByVal componentType As String, ByVal applicationType As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.PropertySpec()
        
        ''' <summary>
        ''' This takes an internal name and returns a Boolean. It is a separate round trip from the
        ''' lookups that return design property data.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsDesignProperty", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsDesignPropertyResponse")>  _
        Function IsDesignProperty(ByVal internalName As String) As Boolean
        
        ''' <summary>
        ''' This is a separate parameterless check from isDataAlreadyMigrated. Each answers through
        ''' its own Action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/isDataAlreadyMigratedFor700", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/isDataAlreadyMigratedFor700Response")>  _
        Function isDataAlreadyMigratedFor700() As Boolean
        
        ''' <summary>
        ''' This operation has eighteen parameters, many of them consecutive Strings. The filter
        ''' triples run param1 to param3 with two values each. UnitType then comes before PropCond1
        ''' to PropCond3, so the condition strings are the last three arguments. manufacurer comes
        ''' after modelCode here, which is the reverse of GetSubSystems and GetModelList.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetAcessoryList", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetAcessoryListResponse")>  _
        Function GetAcessoryList(ByVal ApplicationID As Integer, ByVal compTypeId As Integer, ByVal modelCode As String, ByVal manufacurer As String, ByVal ModelsWithSymbols As Boolean, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal PropCond1 As String, ByVal PropCond2 As String, ByVal PropCond3 As String) As System.Data.DataTable
        
        ''' <summary>
        ''' This takes AppID and an EnumUnitType. GetCompCommonProperty takes only AppID, so the
        ''' unit type is what distinguishes the two requests.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCompAccesCommonProperty", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCompAccesCommonPropertyResponse")>  _
        Function GetCompAccesCommonProperty(ByVal AppID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As System.Data.DataTable
        
        ''' <summary>
        ''' This is parameterless and returns every component type group as a table.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentTypeGroup", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentTypeGroupResponse")>  _
        Function GetComponentTypeGroup() As System.Data.DataTable
        
        ''' <summary>
        ''' This takes the component type as a String and returns a group name.
        ''' GetComponentTypeGroupInternalName takes the same argument and returns the group's
        ''' internal name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentTypeGroupName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentTypeGroupNameResponse")>  _
        Function GetComponentTypeGroupName(ByVal CompType As String) As String
        
        ''' <summary>
        ''' The result is the kind of String GetComponentTypeFromComponentGroup takes as
        ''' ComponentGroupInternalName.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentTypeGroupInternalName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentTypeGroupInternalNameResponse")>  _
        Function GetComponentTypeGroupInternalName(ByVal CompType As String) As String
        
        ''' <summary>
        ''' This takes a group's internal name, not its display name. Both are Strings, so passing
        ''' the display name compiles.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentTypeFromComponentGroup", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentTypeFromComponentGroupResponse")>  _
        Function GetComponentTypeFromComponentGroup(ByVal ComponentGroupInternalName As String) As System.Data.DataTable
        
        ''' <summary>
        ''' AppID is an Integer application ID. GetCompAccesCommonProperty adds an EnumUnitType to
        ''' the same key.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCompCommonProperty", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCompCommonPropertyResponse")>  _
        Function GetCompCommonProperty(ByVal AppID As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' This returns a data type ID for a component design property. GetPropertyDataTypeID has
        ''' the same signature for model properties.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyDataTypeID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyDataTypeIDResponse")>  _
        Function GetDesignPropertyDataTypeID(ByVal InternalName As String) As Integer
        
        ''' <summary>
        ''' The Integer returned is a unit category ID, usable with GetDefaultUnit_categoryID and
        ''' GetUnitsByCategoryID_HydrawData.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyUnitCategoryID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyUnitCategoryIDResponse")>  _
        Function GetDesignPropertyUnitCategoryID(ByVal InternalName As String) As Integer
        
        ''' <summary>
        ''' ComponentTypeID is an Integer, the type GetCompTypeIDFromCompType returns, so its result
        ''' can be passed straight in.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayableDesignProperties", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayableDesignPropertiesResponse")>  _
        Function GetDisplayableDesignProperties(ByVal ComponentTypeID As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' This is the model-property counterpart of GetDisplayableDesignProperties, with the same
        ''' Integer ComponentTypeID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayableModelProperties", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayableModelPropertiesResponse")>  _
        Function GetDisplayableModelProperties(ByVal ComponentTypeID As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' This is parameterless, and the document descriptions arrive as a new table on each call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDocumentDescriptions", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDocumentDescriptionsResponse")>  _
        Function GetDocumentDescriptions() As System.Data.DataTable
        
        ''' <summary>
        ''' This returns the unit category ID of a component property by internal name. It shares
        ''' its signature with GetDesignPropertyUnitCategoryID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyUnitCategoryID_Component", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyUnitCategoryID_ComponentResponse")>  _
        Function GetPropertyUnitCategoryID_Component(ByVal InternalName As String) As Integer
        
        ''' <summary>
        ''' The parameter is named OInternalName. It is one of several single-String display name
        ''' lookups, each separated only by Action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyDisplayName_Component", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyDisplayName_ComponentResponse")>  _
        Function GetDesignPropertyDisplayName_Component(ByVal OInternalName As String) As String
        
        ''' <summary>
        ''' DocCategory comes before FileName, and both are Strings, so exchanging them compiles.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDocuments_ComponentData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDocuments_ComponentDataResponse")>  _
        Function GetDocuments_ComponentData(ByVal DocCategory As String, ByVal FileName As String) As System.Data.DataTable
        
        ''' <summary>
        ''' This is parameterless. Its rows supply the kind of pumpmount String
        ''' SelectPumpMotorAdaptor takes.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPumpMount", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPumpMountResponse")>  _
        Function GetPumpMount() As System.Data.DataTable
        
        ''' <summary>
        ''' This is parameterless. Its rows supply the kind of Framesize String
        ''' SelectPumpMotorAdaptor takes.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetMotorFrameSize", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetMotorFrameSizeResponse")>  _
        Function GetMotorFrameSize() As System.Data.DataTable
        
        ''' <summary>
        ''' Framesize and pumpmount are adjacent Strings, so their order is checked only by
        ''' position.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/SelectPumpMotorAdaptor", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/SelectPumpMotorAdaptorResponse")>  _
        Function SelectPumpMotorAdaptor(ByVal FTFLength As Double, ByVal Framesize As String, ByVal pumpmount As String, ByVal appid As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' This looks up symbols by part number. GetSymbolNamesFromBaseModel and
        ''' GetSymbolNamesFromModelCode take other single Strings and return the same kind of table.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetSymbolNamesFromPartNumber", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetSymbolNamesFromPartNumberResponse")>  _
        Function GetSymbolNamesFromPartNumber(ByVal PartNumber As String) As System.Data.DataTable
        
        ''' <summary>
        ''' The order is component type, manufacturer, part number, then the three filter triples,
        ''' ApplicationID, UnitType and the three PropCond strings. GetComponentListAsAccessory and
        ''' GetModelsLinkedByModelFamily use the same order, with modelCode and BaseModel in the
        ''' third place.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetModelsLinkedByPartNumber", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetModelsLinkedByPartNumberResponse")>  _
        Function GetModelsLinkedByPartNumber(ByVal ComponentTypeId As Integer, ByVal manufacturer As String, ByVal PartNumber As String, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal PropCond1 As String, ByVal PropCond2 As String, ByVal PropCond3 As String) As System.Data.DataTable
        
        ''' <summary>
        ''' compTypeId is a String here, while GetModelsLinkedByPartNumber takes it as Integer.
        ''' Param1Cond to Param3Cond come before UnitType, the reverse of the PropCond order in the
        ''' other searches.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLinkedCompDataByPartNumber", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLinkedCompDataByPartNumberResponse")>  _
        Function GetLinkedCompDataByPartNumber(ByVal compTypeId As String, ByVal manufacturer As String, ByVal PartNumber As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal Param1Cond As String, ByVal Param2Cond As String, ByVal Param3Cond As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As System.Data.DataTable
        
        ''' <summary>
        ''' The parameter order is the same as GetModelsLinkedByPartNumber. Only the meaning of the
        ''' third String differs, so calls copied between the two compile unchanged.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentListAsAccessory", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentListAsAccessoryResponse")>  _
        Function GetComponentListAsAccessory(ByVal ComponentTypeId As Integer, ByVal manufacturer As String, ByVal modelCode As String, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal PropCond1 As String, ByVal PropCond2 As String, ByVal PropCond3 As String) As System.Data.DataTable
        
        ''' <summary>
        ''' modelCodeID is an Integer here, while GetLinkDataByModelCode_CAD takes a Short. An ID
        ''' from getModelCodeIDbyModelCode passes straight in.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLinkedAccessoryofSameComponentType", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLinkedAccessoryofSameComponentTypeResponse")>  _
        Function GetLinkedAccessoryofSameComponentType(ByVal modelCodeID As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' CompIDTable is sent ByVal, so nothing the service changes in it comes back; only the
        ''' returned table carries results. It still needs a TableName, because an unnamed DataTable
        ''' cannot be serialized and the call throws on the client.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetAccesCommonProperties", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetAccesCommonPropertiesResponse")>  _
        Function GetAccesCommonProperties(ByVal CompIDTable As System.Data.DataTable) As System.Data.DataTable
        
        ''' <summary>
        ''' This takes the table and column names and the type as Strings, with Size as a Double.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateTableSize", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateTableSizeResponse")>  _
        Function UpdateTableSize(ByVal TableName As String, ByVal ColumnName As String, ByVal datatype As String, ByVal Size As Double) As Boolean
        
        ''' <summary>
        ''' This is parameterless and returns the unit categories whose IDs the unit lookups below
        ''' take.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetUnitsCategories", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetUnitsCategoriesResponse")>  _
        Function GetUnitsCategories() As System.Data.DataTable
        
        ''' <summary>
        ''' This maps a unit ID to a unit category ID. Both are Integers, so the result and the
        ''' argument can be confused at call sites.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetUnitCatIDByUnitID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetUnitCatIDByUnitIDResponse")>  _
        Function GetUnitCatIDByUnitID(ByVal UnitID As Integer) As Integer
        
        ''' <summary>
        ''' The default unit comes back as a String, even though the lookup is by numeric category
        ''' ID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDefaultUnit_categoryID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDefaultUnit_categoryIDResponse")>  _
        Function GetDefaultUnit_categoryID(ByVal categoryID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String
        
        ''' <summary>
        ''' This is parameterless and returns the applications as a table. GetApplicationList
        ''' returns application data as a String array instead.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetApplications", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetApplicationsResponse")>  _
        Function GetApplications() As System.Data.DataTable
        
        ''' <summary>
        ''' This is parameterless and returns every library as a table. GetLibraryDetail narrows the
        ''' result to one Integer ID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLibraryDetailsList", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLibraryDetailsListResponse")>  _
        Function GetLibraryDetailsList() As System.Data.DataTable
        
        ''' <summary>
        ''' LibraryID is an Integer, the kind GetLibraryID returns for a library name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLibraryDetail", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLibraryDetailResponse")>  _
        Function GetLibraryDetail(ByVal LibraryID As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' This is the inverse of GetLibraryID: an Integer in, the name as a String out.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLibraryName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLibraryNameResponse")>  _
        Function GetLibraryName(ByVal libraryID As Integer) As String
        
        ''' <summary>
        ''' This is the same lookup as GetDefaultUnit_categoryID but keyed by category name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDefaultUnit_categoryName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDefaultUnit_categoryNameResponse")>  _
        Function GetDefaultUnit_categoryName(ByVal categoryName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String
        
        ''' <summary>
        ''' This is keyed by the library's own name, and the Integer result is the parent's ID
        ''' rather than this library's.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetParentLibraryID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetParentLibraryIDResponse")>  _
        Function GetParentLibraryID(ByVal libraryName As String) As Integer
        
        ''' <summary>
        ''' This maps a library name to an Integer ID, the type that LinkComponentToSymbol and
        ''' DeleteModelCodeSymbolLink_SymbolName take as LibraryID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLibraryID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLibraryIDResponse")>  _
        Function GetLibraryID(ByVal libraryName As String) As Integer
        
        ''' <summary>
        ''' This maps an application name to an Integer ID, the type most operations here take as
        ''' ApplicationID or AppID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetApplicationID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetApplicationIDResponse")>  _
        Function GetApplicationID(ByVal application As String) As Integer
        
        ''' <summary>
        ''' This is the inverse of GetApplicationID: an Integer ID in, the name as text out.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetApplicationName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetApplicationNameResponse")>  _
        Function GetApplicationName(ByVal applicationID As Integer) As String
        
        ''' <summary>
        ''' ImperialUnitID comes before MetricUnitID. Both are Integer, so exchanging them compiles
        ''' and stores the two defaults against the wrong systems.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/SetDefaultUnit", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/SetDefaultUnitResponse")>  _
        Function SetDefaultUnit(ByVal categoryID As Integer, ByVal ImperialUnitID As Integer, ByVal MetricUnitID As Integer) As Boolean
        
        ''' <summary>
        ''' This returns an Integer, not a Boolean. Callers compare it against the service's values
        ''' instead of treating it as True or False.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsEvalLibrary", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsEvalLibraryResponse")>  _
        Function IsEvalLibrary(ByVal libraryName As String) As Integer
        
        ''' <summary>
        ''' This returns a String array whose length is set by the service. An empty array and a
        ''' one-element array both deserialize as arrays.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetApplicationList", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetApplicationListResponse")>  _
        Function GetApplicationList() As String()
        
        ''' <summary>
        ''' This tests by category name. IsUnitCategoryExist_ByCatID tests by Integer ID, so callers
        ''' pick whichever key they already hold.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsUnitCategoryExist_ByCatName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsUnitCategoryExist_ByCatNameResponse")>  _
        Function IsUnitCategoryExist_ByCatName(ByVal categoryName As String) As Boolean
        
        ''' <summary>
        ''' This tests by Integer ID. Unit category IDs and unit IDs are both Integer, so passing a
        ''' unit ID compiles.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsUnitCategoryExist_ByCatID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsUnitCategoryExist_ByCatIDResponse")>  _
        Function IsUnitCategoryExist_ByCatID(ByVal CategoryID As Integer) As Boolean
        
        ''' <summary>
        ''' This takes a unit ID. GetUnitDisplayName_ByInternalName reaches the same kind of text
        ''' from an internal name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetUnitDisplayName_ByUnitID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetUnitDisplayName_ByUnitIDResponse")>  _
        Function GetUnitDisplayName_ByUnitID(ByVal UnitID As Integer) As String
        
        ''' <summary>
        ''' This takes the unit's internal name, the String GetUnitInternalName_HydrawDataByID
        ''' returns.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetUnitDisplayName_ByInternalName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetUnitDisplayName_ByInternalNameResponse")>  _
        Function GetUnitDisplayName_ByInternalName(ByVal InternalName As String) As String
        
        ''' <summary>
        ''' CategoryID is a unit category ID, the Integer that GetPropertyUnitCategoryID and its
        ''' variants return.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetUnitsByCategoryID_HydrawData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetUnitsByCategoryID_HydrawDataResponse")>  _
        Function GetUnitsByCategoryID_HydrawData(ByVal CategoryID As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' This maps an internal name to a unit ID. GetUnitID_HydrawData takes a unit string
        ''' instead, and both return an Integer.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetUnitIDByInternalName_HydrawDataByInternalName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetUnitIDByInternalName_HydrawDataByInternalNameResponse")>  _
        Function GetUnitIDByInternalName_HydrawDataByInternalName(ByVal InternalName As String) As Integer
        
        ''' <summary>
        ''' unitStr is the unit as text. The Integer returned is the kind
        ''' GetUnitConversionFactor_HydrawData and GetUnitPrecision_HydrawData take.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetUnitID_HydrawData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetUnitID_HydrawDataResponse")>  _
        Function GetUnitID_HydrawData(ByVal unitStr As String) As Integer
        
        ''' <summary>
        ''' The precision comes back as an Integer for one unit ID. Each unit costs a separate call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetUnitPrecision_HydrawData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetUnitPrecision_HydrawDataResponse")>  _
        Function GetUnitPrecision_HydrawData(ByVal UnitID As Integer) As Integer
        
        ''' <summary>
        ''' This maps a unit string to its internal name. GetUnitInternalName_HydrawDataByID does
        ''' the same from an Integer ID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetUnitInternalName_HydrawData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetUnitInternalName_HydrawDataResponse")>  _
        Function GetUnitInternalName_HydrawData(ByVal unitStr As String) As String
        
        ''' <summary>
        ''' unitid is an Integer unit ID, for example one returned by GetUnitID_HydrawData.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetUnitInternalName_HydrawDataByID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetUnitInternalName_HydrawDataByIDResponse")>  _
        Function GetUnitInternalName_HydrawDataByID(ByVal unitid As Integer) As String
        
        ''' <summary>
        ''' FromUnitID comes before ToUnitID. Both are Integer, so reversed arguments compile and
        ''' produce the factor for the opposite direction.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetUnitConversionFactor_HydrawData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetUnitConversionFactor_HydrawDataResponse")>  _
        Function GetUnitConversionFactor_HydrawData(ByVal FromUnitID As Integer, ByVal ToUnitID As Integer) As Double
        
        ''' <summary>
        ''' This is another parameterless EnumUnitType read, separate from GetCurrentDataUnitType
        ''' and GetCurrentDataUnitType_SubSystem. Each can return a different member.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCurrentDataUnitType_HyDrawGen", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCurrentDataUnitType_HyDrawGenResponse")>  _
        Function GetCurrentDataUnitType_HyDrawGen() As HyDrawSystem.Utilities.EnumUnitType
        
        ''' <summary>
        ''' This is parameterless and returns all units in one table, a single round trip instead of
        ''' one lookup per unit.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetAllUnits_HydrawData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetAllUnits_HydrawDataResponse")>  _
        Function GetAllUnits_HydrawData() As System.Data.DataTable
        
        ''' <summary>
        ''' This maps a unit category internal name to an Integer ID, the form
        ''' GetUnitsByCategoryID_HydrawData and SetDefaultUnit take.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCategoryIDByInternalName_HydrawData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCategoryIDByInternalName_HydrawDataResponse")>  _
        Function GetCategoryIDByInternalName_HydrawData(ByVal Internalname As String) As Integer
        
        ''' <summary>
        ''' The default unit ID comes back as a String, so callers convert it, for example "12" to
        ''' 12, before passing it to operations that take an Integer UnitID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDefaultUnitID_ByCategoryID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDefaultUnitID_ByCategoryIDResponse")>  _
        Function GetDefaultUnitID_ByCategoryID(ByVal UnitCategoryID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String
        
        ''' <summary>
        ''' This takes nothing and returns a DataTable. It is still a full request-reply round trip,
        ''' so the call needs a reachable service.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/Test", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/TestResponse")>  _
        Function Test() As System.Data.DataTable
        
        ''' <summary>
        ''' This maps a unit ID to the internal name of its category as text. GetUnitCatIDByUnitID
        ''' returns the category's Integer ID instead.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetUnitCatInternalNameByUnitID_HydrawData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetUnitCatInternalNameByUnitID_HydrawDataResponse")>  _
        Function GetUnitCatInternalNameByUnitID_HydrawData(ByVal UnitID As Integer) As String
        
        ''' <summary>
        ''' This is keyed by the connection type's internal name, the String
        ''' GetConnectionInternalName returns for a display name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetConnectionTypeData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetConnectionTypeDataResponse")>  _
        Function GetConnectionTypeData(ByVal internalName As String) As System.Data.DataTable
        
        ''' <summary>
        ''' The connection types are filtered by EnumUnitType. A member the service does not define
        ''' makes the request fail before any table is produced.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetConnectionTypes", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetConnectionTypesResponse")>  _
        Function GetConnectionTypes(ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As System.Data.DataTable
        
        ''' <summary>
        ''' This maps a display name to the internal name that GetConnectionTypeData,
        ''' GetConnectionTypeID and UpdateConnectionLine take.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetConnectionInternalName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetConnectionInternalNameResponse")>  _
        Function GetConnectionInternalName(ByVal displayName As String) As String
        
        ''' <summary>
        ''' colorStr and lineType are adjacent Strings, and lineWeight is a Double.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateConnectionLine", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateConnectionLineResponse")>  _
        Function UpdateConnectionLine(ByVal internalName As String, ByVal ConnectionName As String, ByVal colorStr As String, ByVal lineType As String, ByVal lineWeight As Double) As Boolean
        
        ''' <summary>
        ''' connectionTypeIntName is an internal name, not a display name. The result is a new
        ''' PropertySpec array on every call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetConnectionProperties", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetConnectionPropertiesResponse")>  _
        Function GetConnectionProperties(ByVal connectionTypeIntName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.PropertySpec()
        
        ''' <summary>
        ''' This is the design-property counterpart of GetConnectionProperties, with identical
        ''' parameters in the same order.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetConnectionDesignProperties", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetConnectionDesignPropertiesResponse")>  _
        Function GetConnectionDesignProperties(ByVal connectionTypeIntName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.PropertySpec()
        
        ''' <summary>
        ''' This is parameterless. Its line types are the kind of LineType String
        ''' GetPipeOrTubeMaterials and SelectPipeOrTubeByPressureAndID take.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLineTypes", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLineTypesResponse")>  _
        Function GetLineTypes() As System.Data.DataTable
        
        ''' <summary>
        ''' ID and pressure are adjacent Doubles, so exchanging them compiles. LineType and Material
        ''' are adjacent Strings.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/SelectPipeOrTubeByPressureAndID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/SelectPipeOrTubeByPressureAndIDResponse")>  _
        Function SelectPipeOrTubeByPressureAndID(ByVal LineType As String, ByVal Material As String, ByVal ID As Double, ByVal pressure As Double, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As System.Data.DataTable
        
        ''' <summary>
        ''' This takes a line type and returns materials. Those materials are the kind of Material
        ''' String SelectPipeOrTubeByPressureAndID takes second.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPipeOrTubeMaterials", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPipeOrTubeMaterialsResponse")>  _
        Function GetPipeOrTubeMaterials(ByVal LineType As String) As System.Data.DataTable
        
        ''' <summary>
        ''' This is parameterless. The connection-specific display property lookups take IDs and
        ''' internal names from rows like these.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetConnectionDisplayProperties", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetConnectionDisplayPropertiesResponse")>  _
        Function GetConnectionDisplayProperties() As System.Data.DataTable
        
        ''' <summary>
        ''' This takes an Integer PropertyID. GetPropertyDisplayName_Connection_InternalName gives
        ''' the same kind of String from an internal name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDisplayName_Connection_PropertyID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDisplayName_Connection_PropertyIDResponse")>  _
        Function GetPropertyDisplayName_Connection_PropertyID(ByVal PropertyID As Integer) As String
        
        ''' <summary>
        ''' This is keyed by internal name. Its ID-keyed twin is
        ''' GetPropertyDisplayName_Connection_PropertyID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDisplayName_Connection_InternalName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDisplayName_Connection_InternalNameResponse")>  _
        Function GetPropertyDisplayName_Connection_InternalName(ByVal InternalName As String) As String
        
        ''' <summary>
        ''' This maps a connection internal name to the Integer ConnTypeID that
        ''' GetConnectionLinkedDisplayProperties takes.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetConnectionTypeID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetConnectionTypeIDResponse")>  _
        Function GetConnectionTypeID(ByVal InternalName As String) As Integer
        
        ''' <summary>
        ''' This takes an Integer PropertyID and returns a connection property's internal name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyInternalName_Connection", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyInternalName_ConnectionResponse")>  _
        Function GetPropertyInternalName_Connection(ByVal PropertyID As Integer) As String
        
        ''' <summary>
        ''' The Integer returned is the display property ID that GetDisplayPropertyInfo_Connection
        ''' takes.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayPropertyIDByInternalName_Connection", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayPropertyIDByInternalName_ConnectionResponse")>  _
        Function GetDisplayPropertyIDByInternalName_Connection(ByVal InternalName As String) As Integer
        
        ''' <summary>
        ''' This takes an Integer PropertyID for a connection design property.
        ''' GetDesignPropertyInternalName_Connection_PropID takes the same ID and returns the
        ''' internal name instead.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyDisplayName_Connection", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyDisplayName_ConnectionResponse")>  _
        Function GetDesignPropertyDisplayName_Connection(ByVal PropertyID As Integer) As String
        
        ''' <summary>
        ''' This maps a display name to an internal name for a connection design property, with no
        ''' EnumUnitType involved.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyInternalName_Connection_DisplayName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyInternalName_Connection_DisplayNameResponse")>  _
        Function GetDesignPropertyInternalName_Connection_DisplayName(ByVal DisplayName As String) As String
        
        ''' <summary>
        ''' This takes PropertyID as an Integer, matching GetDesignPropertyDisplayName_Connection,
        ''' so both can be called with the same ID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyInternalName_Connection_PropID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyInternalName_Connection_PropIDResponse")>  _
        Function GetDesignPropertyInternalName_Connection_PropID(ByVal PropertyID As Integer) As String
        
        ''' <summary>
        ''' This is parameterless and returns a String from the service. It is a plain round trip
        ''' that carries no argument.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetInstanceInfo", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetInstanceInfoResponse")>  _
        Function GetInstanceInfo() As String
        
        ''' <summary>
        ''' This opens a data store given its path. The matching Close takes no argument, so the
        ''' service holds the open state between calls, and the caller is responsible for pairing
        ''' every Open with its Close.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/OpenConnection_ComponentData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/OpenConnection_ComponentDataResponse")>  _
        Sub OpenConnection_ComponentData(ByVal DataPath As String)
        
        ''' <summary>
        ''' This takes no path, so whatever OpenConnection_ComponentData opened is identified only
        ''' by service-side state. A failure arrives as an exception because there is no result.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/CloseConnection_ComponentData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/CloseConnection_ComponentDataResponse")>  _
        Sub CloseConnection_ComponentData()
        
        ''' <summary>
        ''' DataPath is sent as text and interpreted by the service. The caller waits for the reply
        ''' even though the Sub returns nothing.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/OpenConnection_HyDrawGenData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/OpenConnection_HyDrawGenDataResponse")>  _
        Sub OpenConnection_HyDrawGenData(ByVal DataPath As String)
        
        ''' <summary>
        ''' This is parameterless. It pairs with OpenConnection_HyDrawGenData, and a failure
        ''' surfaces only as an exception.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/CloseConnection_HyDrawGenData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/CloseConnection_HyDrawGenDataResponse")>  _
        Sub CloseConnection_HyDrawGenData()
        
        ''' <summary>
        ''' This takes a single path, like the other OpenConnection operations except the libraries
        ''' and subsystems ones, which take two.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/OpenConnection_ConnectionLineData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/OpenConnection_ConnectionLineDataResponse")>  _
        Sub OpenConnection_ConnectionLineData(ByVal DataPath As String)
        
        ''' <summary>
        ''' This pairs with OpenConnection_ConnectionLineData and takes no argument.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/CloseConnection_ConnectionLineData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/CloseConnection_ConnectionLineDataResponse")>  _
        Sub CloseConnection_ConnectionLineData()
        
        ''' <summary>
        ''' This opens the geometry data by path. The GeometryData lookups take no path of their
        ''' own.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/OpenConnection_GeometryData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/OpenConnection_GeometryDataResponse")>  _
        Sub OpenConnection_GeometryData(ByVal DataPath As String)
        
        ''' <summary>
        ''' This pairs with OpenConnection_GeometryData and takes no argument. The call still waits
        ''' for a reply.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/CloseConnection_GeometryData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/CloseConnection_GeometryDataResponse")>  _
        Sub CloseConnection_GeometryData()
        
        ''' <summary>
        ''' This takes two paths, libraryDataPath first and then DataPath. Both are String, so
        ''' exchanging them compiles and opens with the paths reversed.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/OpenConnection_LibrariesData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/OpenConnection_LibrariesDataResponse")>  _
        Sub OpenConnection_LibrariesData(ByVal libraryDataPath As String, ByVal DataPath As String)
        
        ''' <summary>
        ''' This takes no argument, even though its Open partner received two paths.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/CloseConnection_LibrariesData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/CloseConnection_LibrariesDataResponse")>  _
        Sub CloseConnection_LibrariesData()
        
        ''' <summary>
        ''' SubSytemData comes first and DataPath second. Both are String, so their order is checked
        ''' only by position.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/OpenConnection_SubSystemsData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/OpenConnection_SubSystemsDataResponse")>  _
        Sub OpenConnection_SubSystemsData(ByVal SubSytemData As String, ByVal DataPath As String)
        
        ''' <summary>
        ''' This pairs with OpenConnection_SubSystemsData. Neither of that operation's two paths is
        ''' repeated here.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/CloseConnection_SubSystemsData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/CloseConnection_SubSystemsDataResponse")>  _
        Sub CloseConnection_SubSystemsData()
        
        ''' <summary>
        ''' This opens external port data by a single DataPath string.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/OpenConnection_ExternalPortData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/OpenConnection_ExternalPortDataResponse")>  _
        Sub OpenConnection_ExternalPortData(ByVal DataPath As String)
        
        ''' <summary>
        ''' This pairs with OpenConnection_ExternalPortData. A fault on close surfaces as an
        ''' exception, since no result is returned.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/CloseConnection_ExternalPortData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/CloseConnection_ExternalPortDataResponse")>  _
        Sub CloseConnection_ExternalPortData()
        
        ''' <summary>
        ''' This opens the store that ReadExcel reads from. It is paired with
        ''' CloseConnection_ERPInterface, which takes no path.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/OpenConnection_ERPInterface", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/OpenConnection_ERPInterfaceResponse")>  _
        Sub OpenConnection_ERPInterface(ByVal ERPPath As String)
        
        ''' <summary>
        ''' This takes query text and a workbook path and returns the result as a DataTable. It also
        ''' receives ERPPath directly, alongside the path given to OpenConnection_ERPInterface.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/ReadExcel", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/ReadExcelResponse")>  _
        Function ReadExcel(ByVal OSqlString As String, ByVal ERPPath As String) As System.Data.DataTable
        
        ''' <summary>
        ''' This takes no path, so it closes whatever the service associated with the last
        ''' OpenConnection_ERPInterface call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/CloseConnection_ERPInterface", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/CloseConnection_ERPInterfaceResponse")>  _
        Sub CloseConnection_ERPInterface()
        
        ''' <summary>
        ''' ApplicationID and compTypeId are adjacent Integers, and manufacturer and modelCode
        ''' adjacent Strings. A swap within either pair compiles.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetModelList", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetModelListResponse")>  _
        Function GetModelList(ByVal ApplicationID As Integer, ByVal compTypeId As Integer, ByVal manufacturer As String, ByVal modelCode As String, ByVal ModelsWithSymbols As Boolean) As System.Data.DataTable
        
        ''' <summary>
        ''' compTypeId is a String here, while GetModelList and GetModelData take an Integer.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentDataResponse")>  _
        Function GetComponentData(ByVal ApplicationID As Integer, ByVal compTypeId As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As System.Data.DataTable
        
        ''' <summary>
        ''' compTypeId is an Integer here. Unlike GetComponentData, there is no ApplicationID and no
        ''' manufacturer.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetModelData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetModelDataResponse")>  _
        Function GetModelData(ByVal compTypeId As Integer, ByVal modelCode As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As System.Data.DataTable
        
        ''' <summary>
        ''' This is keyed by an Integer application ID, the type GetApplicationID returns.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentTypesWithSymbol", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentTypesWithSymbolResponse")>  _
        Function GetComponentTypesWithSymbol(ByVal applicationID As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' appID is an Integer. GetComponentTypesWithSymbol takes the same kind of argument with a
        ''' separate Action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentTypeAcce", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentTypeAcceResponse")>  _
        Function GetComponentTypeAcce(ByVal appID As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' This is parameterless. GetManufacturers has the same shape and a different Action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetManufacturersWithComponentData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetManufacturersWithComponentDataResponse")>  _
        Function GetManufacturersWithComponentData() As System.Data.DataTable
        
        ''' <summary>
        ''' This is parameterless and returns a new table each call. GetManufacturers_SubSystemsData
        ''' is its subsystem counterpart.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetManufacturers", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetManufacturersResponse")>  _
        Function GetManufacturers() As System.Data.DataTable
        
        ''' <summary>
        ''' This is the third operation taking one property internal name and returning a DataTable,
        ''' alongside GetModelPropertyValues_SubSystem and GetModelPropertyValues_SubSystems.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetModelPropertyValues", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetModelPropertyValuesResponse")>  _
        Function GetModelPropertyValues(ByVal PropInternalName As String) As System.Data.DataTable
        
        ''' <summary>
        ''' comTypeId is a String here, while GetComponentDisplayProperties takes an Integer.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCompCustProperty", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCompCustPropertyResponse")>  _
        Function GetCompCustProperty(ByVal comTypeId As String) As System.Data.DataTable
        
        ''' <summary>
        ''' The component type is a String while PropertyID and ApplicationID are adjacent Integers,
        ''' so only those two can be swapped without a compile error.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsPropertyLinkedToComponentType", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsPropertyLinkedToComponentTypeResponse")>  _
        Function IsPropertyLinkedToComponentType(ByVal ComponentType As String, ByVal PropertyID As Integer, ByVal ApplicationID As Integer) As Boolean
        
        ''' <summary>
        ''' This is parameterless and returns the properties as a table.
        ''' GetProperties_SubSystemsData and GetProperties_ExternalPort are separate operations of
        ''' the same shape.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetProperties", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertiesResponse")>  _
        Function GetProperties() As System.Data.DataTable
        
        ''' <summary>
        ''' This is the parameterless design-property counterpart of GetProperties.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignProperties", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertiesResponse")>  _
        Function GetDesignProperties() As System.Data.DataTable
        
        ''' <summary>
        ''' modelCodeID is an Integer, the type getModelCodeIDbyModelCode returns.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLinkAccessoryData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLinkAccessoryDataResponse")>  _
        Function GetLinkAccessoryData(ByVal modelCodeID As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' This takes an Integer modelCodeID, the same key as GetLinkAccessoryData.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLinkDocs", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLinkDocsResponse")>  _
        Function GetLinkDocs(ByVal modelCodeID As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' This is parameterless and returns component categories as a table. It is distinct from
        ''' GetCategory and GetCategories_GeometryData.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentCategories", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentCategoriesResponse")>  _
        Function GetComponentCategories() As System.Data.DataTable
        
        ''' <summary>
        ''' This looks up symbols by base model. GetSymbolNamesFromModelCode and
        ''' GetSymbolNamesFromPartNumber share its single-String shape.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetSymbolNamesFromBaseModel", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetSymbolNamesFromBaseModelResponse")>  _
        Function GetSymbolNamesFromBaseModel(ByVal baseModel As String) As System.Data.DataTable
        
        ''' <summary>
        ''' The model code is text here. GetSymbolNamesFromBaseModel takes the same type, so the
        ''' compiler cannot tell the two keys apart.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetSymbolNamesFromModelCode", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetSymbolNamesFromModelCodeResponse")>  _
        Function GetSymbolNamesFromModelCode(ByVal ModelCode As String) As System.Data.DataTable
        
        ''' <summary>
        ''' This is keyed by an Integer modelCodeID, unlike
        ''' GetPermanentProperty_CompType_ApplicationID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPermanentProperty_modelCodeID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPermanentProperty_modelCodeIDResponse")>  _
        Function GetPermanentProperty_modelCodeID(ByVal modelCodeID As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' The component type is a String and the application an Integer, so the two arguments
        ''' cannot be swapped without a compile error.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPermanentProperty_CompType_ApplicationID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPermanentProperty_CompType_ApplicationIDResponse")>  _
        Function GetPermanentProperty_CompType_ApplicationID(ByVal CompType As String, ByVal ApplicationID As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' compTypeId is a String here while libraryID is an Integer. The three Strings after
        ''' compTypeId are checked only by position.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLinkedCompData_CompTypeID_Manufacturer", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLinkedCompData_CompTypeID_ManufacturerResponse")>  _
        Function GetLinkedCompData_CompTypeID_Manufacturer(ByVal compTypeId As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As System.Data.DataTable
        
        ''' <summary>
        ''' manufacturers is a String array, so several manufacturers go in one request.
        ''' GetLinkedCompData_Params otherwise has the same parameter list with a single
        ''' manufacturer String.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLinkedCompData_CompTypeID_ManufacturerS", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLinkedCompData_CompTypeID_ManufacturerSResponse")>  _
        Function GetLinkedCompData_CompTypeID_ManufacturerS(ByVal compTypeId As String, ByVal manufacturers() As String, ByVal modelCode As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal Param1Cond As String, ByVal Param2Cond As String, ByVal Param3Cond As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As System.Data.DataTable
        
        ''' <summary>
        ''' This is the same parameter list as GetLinkedCompData_CompTypeID_ManufacturerS except
        ''' that manufacturer is one String. The condition strings precede UnitType.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLinkedCompData_Params", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetLinkedCompData_ParamsResponse")>  _
        Function GetLinkedCompData_Params(ByVal compTypeId As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal Param1Cond As String, ByVal Param2Cond As String, ByVal Param3Cond As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As System.Data.DataTable
        
        ''' <summary>
        ''' This returns a String array for one document ID. The contract does not fix the element
        ''' count, so callers read the array's length.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDocPath", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDocPathResponse")>  _
        Function GetDocPath(ByVal documentID As Integer) As String()
        
        ''' <summary>
        ''' This takes the same three parameters as GetComponentDesignPropertiesInsertSymbol. The
        ''' two differ only by name and Action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentDesignProperties", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentDesignPropertiesResponse")>  _
        Function GetComponentDesignProperties(ByVal componentType As String, ByVal applicationType As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.PropertySpec()
        
        ''' <summary>
        ''' CompleteModelcode is text. Unlike GetSubSystemProperties, there is no ByRef array, so
        ''' only the return value carries results.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetModelProperties", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetModelPropertiesResponse")>  _
        Function GetModelProperties(ByVal CompleteModelcode As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.PropertySpec()
        
        ''' <summary>
        ''' This adds modelcode as a fourth parameter after UnitType to the shape of
        ''' GetComponentDesignProperties.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertiesInsertSymbol", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertiesInsertSymbolResponse")>  _
        Function GetPropertiesInsertSymbol(ByVal componentType As String, ByVal applicationType As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal modelcode As String) As HyDrawSystem.PropertySpec()
        
        ''' <summary>
        ''' This returns unit text for a component property. The result depends on the EnumUnitType
        ''' passed.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyUnits", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyUnitsResponse")>  _
        Function GetPropertyUnits(ByVal InternalName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String
        
        ''' <summary>
        ''' This is the design-property counterpart of GetPropertyUnits, with identical parameters.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyUnits", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyUnitsResponse")>  _
        Function GetDesignPropertyUnits(ByVal InternalName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String
        
        ''' <summary>
        ''' This takes an internal name and answers with a Boolean, with no unit type involved.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsPropertyCurencyType", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsPropertyCurencyTypeResponse")>  _
        Function IsPropertyCurencyType(ByVal InternalName As String) As Boolean
        
        ''' <summary>
        ''' This takes an internal name. IsNumericProperty_PropID asks by Integer ID instead.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsNumericProperty_InternalName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsNumericProperty_InternalNameResponse")>  _
        Function IsNumericProperty_InternalName(ByVal InternalName As String) As Boolean
        
        ''' <summary>
        ''' PropID is an Integer. GetPropertyID supplies it from a display name at the cost of a
        ''' further round trip.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsNumericProperty_PropID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/IsNumericProperty_PropIDResponse")>  _
        Function IsNumericProperty_PropID(ByVal PropID As Integer) As Boolean
        
        ''' <summary>
        ''' strMsg is ByRef, so the caller's variable is overwritten with the service's message
        ''' whatever it held before. oCompData is ByVal, so values the service fills into its copy
        ''' are not seen by the caller.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateComponentData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/UpdateComponentDataResponse")>  _
        Function UpdateComponentData(ByVal oCompData() As HyDrawSystem.PropertySpec, ByVal IDModelCode As Integer, ByRef strMsg As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As Boolean
        
        ''' <summary>
        ''' This returns nothing. A failure shows up only as an exception, so a normal return is the
        ''' only sign that the link was made.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/LinkComponentToSymbol", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/LinkComponentToSymbolResponse")>  _
        Sub LinkComponentToSymbol(ByVal symbolname As String, ByVal modelCodeID As Integer, ByVal LibraryID As Integer)
        
        ''' <summary>
        ''' The property array is ByVal, so values the service assigns while inserting do not come
        ''' back. The result is a Boolean only.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/InsertCompData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/InsertCompDataResponse")>  _
        Function InsertCompData(ByVal oCompData() As HyDrawSystem.PropertySpec, ByVal compTypeID As Integer, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As Boolean
        
        ''' <summary>
        ''' This returns nothing. Success is inferred from the absence of an exception, and
        ''' oAccesryPropArray is ByVal, so changes the service makes to it are not seen by the
        ''' caller.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/SaveAccessory", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/SaveAccessoryResponse")>  _
        Sub SaveAccessory(ByVal oAccesryPropArray() As HyDrawSystem.PropertySpec, ByVal ComponentType As String, ByVal Application As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType)
        
        ''' <summary>
        ''' The parameter order is the same as GetModelsLinkedByPartNumber, with BaseModel in the
        ''' third slot. The compiler sees no difference between a base model and a model code here.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetModelsLinkedByModelFamily", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetModelsLinkedByModelFamilyResponse")>  _
        Function GetModelsLinkedByModelFamily(ByVal ComponentTypeId As Integer, ByVal manufacturer As String, ByVal BaseModel As String, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal PropCond1 As String, ByVal PropCond2 As String, ByVal PropCond3 As String) As System.Data.DataTable
        
        ''' <summary>
        ''' SearchBy is inserted between the last filter value and ApplicationID. Code copied from
        ''' the other search operations must add it at that position, or every later argument shifts
        ''' by one.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetSearchDataBaseModel", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetSearchDataBaseModelResponse")>  _
        Function GetSearchDataBaseModel(ByVal ComponentTypeId As Integer, ByVal manufacturer As String, ByVal modelCode As String, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal SearchBy As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal PropCond1 As String, ByVal PropCond2 As String, ByVal PropCond3 As String) As System.Data.DataTable
        
        ''' <summary>
        ''' ComponentTypeID is an Integer, and the code comes back as a String.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentCode", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentCodeResponse")>  _
        Function GetComponentCode(ByVal ComponentTypeID As Integer) As String
        
        ''' <summary>
        ''' This is the inverse of GetCompTypeIDFromCompType, but takes no ApplicationID, which that
        ''' operation requires.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCompTypeFromCompTypeID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCompTypeFromCompTypeIDResponse")>  _
        Function GetCompTypeFromCompTypeID(ByVal compID As Integer) As String
        
        ''' <summary>
        ''' modelCodeID is a String here, while getModelCodeIDbyModelCode returns an Integer. That
        ''' result must be converted to text before it is passed in.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCompTypeIdByModelCodeID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCompTypeIdByModelCodeIDResponse")>  _
        Function GetCompTypeIdByModelCodeID(ByVal modelCodeID As String) As Integer
        
        ''' <summary>
        ''' This takes the internal name and an EnumUnitType.
        ''' GetPropertyDisplayname_InternalName_CompData drops the unit type.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDisplayname_InternalNameUnitType_CompData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDisplayname_InternalNameUnitType_CompDataResponse")>  _
        Function GetPropertyDisplayname_InternalNameUnitType_CompData(ByVal internalName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String
        
        ''' <summary>
        ''' This is the unit-independent form of
        ''' GetPropertyDisplayname_InternalNameUnitType_CompData.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDisplayname_InternalName_CompData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDisplayname_InternalName_CompDataResponse")>  _
        Function GetPropertyDisplayname_InternalName_CompData(ByVal internalName As String) As String
        
        ''' <summary>
        ''' propertyID is an Integer, followed by the EnumUnitType. The unit type can change the
        ''' text returned.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDisplayname_propertyID_CompData", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDisplayname_propertyID_CompDataResponse")>  _
        Function GetPropertyDisplayname_propertyID_CompData(ByVal propertyID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String
        
        ''' <summary>
        ''' This shares its signature with GetInternalName_PropertyID, and each is reached through
        ''' its own Action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyInternalName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyInternalNameResponse")>  _
        Function GetPropertyInternalName(ByVal PropertyID As Integer) As String
        
        ''' <summary>
        ''' The operator comes back as text for one design property, keyed by internal name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropSearchOperator", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropSearchOperatorResponse")>  _
        Function GetDesignPropSearchOperator(ByVal DesignPropInternalName As String) As String
        
        ''' <summary>
        ''' The deviation is a Double for one design property. The reply gives its value and nothing
        ''' about its units.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropSearchDeviation", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropSearchDeviationResponse")>  _
        Function GetDesignPropSearchDeviation(ByVal DesignPropInternalName As String) As Double
        
        ''' <summary>
        ''' This returns the ID of a model property as an Integer. It can be passed where a
        ''' PropertyID is expected.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropLinkedModelPropertyID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropLinkedModelPropertyIDResponse")>  _
        Function GetDesignPropLinkedModelPropertyID(ByVal DesignPropInternalName As String) As Integer
        
        ''' <summary>
        ''' This maps a display name to an Integer property ID, the type IsNumericProperty_PropID
        ''' and GetPropertyInternalName take.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyIDResponse")>  _
        Function GetPropertyID(ByVal displayName As String) As Integer
        
        ''' <summary>
        ''' compType is text and ApplicationID an Integer. The same component type name under two
        ''' application IDs is two different requests.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCompTypeIDFromCompType", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetCompTypeIDFromCompTypeResponse")>  _
        Function GetCompTypeIDFromCompType(ByVal compType As String, ByVal ApplicationID As Integer) As Integer
        
        ''' <summary>
        ''' The Integer returned must be converted to text before passing it to
        ''' GetCompTypeIdByModelCodeID, which takes modelCodeID as a String.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/getModelCodeIDbyModelCode", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/getModelCodeIDbyModelCodeResponse")>  _
        Function getModelCodeIDbyModelCode(ByVal modelCode As String) As Integer
        
        ''' <summary>
        ''' This returns a data type ID by internal name. It has the same shape as
        ''' GetDesignPropertyDataTypeID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDataTypeID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetPropertyDataTypeIDResponse")>  _
        Function GetPropertyDataTypeID(ByVal InternalName As String) As Integer
        
        ''' <summary>
        ''' This deletes links by model code ID. DeleteModelCodeSymbolLink_SymbolName deletes them
        ''' by symbol name and library.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/DeleteModelCodeSymbolLink_modelCodeID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/DeleteModelCodeSymbolLink_modelCodeIDResponse")>  _
        Function DeleteModelCodeSymbolLink_modelCodeID(ByVal modelCodeID As Integer) As Boolean
        
        ''' <summary>
        ''' The symbol name is paired with an Integer LibraryID, the type GetLibraryID returns.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/DeleteModelCodeSymbolLink_SymbolName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/DeleteModelCodeSymbolLink_SymbolNameResponse")>  _
        Function DeleteModelCodeSymbolLink_SymbolName(ByVal SymbolName As String, ByVal LibraryID As Integer) As Boolean
        
        ''' <summary>
        ''' This is parameterless and returns the display properties as a new table each call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayProperties", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayPropertiesResponse")>  _
        Function GetDisplayProperties() As System.Data.DataTable
        
        ''' <summary>
        ''' compTypeID comes before propertyID, and both are Integer.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/DeleteDisplayPropertyCompTypelink", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/DeleteDisplayPropertyCompTypelinkResponse")>  _
        Function DeleteDisplayPropertyCompTypelink(ByVal compTypeID As Integer, ByVal propertyID As Integer) As Boolean
        
        ''' <summary>
        ''' This links by display name. LinkDisplayPropertyToComponent_displayPropID links by ID and
        ''' takes the IDs in the opposite order.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/LinkDisplayPropertyToComponent_comTypeId", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/LinkDisplayPropertyToComponent_comTypeIdResponse")>  _
        Function LinkDisplayPropertyToComponent_comTypeId(ByVal comTypeId As Integer, ByVal DisplayName As String, ByVal isVisible As Boolean) As Boolean
        
        ''' <summary>
        ''' displayPropID comes before ComponentTypeID, the reverse of the order in
        ''' DeleteDisplayPropertyCompTypelink.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/LinkDisplayPropertyToComponent_displayPropID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/LinkDisplayPropertyToComponent_displayPropIDResponse")>  _
        Function LinkDisplayPropertyToComponent_displayPropID(ByVal displayPropID As Integer, ByVal ComponentTypeID As Integer, ByVal isVisible As Boolean) As Boolean
        
        ''' <summary>
        ''' comTypeId is an Integer here. GetCompCustProperty takes the same ID as a String.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentDisplayProperties", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetComponentDisplayPropertiesResponse")>  _
        Function GetComponentDisplayProperties(ByVal comTypeId As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' This maps a display name to an Integer display property ID, the form
        ''' DeleteDisplayPropertyInfo and GetDisplayPropertyInfo take.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayPropertyID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayPropertyIDResponse")>  _
        Function GetDisplayPropertyID(ByVal displayName As String) As Integer
        
        ''' <summary>
        ''' This takes a display name and returns the internal name. GetDisplayPropertyDisplayName
        ''' goes the opposite way.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayPropertyInternalName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayPropertyInternalNameResponse")>  _
        Function GetDisplayPropertyInternalName(ByVal displayName As String) As String
        
        ''' <summary>
        ''' This takes an internal name and returns a display name, the inverse of
        ''' GetDisplayPropertyInternalName.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayPropertyDisplayName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDisplayPropertyDisplayNameResponse")>  _
        Function GetDisplayPropertyDisplayName(ByVal InternalName As String) As String
        
        ''' <summary>
        ''' PropID is an Integer design property ID. GetDesignPropertyInternalName_PropID takes the
        ''' same ID and returns the internal name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyDisplayName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyDisplayNameResponse")>  _
        Function GetDesignPropertyDisplayName(ByVal PropID As Integer) As String
        
        ''' <summary>
        ''' This maps a design property display name to its internal name by String.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyInternalName_displayName", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyInternalName_displayNameResponse")>  _
        Function GetDesignPropertyInternalName_displayName(ByVal displayName As String) As String
        
        ''' <summary>
        ''' This takes the same PropID as GetDesignPropertyDisplayName. The two calls together yield
        ''' both names for one design property.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyInternalName_PropID", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/GetDesignPropertyInternalName_PropIDResponse")>  _
        Function GetDesignPropertyInternalName_PropID(ByVal PropID As Integer) As String
        
        ''' <summary>
        ''' The reply is typed as Object and limited to the listed known types.
        ''' LinkDisplayPropertyToComponent_displayPropID takes the same three parameters and returns
        ''' Boolean instead, so a caller switching between the two also has to change how it reads
        ''' the result.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/AddComponentDisplayProperty", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/AddComponentDisplayPropertyResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HyDrawSystem.PropertySpec)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HyDrawSystem.PropertySpec())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HyDrawSystem.PropertySpec.EnumDataType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HyDrawSystem.Utilities.EnumUnitType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(String()))>  _
        Function AddComponentDisplayProperty(ByVal displayPropID As Integer, ByVal ComponentTypeID As Integer, ByVal isVisible As Boolean) As Object
        
        ''' <summary>
        ''' The reply is typed as Object and limited to the listed known types. It has the same
        ''' parameters, in the same order, as UpdateDisplayPropertyInfo, so the compiler cannot tell
        ''' a call meant for one from a call meant for the other.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/AddDisplayPropertyInfo", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/AddDisplayPropertyInfoResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HyDrawSystem.PropertySpec)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HyDrawSystem.PropertySpec())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HyDrawSystem.PropertySpec.EnumDataType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HyDrawSystem.Utilities.EnumUnitType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(String()))>  _
        Function AddDisplayPropertyInfo(ByVal displayPropID As Integer, ByVal PropertyID As Integer, ByVal isDesignProp As Boolean, ByVal Prefix As String, ByVal Suffix As String, ByVal ShowUnit As Boolean, ByVal PropIndex As Integer) As Object
        
        ''' <summary>
        ''' The reply is typed as Object and limited to the listed known types. Name and IntName are
        ''' both String, so exchanging them compiles and sends the values in the wrong elements.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawCAD80032BitDataService/AddDisplayProperty", ReplyAction:="http://tempuri.org/IHyDrawCAD80032BitDataService/AddDisplayPropertyResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HyDrawSystem.PropertySpec)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HyDrawSystem.PropertySpec())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HyDrawSystem.PropertySpec.EnumDataType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HyDrawSystem.Utilities.EnumUnitType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(String()))>  _
        Function AddDisplayProperty(ByVal Name As String, ByVal IntName As String) As Object
        
    End Interface
    
End Namespace
