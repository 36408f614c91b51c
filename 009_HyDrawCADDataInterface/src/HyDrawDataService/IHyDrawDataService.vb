' Declares the service contract the client uses to query a remote component and symbol catalogue.
' Every member is a synchronous request-reply operation. Its Action string routes the SOAP request
' to the matching server method, and its ReplyAction labels the response. Most queries return a
' System.Data.DataTable; the others return strings, dates, Booleans, integers, or arrays of
' VisioFilesData, ImageData, String or Object, and ByRef parameters carry extra results back in
' the reply message. Many operations come in families where a later variant adds a serial number,
' an IsMyOnlineData flag, a DiskID, a culture string or array-based search terms, and all variants
' remain callable side by side. The contract keeps no state between calls and imposes no order of
' calls; Option Strict and Option Explicit reject implicit narrowing conversions, late binding and
' undeclared variables in this file.
Option Strict On
Option Explicit On


Namespace HyDrawDataService
    
    ''' <summary>
    ''' ConfigurationName must match the contract attribute of the client endpoint in the
    ''' application configuration. A ChannelFactory or ClientBase proxy finds its endpoint by this
    ''' name, so renaming it without changing the configuration breaks channel creation. No
    ''' Namespace is given, so the contract uses the default namespace that also prefixes every
    ''' Action below.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="HyDrawDataService.IHyDrawDataService")>  _
    Public Interface IHyDrawDataService
        
        ''' <summary>
        ''' Resolves a component type identifier from a library name plus a drawing name (Dname).
        ''' The identifier comes back as a String, not the Integer used by the searches further
        ''' down, so it must be parsed before it is passed to any member whose ComponentTypeId is an
        ''' Integer.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypeIDByLibraryName", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypeIDByLibraryNameResponse")>  _
        Function GetComponentTypeIDByLibraryName(ByVal LibraryName As String, ByVal Dname As String) As String
        
        ''' <summary>
        ''' The reply action is split over two literals joined by &amp;. The first ends in Respo and
        ''' the second supplies nse, so the joined header is the operation name followed by
        ''' Response, like every other operation. The result is a Date, which is a value type, so
        ''' the reply can never hand the caller Nothing.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetDateModifiedOfSelectedItemByLibraryName", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetDateModifiedOfSelectedItemByLibraryNameRespo"& _ 
            "nse")>  _
        Function GetDateModifiedOfSelectedItemByLibraryName(ByVal LibraryName As String, ByVal Dname As String) As Date
        
        ''' <summary>
        ''' Same shape as the previous operation: a library-scoped lookup by drawing name that
        ''' returns a second Date, the VEST one, as it stands. The split reply literal again rejoins
        ''' to the operation name plus Response.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetVESTModifiedOfSelectedItemByLibraryName", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetVESTModifiedOfSelectedItemByLibraryNameRespo"& _ 
            "nse")>  _
        Function GetVESTModifiedOfSelectedItemByLibraryName(ByVal LibraryName As String, ByVal Dname As String) As Date
        
        ''' <summary>
        ''' Linked-component search in which criteria and conditions arrive as two String arrays,
        ''' instead of the fixed param1 to param3 triples of GetLinkedCompDataNew, so the signature
        ''' does not cap the number of terms at three. MaxData is ByRef: the service's value comes
        ''' back in the reply and overwrites the caller's variable when the call returns.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetLinkedCompDataNew2020", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetLinkedCompDataNew2020Response")>  _
        Function GetLinkedCompDataNew2020(ByVal HydrawSerialNo As String, ByVal compTypeId As String, ByVal manufacturer() As String, ByVal modelCode As String, ByVal symbolName As String, _
                                          ByVal libraryID As Integer, ByVal SearchCriteria() As String, ByVal SearchCondition() As String, ByVal UnitType As SettingsEnumUnitType, ByRef MaxData As Integer, _
                                          ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Data.DataTable
        
        ''' <summary>
        ''' Base-model search with the same array-based criteria as the linked-component search,
        ''' keyed by an Integer ComponentTypeId and an ApplicationID. SearchBy is ByVal here,
        ''' whereas the variant declared further down with otherwise identical parameters takes it
        ''' ByRef and can send a changed value back.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSearchDataBaseModelNew2020", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSearchDataBaseModelNew2020Response")>  _
        Function GetSearchDataBaseModelNew2020(ByVal HydrawSerialNo As String, ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal modelCode As String, ByVal SearchCriteria() As String, _
                                               ByVal SearchBy As String, ByVal ApplicationID As Integer, _
                                               ByVal UnitType As SettingsEnumUnitType, ByVal SearchCondition() As String, ByRef MaxData As Integer, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Data.DataTable
        
        ''' <summary>
        ''' Model-family lookup: BaseModel replaces the model code and there is no SearchBy.
        ''' Otherwise the parameters mirror the base-model search, including the ByRef MaxData that
        ''' the reply overwrites.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelsLinkedByModelFamilyNew2020", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelsLinkedByModelFamilyNew2020Response")>  _
        Function GetModelsLinkedByModelFamilyNew2020(ByVal HydrawSerialNo As String, ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal BaseModel As String, ByVal SearchCriteria() As String, ByVal ApplicationID As Integer, _
                                                     ByVal UnitType As SettingsEnumUnitType, ByVal SearchCondition() As String, ByRef MaxData As Integer, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Data.DataTable
        
        ''' <summary>
        ''' Fetches a whole table by name. The name is free text, so the service alone decides which
        ''' names it accepts; a server-side failure reaches the client as a fault exception from
        ''' this call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetTableData", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetTableDataResponse")>  _
        Function GetTableData(ByVal TableName As String) As System.Data.DataTable

        ''' <summary>
        ''' Returns rows of the named table filtered by a model family. Together with the
        ''' component-type variant below, it offers two filters over the same TableName argument.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetMasterTableByModelFamily", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetMasterTableByModelFamilyResponse")>  _
        Function GetMasterTableByModelFamily(ByVal ModelFamily As String, ByVal TableName As String) As System.Data.DataTable

        ''' <summary>
        ''' Component-type counterpart of the previous operation. CompType is a String, not the
        ''' Integer ID used by the search operations.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetMasterTableByComponentType", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetMasterTableByComponentTypeResponse")>  _
        Function GetMasterTableByComponentType(ByVal CompType As String, ByVal TableName As String) As System.Data.DataTable

        ''' <summary>
        ''' Looks up model rows linked to one symbol within one library. Unlike most lookups here,
        ''' it takes no serial number or DiskID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelDataLinkedToSymbol", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelDataLinkedToSymbolResponse")>  _
        Function GetModelDataLinkedToSymbol(ByVal symbolName As String, ByVal LibraryID As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' Maps an Integer component type ID to text in the culture given by oCulture. The culture
        ''' is a plain String, so its format must be one the service recognises. ByValcompID is a
        ''' single parameter identifier, not the ByVal keyword. Operations ending in _UNI add this
        ''' culture argument to the operation of the same name without the suffix.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetCompTypeFromCompTypeID_UNI", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetCompTypeFromCompTypeID_UNIResponse")>  _
        Function GetCompTypeFromCompTypeID_UNI(ByVal ByValcompID As Integer, ByVal oCulture As String) As String
        
        ''' <summary>
        ''' Culture-aware form of GetComponentTypeNew, taking the same serial number, model code and
        ''' IsMyOnlineData plus oCulture.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentType_UNI", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentType_UNIResponse")>  _
        Function GetComponentType_UNI(ByVal SerialNumber As String, ByVal modelCode As String, ByVal IsMyOnlineData As Boolean, ByVal oCulture As String) As String
        
        ''' <summary>
        ''' Culture-aware form of GetComponentTypesWithComponentDataNew. It returns a DataTable
        ''' rather than a single string.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithComponentData_UNI", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithComponentData_UNIResponse")>  _
        Function GetComponentTypesWithComponentData_UNI(ByVal SerialNumber As String, ByVal IsMyOnlineData As Boolean, ByVal oCulture As String) As System.Data.DataTable
        
        ''' <summary>
        ''' Culture-aware form of GetComponentTypesWithSymbolNew, adding oCulture after the same
        ''' serial number, application ID and online-data flag.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithSymbol_UNI", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithSymbol_UNIResponse")>  _
        Function GetComponentTypesWithSymbol_UNI(ByVal HydrawSerialNo As String, ByVal applicationID As Integer, ByVal IsMyOnlineData As Boolean, ByVal oCulture As String) As System.Data.DataTable
        
        ''' <summary>
        ''' Reverse of GetCompTypeFromCompTypeID_UNI: text goes in and an Integer ID comes out,
        ''' scoped by AppID. Because the result is a non-nullable Integer, a lookup can only answer
        ''' with some number or a fault, never Nothing.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetCompTypeIDFromCompType_UNI", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetCompTypeIDFromCompType_UNIResponse")>  _
        Function GetCompTypeIDFromCompType_UNI(ByVal compType As String, ByVal AppID As Integer, ByVal oCulture As String) As Integer

        ''' <summary>
        ''' Returns component type groups for one application, filtered by two Boolean flags. The
        ''' signature lets both IsAccessory and IsSubSystem be True at once, and the service decides
        ''' how that combination is treated.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetCompTypeGroup", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetCompTypeGroupResponse")>  _
        Function GetCompTypeGroup(ByVal ApplicationId As Integer, ByVal IsAccessory As Boolean, ByVal IsSubSystem As Boolean) As System.Data.DataTable

        ''' <summary>
        ''' Symbol-side counterpart of the array-based linked-component search. It takes the same
        ''' arguments minus compTypeId and still returns MaxData by reference in the reply.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetLinkedSymbolData2020", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetLinkedSymbolData2020Response")>  _
        Function GetLinkedSymbolData2020(ByVal HydrawSerialNo As String, ByVal manufacturer() As String, ByVal modelCode As String, ByVal symbolName As String, ByVal libraryID As Integer, _
                                         ByVal SearchCriteria() As String, ByVal SearchCondition() As String, ByVal UnitType As SettingsEnumUnitType, ByRef MaxData As Integer, _
                                         ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Data.DataTable
        
        ''' <summary>
        ''' Finds symbols for one manufacturer and base model across several component types in one
        ''' call, because CompTypeID is an Integer array. The manufacturer is a single String here,
        ''' not the String arrays used by the searches. The split reply literal rejoins to the
        ''' operation name plus Response.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSymbolsLinkedToBaseModelManufacturerNCompTypeID", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSymbolsLinkedToBaseModelManufacturerNCompTyp"& _ 
            "eIDResponse")>  _
        Function GetSymbolsLinkedToBaseModelManufacturerNCompTypeID(ByVal HydrawSerialNo As String, ByVal Manfacturer As String, ByVal LibraryID As Integer, ByVal CompTypeID() As Integer, ByVal baseModel As String, ByVal IsMyOnlineData As Boolean) As System.Data.DataTable

        ''' <summary>
        ''' Same parameters as the earlier array-based base-model search, except that SearchBy is
        ''' ByRef. When the reply arrives, the service's values replace both the caller's SearchBy
        ''' and MaxData, so code that reuses those variables afterwards sees the service's values.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSearchDataBaseModelNew2021", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSearchDataBaseModelNew2021Response")>  _
        Function GetSearchDataBaseModelNew2021(ByVal HydrawSerialNo As String, ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal modelCode As String, ByVal SearchCriteria() As String, ByRef SearchBy As String, ByVal ApplicationID As Integer, _
                                               ByVal UnitType As SettingsEnumUnitType, ByVal SearchCondition() As String, ByRef MaxData As Integer, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Data.DataTable

        ''' <summary>
        ''' Returns a menu table for one library, scoped by serial number and DiskID.
        ''' FetchMenuDataTable_new below adds a DataTable argument to these three.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchMenuDataTable", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchMenuDataTableResponse")>  _
        Function FetchMenuDataTable(ByVal HyDrawSerialNo As String, ByVal LibraryName As String, ByVal DiskID As String) As System.Data.DataTable
        
        ''' <summary>
        ''' Each ServiceKnownType registers a type the serializer may meet where the declared type
        ''' is Object. For DrawingNames, every element of the Object array must therefore be a
        ''' primitive such as String or one of the registered types, or serialisation throws before
        ''' the request is sent. Attribute order has no effect. IsWholeLibraryUpdated and
        ''' LastModifiedDate are ByRef, so the reply returns them alongside the VisioFilesData
        ''' array.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Object())),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchUpdatedVisioFiles", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchUpdatedVisioFilesResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(String())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(SettingsEnumUnitType))>  _
        Function FetchUpdatedVisioFiles(ByVal LibraryName As String, ByVal DrawingNames() As Object, ByRef IsWholeLibraryUpdated As Boolean, ByRef LastModifiedDate As Date, ByVal IsVisioUpdate As Boolean) As VisioFilesData()
        
        ''' <summary>
        ''' Counterpart of FetchUpdatedVisioFiles for new files. It registers the same known types
        ''' in a different order, and its second ByRef value is CreatedDate instead of
        ''' LastModifiedDate, so after the call the caller's date holds the value the service sent.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(Object())),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchNewVisioFiles", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchNewVisioFilesResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(String())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(SettingsEnumUnitType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData))>  _
        Function FetchNewVisioFiles(ByVal LibraryName As String, ByVal DrawingNames() As Object, ByRef IsWholeLibraryUpdated As Boolean, ByRef CreatedDate As Date, ByVal IsVisioUpdate As Boolean) As VisioFilesData()
        
        ''' <summary>
        ''' Returns a DataTable plus a ByRef lastModifiedDate for the given library and drawing
        ''' names. IsWholeLibUpdated is ByVal here, so unlike in the file-fetch operations the
        ''' caller's flag is only sent, never updated. The reply literal is split between Res and
        ''' ponse, which join into Response.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(String())),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchDatabaseForModifiedSymbolsAndServerDate", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchDatabaseForModifiedSymbolsAndServerDateRes"& _ 
            "ponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Object())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(SettingsEnumUnitType))>  _
        Function FetchDatabaseForModifiedSymbolsAndServerDate(ByVal HyDrawSerialNo As String, ByVal Libraryname As String, ByVal DrawingNames() As Object, ByVal IsWholeLibUpdated As Boolean, ByRef lastModifiedDate As Date, ByVal DiskID As String) As System.Data.DataTable
        
        ''' <summary>
        ''' Counterpart of the previous operation for new symbols, with CreatedDate as its ByRef
        ''' date. The DrawingNames elements follow the same known-type rule as the other fetch
        ''' operations.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(SettingsEnumUnitType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Object())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(String())),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchDatabaseForNewSymbolsAndServerDate", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchDatabaseForNewSymbolsAndServerDateResponse"& _ 
            ""),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData()))>  _
        Function FetchDatabaseForNewSymbolsAndServerDate(ByVal HyDrawSerialNo As String, ByVal Libraryname As String, ByVal DrawingNames() As Object, ByVal IsWholeLibUpdated As Boolean, ByRef CreatedDate As Date, ByVal DiskID As String) As System.Data.DataTable
        
        ''' <summary>
        ''' Takes a single ByRef String and returns a DataTable. Because str is ByRef, the caller's
        ''' string is replaced by whatever value the service puts in the reply.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetData", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetDataResponse")>  _
        Function GetData(ByRef str As String) As System.Data.DataTable

        ''' <summary>
        ''' Sends the chosen model's code, family, manufacturer, component type and symbol name
        ''' together with the serial number and DiskID. The only value returned is a Boolean.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/SaveSelectedModelInfo", ReplyAction:="http://tempuri.org/IHyDrawDataService/SaveSelectedModelInfoResponse")>  _
        Function SaveSelectedModelInfo(ByVal Modelcode As String, ByVal ModelFamily As String, ByVal ManufacturerName As String, ByVal ComponentType As String, ByVal SymbolName As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As Boolean

        ''' <summary>
        ''' Returns a Boolean and fills UserDetails through the ByRef parameter: the caller's
        ''' DataTable is sent, and the one in the reply replaces it. Any DataTable crossing this
        ''' contract needs a non-empty TableName or the serializer refuses it, and this applies to a
        ''' table sent in as well.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchUserDetails", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchUserDetailsResponse")>  _
        Function FetchUserDetails(ByVal Srno As String, ByRef UserDetails As System.Data.DataTable) As Boolean
        
        ''' <summary>
        ''' Returns an Integer for a library relative to UpdatedServerDate, and also returns
        ''' LastModifiedDate by reference, so one round trip yields both values.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/TotalUpdatedSymbols", ReplyAction:="http://tempuri.org/IHyDrawDataService/TotalUpdatedSymbolsResponse")>  _
        Function TotalUpdatedSymbols(ByVal LibraryName As String, ByVal UpdatedServerDate As Date, ByRef LastModifiedDate As Date) As Integer
        
        ''' <summary>
        ''' Answers with a Boolean for one serial number. The IsMyOnlineData flag that many queries
        ''' take is a separate argument chosen by the caller; the contract does not tie it to this
        ''' answer.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/IsUserOnlineDataAvailable", ReplyAction:="http://tempuri.org/IHyDrawDataService/IsUserOnlineDataAvailableResponse")>  _
        Function IsUserOnlineDataAvailable(ByVal SerialNumber As String) As Boolean
        
        ''' <summary>
        ''' Returns a String array for a serial number. The service decides its length, which may be
        ''' zero, so indexing into it needs a length check first.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/UserLicenseUsed", ReplyAction:="http://tempuri.org/IHyDrawDataService/UserLicenseUsedResponse")>  _
        Function UserLicenseUsed(ByVal SerialNumber As String) As String()
        
        ''' <summary>
        ''' Takes a whole list of model codes in one request and returns one DataTable, avoiding a
        ''' round trip per code.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelPriceData", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelPriceDataResponse")>  _
        Function GetModelPriceData(ByVal ModelCodeList() As String) As System.Data.DataTable
        
        ''' <summary>
        ''' Returns symbol names for a set of manufacturers within one library. Manufacturer is an
        ''' array here, unlike the single String taken by GetSymbolsNameFromManufacturerNCompType
        ''' below.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromManufacturer", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromManufacturerResponse")>  _
        Function GetSymbolNamesFromManufacturer(ByVal Manufacturer() As String, ByVal LibraryID As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' Takes no arguments, so its result is not scoped by serial number, DiskID or culture.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponetTypeWithManufacturer", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponetTypeWithManufacturerResponse")>  _
        Function GetComponetTypeWithManufacturer() As System.Data.DataTable
        
        ''' <summary>
        ''' Takes one manufacturer and one library, with component types given as a String array.
        ''' GetSymbolsLinkedToBaseModelManufacturerNCompTypeID takes Integer IDs instead. The reply
        ''' literal is split after Respon and completed by se.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSymbolsNameFromManufacturerNCompType", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSymbolsNameFromManufacturerNCompTypeRespon"& _ 
            "se")>  _
        Function GetSymbolsNameFromManufacturerNCompType(ByVal Manufacturer As String, ByVal LibraryID As Integer, ByVal CompType() As String) As System.Data.DataTable
        
        ''' <summary>
        ''' Takes no arguments and returns a String, so it can be called with nothing prepared on
        ''' the client side.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/Testing", ReplyAction:="http://tempuri.org/IHyDrawDataService/TestingResponse")>  _
        Function Testing() As String
        
        ''' <summary>
        ''' Returns a DataTable without filter arguments. GetNumberOfUpdates_newByLibraryName is the
        ''' library-scoped operation of the same base name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetNumberOfUpdates_new", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetNumberOfUpdates_newResponse")>  _
        Function GetNumberOfUpdates_new() As System.Data.DataTable
        
        ''' <summary>
        ''' Adds NewAndModifiedSymbolsDT to the FetchMenuDataTable arguments. The whole table
        ''' travels in the request, so its TableName must be set, and its size adds directly to a
        ''' message size that the binding's quotas limit.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchMenuDataTable_new", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchMenuDataTable_newResponse")>  _
        Function FetchMenuDataTable_new(ByVal HyDrawSerialNo As String, ByVal LibraryName As String, ByVal DiskID As String, ByVal NewAndModifiedSymbolsDT As System.Data.DataTable) As System.Data.DataTable
        
        ''' <summary>
        ''' Returns ImageData for a library from two DataTables, one for new rows and one for
        ''' modified rows, instead of the UpdatedServerDate used by FetchImages. Both tables travel
        ''' in the request and each must carry a TableName.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchImages_new", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchImages_newResponse")>  _
        Function FetchImages_new(ByVal LibraryName As String, ByVal NewDataTable As System.Data.DataTable, ByVal ModifiedDataTable As System.Data.DataTable) As ImageData()
        
        ''' <summary>
        ''' Variant of FetchNewVisioFiles that takes tempTableNew in place of the ByRef CreatedDate.
        ''' IsWholeLibraryUpdated is still ByRef and comes back in the reply, but no date is
        ''' returned.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(SettingsEnumUnitType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Object())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(String())),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchNewVisioFiles_new", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchNewVisioFiles_newResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData))>  _
        Function FetchNewVisioFiles_new(ByVal LibraryName As String, ByVal DrawingNames() As Object, ByRef IsWholeLibraryUpdated As Boolean, ByVal tempTableNew As System.Data.DataTable, ByVal IsVisioUpdate As Boolean) As VisioFilesData()
        
        ''' <summary>
        ''' Modified-files form of the previous operation, taking tempTableModify. The same known
        ''' types are registered, so the DrawingNames elements face the same serialisation rule.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(String())),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchUpdatedVisioFiles_new", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchUpdatedVisioFiles_newResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(SettingsEnumUnitType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Object())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer()))>  _
        Function FetchUpdatedVisioFiles_new(ByVal LibraryName As String, ByVal DrawingNames() As Object, ByRef IsWholeLibraryUpdated As Boolean, ByVal tempTableModify As System.Data.DataTable, ByVal IsVisioUpdate As Boolean) As VisioFilesData()
        
        ''' <summary>
        ''' Returns a DataTable for changed symbols given tempTableModify. Unlike
        ''' FetchDatabaseForModifiedSymbolsAndServerDate it has no ByRef date, so the reply carries
        ''' only the table, and DiskID comes before the table in the parameter order. The reply
        ''' literal is split after _n.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Object())),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchDatabaseForModifiedSymbolsAndServerDate_new", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchDatabaseForModifiedSymbolsAndServerDate_n"& _ 
            "ewResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(SettingsEnumUnitType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(String()))>  _
        Function FetchDatabaseForModifiedSymbolsAndServerDate_new(ByVal HyDrawSerialNo As String, ByVal Libraryname As String, ByVal DrawingNames() As Object, ByVal IsWholeLibUpdated As Boolean, ByVal DiskID As String, ByVal tempTableModify As System.Data.DataTable) As System.Data.DataTable
        
        ''' <summary>
        ''' New-symbol counterpart of the previous operation, taking tempTableNew. Its split reply
        ''' literal rejoins after Res.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(SettingsEnumUnitType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Object())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(String())),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchDatabaseForNewSymbolsAndServerDate_new", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchDatabaseForNewSymbolsAndServerDate_newRes"& _ 
            "ponse")>  _
        Function FetchDatabaseForNewSymbolsAndServerDate_new(ByVal HyDrawSerialNo As String, ByVal Libraryname As String, ByVal DrawingNames() As Object, ByVal IsWholeLibUpdated As Boolean, ByVal DiskID As String, ByVal tempTableNew As System.Data.DataTable) As System.Data.DataTable
        
        ''' <summary>
        ''' Returns the creation Date for a drawing name without a library argument.
        ''' GetDateCreatedOfSelectedItemByLibrary is the library-scoped form.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetDateCreatedOfSelectedItem", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetDateCreatedOfSelectedItemResponse")>  _
        Function GetDateCreatedOfSelectedItem(ByVal Dname As String) As Date
        
        ''' <summary>
        ''' Returns a String for a drawing name. GetPathByLibraryName adds the library scope.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetPath", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetPathResponse")>  _
        Function GetPath(ByVal drawingName As String) As String
        
        ''' <summary>
        ''' Unscoped form of GetComponentTypeIDByLibraryName, which also returns the ID as a String.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypeID", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypeIDResponse")>  _
        Function GetComponentTypeID(ByVal Dname As String) As String
        
        ''' <summary>
        ''' Unscoped form of GetDateModifiedOfSelectedItemByLibraryName, again returning a
        ''' non-nullable Date.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetDateModifiedOfSelectedItem", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetDateModifiedOfSelectedItemResponse")>  _
        Function GetDateModifiedOfSelectedItem(ByVal Dname As String) As Date
        
        ''' <summary>
        ''' Unscoped form of GetVESTModifiedOfSelectedItemByLibraryName.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetVESTModifiedOfSelectedItem", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetVESTModifiedOfSelectedItemResponse")>  _
        Function GetVESTModifiedOfSelectedItem(ByVal Dname As String) As Date
        
        ''' <summary>
        ''' Culture-free form of GetCompTypeFromCompTypeID_UNI, taking only the Integer ID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetCompTypeFromCompTypeID", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetCompTypeFromCompTypeIDResponse")>  _
        Function GetCompTypeFromCompTypeID(ByVal ByValcompID As Integer) As String
        
        ''' <summary>
        ''' Same base name as GetNumberOfUpdates_new, with a LibraryName filter added.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetNumberOfUpdates_newByLibraryName", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetNumberOfUpdates_newByLibraryNameResponse")>  _
        Function GetNumberOfUpdates_newByLibraryName(ByVal LibraryName As String) As System.Data.DataTable
        
        ''' <summary>
        ''' Library-scoped form of GetDateCreatedOfSelectedItem. Its name ends in ByLibrary, not
        ''' ByLibraryName like its siblings, and the Action string uses the same spelling, so the
        ''' server operation must match it exactly.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetDateCreatedOfSelectedItemByLibrary", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetDateCreatedOfSelectedItemByLibraryResponse")>  _
        Function GetDateCreatedOfSelectedItemByLibrary(ByVal LibraryName As String, ByVal Dname As String) As Date
        
        ''' <summary>
        ''' Library-scoped form of GetPath.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetPathByLibraryName", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetPathByLibraryNameResponse")>  _
        Function GetPathByLibraryName(ByVal LibraryName As String, ByVal drawingName As String) As String
        
        
        ''' <summary>
        ''' Returns component rows for an application, type ID, manufacturer and model code in the
        ''' requested unit system. SettingsEnumUnitType crosses the wire by member name, so client
        ''' and service need matching members or deserialisation fails.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentData", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentDataResponse")> _
        Function GetComponentData(ByVal ApplicationID As Integer, ByVal compTypeID As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal UnitType As SettingsEnumUnitType) As System.Data.DataTable

        ''' <summary>
        ''' Adds the serial number and the IsMyOnlineData flag to GetComponentData. The manufacturer
        ''' is still one String, not the arrays used by the searches.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentDataNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentDataNewResponse")> _
        Function GetComponentDataNew(ByVal HydrawSerialNo As String, ByVal ApplicationID As Integer, ByVal compTypeID As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal UnitType As SettingsEnumUnitType, ByVal IsMyOnlineData As Boolean) As System.Data.DataTable

        ''' <summary>
        ''' Returns model rows for one model code in the given unit system, without a serial number
        ''' scope.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelData", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelDataResponse")>  _
        Function GetModelData(ByVal modelCode As String, ByVal UnitType As SettingsEnumUnitType) As System.Data.DataTable
        
        ''' <summary>
        ''' GetModelData with a serial number and the IsMyOnlineData flag added.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelDataNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelDataNewResponse")>  _
        Function GetModelDataNew(ByVal HydrawSerialNo As String, ByVal modelCode As String, ByVal UnitType As SettingsEnumUnitType, ByVal IsMyOnlineData As Boolean) As System.Data.DataTable
        
        ''' <summary>
        ''' Takes no arguments and returns an unfiltered DataTable.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetManufacturers", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetManufacturersResponse")>  _
        Function GetManufacturers() As System.Data.DataTable
        
        ''' <summary>
        ''' Manufacturer lookup scoped by serial number and the IsMyOnlineData flag.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetManufacturersNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetManufacturersNewResponse")>  _
        Function GetManufacturersNew(ByVal HydrawSerialNo As String, ByVal IsMyOnlineData As Boolean) As System.Data.DataTable
        
        ''' <summary>
        ''' Returns component types for one application ID, without a serial number scope.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithSymbol", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithSymbolResponse")>  _
        Function GetComponentTypesWithSymbol(ByVal applicationID As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' Adds the serial number and IsMyOnlineData to GetComponentTypesWithSymbol; the _UNI form
        ''' also adds the culture.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithSymbolNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithSymbolNewResponse")>  _
        Function GetComponentTypesWithSymbolNew(ByVal HydrawSerialNo As String, ByVal applicationID As Integer, ByVal IsMyOnlineData As Boolean) As System.Data.DataTable
        
        ''' <summary>
        ''' Returns symbol names for a base model, scoped by serial number and DiskID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromBaseModel", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromBaseModelResponse")>  _
        Function GetSymbolNamesFromBaseModel(ByVal baseModel As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Data.DataTable
        
        ''' <summary>
        ''' Inserts IsMyOnlineData between the serial number and DiskID. Callers of the older form
        ''' therefore cannot switch by just appending an argument, because DiskID shifts position.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromBaseModelNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromBaseModelNewResponse")>  _
        Function GetSymbolNamesFromBaseModelNew(ByVal baseModel As String, ByVal HydrawSerialNo As String, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Data.DataTable
        
        ''' <summary>
        ''' Same shape as GetSymbolNamesFromBaseModel, but keyed by model code.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromModelCode", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromModelCodeResponse")>  _
        Function GetSymbolNamesFromModelCode(ByVal ModelCode As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Data.DataTable
        
        ''' <summary>
        ''' Model-code counterpart of GetSymbolNamesFromBaseModelNew, with the same argument order.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromModelCodeNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromModelCodeNewResponse")>  _
        Function GetSymbolNamesFromModelCodeNew(ByVal ModelCode As String, ByVal HydrawSerialNo As String, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Data.DataTable

        ''' <summary>
        ''' Earliest linked-component search, with exactly three criteria. Each criterion is a
        ''' property name with two values (param1, param1value1, param1value2 and so on) plus a
        ''' condition (Param1Cond to Param3Cond), so a fourth term cannot be expressed. A search
        ''' with one filter fills the param1 slots and must still pass the other two slots, since
        ''' none are Optional. The serial number and DiskID come last here.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetLinkedCompData", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetLinkedCompDataResponse")>  _
        Function GetLinkedCompData(ByVal compTypeId As String, ByVal manufacturer() As String, ByVal modelCode As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal Param1Cond As String, ByVal Param2Cond As String, ByVal Param3Cond As String, ByVal UnitType As SettingsEnumUnitType, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Data.DataTable


        ''' <summary>
        ''' Moves HydrawSerialNo to the front and adds ByRef MaxData and IsMyOnlineData. The three
        ''' fixed criteria slots remain.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetLinkedCompDataNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetLinkedCompDataNewResponse")> _
        Function GetLinkedCompDataNew(ByVal HydrawSerialNo As String, ByVal compTypeId As String, ByVal manufacturer() As String, ByVal modelCode As String, ByVal symbolName As String, _
                                      ByVal libraryID As Integer, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, _
                                      ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal Param1Cond As String, ByVal Param2Cond As String, ByVal Param3Cond As String, ByVal UnitType As SettingsEnumUnitType, ByRef MaxData As Integer, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Data.DataTable

        ''' <summary>
        ''' Base-model search with three fixed slots. Its conditions are named propCond1 to
        ''' propCond3 instead of Param1Cond to Param3Cond, and they follow the UnitType argument.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSearchDataBaseModel", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSearchDataBaseModelResponse")> _
        Function GetSearchDataBaseModel(ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal modelCode As String, _
                                        ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal SearchBy As String, ByVal ApplicationID As Integer, _
                                        ByVal UnitType As SettingsEnumUnitType, ByVal propCond1 As String, ByVal propCond2 As String, ByVal propCond3 As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Data.DataTable


        ''' <summary>
        ''' Adds a leading serial number, ByRef MaxData and IsMyOnlineData to
        ''' GetSearchDataBaseModel, keeping the three fixed slots.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSearchDataBaseModelNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSearchDataBaseModelNewResponse")> _
        Function GetSearchDataBaseModelNew(ByVal HydrawSerialNo As String, ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal modelCode As String, _
                                           ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal SearchBy As String, ByVal ApplicationID As Integer, _
                                           ByVal UnitType As SettingsEnumUnitType, ByVal propCond1 As String, ByVal propCond2 As String, ByVal propCond3 As String, ByRef MaxData As Integer, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Data.DataTable


        ''' <summary>
        ''' Model-family search with three fixed slots. Unlike GetSearchDataBaseModel it has no
        ''' SearchBy, and it takes BaseModel instead of modelCode.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelsLinkedByModelFamily", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelsLinkedByModelFamilyResponse")> _
        Function GetModelsLinkedByModelFamily(ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal BaseModel As String, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal ApplicationID As Integer, _
                                              ByVal UnitType As SettingsEnumUnitType, ByVal propCond1 As String, ByVal propCond2 As String, ByVal propCond3 As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Data.DataTable

        ''' <summary>
        ''' Adds a leading serial number, ByRef MaxData and IsMyOnlineData to
        ''' GetModelsLinkedByModelFamily.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelsLinkedByModelFamilyNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelsLinkedByModelFamilyNewResponse")> _
        Function GetModelsLinkedByModelFamilyNew(ByVal HydrawSerialNo As String, ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal BaseModel As String, _
        ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal ApplicationID As Integer, _
                                              ByVal UnitType As SettingsEnumUnitType, ByVal propCond1 As String, ByVal propCond2 As String, ByVal propCond3 As String, ByRef MaxData As Integer, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Data.DataTable


        ''' <summary>
        ''' Returns an Object array whose elements can be of any registered known type, so each
        ''' element's runtime type must be tested before casting. Under Option Strict On, no element
        ''' can be used as a specific type without an explicit conversion.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(SettingsEnumUnitType)),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelProperties", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelPropertiesResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Object())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(String()))> _
        Function GetModelProperties(ByVal CompleteModelcode As String, ByVal unitType As SettingsEnumUnitType, ByVal HydrawSerialNo As String, ByVal DiskID As String) As Object()

        ''' <summary>
        ''' Inserts IsMyOnlineData before DiskID. It registers the same known types, so its Object
        ''' array is read the same way as the one from GetModelProperties.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(String())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(SettingsEnumUnitType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData())),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelPropertiesNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelPropertiesNewResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Object())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer()))> _
        Function GetModelPropertiesNew(ByVal CompleteModelcode As String, ByVal unitType As SettingsEnumUnitType, ByVal HydrawSerialNo As String, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As Object()

        ''' <summary>
        ''' Checks a serial number and returns three more values by reference: the expiry flag and
        ''' the start and end dates. All three are overwritten from the reply. Because Date is a
        ''' value type, both dates hold some value even when the Boolean result is False.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/ValidateUserBySerialNumber", ReplyAction:="http://tempuri.org/IHyDrawDataService/ValidateUserBySerialNumberResponse")>  _
        Function ValidateUserBySerialNumber(ByVal SerialNumber As String, ByRef SubscriptionExpireFlag As Boolean, ByRef SubscriptionStartDate As Date, ByRef SubscriptionEndDate As Date) As Boolean
        
        ''' <summary>
        ''' Returns a component type String for one model code, without a serial number scope.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentType", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypeResponse")>  _
        Function GetComponentType(ByVal modelCode As String) As String
        
        ''' <summary>
        ''' Adds the serial number and IsMyOnlineData to GetComponentType; the _UNI form also adds
        ''' the culture.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypeNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypeNewResponse")>  _
        Function GetComponentTypeNew(ByVal SerialNumber As String, ByVal modelCode As String, ByVal IsMyOnlineData As Boolean) As String
        
        ''' <summary>
        ''' Returns a DataTable for one model code, without a serial number scope.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetLinkDocs", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetLinkDocsResponse")>  _
        Function GetLinkDocs(ByVal modelCode As String) As System.Data.DataTable
        
        ''' <summary>
        ''' Serial-number and online-data scoped form of GetLinkDocs.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetLinkDocsNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetLinkDocsNewResponse")>  _
        Function GetLinkDocsNew(ByVal SerialNumber As String, ByVal modelCode As String, ByVal IsMyOnlineData As Boolean) As System.Data.DataTable
        
        ''' <summary>
        ''' Takes no arguments; the New and _UNI forms add a serial number, the online-data flag and
        ''' a culture.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithComponentData", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithComponentDataResponse")>  _
        Function GetComponentTypesWithComponentData() As System.Data.DataTable
        
        ''' <summary>
        ''' Form of the previous operation scoped by serial number and the IsMyOnlineData flag.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithComponentDataNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithComponentDataNewResponse")>  _
        Function GetComponentTypesWithComponentDataNew(ByVal SerialNumber As String, ByVal IsMyOnlineData As Boolean) As System.Data.DataTable
        
        ''' <summary>
        ''' Takes no arguments and returns a DataTable.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetManufacturersWithComponentData", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetManufacturersWithComponentDataResponse")>  _
        Function GetManufacturersWithComponentData() As System.Data.DataTable
        
        ''' <summary>
        ''' Form of the previous operation scoped by serial number and the IsMyOnlineData flag.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetManufacturersWithComponentDataNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetManufacturersWithComponentDataNewResponse")> _
        Function GetManufacturersWithComponentDataNew(ByVal SerialNumber As String, ByVal IsMyOnlineData As Boolean) As System.Data.DataTable

        ''' <summary>
        ''' Takes the component type ID as a String, as GetComponentData does, whereas the search
        ''' operations use an Integer.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentModelProperties", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentModelPropertiesResponse")>  _
        Function GetComponentModelProperties(ByVal ComponentTypeID As String) As System.Data.DataTable
        
        ''' <summary>
        ''' Companion to GetComponentModelProperties, taking the same String ID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentDesignProperties", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentDesignPropertiesResponse")>  _
        Function GetComponentDesignProperties(ByVal ComponentTypeID As String) As System.Data.DataTable
        
        ''' <summary>
        ''' Returns ImageData for a library relative to a server date. FetchImages_new replaces this
        ''' date with tables of new and modified rows.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchImages", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchImagesResponse")>  _
        Function FetchImages(ByVal LibraryName As String, ByVal UpdatedServerDate As Date) As ImageData()
        
    End Interface
    
End Namespace
