' Gives callers a typed, synchronous client for a remote data service. The class joins the WCF
' ClientBase plumbing to the service contract interface. Apart from the constructors, every member
' hands its arguments unchanged to MyBase.Channel and returns the reply, so the behaviour behind
' each name lives on the service side. The class keeps no state beyond what ClientBase holds, so
' the channel is the one shared resource. It opens on the first operation, and once a call fails
' at the communication level the caller should Abort this instance and build a new one rather than
' retry on it. Ordering between calls, such as the OpenConnection_ and CloseConnection_ pairs, is
' not enforced here.
Namespace HyDraw32BitDataService
    
    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over these one-line forwarders when stepping
    ''' into a call. Inheriting ClientBase supplies Channel, Open, Close and Abort. Implementing the
    ''' same contract interface lets callers hold this proxy as IHyDrawCAD80032BitDataService, so
    ''' code written against the interface accepts it like any other implementation.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class HyDrawCAD80032BitDataServiceClient
        Inherits System.ServiceModel.ClientBase(Of HyDrawCAD_DataInterface.HyDraw32BitDataService.IHyDrawCAD80032BitDataService)
        Implements HyDrawCAD_DataInterface.HyDraw32BitDataService.IHyDrawCAD80032BitDataService
        
        ''' <summary>
        ''' Uses the endpoint configured for this contract in the application configuration.
        ''' ClientBase throws InvalidOperationException if no endpoint for the contract is found, or
        ''' if more than one is, and then one of the named constructors below is needed.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects the endpoint element whose name attribute equals endpointConfigurationName, so
        ''' the string must match that attribute exactly. A name missing from configuration makes
        ''' ClientBase throw.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Takes binding and behaviours from the named endpoint but replaces its address with
        ''' remoteAddress. The string is parsed as a URI, so a malformed value throws
        ''' UriFormatException. This form suits addresses read from settings at run time.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as the string overload, except the address arrives already built. An
        ''' EndpointAddress can also carry an identity or headers for the remote side.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the client entirely in code with no configuration lookup. The binding supplies
        ''' transport and encoding settings and remoteAddress the target, so this overload works
        ''' even when the configuration file has no endpoint for the contract.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Sends the PropertySpec array and gets back a Boolean. Through the ByRef MissingDataNames
        ''' it also gets text that replaces the caller's string when the reply arrives. Read
        ''' MissingDataNames after the call. Pass a variable, not an expression, because in VB an
        ''' expression passed ByRef goes through a hidden temporary and the returned text is
        ''' dropped.
        ''' </summary>
        Public Function ValidateForRequiredData(ByVal oCompDataPropArray() As HyDrawSystem.PropertySpec, ByRef MissingDataNames As String) As Boolean Implements IHyDrawCAD80032BitDataService.ValidateForRequiredData
            ' The call blocks the calling thread until the reply arrives or the binding's send
            ' timeout expires, so a UI thread calling it directly stalls for that long.
            Return MyBase.Channel.ValidateForRequiredData(oCompDataPropArray, MissingDataNames)
        End Function
        
        ''' <summary>
        ''' Both arguments travel as plain strings with no local check, so an empty or Nothing
        ''' internalName reaches the service as is. The Boolean is the service's reply. A transport
        ''' failure surfaces as an exception rather than as False.
        ''' </summary>
        Public Function DeletePropertyValueFromMaster(ByVal internalName As String, ByVal valueData As String) As Boolean Implements IHyDrawCAD80032BitDataService.DeletePropertyValueFromMaster
            Return MyBase.Channel.DeletePropertyValueFromMaster(internalName, valueData)
        End Function
        
        ''' <summary>
        ''' A False reply and a thrown CommunicationException or TimeoutException are different
        ''' outcomes. The first comes from the service and the second from the channel, after which
        ''' this proxy should be aborted and replaced.
        ''' </summary>
        Public Function AddCategory(ByVal CategoryName As String) As Boolean Implements IHyDrawCAD80032BitDataService.AddCategory
            Return MyBase.Channel.AddCategory(CategoryName)
        End Function
        
        ''' <summary>
        ''' Differs from UpdateCategory only in how the target is named: by Integer key here, by its
        ''' current name there. The two map to separate contract operations.
        ''' </summary>
        Public Function UpdateCategory_CategoryID(ByVal CategoryID As Integer, ByVal CategoryName As String) As Boolean Implements IHyDrawCAD80032BitDataService.UpdateCategory_CategoryID
            Return MyBase.Channel.UpdateCategory_CategoryID(CategoryID, CategoryName)
        End Function
        
        ''' <summary>
        ''' Argument order matters, with OldName first and NewName second. Both are String, so
        ''' swapping them compiles without warning and the service receives them reversed.
        ''' </summary>
        Public Function UpdateCategory(ByVal OldName As String, ByVal NewName As String) As Boolean Implements IHyDrawCAD80032BitDataService.UpdateCategory
            Return MyBase.Channel.UpdateCategory(OldName, NewName)
        End Function
        
        ''' <summary>
        ''' Seven positional arguments, ending in three Booleans in a row. A call that shuffles the
        ''' Booleans, or the two Integers dataType and UnitCategoryId, still type-checks but sends
        ''' different data. Named arguments such as UsedWithHydraulic:=True avoid that.
        ''' </summary>
        Public Function UpdateProperty(ByVal InternalName As String, ByVal DisplayName As String, ByVal dataType As Integer, ByVal UnitCategoryId As Integer, ByVal UsedWithHydraulic As Boolean, ByVal UsedWithPneumatic As Boolean, ByVal UsedWithElectrical As Boolean) As Boolean Implements IHyDrawCAD80032BitDataService.UpdateProperty
            Return MyBase.Channel.UpdateProperty(InternalName, DisplayName, dataType, UnitCategoryId, UsedWithHydraulic, UsedWithPneumatic, UsedWithElectrical)
        End Function
        
        ''' <summary>
        ''' sortKey goes as an Integer, so the proxy lets through values from -2147483648 to
        ''' 2147483647. Any narrower range is a matter for the service.
        ''' </summary>
        Public Function UpdateSortKey(ByVal InternalName As String, ByVal sortKey As Integer) As Boolean Implements IHyDrawCAD80032BitDataService.UpdateSortKey
            Return MyBase.Channel.UpdateSortKey(InternalName, sortKey)
        End Function
        
        ''' <summary>
        ''' Takes an Integer key, while UpdateCategory takes names. A caller holding only a name has
        ''' to resolve it first; GetCategoryID maps a String to an Integer.
        ''' </summary>
        Public Function DeleteCategory(ByVal CategoryID As Integer) As Boolean Implements IHyDrawCAD80032BitDataService.DeleteCategory
            Return MyBase.Channel.DeleteCategory(CategoryID)
        End Function
        
        ''' <summary>
        ''' subsystemID is an Integer here but a String in UpdateMandatoryProperty,
        ''' UpdateOptionalProperty and GetCustPropDataBySubSystemID. A caller moving between these
        ''' methods has to convert, for example 42 to "42".
        ''' </summary>
        Public Function DeleteSubSystem(ByVal subsystemID As Integer) As Boolean Implements IHyDrawCAD80032BitDataService.DeleteSubSystem
            Return MyBase.Channel.DeleteSubSystem(subsystemID)
        End Function
        
        ''' <summary>
        ''' PropertyTableName and columnName are passed as free text. Nothing in the proxy limits
        ''' them to known names. The Integer returned is the reply as received, with no local
        ''' default.
        ''' </summary>
        Public Function GetMasterPropertyID(ByVal PropertyTableName As String, ByVal columnName As String, ByVal propertyData As String) As Integer Implements IHyDrawCAD80032BitDataService.GetMasterPropertyID
            Return MyBase.Channel.GetMasterPropertyID(PropertyTableName, columnName, propertyData)
        End Function
        
        ''' <summary>
        ''' PropertyInternalName, subsystemID and Value are all String. They can be passed in any
        ''' order without a compile error, so keep the declared order.
        ''' </summary>
        Public Function UpdateMandatoryProperty(ByVal PropertyInternalName As String, ByVal subsystemID As String, ByVal Value As String) As Boolean Implements IHyDrawCAD80032BitDataService.UpdateMandatoryProperty
            Return MyBase.Channel.UpdateMandatoryProperty(PropertyInternalName, subsystemID, Value)
        End Function
        
        ''' <summary>
        ''' Same parameter shape as UpdateMandatoryProperty, with the subsystem key as text. The two
        ''' are separate contract operations, so calling the wrong one is not caught here.
        ''' </summary>
        Public Function UpdateOptionalProperty(ByVal InternalName As String, ByVal SubSystemID As String, ByVal Value As String) As Boolean Implements IHyDrawCAD80032BitDataService.UpdateOptionalProperty
            Return MyBase.Channel.UpdateOptionalProperty(InternalName, SubSystemID, Value)
        End Function
        
        ''' <summary>
        ''' Only the two String keys are sent. The Boolean comes straight from the reply.
        ''' </summary>
        Public Function DeleteOptionalProperty(ByVal InternalName As String, ByVal SubSystemID As String) As Boolean Implements IHyDrawCAD80032BitDataService.DeleteOptionalProperty
            Return MyBase.Channel.DeleteOptionalProperty(InternalName, SubSystemID)
        End Function
        
        ''' <summary>
        ''' Returns a Boolean from one round trip. Pairing it with a later add makes two separate
        ''' calls with no lock between them, so another client can change the answer in the gap.
        ''' </summary>
        Public Function IsPropertyExist(ByVal DisplayName As String) As Boolean Implements IHyDrawCAD80032BitDataService.IsPropertyExist
            Return MyBase.Channel.IsPropertyExist(DisplayName)
        End Function
        
        ''' <summary>
        ''' Keyed by InternalName, while IsPropertyExist is keyed by DisplayName. Both are String,
        ''' so passing one kind of name to the other method compiles.
        ''' </summary>
        Public Function IsSubSysPropertyExist(ByVal InternalName As String) As Boolean Implements IHyDrawCAD80032BitDataService.IsSubSysPropertyExist
            Return MyBase.Channel.IsSubSysPropertyExist(InternalName)
        End Function
        
        ''' <summary>
        ''' Checking here before AddCategory costs an extra round trip and still leaves a window
        ''' between the two calls. The Boolean from AddCategory itself still has to be checked.
        ''' </summary>
        Public Function IsCategoryExist(ByVal CategoryName As String) As Boolean Implements IHyDrawCAD80032BitDataService.IsCategoryExist
            Return MyBase.Channel.IsCategoryExist(CategoryName)
        End Function
        
        ''' <summary>
        ''' modelcode is forwarded unchanged. Any trimming or case handling happens on the service,
        ''' not here.
        ''' </summary>
        Public Function IsModelCodeExist(ByVal modelcode As String) As Boolean Implements IHyDrawCAD80032BitDataService.IsModelCodeExist
            Return MyBase.Channel.IsModelCodeExist(modelcode)
        End Function
        
        ''' <summary>
        ''' No lock spans this call and a following DeletePropertyValueFromMaster, so the reply
        ''' describes the moment of the call only.
        ''' </summary>
        Public Function IsMasterPropValueUsed(ByVal PropertyName As String, ByVal Value As String) As Boolean Implements IHyDrawCAD80032BitDataService.IsMasterPropValueUsed
            Return MyBase.Channel.IsMasterPropValueUsed(PropertyName, Value)
        End Function
        
        ''' <summary>
        ''' Keyed by InternalName. There are _Connection, _ExternalPort and _Component variants
        ''' further down, and a name meant for one of them compiles here but queries this operation.
        ''' </summary>
        Public Function GetPropertyUnitCategoryID(ByVal InternalName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetPropertyUnitCategoryID
            Return MyBase.Channel.GetPropertyUnitCategoryID(InternalName)
        End Function
        
        ''' <summary>
        ''' The Integer comes back exactly as sent. Interpreting it is left to the caller or to
        ''' further service calls.
        ''' </summary>
        Public Function GetPropertyDataTypeID_SubSystem(ByVal InternalName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetPropertyDataTypeID_SubSystem
            Return MyBase.Channel.GetPropertyDataTypeID_SubSystem(InternalName)
        End Function
        
        ''' <summary>
        ''' No arguments are sent, so whatever decides the result lives on the service side. This
        ''' proxy caches nothing, so call again rather than reuse an old result that may have
        ''' changed.
        ''' </summary>
        Public Function GetCurrentDataUnitType_SubSystem() As HyDrawSystem.Utilities.EnumUnitType Implements IHyDrawCAD80032BitDataService.GetCurrentDataUnitType_SubSystem
            Return MyBase.Channel.GetCurrentDataUnitType_SubSystem
        End Function
        
        ''' <summary>
        ''' This proxy stores no unit, so a change made through this call is not visible here.
        ''' Methods that take a UnitType argument still send the argument they are given.
        ''' </summary>
        Public Function SetCurrentUnit_SubSystem(ByVal unitType As HyDrawSystem.Utilities.EnumUnitType) As Boolean Implements IHyDrawCAD80032BitDataService.SetCurrentUnit_SubSystem
            Return MyBase.Channel.SetCurrentUnit_SubSystem(unitType)
        End Function
        
        ''' <summary>
        ''' TableName and FiledName are passed unchanged as text, and the proxy does not check them.
        ''' The Boolean is the service's reply.
        ''' </summary>
        Public Function IsMasterPropertyValueExists(ByVal TableName As String, ByVal FiledName As String, ByVal Value As String) As Boolean Implements IHyDrawCAD80032BitDataService.IsMasterPropertyValueExists
            Return MyBase.Channel.IsMasterPropertyValueExists(TableName, FiledName, Value)
        End Function
        
        ''' <summary>
        ''' Takes an Integer but returns a String, while GetApplicationID maps the other way and
        ''' returns an Integer. A caller needing a number from this result must parse it.
        ''' </summary>
        Public Function GetApplicationID_SubSystem(ByVal SubsystemID As Integer) As String Implements IHyDrawCAD80032BitDataService.GetApplicationID_SubSystem
            Return MyBase.Channel.GetApplicationID_SubSystem(SubsystemID)
        End Function
        
        ''' <summary>
        ''' The subsystem key here is a String, so an Integer key held by the caller must be
        ''' converted, for example 7 to "7".
        ''' </summary>
        Public Function GetCustPropDataBySubSystemID(ByVal subsystemID As String, ByVal PropName As String) As String Implements IHyDrawCAD80032BitDataService.GetCustPropDataBySubSystemID
            Return MyBase.Channel.GetCustPropDataBySubSystemID(subsystemID, PropName)
        End Function
        
        ''' <summary>
        ''' Near twin of GetModelPropertyValues_SubSystems, with the plural ending, further down.
        ''' Both take one String and return a DataTable, so check that the name used matches the
        ''' intended operation.
        ''' </summary>
        Public Function GetModelPropertyValues_SubSystem(ByVal PropInternalName As String) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetModelPropertyValues_SubSystem
            Return MyBase.Channel.GetModelPropertyValues_SubSystem(PropInternalName)
        End Function
        
        ''' <summary>
        ''' The answer is requested for a pair of PropInternalName and AppID, so a result for one
        ''' AppID can differ from another.
        ''' </summary>
        Public Function IsPropertyUsed(ByVal PropInternalName As String, ByVal AppID As Integer) As Boolean Implements IHyDrawCAD80032BitDataService.IsPropertyUsed
            Return MyBase.Channel.IsPropertyUsed(PropInternalName, AppID)
        End Function
        
        ''' <summary>
        ''' One round trip per property name. Checking a list of names in a loop costs one call per
        ''' name, which adds up on a slow link.
        ''' </summary>
        Public Function IsMandatoryProperty(ByVal PropInternalName As String) As Boolean Implements IHyDrawCAD80032BitDataService.IsMandatoryProperty
            Return MyBase.Channel.IsMandatoryProperty(PropInternalName)
        End Function
        
        ''' <summary>
        ''' Five filters go in one call. Category, manufacturer and modelCode are adjacent Strings,
        ''' so a misordered call still compiles. UnitType is fifth here but fifteenth in
        ''' GetAcessoryList, so its position is not uniform across this class.
        ''' </summary>
        Public Function GetSubSystems(ByVal Category As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetSubSystems
            Return MyBase.Channel.GetSubSystems(Category, manufacturer, modelCode, ApplicationID, UnitType)
        End Function
        
        ''' <summary>
        ''' Integer in, String out. Nothing is cached, so repeated lookups of the same ApplicationID
        ''' cost a round trip every time.
        ''' </summary>
        Public Function GetApplicationName_SubSystem(ByVal ApplicationID As Integer) As String Implements IHyDrawCAD80032BitDataService.GetApplicationName_SubSystem
            Return MyBase.Channel.GetApplicationName_SubSystem(ApplicationID)
        End Function
        
        ''' <summary>
        ''' A Sub with a ByRef DataTable, so its only result is what the reply writes back into
        ''' tempTable. Pass a variable and read it again after the call. A reference to the table
        ''' kept from before the call may not reflect the reply.
        ''' </summary>
        Public Sub PopulateOptionalProperties(ByRef tempTable As System.Data.DataTable) Implements IHyDrawCAD80032BitDataService.PopulateOptionalProperties
            MyBase.Channel.PopulateOptionalProperties(tempTable)
        End Sub
        
        ''' <summary>
        ''' The table goes out in the request and returns through the ByRef DataToFilter, so the
        ''' cost grows with the row count: a 10000-row table crosses the wire twice. param1 with its
        ''' two values follows the same name-plus-two-values pattern as the search methods.
        ''' </summary>
        Public Sub FilterDataByPropertyValue(ByRef DataToFilter As System.Data.DataTable, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String) Implements IHyDrawCAD80032BitDataService.FilterDataByPropertyValue
            MyBase.Channel.FilterDataByPropertyValue(DataToFilter, param1, param1value1, param1value2)
        End Sub
        
        ''' <summary>
        ''' Takes a property name, while IsNumericDataType_SubSystem takes an Integer data type key.
        ''' Both return Boolean and are separate operations.
        ''' </summary>
        Public Function IsNumericProperty_SubSystem(ByVal InternalName As String) As Boolean Implements IHyDrawCAD80032BitDataService.IsNumericProperty_SubSystem
            Return MyBase.Channel.IsNumericProperty_SubSystem(InternalName)
        End Function
        
        ''' <summary>
        ''' PropertyDataTypeID is whatever Integer the caller supplies. The proxy does not check it
        ''' against a known list.
        ''' </summary>
        Public Function IsYesNoDataType_SubSystem(ByVal PropertyDataTypeID As Integer) As Boolean Implements IHyDrawCAD80032BitDataService.IsYesNoDataType_SubSystem
            Return MyBase.Channel.IsYesNoDataType_SubSystem(PropertyDataTypeID)
        End Function
        
        ''' <summary>
        ''' Same shape as IsYesNoDataType_SubSystem. Testing one ID both ways means two round trips.
        ''' </summary>
        Public Function IsNumericDataType_SubSystem(ByVal PropertyDataTypeID As Integer) As Boolean Implements IHyDrawCAD80032BitDataService.IsNumericDataType_SubSystem
            Return MyBase.Channel.IsNumericDataType_SubSystem(PropertyDataTypeID)
        End Function
        
        ''' <summary>
        ''' The PropertySpec array is sent ByVal, so changes the service makes to it are not
        ''' returned, unlike the ByRef array in GetSubSystemProperties. IDModelCode is an Integer,
        ''' so a model known only by its code needs a lookup first.
        ''' </summary>
        Public Function UpdatesubSystem(ByVal SubsystemDataArr() As HyDrawSystem.PropertySpec, ByVal IDModelCode As Integer, ByVal Category As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As Boolean Implements IHyDrawCAD80032BitDataService.UpdatesubSystem
            Return MyBase.Channel.UpdatesubSystem(SubsystemDataArr, IDModelCode, Category, UnitType)
        End Function
        
        ''' <summary>
        ''' Fourteen positional arguments; the last nine form three groups of a name plus two
        ''' values. All nine are String, so a shifted group compiles silently. SearchSubSystems has
        ''' the same signature but maps to its own contract operation.
        ''' </summary>
        Public Function SearchSubSystemsForCAD(ByVal CategoryName As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.SearchSubSystemsForCAD
            Return MyBase.Channel.SearchSubSystemsForCAD(CategoryName, manufacturer, modelCode, ApplicationID, UnitType, param1, param1value1, param1value2, param2, param2value1, param2value2, param3, param3value1, param3value2)
        End Function
        
        ''' <summary>
        ''' The proxy's parameter name, PortInternalName, does not change what is sent. The argument
        ''' is forwarded in first position like InternalName in the sibling unit methods.
        ''' </summary>
        Public Function GetPropertyUnits_SubSystem(ByVal PortInternalName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String Implements IHyDrawCAD80032BitDataService.GetPropertyUnits_SubSystem
            Return MyBase.Channel.GetPropertyUnits_SubSystem(PortInternalName, UnitType)
        End Function
        
        ''' <summary>
        ''' Same shape as the subsystem and port unit lookups. The String result is the unit text
        ''' exactly as the service returns it, with no local formatting.
        ''' </summary>
        Public Function GetPropertyUnits_Connection(ByVal InternalName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String Implements IHyDrawCAD80032BitDataService.GetPropertyUnits_Connection
            Return MyBase.Channel.GetPropertyUnits_Connection(InternalName, UnitType)
        End Function
        
        ''' <summary>
        ''' Design-property counterpart of GetPropertyUnits_Connection. Both take InternalName plus
        ''' UnitType, so the two are easy to swap by mistake without a compile error.
        ''' </summary>
        Public Function GetDesignPropertyUnits_Connection(ByVal InternalName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String Implements IHyDrawCAD80032BitDataService.GetDesignPropertyUnits_Connection
            Return MyBase.Channel.GetDesignPropertyUnits_Connection(InternalName, UnitType)
        End Function
        
        ''' <summary>
        ''' ConnTypeID is an Integer key. GetConnectionTypeID turns a String into an Integer if the
        ''' caller holds text.
        ''' </summary>
        Public Function GetConnectionLinkedDisplayProperties(ByVal ConnTypeID As Integer) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetConnectionLinkedDisplayProperties
            Return MyBase.Channel.GetConnectionLinkedDisplayProperties(ConnTypeID)
        End Function
        
        ''' <summary>
        ''' GetDisplayPropertyInfo and GetDisplayPropertyInfo_ExternalPort share this shape and
        ''' differ only by suffix. The proxy routes each to its own operation, so an ID passed to
        ''' the wrong one is not caught here.
        ''' </summary>
        Public Function GetDisplayPropertyInfo_Connection(ByVal displayPropID As Integer) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetDisplayPropertyInfo_Connection
            Return MyBase.Channel.GetDisplayPropertyInfo_Connection(displayPropID)
        End Function
        
        ''' <summary>
        ''' Integer result from a String key. Any not-found value is whatever the service chooses,
        ''' since the proxy adds no sentinel.
        ''' </summary>
        Public Function GetDesignPropertyDataTypeID_Connection_ByInternalName(ByVal InternalName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetDesignPropertyDataTypeID_Connection_ByInternalName
            Return MyBase.Channel.GetDesignPropertyDataTypeID_Connection_ByInternalName(InternalName)
        End Function
        
        ''' <summary>
        ''' String in, String out. An empty or Nothing reply is passed back to the caller unchanged.
        ''' </summary>
        Public Function GetDesignPropertyDisplayName_Connection_ByInternalName(ByVal oInternalName As String) As String Implements IHyDrawCAD80032BitDataService.GetDesignPropertyDisplayName_Connection_ByInternalName
            Return MyBase.Channel.GetDesignPropertyDisplayName_Connection_ByInternalName(oInternalName)
        End Function
        
        ''' <summary>
        ''' Same key as GetDesignPropertyDataTypeID_Connection_ByInternalName but a different
        ''' operation. Fetching both values costs two round trips.
        ''' </summary>
        Public Function GetDesignPropertyUnitCategoryID_Connection_ByInternalName(ByVal InternalName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetDesignPropertyUnitCategoryID_Connection_ByInternalName
            Return MyBase.Channel.GetDesignPropertyUnitCategoryID_Connection_ByInternalName(InternalName)
        End Function
        
        ''' <summary>
        ''' Takes no key, unlike GetDisplayableDesignProperties, which needs a ComponentTypeID.
        ''' </summary>
        Public Function GetDisplayableDesignProperties_Connection() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetDisplayableDesignProperties_Connection
            Return MyBase.Channel.GetDisplayableDesignProperties_Connection
        End Function
        
        ''' <summary>
        ''' Parameterless like its design-property neighbour. The table is requested afresh on every
        ''' call, since nothing here caches it.
        ''' </summary>
        Public Function GetDisplayableModelProperties_Connection() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetDisplayableModelProperties_Connection
            Return MyBase.Channel.GetDisplayableModelProperties_Connection
        End Function
        
        ''' <summary>
        ''' Model-property counterpart of GetDesignPropertyDataTypeID_Connection_ByInternalName.
        ''' Both take a String and return an Integer, so confusing them compiles.
        ''' </summary>
        Public Function GetPropertyDataTypeID_Connection_ByInternalName(ByVal InternalName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetPropertyDataTypeID_Connection_ByInternalName
            Return MyBase.Channel.GetPropertyDataTypeID_Connection_ByInternalName(InternalName)
        End Function
        
        ''' <summary>
        ''' Same String-to-Integer shape as the neighbouring connection lookups, routed to its own
        ''' operation.
        ''' </summary>
        Public Function GetPropertyUnitCategoryID_Connection_ByInternalName(ByVal InternalName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetPropertyUnitCategoryID_Connection_ByInternalName
            Return MyBase.Channel.GetPropertyUnitCategoryID_Connection_ByInternalName(InternalName)
        End Function
        
        ''' <summary>
        ''' Parameterless table fetch for the port family. The caller should test for Nothing before
        ''' reading Rows, since the reply decides the result.
        ''' </summary>
        Public Function GetProperties_ExternalPort() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetProperties_ExternalPort
            Return MyBase.Channel.GetProperties_ExternalPort
        End Function
        
        ''' <summary>
        ''' Parameterless. A caller refilling a list from it pays a round trip on every refill.
        ''' </summary>
        Public Function GetPortType() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetPortType
            Return MyBase.Channel.GetPortType
        End Function
        
        ''' <summary>
        ''' maxPressure and maxFlow are Strings, so the caller formats the numbers. For example,
        ''' 3000 and 20.5 go as "3000" and "20.5", but CStr under a culture that uses a decimal
        ''' comma gives "20,5", and that text is what gets sent.
        ''' </summary>
        Public Function GetPortSizeData(ByVal pressureLine As Boolean, ByVal PortType As String, ByVal maxPressure As String, ByVal maxFlow As String, ByVal unitType As HyDrawSystem.Utilities.EnumUnitType) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetPortSizeData
            Return MyBase.Channel.GetPortSizeData(pressureLine, PortType, maxPressure, maxFlow, unitType)
        End Function
        
        ''' <summary>
        ''' String in, String out, keyed by internalName. Nothing is cached between calls.
        ''' </summary>
        Public Function GetPortPropertyDisplayName(ByVal internalName As String) As String Implements IHyDrawCAD80032BitDataService.GetPortPropertyDisplayName
            Return MyBase.Channel.GetPortPropertyDisplayName(internalName)
        End Function
        
        ''' <summary>
        ''' portSize is sent as text. Matching rules such as case or spacing belong to the service.
        ''' </summary>
        Public Function IsPortExists(ByVal portSize As String) As Boolean Implements IHyDrawCAD80032BitDataService.IsPortExists
            Return MyBase.Channel.IsPortExists(portSize)
        End Function
        
        ''' <summary>
        ''' portData is sent ByVal, so changes the service makes to the PropertySpec elements do not
        ''' flow back. unitType goes in the same request.
        ''' </summary>
        Public Function UpdatePortData(ByVal portData() As HyDrawSystem.PropertySpec, ByVal unitType As HyDrawSystem.Utilities.EnumUnitType) As Boolean Implements IHyDrawCAD80032BitDataService.UpdatePortData
            Return MyBase.Channel.UpdatePortData(portData, unitType)
        End Function
        
        ''' <summary>
        ''' Same arguments as UpdatePortData but a separate contract operation. Which one fits is
        ''' decided by the service's behaviour, not by anything in this proxy.
        ''' </summary>
        Public Function SavePortDataToLibrary(ByVal portData() As HyDrawSystem.PropertySpec, ByVal unitType As HyDrawSystem.Utilities.EnumUnitType) As Boolean Implements IHyDrawCAD80032BitDataService.SavePortDataToLibrary
            Return MyBase.Channel.SavePortDataToLibrary(portData, unitType)
        End Function
        
        ''' <summary>
        ''' Returns a PropertySpec array rather than a DataTable. The array can be Nothing or empty
        ''' depending on the reply, so check before indexing.
        ''' </summary>
        Public Function GetPortDesignProperties(ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.PropertySpec() Implements IHyDrawCAD80032BitDataService.GetPortDesignProperties
            Return MyBase.Channel.GetPortDesignProperties(UnitType)
        End Function
        
        ''' <summary>
        ''' Same shape as GetPortDesignProperties but a different operation. Swapping them compiles
        ''' and returns a different array.
        ''' </summary>
        Public Function GetPortProperties(ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.PropertySpec() Implements IHyDrawCAD80032BitDataService.GetPortProperties
            Return MyBase.Channel.GetPortProperties(UnitType)
        End Function
        
        ''' <summary>
        ''' Parameterless table fetch. There is a connection counterpart,
        ''' GetConnectionDisplayProperties, and an unsuffixed GetDisplayProperties, each a separate
        ''' operation.
        ''' </summary>
        Public Function GetDisplayProperties_ExternalPort() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetDisplayProperties_ExternalPort
            Return MyBase.Channel.GetDisplayProperties_ExternalPort
        End Function
        
        ''' <summary>
        ''' Keyed by a display name; the _DispID variant below takes an Integer instead.
        ''' </summary>
        Public Function GetPropertyInternalName_ExternalPort_DisplayName(ByVal DisplayName As String) As String Implements IHyDrawCAD80032BitDataService.GetPropertyInternalName_ExternalPort_DisplayName
            Return MyBase.Channel.GetPropertyInternalName_ExternalPort_DisplayName(DisplayName)
        End Function
        
        ''' <summary>
        ''' Integer-keyed twin of the display-name lookup above, returning the same kind of String.
        ''' </summary>
        Public Function GetPropertyInternalName_ExternalPort_DispID(ByVal DispID As Integer) As String Implements IHyDrawCAD80032BitDataService.GetPropertyInternalName_ExternalPort_DispID
            Return MyBase.Channel.GetPropertyInternalName_ExternalPort_DispID(DispID)
        End Function
        
        ''' <summary>
        ''' String to Integer. The unsuffixed name is easy to confuse with
        ''' GetDisplayPropertyIDByInternalName_Connection, which has the same signature.
        ''' </summary>
        Public Function GetDisplayPropertyIDByInternalName(ByVal InternalName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetDisplayPropertyIDByInternalName
            Return MyBase.Channel.GetDisplayPropertyIDByInternalName(InternalName)
        End Function
        
        ''' <summary>
        ''' Takes the display property key as an Integer. The reply table may be empty or Nothing,
        ''' so check it before reading rows.
        ''' </summary>
        Public Function GetDisplayPropertyInfo_ExternalPort(ByVal displayPropID As Integer) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetDisplayPropertyInfo_ExternalPort
            Return MyBase.Channel.GetDisplayPropertyInfo_ExternalPort(displayPropID)
        End Function
        
        ''' <summary>
        ''' The unsuffixed name sits among port methods but maps to its own operation. Check that
        ''' the intended family is the one called.
        ''' </summary>
        Public Function GetPropertyDisplayName(ByVal PropertyID As Integer) As String Implements IHyDrawCAD80032BitDataService.GetPropertyDisplayName
            Return MyBase.Channel.GetPropertyDisplayName(PropertyID)
        End Function
        
        ''' <summary>
        ''' Design-property display name by Integer PropertyID. A separate round trip from the
        ''' model-property lookup.
        ''' </summary>
        Public Function GetDesignPropertyDisplayName_ExternalPort(ByVal PropertyID As Integer) As String Implements IHyDrawCAD80032BitDataService.GetDesignPropertyDisplayName_ExternalPort
            Return MyBase.Channel.GetDesignPropertyDisplayName_ExternalPort(PropertyID)
        End Function
        
        ''' <summary>
        ''' String to String. Passing an internal name where a display name is expected compiles,
        ''' since both are text.
        ''' </summary>
        Public Function GetDesignPropertyInternalName_displayName_ExternalPort(ByVal DisplayName As String) As String Implements IHyDrawCAD80032BitDataService.GetDesignPropertyInternalName_displayName_ExternalPort
            Return MyBase.Channel.GetDesignPropertyInternalName_displayName_ExternalPort(DisplayName)
        End Function
        
        ''' <summary>
        ''' Integer-keyed counterpart of the display-name lookup above.
        ''' </summary>
        Public Function GetDesignPropertyInternalName_PropID_ExternalPort(ByVal PropID As Integer) As String Implements IHyDrawCAD80032BitDataService.GetDesignPropertyInternalName_PropID_ExternalPort
            Return MyBase.Channel.GetDesignPropertyInternalName_PropID_ExternalPort(PropID)
        End Function
        
        ''' <summary>
        ''' Unit text for a model property in the port family. Pair it with the correct UnitType,
        ''' because the proxy fills in no default.
        ''' </summary>
        Public Function GetPropertyUnits_ExternalPort(ByVal InternalName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String Implements IHyDrawCAD80032BitDataService.GetPropertyUnits_ExternalPort
            Return MyBase.Channel.GetPropertyUnits_ExternalPort(InternalName, UnitType)
        End Function
        
        ''' <summary>
        ''' Design-property counterpart of GetPropertyUnits_ExternalPort. Identical signatures make
        ''' the two easy to swap.
        ''' </summary>
        Public Function GetDesignPropertyUnits_ExternalPort(ByVal InternalName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String Implements IHyDrawCAD80032BitDataService.GetDesignPropertyUnits_ExternalPort
            Return MyBase.Channel.GetDesignPropertyUnits_ExternalPort(InternalName, UnitType)
        End Function
        
        ''' <summary>
        ''' Returns a PropertySpec array. Same shape as GetPortProperties but a separate operation.
        ''' </summary>
        Public Function GetPortPropertiesInsertSymbol(ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.PropertySpec() Implements IHyDrawCAD80032BitDataService.GetPortPropertiesInsertSymbol
            Return MyBase.Channel.GetPortPropertiesInsertSymbol(UnitType)
        End Function
        
        ''' <summary>
        ''' String in, String out by internal name. A name from another family compiles here as
        ''' well.
        ''' </summary>
        Public Function GetDesignPropertyDisplayName_ExternalPort_ByInternalName(ByVal oInternalName As String) As String Implements IHyDrawCAD80032BitDataService.GetDesignPropertyDisplayName_ExternalPort_ByInternalName
            Return MyBase.Channel.GetDesignPropertyDisplayName_ExternalPort_ByInternalName(oInternalName)
        End Function
        
        ''' <summary>
        ''' Integer result by internal name. The service decides any not-found value.
        ''' </summary>
        Public Function GetDesignPropertyUnitCategoryID_ExternalPort_ByInternalName(ByVal InternalName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetDesignPropertyUnitCategoryID_ExternalPort_ByInternalName
            Return MyBase.Channel.GetDesignPropertyUnitCategoryID_ExternalPort_ByInternalName(InternalName)
        End Function
        
        ''' <summary>
        ''' Same String-to-Integer shape as the design-property lookup above. Check which family the
        ''' name belongs to.
        ''' </summary>
        Public Function GetPropertyDataTypeID_ExternalPort_ByInternalName(ByVal InternalName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetPropertyDataTypeID_ExternalPort_ByInternalName
            Return MyBase.Channel.GetPropertyDataTypeID_ExternalPort_ByInternalName(InternalName)
        End Function
        
        ''' <summary>
        ''' Display name by internal name for model properties in the port family.
        ''' </summary>
        Public Function GetPropertyDisplayName_ExternalPort_ByInternalName(ByVal oInternalName As String) As String Implements IHyDrawCAD80032BitDataService.GetPropertyDisplayName_ExternalPort_ByInternalName
            Return MyBase.Channel.GetPropertyDisplayName_ExternalPort_ByInternalName(oInternalName)
        End Function
        
        ''' <summary>
        ''' Maps a display name to an Integer, the reverse direction of the lookups just above.
        ''' </summary>
        Public Function GetPropertyID_ExternalPort_ByDisplayName(ByVal displayName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetPropertyID_ExternalPort_ByDisplayName
            Return MyBase.Channel.GetPropertyID_ExternalPort_ByDisplayName(displayName)
        End Function
        
        ''' <summary>
        ''' Unit category key for a model property. A separate call from the data type lookup, so
        ''' both together cost two round trips.
        ''' </summary>
        Public Function GetPropertyUnitCategoryID_ExternalPort_ByInternalName(ByVal InternalName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetPropertyUnitCategoryID_ExternalPort_ByInternalName
            Return MyBase.Channel.GetPropertyUnitCategoryID_ExternalPort_ByInternalName(InternalName)
        End Function
        
        ''' <summary>
        ''' PortType is text and UnitType goes with it. Nothing is cached, so repeated selections
        ''' re-query.
        ''' </summary>
        Public Function GetPortSizeforPortType(ByVal PortType As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetPortSizeforPortType
            Return MyBase.Channel.GetPortSizeforPortType(PortType, UnitType)
        End Function
        
        ''' <summary>
        ''' Parameterless table fetch keyed by nothing. It returns whatever table the service sends.
        ''' </summary>
        Public Function GetPortDesignProperties_InternalName() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetPortDesignProperties_InternalName
            Return MyBase.Channel.GetPortDesignProperties_InternalName
        End Function
        
        ''' <summary>
        ''' PortType and PortSize are adjacent Strings, so swapping them compiles without warning.
        ''' </summary>
        Public Function GetPortSizeDataByPortType(ByVal PortType As String, ByVal PortSize As String) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetPortSizeDataByPortType
            Return MyBase.Channel.GetPortSizeDataByPortType(PortType, PortSize)
        End Function
        
        ''' <summary>
        ''' modelCodeID is a Short here, although GetLinkAccessoryData and GetLinkDocs take an
        ''' Integer. A key above 32767 cannot be passed, and narrowing 40000 with CShort throws
        ''' OverflowException before any call is made.
        ''' </summary>
        Public Function GetLinkDataByModelCodeID_CAD(ByVal modelCodeID As Short) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetLinkDataByModelCodeID_CAD
            Return MyBase.Channel.GetLinkDataByModelCodeID_CAD(modelCodeID)
        End Function
        
        ''' <summary>
        ''' ID is a Short, so keys for this call run from -32768 to 32767. GetFileNameByID shares
        ''' that limit.
        ''' </summary>
        Public Function GetFileDetailByID(ByVal ID As Short) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetFileDetailByID
            Return MyBase.Channel.GetFileDetailByID(ID)
        End Function
        
        ''' <summary>
        ''' Both parameters are ByRef: PathID is sent and may come back changed, and FolderPath
        ''' carries text back. The caller passes two variables and reads both after the call, not
        ''' only the Boolean.
        ''' </summary>
        Public Function GetFolderPathByFolderID(ByRef PathID As Integer, ByRef FolderPath As String) As Boolean Implements IHyDrawCAD80032BitDataService.GetFolderPathByFolderID
            Return MyBase.Channel.GetFolderPathByFolderID(PathID, FolderPath)
        End Function
        
        ''' <summary>
        ''' Short key like GetFileDetailByID. An Integer key must be narrowed first, and it throws
        ''' when outside the Short range.
        ''' </summary>
        Public Function GetFileNameByID(ByVal ID As Short) As String Implements IHyDrawCAD80032BitDataService.GetFileNameByID
            Return MyBase.Channel.GetFileNameByID(ID)
        End Function
        
        ''' <summary>
        ''' Parameterless table fetch for the geometry family. It is requested anew each time.
        ''' </summary>
        Public Function GetCategories_GeometryData() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetCategories_GeometryData
            Return MyBase.Channel.GetCategories_GeometryData
        End Function
        
        ''' <summary>
        ''' Category and FileName are adjacent Strings, so order is not checked by the compiler.
        ''' </summary>
        Public Function GetGeometry_GeometryData(ByVal Category As String, ByVal FileName As String) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetGeometry_GeometryData
            Return MyBase.Channel.GetGeometry_GeometryData(Category, FileName)
        End Function
        
        ''' <summary>
        ''' Geometry-family category key. Its signature matches GetCategoryID, so the two are easy
        ''' to confuse.
        ''' </summary>
        Public Function GetCategoryID_GeometryData(ByVal Category As String) As Integer Implements IHyDrawCAD80032BitDataService.GetCategoryID_GeometryData
            Return MyBase.Channel.GetCategoryID_GeometryData(Category)
        End Function
        
        ''' <summary>
        ''' The Boolean is decided by the service, not by inspecting folderPath locally.
        ''' </summary>
        Public Function isWebFolder_GeometryData(ByVal folderPath As String) As Boolean Implements IHyDrawCAD80032BitDataService.isWebFolder_GeometryData
            Return MyBase.Channel.isWebFolder_GeometryData(folderPath)
        End Function
        
        ''' <summary>
        ''' Parameterless table fetch. Repeated calls each cost a round trip.
        ''' </summary>
        Public Function GetMenuData() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetMenuData
            Return MyBase.Channel.GetMenuData
        End Function
        
        ''' <summary>
        ''' NodeID is the Integer key. GetMenuItemID yields an Integer from a parent key and a node
        ''' name.
        ''' </summary>
        Public Function GetPageData(ByVal NodeID As Integer) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetPageData
            Return MyBase.Channel.GetPageData(NodeID)
        End Function
        
        ''' <summary>
        ''' String key in, table out. An empty table and Nothing are both possible replies.
        ''' </summary>
        Public Function GetSymbolDetailsByDrawingName(ByVal oDrawingName As String) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetSymbolDetailsByDrawingName
            Return MyBase.Channel.GetSymbolDetailsByDrawingName(oDrawingName)
        End Function
        
        ''' <summary>
        ''' Six positional arguments, including the four Strings DrawingName, path, compType and
        ''' symbolType. A swap among path, compType and symbolType compiles, so named arguments are
        ''' the safer call style.
        ''' </summary>
        Public Function AddNewSymbolData(ByVal DrawingName As String, ByVal NodeID As Integer, ByVal path As String, ByVal compType As String, ByVal symbolType As String, ByVal IsStackable As Boolean) As Boolean Implements IHyDrawCAD80032BitDataService.AddNewSymbolData
            Return MyBase.Channel.AddNewSymbolData(DrawingName, NodeID, path, compType, symbolType, IsStackable)
        End Function
        
        ''' <summary>
        ''' ParentNodeID is an Integer and NodeName is text. A duplicate check through
        ''' IsMenuItemExist is a separate round trip with no lock in between.
        ''' </summary>
        Public Function AddMenuItem(ByVal ParentNodeID As Integer, ByVal NodeName As String) As Boolean Implements IHyDrawCAD80032BitDataService.AddMenuItem
            Return MyBase.Channel.AddMenuItem(ParentNodeID, NodeName)
        End Function
        
        ''' <summary>
        ''' Same Integer-then-String shape as AddMenuItem, but the Integer here is the node's own
        ''' key, not its parent's.
        ''' </summary>
        Public Function EditMenuItem(ByVal NodeID As Integer, ByVal NodeName As String) As Boolean Implements IHyDrawCAD80032BitDataService.EditMenuItem
            Return MyBase.Channel.EditMenuItem(NodeID, NodeName)
        End Function
        
        ''' <summary>
        ''' Has one more argument than IsMenuItemExist. The two are separate operations, so choosing
        ''' one decides which service logic runs.
        ''' </summary>
        Public Function IsMenuItemExist_withNodeID(ByVal ParentNodeID As Integer, ByVal NodeID As Integer, ByVal NodeName As String) As Boolean Implements IHyDrawCAD80032BitDataService.IsMenuItemExist_withNodeID
            Return MyBase.Channel.IsMenuItemExist_withNodeID(ParentNodeID, NodeID, NodeName)
        End Function
        
        ''' <summary>
        ''' Parent key and node name only. The reply is the service's Boolean.
        ''' </summary>
        Public Function IsMenuItemExist(ByVal ParentNodeID As Integer, ByVal NodeName As String) As Boolean Implements IHyDrawCAD80032BitDataService.IsMenuItemExist
            Return MyBase.Channel.IsMenuItemExist(ParentNodeID, NodeName)
        End Function
        
        ''' <summary>
        ''' Same arguments as IsMenuItemExist but returns an Integer. A caller needing both the
        ''' check and the key can make this one call instead of two.
        ''' </summary>
        Public Function GetMenuItemID(ByVal ParentNodeID As Integer, ByVal NodeName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetMenuItemID
            Return MyBase.Channel.GetMenuItemID(ParentNodeID, NodeName)
        End Function
        
        ''' <summary>
        ''' A Sub with no result, so the caller learns of a failure only through an exception from
        ''' the channel or the service.
        ''' </summary>
        Public Sub DeleteFolderAndSymbol(ByVal FolderID As Integer, ByVal SymbolLibraryPath As String) Implements IHyDrawCAD80032BitDataService.DeleteFolderAndSymbol
            MyBase.Channel.DeleteFolderAndSymbol(FolderID, SymbolLibraryPath)
        End Sub
        
        ''' <summary>
        ''' Takes the drawing name as text. The Boolean is the service's verdict.
        ''' </summary>
        Public Function DeleteSymbolDrawingName(ByVal strDrawingName As String) As Boolean Implements IHyDrawCAD80032BitDataService.DeleteSymbolDrawingName
            Return MyBase.Channel.DeleteSymbolDrawingName(strDrawingName)
        End Function
        
        ''' <summary>
        ''' Only the name is sent and no timestamp travels from this side, so the recorded time is
        ''' whatever the service uses.
        ''' </summary>
        Public Function UpdateDateModified(ByVal SymbolName As String) As Boolean Implements IHyDrawCAD80032BitDataService.UpdateDateModified
            Return MyBase.Channel.UpdateDateModified(SymbolName)
        End Function
        
        ''' <summary>
        ''' String to Integer. The signature matches GetCategoryID_GeometryData, which routes to a
        ''' different operation.
        ''' </summary>
        Public Function GetCategoryID(ByVal CategoryName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetCategoryID
            Return MyBase.Channel.GetCategoryID(CategoryName)
        End Function
        
        ''' <summary>
        ''' Keyed by a model code instead of a category name. Both forms return an Integer.
        ''' </summary>
        Public Function GetCategoryID_ModelCode(ByVal ModelCode As String) As Integer Implements IHyDrawCAD80032BitDataService.GetCategoryID_ModelCode
            Return MyBase.Channel.GetCategoryID_ModelCode(ModelCode)
        End Function
        
        ''' <summary>
        ''' Parameterless table fetch. No filtering happens in the proxy.
        ''' </summary>
        Public Function GetCategory() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetCategory
            Return MyBase.Channel.GetCategory
        End Function
        
        ''' <summary>
        ''' Returns an Integer key. DeleteSubSystem takes that type directly, while
        ''' GetCustPropDataBySubSystemID needs it converted to String.
        ''' </summary>
        Public Function GetSubsystemID(ByVal ModelCode As String) As Integer Implements IHyDrawCAD80032BitDataService.GetSubsystemID
            Return MyBase.Channel.GetSubsystemID(ModelCode)
        End Function
        
        ''' <summary>
        ''' Same argument list as SearchSubSystemsForCAD but a different contract operation. The
        ''' proxy does no merging or paging of the DataTable that comes back.
        ''' </summary>
        Public Function SearchSubSystems(ByVal CategoryName As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.SearchSubSystems
            Return MyBase.Channel.SearchSubSystems(CategoryName, manufacturer, modelCode, ApplicationID, UnitType, param1, param1value1, param1value2, param2, param2value1, param2value2, param3, param3value1, param3value2)
        End Function
        
        ''' <summary>
        ''' Integer key in, String out. Nothing is cached between calls.
        ''' </summary>
        Public Function GetInternalName_PropertyID(ByVal PropertyID As Integer) As String Implements IHyDrawCAD80032BitDataService.GetInternalName_PropertyID
            Return MyBase.Channel.GetInternalName_PropertyID(PropertyID)
        End Function
        
        ''' <summary>
        ''' String in, String out. A value of the wrong kind still compiles, since both are text.
        ''' </summary>
        Public Function GetInternalName_DisplayName(ByVal DisplayName As String) As String Implements IHyDrawCAD80032BitDataService.GetInternalName_DisplayName
            Return MyBase.Channel.GetInternalName_DisplayName(DisplayName)
        End Function
        
        ''' <summary>
        ''' Takes the application as a String name, while GetCompCommonProperty and similar take an
        ''' Integer key. GetApplicationID converts a name to a key if needed.
        ''' </summary>
        Public Function GetProperties_SubSystemsData_Apllication(ByVal Apllication As String) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetProperties_SubSystemsData_Apllication
            Return MyBase.Channel.GetProperties_SubSystemsData_Apllication(Apllication)
        End Function
        
        ''' <summary>
        ''' Parameterless counterpart of the application-filtered call above.
        ''' </summary>
        Public Function GetProperties_SubSystemsData() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetProperties_SubSystemsData
            Return MyBase.Channel.GetProperties_SubSystemsData
        End Function
        
        ''' <summary>
        ''' SubsystemId is text, so an Integer from GetSubsystemID must be converted first.
        ''' </summary>
        Public Function GetSubSystemsProperties(ByVal SubsystemId As String) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetSubSystemsProperties
            Return MyBase.Channel.GetSubSystemsProperties(SubsystemId)
        End Function
        
        ''' <summary>
        ''' Returns one PropertySpec array and may also replace the caller's SubsystemTypePropArray
        ''' through ByRef, so one call can yield two arrays. Pass a variable, not an expression, or
        ''' the second array is lost.
        ''' </summary>
        Public Function GetSubSystemProperties(ByVal CompleteModelcode As String, ByVal unitType As HyDrawSystem.Utilities.EnumUnitType, ByRef SubsystemTypePropArray() As HyDrawSystem.PropertySpec) As HyDrawSystem.PropertySpec() Implements IHyDrawCAD80032BitDataService.GetSubSystemProperties
            Return MyBase.Channel.GetSubSystemProperties(CompleteModelcode, unitType, SubsystemTypePropArray)
        End Function
        
        ''' <summary>
        ''' Parameterless table fetch for the subsystem family. GetManufacturers is a separate
        ''' operation with the same shape.
        ''' </summary>
        Public Function GetManufacturers_SubSystemsData() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetManufacturers_SubSystemsData
            Return MyBase.Channel.GetManufacturers_SubSystemsData
        End Function
        
        ''' <summary>
        ''' Display name by internal name, without a unit type. The _InternalNameUnit variant adds
        ''' one.
        ''' </summary>
        Public Function GetPropertyDisplayName_SubSystemsData_InternalName(ByVal InternalName As String) As String Implements IHyDrawCAD80032BitDataService.GetPropertyDisplayName_SubSystemsData_InternalName
            Return MyBase.Channel.GetPropertyDisplayName_SubSystemsData_InternalName(InternalName)
        End Function
        
        ''' <summary>
        ''' Same lookup as the one above plus UnitType. Choosing the wrong overload compiles,
        ''' because they are distinct method names.
        ''' </summary>
        Public Function GetPropertyDisplayName_SubSystemsData_InternalNameUnit(ByVal InternalName As String, ByVal unitType As HyDrawSystem.Utilities.EnumUnitType) As String Implements IHyDrawCAD80032BitDataService.GetPropertyDisplayName_SubSystemsData_InternalNameUnit
            Return MyBase.Channel.GetPropertyDisplayName_SubSystemsData_InternalNameUnit(InternalName, unitType)
        End Function
        
        ''' <summary>
        ''' Integer PropertyID plus UnitType. This is the numeric-key form of the two lookups above.
        ''' </summary>
        Public Function GetPropertyDisplayName_SubSystemsData_PropertyID(ByVal PropertyID As Integer, ByVal unitType As HyDrawSystem.Utilities.EnumUnitType) As String Implements IHyDrawCAD80032BitDataService.GetPropertyDisplayName_SubSystemsData_PropertyID
            Return MyBase.Channel.GetPropertyDisplayName_SubSystemsData_PropertyID(PropertyID, unitType)
        End Function
        
        ''' <summary>
        ''' Integer key in, drawing name out. The _ModelCode variant below takes a String instead.
        ''' </summary>
        Public Function GetDrawingName_SubSystemID(ByVal SubSystemID As Integer) As String Implements IHyDrawCAD80032BitDataService.GetDrawingName_SubSystemID
            Return MyBase.Channel.GetDrawingName_SubSystemID(SubSystemID)
        End Function
        
        ''' <summary>
        ''' String key counterpart of GetDrawingName_SubSystemID.
        ''' </summary>
        Public Function GetDrawingName_ModelCode(ByVal ModelCode As String) As String Implements IHyDrawCAD80032BitDataService.GetDrawingName_ModelCode
            Return MyBase.Channel.GetDrawingName_ModelCode(ModelCode)
        End Function
        
        ''' <summary>
        ''' DrawingName, Application and Category are three adjacent Strings after the array. The
        ''' array is ByVal, so unlike GetSubSystemProperties nothing in it comes back.
        ''' </summary>
        Public Function AddSubSystem_subsystemData(ByVal SubsystemTypePropArray() As HyDrawSystem.PropertySpec, ByVal DrawingName As String, ByVal Application As String, ByVal Category As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As Boolean Implements IHyDrawCAD80032BitDataService.AddSubSystem_subsystemData
            Return MyBase.Channel.AddSubSystem_subsystemData(SubsystemTypePropArray, DrawingName, Application, Category, UnitType)
        End Function
        
        ''' <summary>
        ''' Six String arguments in a row. The compiler cannot catch a swap such as Description for
        ''' Manufacturer, so named arguments protect against silent mix-ups.
        ''' </summary>
        Public Function AddSubSystem_DrawingName(ByVal DrawingName As String, ByVal Category As String, ByVal ModelCode As String, ByVal Description As String, ByVal Manufacturer As String, ByVal Application As String) As Boolean Implements IHyDrawCAD80032BitDataService.AddSubSystem_DrawingName
            Return MyBase.Channel.AddSubSystem_DrawingName(DrawingName, Category, ModelCode, Description, Manufacturer, Application)
        End Function
        
        ''' <summary>
        ''' GetCurrentDataUnitType_SubSystem and GetCurrentDataUnitType_HyDrawGen are also
        ''' parameterless. The three are separate operations, and nothing in this proxy ties their
        ''' answers together.
        ''' </summary>
        Public Function GetCurrentDataUnitType() As HyDrawSystem.Utilities.EnumUnitType Implements IHyDrawCAD80032BitDataService.GetCurrentDataUnitType
            Return MyBase.Channel.GetCurrentDataUnitType
        End Function
        
        ''' <summary>
        ''' Parameter order differs from GetSubSystemProperties. Here the ByRef array is second and
        ''' unitType third; there unitType is second and the array third.
        ''' </summary>
        Public Function GetHyDrawSubSystemProperties(ByVal Application As String, ByRef SubsystemTypePropArray() As HyDrawSystem.PropertySpec, ByVal unitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.PropertySpec() Implements IHyDrawCAD80032BitDataService.GetHyDrawSubSystemProperties
            Return MyBase.Channel.GetHyDrawSubSystemProperties(Application, SubsystemTypePropArray, unitType)
        End Function
        
        ''' <summary>
        ''' Plural-named twin of GetModelPropertyValues_SubSystem. Both have identical signatures,
        ''' so only the name picks the operation.
        ''' </summary>
        Public Function GetModelPropertyValues_SubSystems(ByVal PropInternalName As String) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetModelPropertyValues_SubSystems
            Return MyBase.Channel.GetModelPropertyValues_SubSystems(PropInternalName)
        End Function
        
        ''' <summary>
        ''' internalName and PropertyValue are both String. A check through
        ''' IsMasterPropertyValueExists is a separate round trip.
        ''' </summary>
        Public Function InsertMasterPropertyValue(ByVal internalName As String, ByVal PropertyValue As String) As Boolean Implements IHyDrawCAD80032BitDataService.InsertMasterPropertyValue
            Return MyBase.Channel.InsertMasterPropertyValue(internalName, PropertyValue)
        End Function
        
        ''' <summary>
        ''' oldPropertyValue and newPropertyValue are adjacent Strings. Reversing them compiles, so
        ''' keep the old value first.
        ''' </summary>
        Public Function UpdateMasterPropertyValue(ByVal internalName As String, ByVal oldPropertyValue As String, ByVal newPropertyValue As String) As Boolean Implements IHyDrawCAD80032BitDataService.UpdateMasterPropertyValue
            Return MyBase.Channel.UpdateMasterPropertyValue(internalName, oldPropertyValue, newPropertyValue)
        End Function
        
        ''' <summary>
        ''' Declared to return Object rather than Boolean, so the caller gets whatever the reply
        ''' deserializes to. Test its type, for example with TypeOf result Is Boolean, before using
        ''' it.
        ''' </summary>
        Public Function UpdateDisplayProperty(ByVal Name As String, ByVal PropertyID As Integer) As Object Implements IHyDrawCAD80032BitDataService.UpdateDisplayProperty
            Return MyBase.Channel.UpdateDisplayProperty(Name, PropertyID)
        End Function
        
        ''' <summary>
        ''' Both keys are Integers and adjacent. Swapping comptypeID and PropertyID compiles without
        ''' warning.
        ''' </summary>
        Public Function IsDisplayPropertyLinkedToComponentType(ByVal comptypeID As Integer, ByVal PropertyID As Integer) As Boolean Implements IHyDrawCAD80032BitDataService.IsDisplayPropertyLinkedToComponentType
            Return MyBase.Channel.IsDisplayPropertyLinkedToComponentType(comptypeID, PropertyID)
        End Function
        
        ''' <summary>
        ''' Also returns Object. Of its seven positional arguments, the two Booleans are split by
        ''' the Prefix and Suffix strings, so swapping Prefix and Suffix, or isDesignProp and
        ''' ShowUnit, compiles unnoticed.
        ''' </summary>
        Public Function UpdateDisplayPropertyInfo(ByVal displayPropID As Integer, ByVal PropertyID As Integer, ByVal isDesignProp As Boolean, ByVal Prefix As String, ByVal Suffix As String, ByVal ShowUnit As Boolean, ByVal PropIndex As Integer) As Object Implements IHyDrawCAD80032BitDataService.UpdateDisplayPropertyInfo
            Return MyBase.Channel.UpdateDisplayPropertyInfo(displayPropID, PropertyID, isDesignProp, Prefix, Suffix, ShowUnit, PropIndex)
        End Function
        
        ''' <summary>
        ''' Takes the same Integer pair as DisplayPropertyInfoExist. A check followed by a delete is
        ''' two calls with no lock between them.
        ''' </summary>
        Public Function DeleteDisplayPropertyInfo(ByVal DisplayPropID As Integer, ByVal PropertyIndex As Integer) As Boolean Implements IHyDrawCAD80032BitDataService.DeleteDisplayPropertyInfo
            Return MyBase.Channel.DeleteDisplayPropertyInfo(DisplayPropID, PropertyIndex)
        End Function
        
        ''' <summary>
        ''' Same Integer pair as DeleteDisplayPropertyInfo, returning the service's Boolean.
        ''' </summary>
        Public Function DisplayPropertyInfoExist(ByVal DisplayPropID As Integer, ByVal PropertyIndex As Integer) As Boolean Implements IHyDrawCAD80032BitDataService.DisplayPropertyInfoExist
            Return MyBase.Channel.DisplayPropertyInfoExist(DisplayPropID, PropertyIndex)
        End Function
        
        ''' <summary>
        ''' Unsuffixed member of the GetDisplayPropertyInfo family. The connection and port variants
        ''' share its signature.
        ''' </summary>
        Public Function GetDisplayPropertyInfo(ByVal displayPropID As Integer) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetDisplayPropertyInfo
            Return MyBase.Channel.GetDisplayPropertyInfo(displayPropID)
        End Function
        
        ''' <summary>
        ''' A parameterless Boolean. The proxy caches nothing, so a caller needing the answer
        ''' repeatedly should store it or accept a round trip each time.
        ''' </summary>
        Public Function isDataAlreadyMigrated() As Boolean Implements IHyDrawCAD80032BitDataService.isDataAlreadyMigrated
            Return MyBase.Channel.isDataAlreadyMigrated
        End Function
        
        ''' <summary>
        ''' componentType and applicationType are both text. GetCompTypeIDFromCompType, by contrast,
        ''' takes the application as an Integer.
        ''' </summary>
        Public Function GetComponentDesignPropertiesInsertSymbol(ByVal componentType As String, ByVal applicationType As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.PropertySpec() Implements IHyDrawCAD80032BitDataService.GetComponentDesignPropertiesInsertSymbol
            Return MyBase.Channel.GetComponentDesignPropertiesInsertSymbol(componentType, applicationType, UnitType)
        End Function
        
        ''' <summary>
        ''' One round trip per name. Classifying many names this way means many calls.
        ''' </summary>
        Public Function IsDesignProperty(ByVal internalName As String) As Boolean Implements IHyDrawCAD80032BitDataService.IsDesignProperty
            Return MyBase.Channel.IsDesignProperty(internalName)
        End Function
        
        ''' <summary>
        ''' A parameterless Boolean operation separate from isDataAlreadyMigrated. The two answers
        ''' are independent as far as this proxy goes.
        ''' </summary>
        Public Function isDataAlreadyMigratedFor700() As Boolean Implements IHyDrawCAD80032BitDataService.isDataAlreadyMigratedFor700
            Return MyBase.Channel.isDataAlreadyMigratedFor700
        End Function
        
        ''' <summary>
        ''' Eighteen positional arguments: four key filters, the ModelsWithSymbols flag, three
        ''' name-plus-two-values groups, UnitType, then PropCond1 to PropCond3. Fourteen of them are
        ''' String, so misplacing a group or a condition still compiles.
        ''' </summary>
        Public Function GetAcessoryList(ByVal ApplicationID As Integer, ByVal compTypeId As Integer, ByVal modelCode As String, ByVal manufacurer As String, ByVal ModelsWithSymbols As Boolean, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal PropCond1 As String, ByVal PropCond2 As String, ByVal PropCond3 As String) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetAcessoryList
            Return MyBase.Channel.GetAcessoryList(ApplicationID, compTypeId, modelCode, manufacurer, ModelsWithSymbols, param1, param1value1, param1value2, param2, param2value1, param2value2, param3, param3value1, param3value2, UnitType, PropCond1, PropCond2, PropCond3)
        End Function
        
        ''' <summary>
        ''' AppID and UnitType go together in one call. GetCompCommonProperty takes AppID alone.
        ''' </summary>
        Public Function GetCompAccesCommonProperty(ByVal AppID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetCompAccesCommonProperty
            Return MyBase.Channel.GetCompAccesCommonProperty(AppID, UnitType)
        End Function
        
        ''' <summary>
        ''' Parameterless table fetch. Group names from it feed the two String lookups that follow
        ''' only if the caller passes them along.
        ''' </summary>
        Public Function GetComponentTypeGroup() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetComponentTypeGroup
            Return MyBase.Channel.GetComponentTypeGroup
        End Function
        
        ''' <summary>
        ''' GetComponentTypeGroupInternalName takes the same CompType String and also returns
        ''' String. The proxy cannot tell a display name from an internal one, so the method name is
        ''' the only guard.
        ''' </summary>
        Public Function GetComponentTypeGroupName(ByVal CompType As String) As String Implements IHyDrawCAD80032BitDataService.GetComponentTypeGroupName
            Return MyBase.Channel.GetComponentTypeGroupName(CompType)
        End Function
        
        ''' <summary>
        ''' Counterpart of GetComponentTypeGroupName with the same signature. Swapping the two
        ''' compiles.
        ''' </summary>
        Public Function GetComponentTypeGroupInternalName(ByVal CompType As String) As String Implements IHyDrawCAD80032BitDataService.GetComponentTypeGroupInternalName
            Return MyBase.Channel.GetComponentTypeGroupInternalName(CompType)
        End Function
        
        ''' <summary>
        ''' Takes a group's internal name as text and returns a table. An empty table and Nothing
        ''' are both possible replies.
        ''' </summary>
        Public Function GetComponentTypeFromComponentGroup(ByVal ComponentGroupInternalName As String) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetComponentTypeFromComponentGroup
            Return MyBase.Channel.GetComponentTypeFromComponentGroup(ComponentGroupInternalName)
        End Function
        
        ''' <summary>
        ''' Integer application key. GetCompAccesCommonProperty adds a UnitType to the same key.
        ''' </summary>
        Public Function GetCompCommonProperty(ByVal AppID As Integer) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetCompCommonProperty
            Return MyBase.Channel.GetCompCommonProperty(AppID)
        End Function
        
        ''' <summary>
        ''' Design-property data type by internal name. The _Connection and _ExternalPort variants
        ''' have their own operations.
        ''' </summary>
        Public Function GetDesignPropertyDataTypeID(ByVal InternalName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetDesignPropertyDataTypeID
            Return MyBase.Channel.GetDesignPropertyDataTypeID(InternalName)
        End Function
        
        ''' <summary>
        ''' Unit category key for a design property. Separate from the data type lookup, so fetching
        ''' both costs two calls.
        ''' </summary>
        Public Function GetDesignPropertyUnitCategoryID(ByVal InternalName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetDesignPropertyUnitCategoryID
            Return MyBase.Channel.GetDesignPropertyUnitCategoryID(InternalName)
        End Function
        
        ''' <summary>
        ''' Needs a ComponentTypeID, unlike the parameterless _Connection variant.
        ''' </summary>
        Public Function GetDisplayableDesignProperties(ByVal ComponentTypeID As Integer) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetDisplayableDesignProperties
            Return MyBase.Channel.GetDisplayableDesignProperties(ComponentTypeID)
        End Function
        
        ''' <summary>
        ''' Model-property counterpart of GetDisplayableDesignProperties with the same Integer key.
        ''' </summary>
        Public Function GetDisplayableModelProperties(ByVal ComponentTypeID As Integer) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetDisplayableModelProperties
            Return MyBase.Channel.GetDisplayableModelProperties(ComponentTypeID)
        End Function
        
        ''' <summary>
        ''' Parameterless table fetch with no filtering in the proxy.
        ''' </summary>
        Public Function GetDocumentDescriptions() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetDocumentDescriptions
            Return MyBase.Channel.GetDocumentDescriptions
        End Function
        
        ''' <summary>
        ''' String to Integer for component properties. GetPropertyUnitCategoryID, without the
        ''' suffix, is a different operation with the same signature.
        ''' </summary>
        Public Function GetPropertyUnitCategoryID_Component(ByVal InternalName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetPropertyUnitCategoryID_Component
            Return MyBase.Channel.GetPropertyUnitCategoryID_Component(InternalName)
        End Function
        
        ''' <summary>
        ''' String in, String out. The O prefix on the parameter has no effect on the call.
        ''' </summary>
        Public Function GetDesignPropertyDisplayName_Component(ByVal OInternalName As String) As String Implements IHyDrawCAD80032BitDataService.GetDesignPropertyDisplayName_Component
            Return MyBase.Channel.GetDesignPropertyDisplayName_Component(OInternalName)
        End Function
        
        ''' <summary>
        ''' DocCategory and FileName are adjacent Strings, so their order is not checked.
        ''' </summary>
        Public Function GetDocuments_ComponentData(ByVal DocCategory As String, ByVal FileName As String) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetDocuments_ComponentData
            Return MyBase.Channel.GetDocuments_ComponentData(DocCategory, FileName)
        End Function
        
        ''' <summary>
        ''' Parameterless list fetch, repeated on every call since nothing here caches it.
        ''' </summary>
        Public Function GetPumpMount() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetPumpMount
            Return MyBase.Channel.GetPumpMount
        End Function
        
        ''' <summary>
        ''' Same parameterless shape as GetPumpMount.
        ''' </summary>
        Public Function GetMotorFrameSize() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetMotorFrameSize
            Return MyBase.Channel.GetMotorFrameSize
        End Function
        
        ''' <summary>
        ''' FTFLength is a Double, so it goes as a number with no culture formatting, unlike
        ''' maxPressure in GetPortSizeData. Framesize and pumpmount are text and appid is an Integer
        ''' key.
        ''' </summary>
        Public Function SelectPumpMotorAdaptor(ByVal FTFLength As Double, ByVal Framesize As String, ByVal pumpmount As String, ByVal appid As Integer) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.SelectPumpMotorAdaptor
            Return MyBase.Channel.SelectPumpMotorAdaptor(FTFLength, Framesize, pumpmount, appid)
        End Function
        
        ''' <summary>
        ''' PartNumber is sent as text. Matching rules belong to the service.
        ''' </summary>
        Public Function GetSymbolNamesFromPartNumber(ByVal PartNumber As String) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetSymbolNamesFromPartNumber
            Return MyBase.Channel.GetSymbolNamesFromPartNumber(PartNumber)
        End Function
        
        ''' <summary>
        ''' Seventeen arguments. ComponentTypeId is an Integer here, but
        ''' GetLinkedCompDataByPartNumber takes compTypeId as a String, so the same key needs
        ''' converting between the two calls.
        ''' </summary>
        Public Function GetModelsLinkedByPartNumber(ByVal ComponentTypeId As Integer, ByVal manufacturer As String, ByVal PartNumber As String, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal PropCond1 As String, ByVal PropCond2 As String, ByVal PropCond3 As String) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetModelsLinkedByPartNumber
            Return MyBase.Channel.GetModelsLinkedByPartNumber(ComponentTypeId, manufacturer, PartNumber, param1, param1value1, param1value2, param2, param2value1, param2value2, param3, param3value1, param3value2, ApplicationID, UnitType, PropCond1, PropCond2, PropCond3)
        End Function
        
        ''' <summary>
        ''' Eighteen arguments. Here the conditions are called Param1Cond to Param3Cond and sit
        ''' before UnitType, whereas GetModelsLinkedByPartNumber puts UnitType before PropCond1 to
        ''' PropCond3.
        ''' </summary>
        Public Function GetLinkedCompDataByPartNumber(ByVal compTypeId As String, ByVal manufacturer As String, ByVal PartNumber As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal Param1Cond As String, ByVal Param2Cond As String, ByVal Param3Cond As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetLinkedCompDataByPartNumber
            Return MyBase.Channel.GetLinkedCompDataByPartNumber(compTypeId, manufacturer, PartNumber, symbolName, libraryID, param1, param1value1, param1value2, param2, param2value1, param2value2, param3, param3value1, param3value2, Param1Cond, Param2Cond, Param3Cond, UnitType)
        End Function
        
        ''' <summary>
        ''' Same seventeen-argument layout as GetModelsLinkedByPartNumber, with modelCode in place
        ''' of PartNumber. Both are String, so the compiler cannot tell which is meant.
        ''' </summary>
        Public Function GetComponentListAsAccessory(ByVal ComponentTypeId As Integer, ByVal manufacturer As String, ByVal modelCode As String, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal PropCond1 As String, ByVal PropCond2 As String, ByVal PropCond3 As String) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetComponentListAsAccessory
            Return MyBase.Channel.GetComponentListAsAccessory(ComponentTypeId, manufacturer, modelCode, param1, param1value1, param1value2, param2, param2value1, param2value2, param3, param3value1, param3value2, ApplicationID, UnitType, PropCond1, PropCond2, PropCond3)
        End Function
        
        ''' <summary>
        ''' Integer model key. This method and GetLinkDataByModelCodeID_CAD differ in key width,
        ''' Integer against Short.
        ''' </summary>
        Public Function GetLinkedAccessoryofSameComponentType(ByVal modelCodeID As Integer) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetLinkedAccessoryofSameComponentType
            Return MyBase.Channel.GetLinkedAccessoryofSameComponentType(modelCodeID)
        End Function
        
        ''' <summary>
        ''' Sends a DataTable ByVal, so nothing written to it remotely comes back. The whole table
        ''' travels in the request, and a large one can exceed the binding's message size limits.
        ''' </summary>
        Public Function GetAccesCommonProperties(ByVal CompIDTable As System.Data.DataTable) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetAccesCommonProperties
            Return MyBase.Channel.GetAccesCommonProperties(CompIDTable)
        End Function
        
        ''' <summary>
        ''' Size is a Double even for a whole number, so 255 goes as 255.0. TableName, ColumnName
        ''' and datatype are free text forwarded unchanged.
        ''' </summary>
        Public Function UpdateTableSize(ByVal TableName As String, ByVal ColumnName As String, ByVal datatype As String, ByVal Size As Double) As Boolean Implements IHyDrawCAD80032BitDataService.UpdateTableSize
            Return MyBase.Channel.UpdateTableSize(TableName, ColumnName, datatype, Size)
        End Function
        
        ''' <summary>
        ''' Parameterless table fetch of unit categories, requested anew on every call.
        ''' </summary>
        Public Function GetUnitsCategories() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetUnitsCategories
            Return MyBase.Channel.GetUnitsCategories
        End Function
        
        ''' <summary>
        ''' Integer to Integer. Swapping in another Integer key compiles, so check that the argument
        ''' is a unit key.
        ''' </summary>
        Public Function GetUnitCatIDByUnitID(ByVal UnitID As Integer) As Integer Implements IHyDrawCAD80032BitDataService.GetUnitCatIDByUnitID
            Return MyBase.Channel.GetUnitCatIDByUnitID(UnitID)
        End Function
        
        ''' <summary>
        ''' Returns the unit as a String for a category key plus UnitType.
        ''' GetDefaultUnit_categoryName has the same shape keyed by name.
        ''' </summary>
        Public Function GetDefaultUnit_categoryID(ByVal categoryID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String Implements IHyDrawCAD80032BitDataService.GetDefaultUnit_categoryID
            Return MyBase.Channel.GetDefaultUnit_categoryID(categoryID, UnitType)
        End Function
        
        ''' <summary>
        ''' Parameterless table form. GetApplicationList returns a String array instead.
        ''' </summary>
        Public Function GetApplications() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetApplications
            Return MyBase.Channel.GetApplications
        End Function
        
        ''' <summary>
        ''' Parameterless table fetch of libraries. Each call re-queries.
        ''' </summary>
        Public Function GetLibraryDetailsList() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetLibraryDetailsList
            Return MyBase.Channel.GetLibraryDetailsList
        End Function
        
        ''' <summary>
        ''' Integer key in, table out. An empty reply and Nothing are both possible.
        ''' </summary>
        Public Function GetLibraryDetail(ByVal LibraryID As Integer) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetLibraryDetail
            Return MyBase.Channel.GetLibraryDetail(LibraryID)
        End Function
        
        ''' <summary>
        ''' Integer key in, name out. It is the reverse direction of GetLibraryID.
        ''' </summary>
        Public Function GetLibraryName(ByVal libraryID As Integer) As String Implements IHyDrawCAD80032BitDataService.GetLibraryName
            Return MyBase.Channel.GetLibraryName(libraryID)
        End Function
        
        ''' <summary>
        ''' Name-keyed twin of GetDefaultUnit_categoryID.
        ''' </summary>
        Public Function GetDefaultUnit_categoryName(ByVal categoryName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String Implements IHyDrawCAD80032BitDataService.GetDefaultUnit_categoryName
            Return MyBase.Channel.GetDefaultUnit_categoryName(categoryName, UnitType)
        End Function
        
        ''' <summary>
        ''' Same String-in, Integer-out shape as GetLibraryID below. Mixing them up compiles and
        ''' returns a different key.
        ''' </summary>
        Public Function GetParentLibraryID(ByVal libraryName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetParentLibraryID
            Return MyBase.Channel.GetParentLibraryID(libraryName)
        End Function
        
        ''' <summary>
        ''' See GetParentLibraryID above for the identical signature.
        ''' </summary>
        Public Function GetLibraryID(ByVal libraryName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetLibraryID
            Return MyBase.Channel.GetLibraryID(libraryName)
        End Function
        
        ''' <summary>
        ''' String to Integer. GetApplicationName reverses it, and a name-to-key-to-name trip costs
        ''' two calls.
        ''' </summary>
        Public Function GetApplicationID(ByVal application As String) As Integer Implements IHyDrawCAD80032BitDataService.GetApplicationID
            Return MyBase.Channel.GetApplicationID(application)
        End Function
        
        ''' <summary>
        ''' Integer to String. GetApplicationName_SubSystem is a separate operation with the same
        ''' signature.
        ''' </summary>
        Public Function GetApplicationName(ByVal applicationID As Integer) As String Implements IHyDrawCAD80032BitDataService.GetApplicationName
            Return MyBase.Channel.GetApplicationName(applicationID)
        End Function
        
        ''' <summary>
        ''' ImperialUnitID and MetricUnitID are adjacent Integers. Swapping them compiles, so pass
        ''' them in declared order or by name.
        ''' </summary>
        Public Function SetDefaultUnit(ByVal categoryID As Integer, ByVal ImperialUnitID As Integer, ByVal MetricUnitID As Integer) As Boolean Implements IHyDrawCAD80032BitDataService.SetDefaultUnit
            Return MyBase.Channel.SetDefaultUnit(categoryID, ImperialUnitID, MetricUnitID)
        End Function
        
        ''' <summary>
        ''' Returns an Integer, not a Boolean. In VB CBool turns any nonzero Integer into True, so 2
        ''' and -1 both read as True if a caller coerces it, and the distinction is lost.
        ''' </summary>
        Public Function IsEvalLibrary(ByVal libraryName As String) As Integer Implements IHyDrawCAD80032BitDataService.IsEvalLibrary
            Return MyBase.Channel.IsEvalLibrary(libraryName)
        End Function
        
        ''' <summary>
        ''' Returns a String array rather than the DataTable of GetApplications. Check it for
        ''' Nothing and zero Length before indexing.
        ''' </summary>
        Public Function GetApplicationList() As String() Implements IHyDrawCAD80032BitDataService.GetApplicationList
            Return MyBase.Channel.GetApplicationList
        End Function
        
        ''' <summary>
        ''' Name-keyed existence check. The _ByCatID variant takes the Integer key.
        ''' </summary>
        Public Function IsUnitCategoryExist_ByCatName(ByVal categoryName As String) As Boolean Implements IHyDrawCAD80032BitDataService.IsUnitCategoryExist_ByCatName
            Return MyBase.Channel.IsUnitCategoryExist_ByCatName(categoryName)
        End Function
        
        ''' <summary>
        ''' Integer-keyed twin of IsUnitCategoryExist_ByCatName.
        ''' </summary>
        Public Function IsUnitCategoryExist_ByCatID(ByVal CategoryID As Integer) As Boolean Implements IHyDrawCAD80032BitDataService.IsUnitCategoryExist_ByCatID
            Return MyBase.Channel.IsUnitCategoryExist_ByCatID(CategoryID)
        End Function
        
        ''' <summary>
        ''' Unit display text by Integer key. The _ByInternalName variant takes text instead.
        ''' </summary>
        Public Function GetUnitDisplayName_ByUnitID(ByVal UnitID As Integer) As String Implements IHyDrawCAD80032BitDataService.GetUnitDisplayName_ByUnitID
            Return MyBase.Channel.GetUnitDisplayName_ByUnitID(UnitID)
        End Function
        
        ''' <summary>
        ''' String-keyed twin of GetUnitDisplayName_ByUnitID.
        ''' </summary>
        Public Function GetUnitDisplayName_ByInternalName(ByVal InternalName As String) As String Implements IHyDrawCAD80032BitDataService.GetUnitDisplayName_ByInternalName
            Return MyBase.Channel.GetUnitDisplayName_ByInternalName(InternalName)
        End Function
        
        ''' <summary>
        ''' Integer category key in, table of units out. Nothing is cached between calls.
        ''' </summary>
        Public Function GetUnitsByCategoryID_HydrawData(ByVal CategoryID As Integer) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetUnitsByCategoryID_HydrawData
            Return MyBase.Channel.GetUnitsByCategoryID_HydrawData(CategoryID)
        End Function
        
        ''' <summary>
        ''' String to Integer for a unit. GetUnitID_HydrawData also takes a String, and the two
        ''' route to different operations.
        ''' </summary>
        Public Function GetUnitIDByInternalName_HydrawDataByInternalName(ByVal InternalName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetUnitIDByInternalName_HydrawDataByInternalName
            Return MyBase.Channel.GetUnitIDByInternalName_HydrawDataByInternalName(InternalName)
        End Function
        
        ''' <summary>
        ''' unitStr is free text. How it is matched is up to the service.
        ''' </summary>
        Public Function GetUnitID_HydrawData(ByVal unitStr As String) As Integer Implements IHyDrawCAD80032BitDataService.GetUnitID_HydrawData
            Return MyBase.Channel.GetUnitID_HydrawData(unitStr)
        End Function
        
        ''' <summary>
        ''' The Integer is whatever the service returns for UnitID. A caller passing it to
        ''' Math.Round with a Double must keep it within 0 to 15, or Math.Round throws
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Public Function GetUnitPrecision_HydrawData(ByVal UnitID As Integer) As Integer Implements IHyDrawCAD80032BitDataService.GetUnitPrecision_HydrawData
            Return MyBase.Channel.GetUnitPrecision_HydrawData(UnitID)
        End Function
        
        ''' <summary>
        ''' String in, String out. It is the text-keyed form of the ByID lookup below.
        ''' </summary>
        Public Function GetUnitInternalName_HydrawData(ByVal unitStr As String) As String Implements IHyDrawCAD80032BitDataService.GetUnitInternalName_HydrawData
            Return MyBase.Channel.GetUnitInternalName_HydrawData(unitStr)
        End Function
        
        ''' <summary>
        ''' Integer-keyed twin of GetUnitInternalName_HydrawData.
        ''' </summary>
        Public Function GetUnitInternalName_HydrawDataByID(ByVal unitid As Integer) As String Implements IHyDrawCAD80032BitDataService.GetUnitInternalName_HydrawDataByID
            Return MyBase.Channel.GetUnitInternalName_HydrawDataByID(unitid)
        End Function
        
        ''' <summary>
        ''' Returns a Double for a FromUnitID and ToUnitID pair. The two are adjacent Integers, so
        ''' reversing them compiles and sends the pair reversed.
        ''' </summary>
        Public Function GetUnitConversionFactor_HydrawData(ByVal FromUnitID As Integer, ByVal ToUnitID As Integer) As Double Implements IHyDrawCAD80032BitDataService.GetUnitConversionFactor_HydrawData
            Return MyBase.Channel.GetUnitConversionFactor_HydrawData(FromUnitID, ToUnitID)
        End Function
        
        ''' <summary>
        ''' A third parameterless unit type query, separate from GetCurrentDataUnitType and its
        ''' _SubSystem variant.
        ''' </summary>
        Public Function GetCurrentDataUnitType_HyDrawGen() As HyDrawSystem.Utilities.EnumUnitType Implements IHyDrawCAD80032BitDataService.GetCurrentDataUnitType_HyDrawGen
            Return MyBase.Channel.GetCurrentDataUnitType_HyDrawGen
        End Function
        
        ''' <summary>
        ''' Parameterless table fetch of units. For a large table, calling it once and reusing the
        ''' result avoids repeated round trips.
        ''' </summary>
        Public Function GetAllUnits_HydrawData() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetAllUnits_HydrawData
            Return MyBase.Channel.GetAllUnits_HydrawData
        End Function
        
        ''' <summary>
        ''' String to Integer for a unit category.
        ''' </summary>
        Public Function GetCategoryIDByInternalName_HydrawData(ByVal Internalname As String) As Integer Implements IHyDrawCAD80032BitDataService.GetCategoryIDByInternalName_HydrawData
            Return MyBase.Channel.GetCategoryIDByInternalName_HydrawData(Internalname)
        End Function
        
        ''' <summary>
        ''' Declared to return String though named as an ID. A caller needing an Integer must parse
        ''' it: Integer.Parse("12") yields 12, and a non-numeric reply throws FormatException.
        ''' </summary>
        Public Function GetDefaultUnitID_ByCategoryID(ByVal UnitCategoryID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String Implements IHyDrawCAD80032BitDataService.GetDefaultUnitID_ByCategoryID
            Return MyBase.Channel.GetDefaultUnitID_ByCategoryID(UnitCategoryID, UnitType)
        End Function
        
        ''' <summary>
        ''' Parameterless DataTable call on the same channel as the rest, so a communication failure
        ''' here faults the proxy like a failure anywhere else.
        ''' </summary>
        Public Function Test() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.Test
            Return MyBase.Channel.Test
        End Function
        
        ''' <summary>
        ''' Integer key in, String out, for a unit's category.
        ''' </summary>
        Public Function GetUnitCatInternalNameByUnitID_HydrawData(ByVal UnitID As Integer) As String Implements IHyDrawCAD80032BitDataService.GetUnitCatInternalNameByUnitID_HydrawData
            Return MyBase.Channel.GetUnitCatInternalNameByUnitID_HydrawData(UnitID)
        End Function
        
        ''' <summary>
        ''' String key in, table out. An empty table and Nothing are both possible replies.
        ''' </summary>
        Public Function GetConnectionTypeData(ByVal internalName As String) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetConnectionTypeData
            Return MyBase.Channel.GetConnectionTypeData(internalName)
        End Function
        
        ''' <summary>
        ''' Takes only UnitType. Nothing is cached, so switching units means a fresh call.
        ''' </summary>
        Public Function GetConnectionTypes(ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetConnectionTypes
            Return MyBase.Channel.GetConnectionTypes(UnitType)
        End Function
        
        ''' <summary>
        ''' Display name to internal name. Both are String, so passing the wrong kind compiles.
        ''' </summary>
        Public Function GetConnectionInternalName(ByVal displayName As String) As String Implements IHyDrawCAD80032BitDataService.GetConnectionInternalName
            Return MyBase.Channel.GetConnectionInternalName(displayName)
        End Function
        
        ''' <summary>
        ''' colorStr and lineType are text while lineWeight is a Double. Since internalName and
        ''' ConnectionName are also String, the first four arguments can be reordered without a
        ''' compile error.
        ''' </summary>
        Public Function UpdateConnectionLine(ByVal internalName As String, ByVal ConnectionName As String, ByVal colorStr As String, ByVal lineType As String, ByVal lineWeight As Double) As Boolean Implements IHyDrawCAD80032BitDataService.UpdateConnectionLine
            Return MyBase.Channel.UpdateConnectionLine(internalName, ConnectionName, colorStr, lineType, lineWeight)
        End Function
        
        ''' <summary>
        ''' Returns a PropertySpec array for a connection type name plus UnitType. Check it for
        ''' Nothing before indexing.
        ''' </summary>
        Public Function GetConnectionProperties(ByVal connectionTypeIntName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.PropertySpec() Implements IHyDrawCAD80032BitDataService.GetConnectionProperties
            Return MyBase.Channel.GetConnectionProperties(connectionTypeIntName, UnitType)
        End Function
        
        ''' <summary>
        ''' Design-property counterpart of GetConnectionProperties with an identical signature.
        ''' </summary>
        Public Function GetConnectionDesignProperties(ByVal connectionTypeIntName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.PropertySpec() Implements IHyDrawCAD80032BitDataService.GetConnectionDesignProperties
            Return MyBase.Channel.GetConnectionDesignProperties(connectionTypeIntName, UnitType)
        End Function
        
        ''' <summary>
        ''' Parameterless table fetch. Each call re-queries.
        ''' </summary>
        Public Function GetLineTypes() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetLineTypes
            Return MyBase.Channel.GetLineTypes
        End Function
        
        ''' <summary>
        ''' ID and pressure are adjacent Doubles, so swapping them compiles. LineType and Material
        ''' are adjacent Strings with the same risk.
        ''' </summary>
        Public Function SelectPipeOrTubeByPressureAndID(ByVal LineType As String, ByVal Material As String, ByVal ID As Double, ByVal pressure As Double, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.SelectPipeOrTubeByPressureAndID
            Return MyBase.Channel.SelectPipeOrTubeByPressureAndID(LineType, Material, ID, pressure, UnitType)
        End Function
        
        ''' <summary>
        ''' LineType is text. The reply table decides what the caller can offer next.
        ''' </summary>
        Public Function GetPipeOrTubeMaterials(ByVal LineType As String) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetPipeOrTubeMaterials
            Return MyBase.Channel.GetPipeOrTubeMaterials(LineType)
        End Function
        
        ''' <summary>
        ''' Parameterless table for the connection family. The port and unsuffixed variants are
        ''' separate operations.
        ''' </summary>
        Public Function GetConnectionDisplayProperties() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetConnectionDisplayProperties
            Return MyBase.Channel.GetConnectionDisplayProperties
        End Function
        
        ''' <summary>
        ''' Integer key in, display name out, for connection properties.
        ''' </summary>
        Public Function GetPropertyDisplayName_Connection_PropertyID(ByVal PropertyID As Integer) As String Implements IHyDrawCAD80032BitDataService.GetPropertyDisplayName_Connection_PropertyID
            Return MyBase.Channel.GetPropertyDisplayName_Connection_PropertyID(PropertyID)
        End Function
        
        ''' <summary>
        ''' String-keyed twin of GetPropertyDisplayName_Connection_PropertyID.
        ''' </summary>
        Public Function GetPropertyDisplayName_Connection_InternalName(ByVal InternalName As String) As String Implements IHyDrawCAD80032BitDataService.GetPropertyDisplayName_Connection_InternalName
            Return MyBase.Channel.GetPropertyDisplayName_Connection_InternalName(InternalName)
        End Function
        
        ''' <summary>
        ''' String to Integer. Its result matches the Integer parameter of
        ''' GetConnectionLinkedDisplayProperties.
        ''' </summary>
        Public Function GetConnectionTypeID(ByVal InternalName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetConnectionTypeID
            Return MyBase.Channel.GetConnectionTypeID(InternalName)
        End Function
        
        ''' <summary>
        ''' Integer key in, internal name out.
        ''' </summary>
        Public Function GetPropertyInternalName_Connection(ByVal PropertyID As Integer) As String Implements IHyDrawCAD80032BitDataService.GetPropertyInternalName_Connection
            Return MyBase.Channel.GetPropertyInternalName_Connection(PropertyID)
        End Function
        
        ''' <summary>
        ''' Connection twin of GetDisplayPropertyIDByInternalName with the same signature.
        ''' </summary>
        Public Function GetDisplayPropertyIDByInternalName_Connection(ByVal InternalName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetDisplayPropertyIDByInternalName_Connection
            Return MyBase.Channel.GetDisplayPropertyIDByInternalName_Connection(InternalName)
        End Function
        
        ''' <summary>
        ''' Integer key in, design-property display name out.
        ''' </summary>
        Public Function GetDesignPropertyDisplayName_Connection(ByVal PropertyID As Integer) As String Implements IHyDrawCAD80032BitDataService.GetDesignPropertyDisplayName_Connection
            Return MyBase.Channel.GetDesignPropertyDisplayName_Connection(PropertyID)
        End Function
        
        ''' <summary>
        ''' Display name to internal name for connection design properties.
        ''' </summary>
        Public Function GetDesignPropertyInternalName_Connection_DisplayName(ByVal DisplayName As String) As String Implements IHyDrawCAD80032BitDataService.GetDesignPropertyInternalName_Connection_DisplayName
            Return MyBase.Channel.GetDesignPropertyInternalName_Connection_DisplayName(DisplayName)
        End Function
        
        ''' <summary>
        ''' Integer-keyed twin of the display-name lookup above.
        ''' </summary>
        Public Function GetDesignPropertyInternalName_Connection_PropID(ByVal PropertyID As Integer) As String Implements IHyDrawCAD80032BitDataService.GetDesignPropertyInternalName_Connection_PropID
            Return MyBase.Channel.GetDesignPropertyInternalName_Connection_PropID(PropertyID)
        End Function
        
        ''' <summary>
        ''' As the first call on a new proxy it also opens the channel, like any operation would, so
        ''' connection errors can surface here.
        ''' </summary>
        Public Function GetInstanceInfo() As String Implements IHyDrawCAD80032BitDataService.GetInstanceInfo
            Return MyBase.Channel.GetInstanceInfo
        End Function
        
        ''' <summary>
        ''' A Sub whose only input is DataPath. The proxy does not remember the call, so pairing it
        ''' with CloseConnection_ComponentData is up to the caller, and ClientBase.Close does not
        ''' invoke it.
        ''' </summary>
        Public Sub OpenConnection_ComponentData(ByVal DataPath As String) Implements IHyDrawCAD80032BitDataService.OpenConnection_ComponentData
            MyBase.Channel.OpenConnection_ComponentData(DataPath)
        End Sub
        
        ''' <summary>
        ''' A service operation, distinct from ClientBase.Close. It travels over the channel like
        ''' any other call, and the WCF channel itself is not closed by it.
        ''' </summary>
        Public Sub CloseConnection_ComponentData() Implements IHyDrawCAD80032BitDataService.CloseConnection_ComponentData
            MyBase.Channel.CloseConnection_ComponentData
        End Sub
        
        ''' <summary>
        ''' Same Sub shape as OpenConnection_ComponentData. Failures arrive only as exceptions,
        ''' since nothing is returned.
        ''' </summary>
        Public Sub OpenConnection_HyDrawGenData(ByVal DataPath As String) Implements IHyDrawCAD80032BitDataService.OpenConnection_HyDrawGenData
            MyBase.Channel.OpenConnection_HyDrawGenData(DataPath)
        End Sub
        
        ''' <summary>
        ''' Counterpart call for the HyDrawGen family. Closing or aborting the proxy does not send
        ''' it.
        ''' </summary>
        Public Sub CloseConnection_HyDrawGenData() Implements IHyDrawCAD80032BitDataService.CloseConnection_HyDrawGenData
            MyBase.Channel.CloseConnection_HyDrawGenData
        End Sub
        
        ''' <summary>
        ''' DataPath is forwarded unchanged. The proxy keeps no record of which connections were
        ''' opened.
        ''' </summary>
        Public Sub OpenConnection_ConnectionLineData(ByVal DataPath As String) Implements IHyDrawCAD80032BitDataService.OpenConnection_ConnectionLineData
            MyBase.Channel.OpenConnection_ConnectionLineData(DataPath)
        End Sub
        
        ''' <summary>
        ''' Sent only when called explicitly. Disposing the proxy does not issue it.
        ''' </summary>
        Public Sub CloseConnection_ConnectionLineData() Implements IHyDrawCAD80032BitDataService.CloseConnection_ConnectionLineData
            MyBase.Channel.CloseConnection_ConnectionLineData
        End Sub
        
        ''' <summary>
        ''' Same Sub shape as the other OpenConnection_ members, with the path as text.
        ''' </summary>
        Public Sub OpenConnection_GeometryData(ByVal DataPath As String) Implements IHyDrawCAD80032BitDataService.OpenConnection_GeometryData
            MyBase.Channel.OpenConnection_GeometryData(DataPath)
        End Sub
        
        ''' <summary>
        ''' Geometry-family counterpart. Like the other Close calls here, it returns nothing to
        ''' check.
        ''' </summary>
        Public Sub CloseConnection_GeometryData() Implements IHyDrawCAD80032BitDataService.CloseConnection_GeometryData
            MyBase.Channel.CloseConnection_GeometryData
        End Sub
        
        ''' <summary>
        ''' Takes two path strings, libraryDataPath and DataPath. Both are String, so swapping them
        ''' compiles.
        ''' </summary>
        Public Sub OpenConnection_LibrariesData(ByVal libraryDataPath As String, ByVal DataPath As String) Implements IHyDrawCAD80032BitDataService.OpenConnection_LibrariesData
            MyBase.Channel.OpenConnection_LibrariesData(libraryDataPath, DataPath)
        End Sub
        
        ''' <summary>
        ''' No arguments and no result, so success is silent.
        ''' </summary>
        Public Sub CloseConnection_LibrariesData() Implements IHyDrawCAD80032BitDataService.CloseConnection_LibrariesData
            MyBase.Channel.CloseConnection_LibrariesData
        End Sub
        
        ''' <summary>
        ''' SubSytemData and DataPath are adjacent Strings, so order is not checked by the compiler.
        ''' </summary>
        Public Sub OpenConnection_SubSystemsData(ByVal SubSytemData As String, ByVal DataPath As String) Implements IHyDrawCAD80032BitDataService.OpenConnection_SubSystemsData
            MyBase.Channel.OpenConnection_SubSystemsData(SubSytemData, DataPath)
        End Sub
        
        ''' <summary>
        ''' Subsystem-family counterpart. It is not tied to the proxy's own lifetime.
        ''' </summary>
        Public Sub CloseConnection_SubSystemsData() Implements IHyDrawCAD80032BitDataService.CloseConnection_SubSystemsData
            MyBase.Channel.CloseConnection_SubSystemsData
        End Sub
        
        ''' <summary>
        ''' Single path argument, forwarded unchanged.
        ''' </summary>
        Public Sub OpenConnection_ExternalPortData(ByVal DataPath As String) Implements IHyDrawCAD80032BitDataService.OpenConnection_ExternalPortData
            MyBase.Channel.OpenConnection_ExternalPortData(DataPath)
        End Sub
        
        ''' <summary>
        ''' Port-family counterpart with no result.
        ''' </summary>
        Public Sub CloseConnection_ExternalPortData() Implements IHyDrawCAD80032BitDataService.CloseConnection_ExternalPortData
            MyBase.Channel.CloseConnection_ExternalPortData
        End Sub
        
        ''' <summary>
        ''' ERPPath is forwarded as text. ReadExcel below takes the path again rather than relying
        ''' on this call.
        ''' </summary>
        Public Sub OpenConnection_ERPInterface(ByVal ERPPath As String) Implements IHyDrawCAD80032BitDataService.OpenConnection_ERPInterface
            MyBase.Channel.OpenConnection_ERPInterface(ERPPath)
        End Sub
        
        ''' <summary>
        ''' OSqlString is forwarded as query text together with ERPPath. The proxy builds no query
        ''' and checks nothing in the text.
        ''' </summary>
        Public Function ReadExcel(ByVal OSqlString As String, ByVal ERPPath As String) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.ReadExcel
            Return MyBase.Channel.ReadExcel(OSqlString, ERPPath)
        End Function
        
        ''' <summary>
        ''' ERP counterpart of the open call above, returning nothing.
        ''' </summary>
        Public Sub CloseConnection_ERPInterface() Implements IHyDrawCAD80032BitDataService.CloseConnection_ERPInterface
            MyBase.Channel.CloseConnection_ERPInterface
        End Sub
        
        ''' <summary>
        ''' compTypeId is an Integer here. ModelsWithSymbols is the fifth argument.
        ''' </summary>
        Public Function GetModelList(ByVal ApplicationID As Integer, ByVal compTypeId As Integer, ByVal manufacturer As String, ByVal modelCode As String, ByVal ModelsWithSymbols As Boolean) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetModelList
            Return MyBase.Channel.GetModelList(ApplicationID, compTypeId, manufacturer, modelCode, ModelsWithSymbols)
        End Function
        
        ''' <summary>
        ''' compTypeId is a String here but an Integer in GetModelList and GetModelData, so the same
        ''' key needs converting between these neighbouring calls.
        ''' </summary>
        Public Function GetComponentData(ByVal ApplicationID As Integer, ByVal compTypeId As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetComponentData
            Return MyBase.Channel.GetComponentData(ApplicationID, compTypeId, manufacturer, modelCode, UnitType)
        End Function
        
        ''' <summary>
        ''' Integer component type key, a model code and UnitType in one request.
        ''' </summary>
        Public Function GetModelData(ByVal compTypeId As Integer, ByVal modelCode As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetModelData
            Return MyBase.Channel.GetModelData(compTypeId, modelCode, UnitType)
        End Function
        
        ''' <summary>
        ''' Integer application key in, table out.
        ''' </summary>
        Public Function GetComponentTypesWithSymbol(ByVal applicationID As Integer) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetComponentTypesWithSymbol
            Return MyBase.Channel.GetComponentTypesWithSymbol(applicationID)
        End Function
        
        ''' <summary>
        ''' Same Integer-keyed shape as GetComponentTypesWithSymbol but a separate operation.
        ''' </summary>
        Public Function GetComponentTypeAcce(ByVal appID As Integer) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetComponentTypeAcce
            Return MyBase.Channel.GetComponentTypeAcce(appID)
        End Function
        
        ''' <summary>
        ''' Parameterless. GetManufacturers and GetManufacturers_SubSystemsData have the same shape.
        ''' </summary>
        Public Function GetManufacturersWithComponentData() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetManufacturersWithComponentData
            Return MyBase.Channel.GetManufacturersWithComponentData
        End Function
        
        ''' <summary>
        ''' Parameterless manufacturer table. Each call re-queries.
        ''' </summary>
        Public Function GetManufacturers() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetManufacturers
            Return MyBase.Channel.GetManufacturers
        End Function
        
        ''' <summary>
        ''' Unsuffixed member of the GetModelPropertyValues family. The _SubSystem and _SubSystems
        ''' variants take the same String.
        ''' </summary>
        Public Function GetModelPropertyValues(ByVal PropInternalName As String) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetModelPropertyValues
            Return MyBase.Channel.GetModelPropertyValues(PropInternalName)
        End Function
        
        ''' <summary>
        ''' comTypeId is text here, so an Integer key from GetCompTypeIDFromCompType must be
        ''' converted first.
        ''' </summary>
        Public Function GetCompCustProperty(ByVal comTypeId As String) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetCompCustProperty
            Return MyBase.Channel.GetCompCustProperty(comTypeId)
        End Function
        
        ''' <summary>
        ''' ComponentType goes as a String while PropertyID and ApplicationID are Integers.
        ''' IsDisplayPropertyLinkedToComponentType takes an Integer comptypeID instead.
        ''' </summary>
        Public Function IsPropertyLinkedToComponentType(ByVal ComponentType As String, ByVal PropertyID As Integer, ByVal ApplicationID As Integer) As Boolean Implements IHyDrawCAD80032BitDataService.IsPropertyLinkedToComponentType
            Return MyBase.Channel.IsPropertyLinkedToComponentType(ComponentType, PropertyID, ApplicationID)
        End Function
        
        ''' <summary>
        ''' Parameterless table of properties, not filtered by the proxy.
        ''' </summary>
        Public Function GetProperties() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetProperties
            Return MyBase.Channel.GetProperties
        End Function
        
        ''' <summary>
        ''' Design-property counterpart of GetProperties with the same parameterless shape.
        ''' </summary>
        Public Function GetDesignProperties() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetDesignProperties
            Return MyBase.Channel.GetDesignProperties
        End Function
        
        ''' <summary>
        ''' Integer model key. It differs from GetLinkDataByModelCodeID_CAD's Short key.
        ''' </summary>
        Public Function GetLinkAccessoryData(ByVal modelCodeID As Integer) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetLinkAccessoryData
            Return MyBase.Channel.GetLinkAccessoryData(modelCodeID)
        End Function
        
        ''' <summary>
        ''' Integer model key, as in GetLinkAccessoryData.
        ''' </summary>
        Public Function GetLinkDocs(ByVal modelCodeID As Integer) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetLinkDocs
            Return MyBase.Channel.GetLinkDocs(modelCodeID)
        End Function
        
        ''' <summary>
        ''' Parameterless table fetch, re-queried on every call.
        ''' </summary>
        Public Function GetComponentCategories() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetComponentCategories
            Return MyBase.Channel.GetComponentCategories
        End Function
        
        ''' <summary>
        ''' baseModel is text. Matching rules belong to the service.
        ''' </summary>
        Public Function GetSymbolNamesFromBaseModel(ByVal baseModel As String) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetSymbolNamesFromBaseModel
            Return MyBase.Channel.GetSymbolNamesFromBaseModel(baseModel)
        End Function
        
        ''' <summary>
        ''' Model-code twin of GetSymbolNamesFromBaseModel. Both take a String, so the wrong one
        ''' compiles.
        ''' </summary>
        Public Function GetSymbolNamesFromModelCode(ByVal ModelCode As String) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetSymbolNamesFromModelCode
            Return MyBase.Channel.GetSymbolNamesFromModelCode(ModelCode)
        End Function
        
        ''' <summary>
        ''' Integer model key in, table out.
        ''' </summary>
        Public Function GetPermanentProperty_modelCodeID(ByVal modelCodeID As Integer) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetPermanentProperty_modelCodeID
            Return MyBase.Channel.GetPermanentProperty_modelCodeID(modelCodeID)
        End Function
        
        ''' <summary>
        ''' CompType is text and ApplicationID an Integer, both sent together.
        ''' </summary>
        Public Function GetPermanentProperty_CompType_ApplicationID(ByVal CompType As String, ByVal ApplicationID As Integer) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetPermanentProperty_CompType_ApplicationID
            Return MyBase.Channel.GetPermanentProperty_CompType_ApplicationID(CompType, ApplicationID)
        End Function
        
        ''' <summary>
        ''' compTypeId is a String here. libraryID and UnitType follow the three text keys.
        ''' </summary>
        Public Function GetLinkedCompData_CompTypeID_Manufacturer(ByVal compTypeId As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetLinkedCompData_CompTypeID_Manufacturer
            Return MyBase.Channel.GetLinkedCompData_CompTypeID_Manufacturer(compTypeId, manufacturer, modelCode, symbolName, libraryID, UnitType)
        End Function
        
        ''' <summary>
        ''' The one method in this class that sends a String array of manufacturers. An empty array
        ''' and Nothing are both forwarded unchanged, and what each means is decided remotely.
        ''' </summary>
        Public Function GetLinkedCompData_CompTypeID_ManufacturerS(ByVal compTypeId As String, ByVal manufacturers() As String, ByVal modelCode As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal Param1Cond As String, ByVal Param2Cond As String, ByVal Param3Cond As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetLinkedCompData_CompTypeID_ManufacturerS
            Return MyBase.Channel.GetLinkedCompData_CompTypeID_ManufacturerS(compTypeId, manufacturers, modelCode, symbolName, libraryID, param1, param1value1, param1value2, param2, param2value1, param2value2, param3, param3value1, param3value2, Param1Cond, Param2Cond, Param3Cond, UnitType)
        End Function
        
        ''' <summary>
        ''' Same eighteen-argument layout as GetLinkedCompDataByPartNumber, with modelCode in place
        ''' of PartNumber.
        ''' </summary>
        Public Function GetLinkedCompData_Params(ByVal compTypeId As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal Param1Cond As String, ByVal Param2Cond As String, ByVal Param3Cond As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetLinkedCompData_Params
            Return MyBase.Channel.GetLinkedCompData_Params(compTypeId, manufacturer, modelCode, symbolName, libraryID, param1, param1value1, param1value2, param2, param2value1, param2value2, param3, param3value1, param3value2, Param1Cond, Param2Cond, Param3Cond, UnitType)
        End Function
        
        ''' <summary>
        ''' Returns a String array, not a single path. Check its Length before indexing, since the
        ''' reply decides how many entries there are.
        ''' </summary>
        Public Function GetDocPath(ByVal documentID As Integer) As String() Implements IHyDrawCAD80032BitDataService.GetDocPath
            Return MyBase.Channel.GetDocPath(documentID)
        End Function
        
        ''' <summary>
        ''' Same signature as GetComponentDesignPropertiesInsertSymbol but a separate operation.
        ''' </summary>
        Public Function GetComponentDesignProperties(ByVal componentType As String, ByVal applicationType As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.PropertySpec() Implements IHyDrawCAD80032BitDataService.GetComponentDesignProperties
            Return MyBase.Channel.GetComponentDesignProperties(componentType, applicationType, UnitType)
        End Function
        
        ''' <summary>
        ''' CompleteModelcode comes first and UnitType second. The array can be Nothing or empty.
        ''' </summary>
        Public Function GetModelProperties(ByVal CompleteModelcode As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As HyDrawSystem.PropertySpec() Implements IHyDrawCAD80032BitDataService.GetModelProperties
            Return MyBase.Channel.GetModelProperties(CompleteModelcode, UnitType)
        End Function
        
        ''' <summary>
        ''' modelcode comes last here, after UnitType, while GetModelProperties puts the model code
        ''' first. Check positions when moving a call between them.
        ''' </summary>
        Public Function GetPropertiesInsertSymbol(ByVal componentType As String, ByVal applicationType As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal modelcode As String) As HyDrawSystem.PropertySpec() Implements IHyDrawCAD80032BitDataService.GetPropertiesInsertSymbol
            Return MyBase.Channel.GetPropertiesInsertSymbol(componentType, applicationType, UnitType, modelcode)
        End Function
        
        ''' <summary>
        ''' Unit text for a model property. GetDesignPropertyUnits has the identical signature.
        ''' </summary>
        Public Function GetPropertyUnits(ByVal InternalName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String Implements IHyDrawCAD80032BitDataService.GetPropertyUnits
            Return MyBase.Channel.GetPropertyUnits(InternalName, UnitType)
        End Function
        
        ''' <summary>
        ''' Design-property counterpart of GetPropertyUnits.
        ''' </summary>
        Public Function GetDesignPropertyUnits(ByVal InternalName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String Implements IHyDrawCAD80032BitDataService.GetDesignPropertyUnits
            Return MyBase.Channel.GetDesignPropertyUnits(InternalName, UnitType)
        End Function
        
        ''' <summary>
        ''' One round trip per name. The answer is the service's Boolean.
        ''' </summary>
        Public Function IsPropertyCurencyType(ByVal InternalName As String) As Boolean Implements IHyDrawCAD80032BitDataService.IsPropertyCurencyType
            Return MyBase.Channel.IsPropertyCurencyType(InternalName)
        End Function
        
        ''' <summary>
        ''' Name-keyed form. The _PropID variant takes the Integer key.
        ''' </summary>
        Public Function IsNumericProperty_InternalName(ByVal InternalName As String) As Boolean Implements IHyDrawCAD80032BitDataService.IsNumericProperty_InternalName
            Return MyBase.Channel.IsNumericProperty_InternalName(InternalName)
        End Function
        
        ''' <summary>
        ''' Integer-keyed twin of IsNumericProperty_InternalName.
        ''' </summary>
        Public Function IsNumericProperty_PropID(ByVal PropID As Integer) As Boolean Implements IHyDrawCAD80032BitDataService.IsNumericProperty_PropID
            Return MyBase.Channel.IsNumericProperty_PropID(PropID)
        End Function
        
        ''' <summary>
        ''' strMsg is ByRef, so the reply can hand back message text alongside the Boolean. A caller
        ''' that passes a literal or an expression loses that text.
        ''' </summary>
        Public Function UpdateComponentData(ByVal oCompData() As HyDrawSystem.PropertySpec, ByVal IDModelCode As Integer, ByRef strMsg As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As Boolean Implements IHyDrawCAD80032BitDataService.UpdateComponentData
            Return MyBase.Channel.UpdateComponentData(oCompData, IDModelCode, strMsg, UnitType)
        End Function
        
        ''' <summary>
        ''' A Sub, so success is silent and failure arrives only as an exception, unlike
        ''' DeleteModelCodeSymbolLink_SymbolName, which returns a Boolean.
        ''' </summary>
        Public Sub LinkComponentToSymbol(ByVal symbolname As String, ByVal modelCodeID As Integer, ByVal LibraryID As Integer) Implements IHyDrawCAD80032BitDataService.LinkComponentToSymbol
            MyBase.Channel.LinkComponentToSymbol(symbolname, modelCodeID, LibraryID)
        End Sub
        
        ''' <summary>
        ''' The array is ByVal, so no changed data comes back. compTypeID and ApplicationID are
        ''' adjacent Integers, and swapping them compiles.
        ''' </summary>
        Public Function InsertCompData(ByVal oCompData() As HyDrawSystem.PropertySpec, ByVal compTypeID As Integer, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As Boolean Implements IHyDrawCAD80032BitDataService.InsertCompData
            Return MyBase.Channel.InsertCompData(oCompData, compTypeID, ApplicationID, UnitType)
        End Function
        
        ''' <summary>
        ''' A Sub taking the accessory array ByVal, so neither a status nor changed data comes back.
        ''' ComponentType and Application are sent as Strings.
        ''' </summary>
        Public Sub SaveAccessory(ByVal oAccesryPropArray() As HyDrawSystem.PropertySpec, ByVal ComponentType As String, ByVal Application As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) Implements IHyDrawCAD80032BitDataService.SaveAccessory
            MyBase.Channel.SaveAccessory(oAccesryPropArray, ComponentType, Application, UnitType)
        End Sub
        
        ''' <summary>
        ''' Same seventeen-argument layout as GetModelsLinkedByPartNumber, with BaseModel in the
        ''' third slot.
        ''' </summary>
        Public Function GetModelsLinkedByModelFamily(ByVal ComponentTypeId As Integer, ByVal manufacturer As String, ByVal BaseModel As String, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal PropCond1 As String, ByVal PropCond2 As String, ByVal PropCond3 As String) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetModelsLinkedByModelFamily
            Return MyBase.Channel.GetModelsLinkedByModelFamily(ComponentTypeId, manufacturer, BaseModel, param1, param1value1, param1value2, param2, param2value1, param2value2, param3, param3value1, param3value2, ApplicationID, UnitType, PropCond1, PropCond2, PropCond3)
        End Function
        
        ''' <summary>
        ''' Eighteen arguments, with SearchBy between the third filter group and ApplicationID. It
        ''' must go in that slot and not after the PropCond strings, where a String would also
        ''' compile.
        ''' </summary>
        Public Function GetSearchDataBaseModel(ByVal ComponentTypeId As Integer, ByVal manufacturer As String, ByVal modelCode As String, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal SearchBy As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType, ByVal PropCond1 As String, ByVal PropCond2 As String, ByVal PropCond3 As String) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetSearchDataBaseModel
            Return MyBase.Channel.GetSearchDataBaseModel(ComponentTypeId, manufacturer, modelCode, param1, param1value1, param1value2, param2, param2value1, param2value2, param3, param3value1, param3value2, SearchBy, ApplicationID, UnitType, PropCond1, PropCond2, PropCond3)
        End Function
        
        ''' <summary>
        ''' Integer key in, code text out.
        ''' </summary>
        Public Function GetComponentCode(ByVal ComponentTypeID As Integer) As String Implements IHyDrawCAD80032BitDataService.GetComponentCode
            Return MyBase.Channel.GetComponentCode(ComponentTypeID)
        End Function
        
        ''' <summary>
        ''' Integer key in, type name out. GetCompTypeIDFromCompType is the reverse, but it also
        ''' needs ApplicationID.
        ''' </summary>
        Public Function GetCompTypeFromCompTypeID(ByVal compID As Integer) As String Implements IHyDrawCAD80032BitDataService.GetCompTypeFromCompTypeID
            Return MyBase.Channel.GetCompTypeFromCompTypeID(compID)
        End Function
        
        ''' <summary>
        ''' modelCodeID is a String here, while getModelCodeIDbyModelCode returns an Integer.
        ''' Convert before passing, for example 15 as "15".
        ''' </summary>
        Public Function GetCompTypeIdByModelCodeID(ByVal modelCodeID As String) As Integer Implements IHyDrawCAD80032BitDataService.GetCompTypeIdByModelCodeID
            Return MyBase.Channel.GetCompTypeIdByModelCodeID(modelCodeID)
        End Function
        
        ''' <summary>
        ''' Internal name plus UnitType. The _InternalName_CompData variant omits the unit.
        ''' </summary>
        Public Function GetPropertyDisplayname_InternalNameUnitType_CompData(ByVal internalName As String, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String Implements IHyDrawCAD80032BitDataService.GetPropertyDisplayname_InternalNameUnitType_CompData
            Return MyBase.Channel.GetPropertyDisplayname_InternalNameUnitType_CompData(internalName, UnitType)
        End Function
        
        ''' <summary>
        ''' Unit-free twin of the lookup above.
        ''' </summary>
        Public Function GetPropertyDisplayname_InternalName_CompData(ByVal internalName As String) As String Implements IHyDrawCAD80032BitDataService.GetPropertyDisplayname_InternalName_CompData
            Return MyBase.Channel.GetPropertyDisplayname_InternalName_CompData(internalName)
        End Function
        
        ''' <summary>
        ''' Integer-keyed form of the component display-name lookup, with UnitType.
        ''' </summary>
        Public Function GetPropertyDisplayname_propertyID_CompData(ByVal propertyID As Integer, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String Implements IHyDrawCAD80032BitDataService.GetPropertyDisplayname_propertyID_CompData
            Return MyBase.Channel.GetPropertyDisplayname_propertyID_CompData(propertyID, UnitType)
        End Function
        
        ''' <summary>
        ''' Integer key in, internal name out.
        ''' </summary>
        Public Function GetPropertyInternalName(ByVal PropertyID As Integer) As String Implements IHyDrawCAD80032BitDataService.GetPropertyInternalName
            Return MyBase.Channel.GetPropertyInternalName(PropertyID)
        End Function
        
        ''' <summary>
        ''' Text result for one design property. Its deviation is fetched by a separate call.
        ''' </summary>
        Public Function GetDesignPropSearchOperator(ByVal DesignPropInternalName As String) As String Implements IHyDrawCAD80032BitDataService.GetDesignPropSearchOperator
            Return MyBase.Channel.GetDesignPropSearchOperator(DesignPropInternalName)
        End Function
        
        ''' <summary>
        ''' Returns a Double for one design property, fetched separately from
        ''' GetDesignPropSearchOperator, so reading both costs two round trips.
        ''' </summary>
        Public Function GetDesignPropSearchDeviation(ByVal DesignPropInternalName As String) As Double Implements IHyDrawCAD80032BitDataService.GetDesignPropSearchDeviation
            Return MyBase.Channel.GetDesignPropSearchDeviation(DesignPropInternalName)
        End Function
        
        ''' <summary>
        ''' Integer result. The service decides any not-found value.
        ''' </summary>
        Public Function GetDesignPropLinkedModelPropertyID(ByVal DesignPropInternalName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetDesignPropLinkedModelPropertyID
            Return MyBase.Channel.GetDesignPropLinkedModelPropertyID(DesignPropInternalName)
        End Function
        
        ''' <summary>
        ''' Display name to Integer key.
        ''' </summary>
        Public Function GetPropertyID(ByVal displayName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetPropertyID
            Return MyBase.Channel.GetPropertyID(displayName)
        End Function
        
        ''' <summary>
        ''' The same compType text can yield different keys for different ApplicationID values,
        ''' since both go into the lookup.
        ''' </summary>
        Public Function GetCompTypeIDFromCompType(ByVal compType As String, ByVal ApplicationID As Integer) As Integer Implements IHyDrawCAD80032BitDataService.GetCompTypeIDFromCompType
            Return MyBase.Channel.GetCompTypeIDFromCompType(compType, ApplicationID)
        End Function
        
        ''' <summary>
        ''' String model code to Integer key. GetCompTypeIdByModelCodeID wants that key as text.
        ''' </summary>
        Public Function getModelCodeIDbyModelCode(ByVal modelCode As String) As Integer Implements IHyDrawCAD80032BitDataService.getModelCodeIDbyModelCode
            Return MyBase.Channel.getModelCodeIDbyModelCode(modelCode)
        End Function
        
        ''' <summary>
        ''' Unsuffixed data type lookup. Several suffixed variants share this signature.
        ''' </summary>
        Public Function GetPropertyDataTypeID(ByVal InternalName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetPropertyDataTypeID
            Return MyBase.Channel.GetPropertyDataTypeID(InternalName)
        End Function
        
        ''' <summary>
        ''' Integer model key. The _SymbolName variant identifies the link from the symbol side.
        ''' </summary>
        Public Function DeleteModelCodeSymbolLink_modelCodeID(ByVal modelCodeID As Integer) As Boolean Implements IHyDrawCAD80032BitDataService.DeleteModelCodeSymbolLink_modelCodeID
            Return MyBase.Channel.DeleteModelCodeSymbolLink_modelCodeID(modelCodeID)
        End Function
        
        ''' <summary>
        ''' Needs LibraryID as well as the symbol name. LinkComponentToSymbol takes the same pair
        ''' plus a model key.
        ''' </summary>
        Public Function DeleteModelCodeSymbolLink_SymbolName(ByVal SymbolName As String, ByVal LibraryID As Integer) As Boolean Implements IHyDrawCAD80032BitDataService.DeleteModelCodeSymbolLink_SymbolName
            Return MyBase.Channel.DeleteModelCodeSymbolLink_SymbolName(SymbolName, LibraryID)
        End Function
        
        ''' <summary>
        ''' Parameterless, unsuffixed display property table.
        ''' </summary>
        Public Function GetDisplayProperties() As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetDisplayProperties
            Return MyBase.Channel.GetDisplayProperties
        End Function
        
        ''' <summary>
        ''' Two adjacent Integer keys. Swapping compTypeID and propertyID compiles.
        ''' </summary>
        Public Function DeleteDisplayPropertyCompTypelink(ByVal compTypeID As Integer, ByVal propertyID As Integer) As Boolean Implements IHyDrawCAD80032BitDataService.DeleteDisplayPropertyCompTypelink
            Return MyBase.Channel.DeleteDisplayPropertyCompTypelink(compTypeID, propertyID)
        End Function
        
        ''' <summary>
        ''' Identifies the display property by DisplayName text, while the _displayPropID variant
        ''' takes its Integer key. Argument order differs too: the component key is first here and
        ''' second there.
        ''' </summary>
        Public Function LinkDisplayPropertyToComponent_comTypeId(ByVal comTypeId As Integer, ByVal DisplayName As String, ByVal isVisible As Boolean) As Boolean Implements IHyDrawCAD80032BitDataService.LinkDisplayPropertyToComponent_comTypeId
            Return MyBase.Channel.LinkDisplayPropertyToComponent_comTypeId(comTypeId, DisplayName, isVisible)
        End Function
        
        ''' <summary>
        ''' displayPropID first, ComponentTypeID second, then the visibility flag.
        ''' </summary>
        Public Function LinkDisplayPropertyToComponent_displayPropID(ByVal displayPropID As Integer, ByVal ComponentTypeID As Integer, ByVal isVisible As Boolean) As Boolean Implements IHyDrawCAD80032BitDataService.LinkDisplayPropertyToComponent_displayPropID
            Return MyBase.Channel.LinkDisplayPropertyToComponent_displayPropID(displayPropID, ComponentTypeID, isVisible)
        End Function
        
        ''' <summary>
        ''' Integer component type key in, table out.
        ''' </summary>
        Public Function GetComponentDisplayProperties(ByVal comTypeId As Integer) As System.Data.DataTable Implements IHyDrawCAD80032BitDataService.GetComponentDisplayProperties
            Return MyBase.Channel.GetComponentDisplayProperties(comTypeId)
        End Function
        
        ''' <summary>
        ''' Display name to Integer key.
        ''' </summary>
        Public Function GetDisplayPropertyID(ByVal displayName As String) As Integer Implements IHyDrawCAD80032BitDataService.GetDisplayPropertyID
            Return MyBase.Channel.GetDisplayPropertyID(displayName)
        End Function
        
        ''' <summary>
        ''' Display name to internal name. Both are String.
        ''' </summary>
        Public Function GetDisplayPropertyInternalName(ByVal displayName As String) As String Implements IHyDrawCAD80032BitDataService.GetDisplayPropertyInternalName
            Return MyBase.Channel.GetDisplayPropertyInternalName(displayName)
        End Function
        
        ''' <summary>
        ''' Internal name to display name, the reverse of the lookup above.
        ''' </summary>
        Public Function GetDisplayPropertyDisplayName(ByVal InternalName As String) As String Implements IHyDrawCAD80032BitDataService.GetDisplayPropertyDisplayName
            Return MyBase.Channel.GetDisplayPropertyDisplayName(InternalName)
        End Function
        
        ''' <summary>
        ''' Integer key in, design-property display name out.
        ''' </summary>
        Public Function GetDesignPropertyDisplayName(ByVal PropID As Integer) As String Implements IHyDrawCAD80032BitDataService.GetDesignPropertyDisplayName
            Return MyBase.Channel.GetDesignPropertyDisplayName(PropID)
        End Function
        
        ''' <summary>
        ''' Display name to internal name for design properties.
        ''' </summary>
        Public Function GetDesignPropertyInternalName_displayName(ByVal displayName As String) As String Implements IHyDrawCAD80032BitDataService.GetDesignPropertyInternalName_displayName
            Return MyBase.Channel.GetDesignPropertyInternalName_displayName(displayName)
        End Function
        
        ''' <summary>
        ''' Integer-keyed twin of the display-name lookup above.
        ''' </summary>
        Public Function GetDesignPropertyInternalName_PropID(ByVal PropID As Integer) As String Implements IHyDrawCAD80032BitDataService.GetDesignPropertyInternalName_PropID
            Return MyBase.Channel.GetDesignPropertyInternalName_PropID(PropID)
        End Function
        
        ''' <summary>
        ''' Same three arguments, in the same order, as
        ''' LinkDisplayPropertyToComponent_displayPropID, but returns Object instead of Boolean, so
        ''' test the result's type before using it.
        ''' </summary>
        Public Function AddComponentDisplayProperty(ByVal displayPropID As Integer, ByVal ComponentTypeID As Integer, ByVal isVisible As Boolean) As Object Implements IHyDrawCAD80032BitDataService.AddComponentDisplayProperty
            Return MyBase.Channel.AddComponentDisplayProperty(displayPropID, ComponentTypeID, isVisible)
        End Function
        
        ''' <summary>
        ''' Argument list identical to UpdateDisplayPropertyInfo, and it also returns Object. The
        ''' proxy routes add and update to different operations, so choosing the method decides the
        ''' action.
        ''' </summary>
        Public Function AddDisplayPropertyInfo(ByVal displayPropID As Integer, ByVal PropertyID As Integer, ByVal isDesignProp As Boolean, ByVal Prefix As String, ByVal Suffix As String, ByVal ShowUnit As Boolean, ByVal PropIndex As Integer) As Object Implements IHyDrawCAD80032BitDataService.AddDisplayPropertyInfo
            Return MyBase.Channel.AddDisplayPropertyInfo(displayPropID, PropertyID, isDesignProp, Prefix, Suffix, ShowUnit, PropIndex)
        End Function
        
        ''' <summary>
        ''' Name and IntName are both String, so swapping them compiles. Returns Object like the
        ''' other display-property add methods.
        ''' </summary>
        Public Function AddDisplayProperty(ByVal Name As String, ByVal IntName As String) As Object Implements IHyDrawCAD80032BitDataService.AddDisplayProperty
            Return MyBase.Channel.AddDisplayProperty(Name, IntName)
        End Function
    End Class
End Namespace
