' Declares the WCF service contract that a channel uses to call a remote data service through
' request/reply messages. Every operation is declared twice, once returning its result directly
' and once returning a Task of the same type, and the two members of each pair carry identical
' Action and ReplyAction strings so they describe a single message exchange. Results come back as
' DataTable objects, scalars, arrays or dedicated response types, while some operations take one
' request object instead of loose parameters. Operations whose messages can hold Object-typed
' values list extra known types so the serializer can rebuild them. The interface declares no
' state; any order or session between calls belongs to the implementation behind it.
Namespace HyDrawDataTestService
    
    ''' <summary>
    ''' ConfigurationName is the key that endpoint configuration uses to find this contract, so it
    ''' must match the contract named on the endpoint. Renaming the interface leaves this key
    ''' unchanged, but editing the string needs the same edit in configuration, or channel creation
    ''' fails to locate the contract. The GeneratedCode attribute only tags the type with the
    ''' System.ServiceModel tool name and has no effect at run time.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="HyDrawDataTestService.IHyDrawDataService")>  _
    Public Interface IHyDrawDataService
        
        ''' <summary>
        ''' No Name is set on the OperationContract, so the operation name and its request and reply
        ''' wrapper elements come from the method name, and the parameter names LibraryName and
        ''' Dname become child element names in the message body. Renaming the method or either
        ''' parameter, even by changing case (XML names are case-sensitive), produces a message the
        ''' service no longer binds to. The reply is a single String, which can arrive as Nothing.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypeIDByLibraryName", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypeIDByLibraryNameResponse")>  _
        Function GetComponentTypeIDByLibraryName(ByVal LibraryName As String, ByVal Dname As String) As String
        
        ''' <summary>
        ''' Because this member has the Async suffix and the same Action as the blocking declaration
        ''' above, WCF pairs the two into one operation instead of two. It requires the paired
        ''' members to agree on Action and throws InvalidOperationException when the contract is
        ''' loaded if they do not, so any edit to one Action must be copied to the other. Awaiting
        ''' the Task gives the same String, and a fault from the service surfaces as an exception at
        ''' the await.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypeIDByLibraryName", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypeIDByLibraryNameResponse")>  _
        Function GetComponentTypeIDByLibraryNameAsync(ByVal LibraryName As String, ByVal Dname As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Each Action and ReplyAction here is one constant even though the source breaks it across
        ''' lines: the two literals are joined with the &amp; operator into a single string, so the
        ''' ReplyAction still ends in Response like the unbroken ones. Where the break falls has no
        ''' effect, but the joined text must match the service exactly. The result is a Date, a
        ''' value type, so the reply can never be Nothing and the caller always receives some date.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetDateModifiedOfSelectedItemByLibraryName", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetDateModifiedOfSelectedItemByLibraryNameRespon"& _ 
            "se")>  _
        Function GetDateModifiedOfSelectedItemByLibraryName(ByVal LibraryName As String, ByVal Dname As String) As Date
        
        ''' <summary>
        ''' This repeats the broken Action and ReplyAction literals of the blocking twin. The
        ''' pairing check compares the joined strings, not the source text, so the two declarations
        ''' could break the literal at different points, but the joined values must be identical
        ''' character for character.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetDateModifiedOfSelectedItemByLibraryName", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetDateModifiedOfSelectedItemByLibraryNameRespon"& _ 
            "se")>  _
        Function GetDateModifiedOfSelectedItemByLibraryNameAsync(ByVal LibraryName As String, ByVal Dname As String) As System.Threading.Tasks.Task(Of Date)
        
        ''' <summary>
        ''' Same parameter list and Date result as the GetDateModifiedOfSelectedItemByLibraryName
        ''' pair but a different Action, and the service dispatches on the Action. Swapping the
        ''' Action strings of the two pairs would still compile and still return a Date, yet each
        ''' call would silently reach the other operation, so the string and the method name must
        ''' move together.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetVESTModifiedOfSelectedItemByLibraryName", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetVESTModifiedOfSelectedItemByLibraryNameRespons"& _ 
            "e")>  _
        Function GetVESTModifiedOfSelectedItemByLibraryName(ByVal LibraryName As String, ByVal Dname As String) As Date
        
        ''' <summary>
        ''' Task-returning twin of the operation above; its Action literal is broken at the same
        ''' spot and must join to the same text. Awaiting it gives the same Date value the blocking
        ''' call returns.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetVESTModifiedOfSelectedItemByLibraryName", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetVESTModifiedOfSelectedItemByLibraryNameRespons"& _ 
            "e")>  _
        Function GetVESTModifiedOfSelectedItemByLibraryNameAsync(ByVal LibraryName As String, ByVal Dname As String) As System.Threading.Tasks.Task(Of Date)
        
        ''' <summary>
        ''' The single request parameter and the response return type mean that the inputs and
        ''' outputs of this operation are members of those two types rather than method parameters.
        ''' A caller fills a request, calls, then reads the result from the response. Adding or
        ''' renaming an input therefore means changing the request type, and this signature stays as
        ''' it is.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetLinkedCompDataNew2020", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetLinkedCompDataNew2020Response")>  _
        Function GetLinkedCompDataNew2020(ByVal request As GetLinkedCompDataNew2020Request) As GetLinkedCompDataNew2020Response
        
        ''' <summary>
        ''' Task-returning twin of the request/response form above. It passes the same request
        ''' instance and yields the same response type once awaited, so code can switch between the
        ''' two calling styles without reshaping its data.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetLinkedCompDataNew2020", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetLinkedCompDataNew2020Response")>  _
        Function GetLinkedCompDataNew2020Async(ByVal request As GetLinkedCompDataNew2020Request) As System.Threading.Tasks.Task(Of GetLinkedCompDataNew2020Response)
        
        ''' <summary>
        ''' This is one of four search entries with the same stem. GetSearchDataBaseModel takes
        ''' twenty loose parameters, while this one, GetSearchDataBaseModelNew and
        ''' GetSearchDataBaseModelNew2021 move their inputs into request types. Each has its own
        ''' Action, so choosing a variant selects a different server operation, and their request
        ''' types cannot be used in place of one another.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSearchDataBaseModelNew2020", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSearchDataBaseModelNew2020Response")>  _
        Function GetSearchDataBaseModelNew2020(ByVal request As GetSearchDataBaseModelNew2020Request) As GetSearchDataBaseModelNew2020Response
        
        ''' <summary>
        ''' Awaitable form of the search above; it shares the request and response types and the
        ''' Action with its blocking twin, so both reach the same server operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSearchDataBaseModelNew2020", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSearchDataBaseModelNew2020Response")>  _
        Function GetSearchDataBaseModelNew2020Async(ByVal request As GetSearchDataBaseModelNew2020Request) As System.Threading.Tasks.Task(Of GetSearchDataBaseModelNew2020Response)
        
        ''' <summary>
        ''' Request/response form of GetModelsLinkedByModelFamily, which also exists as a
        ''' loose-parameter operation and as another wrapped variant,
        ''' GetModelsLinkedByModelFamilyNew. The three Actions differ, so the server sees them as
        ''' separate operations even though the names share a stem.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelsLinkedByModelFamilyNew2020", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelsLinkedByModelFamilyNew2020Response")>  _
        Function GetModelsLinkedByModelFamilyNew2020(ByVal request As GetModelsLinkedByModelFamilyNew2020Request) As GetModelsLinkedByModelFamilyNew2020Response
        
        ''' <summary>
        ''' Task-returning twin; its Action must stay equal to the blocking declaration's for WCF to
        ''' treat the pair as one operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelsLinkedByModelFamilyNew2020", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelsLinkedByModelFamilyNew2020Response")>  _
        Function GetModelsLinkedByModelFamilyNew2020Async(ByVal request As GetModelsLinkedByModelFamilyNew2020Request) As System.Threading.Tasks.Task(Of GetModelsLinkedByModelFamilyNew2020Response)
        
        ''' <summary>
        ''' Returns a DataTable chosen by the TableName string. A DataTable crosses the wire as XML
        ''' that carries its schema along with its rows, so the client gets typed columns without
        ''' knowing them in advance. The serializer refuses a DataTable whose TableName is empty,
        ''' which matters on whichever side sends the table.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetTableData", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetTableDataResponse")>  _
        Function GetTableData(ByVal TableName As String) As System.Data.DataTable
        
        ''' <summary>
        ''' Awaitable form of GetTableData; awaiting it yields the same DataTable, including its
        ''' schema, that the blocking call returns.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetTableData", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetTableDataResponse")>  _
        Function GetTableDataAsync(ByVal TableName As String) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Both master-table lookups take a filter string first and the table name second. Both are
        ''' String, so passing them in the wrong order still compiles and simply sends the wrong
        ''' values in each body element.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetMasterTableByModelFamily", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetMasterTableByModelFamilyResponse")>  _
        Function GetMasterTableByModelFamily(ByVal ModelFamily As String, ByVal TableName As String) As System.Data.DataTable
        
        ''' <summary>
        ''' Task-returning twin; argument order and element names are the same as the blocking form.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetMasterTableByModelFamily", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetMasterTableByModelFamilyResponse")>  _
        Function GetMasterTableByModelFamilyAsync(ByVal ModelFamily As String, ByVal TableName As String) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Same shape as GetMasterTableByModelFamily, with a component type string as the filter in
        ''' place of a model family. Its Action is distinct, so the two are separate server
        ''' operations that cannot be swapped by changing only the first argument's meaning.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetMasterTableByComponentType", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetMasterTableByComponentTypeResponse")>  _
        Function GetMasterTableByComponentType(ByVal CompType As String, ByVal TableName As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetMasterTableByComponentType", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetMasterTableByComponentTypeResponse")>  _
        Function GetMasterTableByComponentTypeAsync(ByVal CompType As String, ByVal TableName As String) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' This operation identifies the library by an Integer LibraryID, while others in this
        ''' contract identify it by a LibraryName string. The two forms travel as different XML
        ''' types and are not interchangeable, so a caller holding only a name cannot pass it here.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelDataLinkedToSymbol", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelDataLinkedToSymbolResponse")>  _
        Function GetModelDataLinkedToSymbol(ByVal symbolName As String, ByVal LibraryID As Integer) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelDataLinkedToSymbol", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelDataLinkedToSymbolResponse")>  _
        Function GetModelDataLinkedToSymbolAsync(ByVal symbolName As String, ByVal LibraryID As Integer) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' The parameter ByValcompID keeps that exact spelling because it becomes the element name
        ''' in the request body. oCulture is a plain String, so no CultureInfo object is serialized
        ''' and the caller decides the text it sends. Compare GetCompTypeFromCompTypeID further
        ''' down, which takes the same Integer without oCulture.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetCompTypeFromCompTypeID_UNI", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetCompTypeFromCompTypeID_UNIResponse")>  _
        Function GetCompTypeFromCompTypeID_UNI(ByVal ByValcompID As Integer, ByVal oCulture As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetCompTypeFromCompTypeID_UNI", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetCompTypeFromCompTypeID_UNIResponse")>  _
        Function GetCompTypeFromCompTypeID_UNIAsync(ByVal ByValcompID As Integer, ByVal oCulture As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Same inputs as GetComponentTypeNew (SerialNumber, modelCode, IsMyOnlineData) followed by
        ''' oCulture. Each of the five _UNI operations in this contract puts oCulture as its last
        ''' parameter, so a caller moving from an older variant to its _UNI form appends one
        ''' argument and keeps the others in order.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentType_UNI", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentType_UNIResponse")>  _
        Function GetComponentType_UNI(ByVal SerialNumber As String, ByVal modelCode As String, ByVal IsMyOnlineData As Boolean, ByVal oCulture As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentType_UNI", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentType_UNIResponse")>  _
        Function GetComponentType_UNIAsync(ByVal SerialNumber As String, ByVal modelCode As String, ByVal IsMyOnlineData As Boolean, ByVal oCulture As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Same inputs as GetComponentTypesWithComponentDataNew followed by oCulture. The
        ''' ReplyAction literal is broken across lines and joined with &amp;, so only the joined
        ''' text counts when it is compared with the async twin.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithComponentData_UNI", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithComponentData_UNIResponse"& _ 
            "")>  _
        Function GetComponentTypesWithComponentData_UNI(ByVal SerialNumber As String, ByVal IsMyOnlineData As Boolean, ByVal oCulture As String) As System.Data.DataTable
        
        ''' <summary>
        ''' Awaitable form; its broken ReplyAction literal must join to the same text as the
        ''' blocking twin's.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithComponentData_UNI", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithComponentData_UNIResponse"& _ 
            "")>  _
        Function GetComponentTypesWithComponentData_UNIAsync(ByVal SerialNumber As String, ByVal IsMyOnlineData As Boolean, ByVal oCulture As String) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Same inputs as GetComponentTypesWithSymbolNew (HydrawSerialNo, applicationID,
        ''' IsMyOnlineData) plus the trailing oCulture. applicationID is an Integer here, and a
        ''' Boolean sits between it and the culture string, which keeps adjacent String arguments
        ''' from being swapped without the compiler noticing.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithSymbol_UNI", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithSymbol_UNIResponse")>  _
        Function GetComponentTypesWithSymbol_UNI(ByVal HydrawSerialNo As String, ByVal applicationID As Integer, ByVal IsMyOnlineData As Boolean, ByVal oCulture As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithSymbol_UNI", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithSymbol_UNIResponse")>  _
        Function GetComponentTypesWithSymbol_UNIAsync(ByVal HydrawSerialNo As String, ByVal applicationID As Integer, ByVal IsMyOnlineData As Boolean, ByVal oCulture As String) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Runs in the opposite direction to GetCompTypeFromCompTypeID_UNI: a type string in, an
        ''' Integer ID out. The Integer reply cannot be Nothing, so a caller always receives a
        ''' number.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetCompTypeIDFromCompType_UNI", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetCompTypeIDFromCompType_UNIResponse")>  _
        Function GetCompTypeIDFromCompType_UNI(ByVal compType As String, ByVal AppID As Integer, ByVal oCulture As String) As Integer
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetCompTypeIDFromCompType_UNI", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetCompTypeIDFromCompType_UNIResponse")>  _
        Function GetCompTypeIDFromCompType_UNIAsync(ByVal compType As String, ByVal AppID As Integer, ByVal oCulture As String) As System.Threading.Tasks.Task(Of Integer)
        
        ''' <summary>
        ''' IsAccessory and IsSubSystem are adjacent Booleans, so swapping them compiles and sends
        ''' each value in the other's body element. Named arguments at the call site prevent that
        ''' mix-up.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetCompTypeGroup", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetCompTypeGroupResponse")>  _
        Function GetCompTypeGroup(ByVal ApplicationId As Integer, ByVal IsAccessory As Boolean, ByVal IsSubSystem As Boolean) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetCompTypeGroup", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetCompTypeGroupResponse")>  _
        Function GetCompTypeGroupAsync(ByVal ApplicationId As Integer, ByVal IsAccessory As Boolean, ByVal IsSubSystem As Boolean) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Request/response form; the symbol lookup inputs and outputs are members of the request
        ''' and response types, so their shape is defined there and not in this signature.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetLinkedSymbolData2020", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetLinkedSymbolData2020Response")>  _
        Function GetLinkedSymbolData2020(ByVal request As GetLinkedSymbolData2020Request) As GetLinkedSymbolData2020Response
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetLinkedSymbolData2020", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetLinkedSymbolData2020Response")>  _
        Function GetLinkedSymbolData2020Async(ByVal request As GetLinkedSymbolData2020Request) As System.Threading.Tasks.Task(Of GetLinkedSymbolData2020Response)
        
        ''' <summary>
        ''' The Action literal is broken before CompTypeID and joined with &amp;. Parameter names
        ''' such as Manfacturer must keep their exact spelling because they are the body element
        ''' names. CompTypeID is an Integer array and can be sent as Nothing, as an empty array or
        ''' with several IDs, each a distinct message.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSymbolsLinkedToBaseModelManufacturerN" & _ 
            "CompTypeID", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSymbolsLinkedToBaseModelManufacturerNCompTypeIDResponse")>  _
        Function GetSymbolsLinkedToBaseModelManufacturerNCompTypeID(ByVal HydrawSerialNo As String, ByVal Manfacturer As String, ByVal LibraryID As Integer, ByVal CompTypeID() As Integer, ByVal baseModel As String, ByVal IsMyOnlineData As Boolean) As System.Data.DataTable
        
        ''' <summary>
        ''' Task-returning twin; its Action literal must join to the same text as the blocking
        ''' member's, and its parameter names must match it exactly.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSymbolsLinkedToBaseModelManufacturerN" & _ 
            "CompTypeID", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSymbolsLinkedToBaseModelManufacturerNCompTypeIDResponse")>  _
        Function GetSymbolsLinkedToBaseModelManufacturerNCompTypeIDAsync(ByVal HydrawSerialNo As String, ByVal Manfacturer As String, ByVal LibraryID As Integer, ByVal CompTypeID() As Integer, ByVal baseModel As String, ByVal IsMyOnlineData As Boolean) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' A further wrapped search variant with its own Action and its own request and response
        ''' types. The request objects of the other search variants cannot be passed here even where
        ''' their members look alike.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSearchDataBaseModelNew2021", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSearchDataBaseModelNew2021Response")>  _
        Function GetSearchDataBaseModelNew2021(ByVal request As GetSearchDataBaseModelNew2021Request) As GetSearchDataBaseModelNew2021Response
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSearchDataBaseModelNew2021", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSearchDataBaseModelNew2021Response")>  _
        Function GetSearchDataBaseModelNew2021Async(ByVal request As GetSearchDataBaseModelNew2021Request) As System.Threading.Tasks.Task(Of GetSearchDataBaseModelNew2021Response)
        
        ''' <summary>
        ''' Takes three strings in order HyDrawSerialNo, LibraryName, DiskID and returns a
        ''' DataTable. FetchMenuDataTable_new has the same first three parameters plus a DataTable,
        ''' so moving to that operation means adding one argument and keeping the rest.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchMenuDataTable", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchMenuDataTableResponse")>  _
        Function FetchMenuDataTable(ByVal HyDrawSerialNo As String, ByVal LibraryName As String, ByVal DiskID As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchMenuDataTable", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchMenuDataTableResponse")>  _
        Function FetchMenuDataTableAsync(ByVal HyDrawSerialNo As String, ByVal LibraryName As String, ByVal DiskID As String) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Each ServiceKnownType attribute adds a type that the serializer may meet where the
        ''' declared type is Object or another base type, so a value of that runtime type can be
        ''' written and read back instead of failing. The same eight types appear on every operation
        ''' here that lists known types, sometimes in a different order, and order has no effect on
        ''' the resulting set. Only the blocking member of this pair carries the list.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchUpdatedVisioFiles", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchUpdatedVisioFilesResponse")>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(Object()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(String()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(SettingsEnumUnitType))>  _
        Function FetchUpdatedVisioFiles(ByVal request As FetchUpdatedVisioFilesRequest) As FetchUpdatedVisioFilesResponse
        
        ''' <summary>
        ''' The Task-returning member carries no ServiceKnownType attributes of its own; the list on
        ''' its blocking twin is declared for the operation the two share.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchUpdatedVisioFiles", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchUpdatedVisioFilesResponse")>  _
        Function FetchUpdatedVisioFilesAsync(ByVal request As FetchUpdatedVisioFilesRequest) As System.Threading.Tasks.Task(Of FetchUpdatedVisioFilesResponse)
        
        ''' <summary>
        ''' Same eight known types as FetchUpdatedVisioFiles in another order; the list is a set, so
        ''' reordering it changes nothing. A ninth type that could appear in an Object-typed slot
        ''' would have to be added here too.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchNewVisioFiles", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchNewVisioFilesResponse")>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(String()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(SettingsEnumUnitType))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(Object()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData))>  _
        Function FetchNewVisioFiles(ByVal request As FetchNewVisioFilesRequest) As FetchNewVisioFilesResponse
        
        ''' <summary>
        ''' Awaitable form of the new-files fetch; it shares the request and response types and the
        ''' Action with the blocking twin.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchNewVisioFiles", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchNewVisioFilesResponse")>  _
        Function FetchNewVisioFilesAsync(ByVal request As FetchNewVisioFilesRequest) As System.Threading.Tasks.Task(Of FetchNewVisioFilesResponse)
        
        ''' <summary>
        ''' The Action literal is broken before Date and joined with &amp;. This operation carries
        ''' the same eight known types as the other fetch operations, and only this blocking member
        ''' lists them.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchDatabaseForModifiedSymbolsAndServer"& _ 
            "Date", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchDatabaseForModifiedSymbolsAndServerDateResponse")>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(String()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(SettingsEnumUnitType))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(Object()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer()))>  _
        Function FetchDatabaseForModifiedSymbolsAndServerDate(ByVal request As FetchDatabaseForModifiedSymbolsAndServerDateRequest) As FetchDatabaseForModifiedSymbolsAndServerDateResponse
        
        ''' <summary>
        ''' Its broken Action literal must join to the same text as the blocking twin's, or WCF
        ''' rejects the pair when the contract is loaded.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchDatabaseForModifiedSymbolsAndServer"& _ 
            "Date", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchDatabaseForModifiedSymbolsAndServerDateResponse")>  _
        Function FetchDatabaseForModifiedSymbolsAndServerDateAsync(ByVal request As FetchDatabaseForModifiedSymbolsAndServerDateRequest) As System.Threading.Tasks.Task(Of FetchDatabaseForModifiedSymbolsAndServerDateResponse)
        
        ''' <summary>
        ''' Counterpart of the modified-symbols fetch with its own Action and request and response
        ''' types; the two cannot share a request object even though their known-type lists match.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchDatabaseForNewSymbolsAndServerDate", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchDatabaseForNewSymbolsAndServerDateResponse")>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(SettingsEnumUnitType))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(Object()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(String()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData))>  _
        Function FetchDatabaseForNewSymbolsAndServerDate(ByVal request As FetchDatabaseForNewSymbolsAndServerDateRequest) As FetchDatabaseForNewSymbolsAndServerDateResponse
        
        ''' <summary>
        ''' Task-returning twin of the new-symbols fetch; it is identical in Action and message
        ''' types.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchDatabaseForNewSymbolsAndServerDate", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchDatabaseForNewSymbolsAndServerDateResponse")>  _
        Function FetchDatabaseForNewSymbolsAndServerDateAsync(ByVal request As FetchDatabaseForNewSymbolsAndServerDateRequest) As System.Threading.Tasks.Task(Of FetchDatabaseForNewSymbolsAndServerDateResponse)
        
        ''' <summary>
        ''' Request/response form with no loose parameters, so everything the call sends or receives
        ''' is a member of GetDataRequest or GetDataResponse.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetData", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetDataResponse")>  _
        Function GetData(ByVal request As GetDataRequest) As GetDataResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetData", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetDataResponse")>  _
        Function GetDataAsync(ByVal request As GetDataRequest) As System.Threading.Tasks.Task(Of GetDataResponse)
        
        ''' <summary>
        ''' Seven String parameters in order Modelcode, ModelFamily, ManufacturerName,
        ''' ComponentType, SymbolName, HydrawSerialNo, DiskID. Because all are strings, any
        ''' reordering compiles and only changes which element each value lands in. The Boolean
        ''' reply is a value type and always arrives as True or False.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/SaveSelectedModelInfo", ReplyAction:="http://tempuri.org/IHyDrawDataService/SaveSelectedModelInfoResponse")>  _
        Function SaveSelectedModelInfo(ByVal Modelcode As String, ByVal ModelFamily As String, ByVal ManufacturerName As String, ByVal ComponentType As String, ByVal SymbolName As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As Boolean
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/SaveSelectedModelInfo", ReplyAction:="http://tempuri.org/IHyDrawDataService/SaveSelectedModelInfoResponse")>  _
        Function SaveSelectedModelInfoAsync(ByVal Modelcode As String, ByVal ModelFamily As String, ByVal ManufacturerName As String, ByVal ComponentType As String, ByVal SymbolName As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Threading.Tasks.Task(Of Boolean)
        
        ''' <summary>
        ''' Request/response form; the user details that come back are whatever
        ''' FetchUserDetailsResponse defines.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchUserDetails", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchUserDetailsResponse")>  _
        Function FetchUserDetails(ByVal request As FetchUserDetailsRequest) As FetchUserDetailsResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchUserDetails", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchUserDetailsResponse")>  _
        Function FetchUserDetailsAsync(ByVal request As FetchUserDetailsRequest) As System.Threading.Tasks.Task(Of FetchUserDetailsResponse)
        
        ''' <summary>
        ''' Request/response form with its own Action, separate from the update-count operations
        ''' GetNumberOfUpdates_new and GetNumberOfUpdates_newByLibraryName.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/TotalUpdatedSymbols", ReplyAction:="http://tempuri.org/IHyDrawDataService/TotalUpdatedSymbolsResponse")>  _
        Function TotalUpdatedSymbols(ByVal request As TotalUpdatedSymbolsRequest) As TotalUpdatedSymbolsResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/TotalUpdatedSymbols", ReplyAction:="http://tempuri.org/IHyDrawDataService/TotalUpdatedSymbolsResponse")>  _
        Function TotalUpdatedSymbolsAsync(ByVal request As TotalUpdatedSymbolsRequest) As System.Threading.Tasks.Task(Of TotalUpdatedSymbolsResponse)
        
        ''' <summary>
        ''' Takes one serial number and returns a Boolean. Many other operations take an
        ''' IsMyOnlineData Boolean next to a serial number, but this contract does not link that
        ''' argument to this call, so the caller chooses what to pass.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/IsUserOnlineDataAvailable", ReplyAction:="http://tempuri.org/IHyDrawDataService/IsUserOnlineDataAvailableResponse")>  _
        Function IsUserOnlineDataAvailable(ByVal SerialNumber As String) As Boolean
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/IsUserOnlineDataAvailable", ReplyAction:="http://tempuri.org/IHyDrawDataService/IsUserOnlineDataAvailableResponse")>  _
        Function IsUserOnlineDataAvailableAsync(ByVal SerialNumber As String) As System.Threading.Tasks.Task(Of Boolean)
        
        ''' <summary>
        ''' Returns a String array. An array reply can deserialize as Nothing as well as empty, so
        ''' callers check for both before indexing into it.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/UserLicenseUsed", ReplyAction:="http://tempuri.org/IHyDrawDataService/UserLicenseUsedResponse")>  _
        Function UserLicenseUsed(ByVal SerialNumber As String) As String()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/UserLicenseUsed", ReplyAction:="http://tempuri.org/IHyDrawDataService/UserLicenseUsedResponse")>  _
        Function UserLicenseUsedAsync(ByVal SerialNumber As String) As System.Threading.Tasks.Task(Of String())
        
        ''' <summary>
        ''' Sends a String array of model codes. An empty array and Nothing are written differently
        ''' in the message, so the service can tell them apart.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelPriceData", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelPriceDataResponse")>  _
        Function GetModelPriceData(ByVal ModelCodeList() As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelPriceData", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelPriceDataResponse")>  _
        Function GetModelPriceDataAsync(ByVal ModelCodeList() As String) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Manufacturer is a String array here but a single String in
        ''' GetSymbolsNameFromManufacturerNCompType, so the two operations are not interchangeable
        ''' by name alone. LibraryID is an Integer.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromManufacturer", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromManufacturerResponse")>  _
        Function GetSymbolNamesFromManufacturer(ByVal Manufacturer() As String, ByVal LibraryID As Integer) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromManufacturer", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromManufacturerResponse")>  _
        Function GetSymbolNamesFromManufacturerAsync(ByVal Manufacturer() As String, ByVal LibraryID As Integer) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Takes no parameters, so its request body is only the operation wrapper element. The
        ''' method name keeps its exact spelling because it sets the operation and wrapper names.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponetTypeWithManufacturer", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponetTypeWithManufacturerResponse")>  _
        Function GetComponetTypeWithManufacturer() As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponetTypeWithManufacturer", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponetTypeWithManufacturerResponse")>  _
        Function GetComponetTypeWithManufacturerAsync() As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' One Manufacturer string, an Integer LibraryID and a String array of component types, in
        ''' that order.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSymbolsNameFromManufacturerNCompType", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSymbolsNameFromManufacturerNCompTypeResponse")>  _
        Function GetSymbolsNameFromManufacturerNCompType(ByVal Manufacturer As String, ByVal LibraryID As Integer, ByVal CompType() As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSymbolsNameFromManufacturerNCompType", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSymbolsNameFromManufacturerNCompTypeResponse")>  _
        Function GetSymbolsNameFromManufacturerNCompTypeAsync(ByVal Manufacturer As String, ByVal LibraryID As Integer, ByVal CompType() As String) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Takes no input and returns a String, which makes it the smallest round trip in the
        ''' contract.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/Testing", ReplyAction:="http://tempuri.org/IHyDrawDataService/TestingResponse")>  _
        Function Testing() As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/Testing", ReplyAction:="http://tempuri.org/IHyDrawDataService/TestingResponse")>  _
        Function TestingAsync() As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Takes no parameters and returns a DataTable; GetNumberOfUpdates_newByLibraryName is the
        ''' separate operation that narrows the same call by a library name string.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetNumberOfUpdates_new", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetNumberOfUpdates_newResponse")>  _
        Function GetNumberOfUpdates_new() As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetNumberOfUpdates_new", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetNumberOfUpdates_newResponse")>  _
        Function GetNumberOfUpdates_newAsync() As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Sends a DataTable from the client, so the table given as NewAndModifiedSymbolsDT must
        ''' have a non-empty TableName or serialization fails before the request leaves. The first
        ''' three string parameters match FetchMenuDataTable's in order.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchMenuDataTable_new", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchMenuDataTable_newResponse")>  _
        Function FetchMenuDataTable_new(ByVal HyDrawSerialNo As String, ByVal LibraryName As String, ByVal DiskID As String, ByVal NewAndModifiedSymbolsDT As System.Data.DataTable) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchMenuDataTable_new", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchMenuDataTable_newResponse")>  _
        Function FetchMenuDataTable_newAsync(ByVal HyDrawSerialNo As String, ByVal LibraryName As String, ByVal DiskID As String, ByVal NewAndModifiedSymbolsDT As System.Data.DataTable) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Both DataTable arguments need a TableName to serialize. Returns an ImageData array,
        ''' which can be Nothing or empty. FetchImages at the end takes a Date instead of the two
        ''' tables.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchImages_new", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchImages_newResponse")>  _
        Function FetchImages_new(ByVal LibraryName As String, ByVal NewDataTable As System.Data.DataTable, ByVal ModifiedDataTable As System.Data.DataTable) As ImageData()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchImages_new", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchImages_newResponse")>  _
        Function FetchImages_newAsync(ByVal LibraryName As String, ByVal NewDataTable As System.Data.DataTable, ByVal ModifiedDataTable As System.Data.DataTable) As System.Threading.Tasks.Task(Of ImageData())
        
        ''' <summary>
        ''' Blocking member with the standard eight known types; the _new operations use request and
        ''' response types distinct from those of the operations without the suffix.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchNewVisioFiles_new", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchNewVisioFiles_newResponse")>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(Object()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(String()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(SettingsEnumUnitType))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData()))>  _
        Function FetchNewVisioFiles_new(ByVal request As FetchNewVisioFiles_newRequest) As FetchNewVisioFiles_newResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchNewVisioFiles_new", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchNewVisioFiles_newResponse")>  _
        Function FetchNewVisioFiles_newAsync(ByVal request As FetchNewVisioFiles_newRequest) As System.Threading.Tasks.Task(Of FetchNewVisioFiles_newResponse)
        
        ''' <summary>
        ''' Same known-type set as the other fetch operations, in yet another order; the order is
        ''' irrelevant.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchUpdatedVisioFiles_new", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchUpdatedVisioFiles_newResponse")>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(SettingsEnumUnitType))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(Object()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(String()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData))>  _
        Function FetchUpdatedVisioFiles_new(ByVal request As FetchUpdatedVisioFiles_newRequest) As FetchUpdatedVisioFiles_newResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchUpdatedVisioFiles_new", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchUpdatedVisioFiles_newResponse")>  _
        Function FetchUpdatedVisioFiles_newAsync(ByVal request As FetchUpdatedVisioFiles_newRequest) As System.Threading.Tasks.Task(Of FetchUpdatedVisioFiles_newResponse)
        
        ''' <summary>
        ''' DrawingNames is an Object array, so each element is written with its runtime type.
        ''' Strings and other primitives need no registration, and the listed known types cover
        ''' ImageData, VisioFilesData, their arrays and the enum; an element of any other custom
        ''' type makes the request fail to serialize. tempTableModify needs a TableName.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchDatabaseForModifiedSymbolsAndServer"& _ 
            "Date_new", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchDatabaseForModifiedSymbolsAndServerDate_newResponse")>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(SettingsEnumUnitType))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(Object()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(String()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData))>  _
        Function FetchDatabaseForModifiedSymbolsAndServerDate_new(ByVal HyDrawSerialNo As String, ByVal Libraryname As String, ByVal DrawingNames() As Object, ByVal IsWholeLibUpdated As Boolean, ByVal DiskID As String, ByVal tempTableModify As System.Data.DataTable) As System.Data.DataTable
        
        ''' <summary>
        ''' Same parameter list and Action as the blocking twin. That twin carries the known-type
        ''' list, so elements placed in DrawingNames follow the same type rules.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchDatabaseForModifiedSymbolsAndServer"& _ 
            "Date_new", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchDatabaseForModifiedSymbolsAndServerDate_newResponse")>  _
        Function FetchDatabaseForModifiedSymbolsAndServerDate_newAsync(ByVal HyDrawSerialNo As String, ByVal Libraryname As String, ByVal DrawingNames() As Object, ByVal IsWholeLibUpdated As Boolean, ByVal DiskID As String, ByVal tempTableModify As System.Data.DataTable) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Mirrors the modified-symbols _new operation with tempTableNew as its last DataTable. Its
        ''' Action literal is broken before new and joined with &amp;, and the joined text must
        ''' match the async twin's.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchDatabaseForNewSymbolsAndServerDate_"& _ 
            "new", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchDatabaseForNewSymbolsAndServerDate_newResponse")>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(SettingsEnumUnitType))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(Object()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(String()))>  _
        Function FetchDatabaseForNewSymbolsAndServerDate_new(ByVal HyDrawSerialNo As String, ByVal Libraryname As String, ByVal DrawingNames() As Object, ByVal IsWholeLibUpdated As Boolean, ByVal DiskID As String, ByVal tempTableNew As System.Data.DataTable) As System.Data.DataTable
        
        ''' <summary>
        ''' Awaitable form; the broken Action must join to the same text, and DrawingNames elements
        ''' follow the same known-type rules.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchDatabaseForNewSymbolsAndServerDate_"& _ 
            "new", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchDatabaseForNewSymbolsAndServerDate_newResponse")>  _
        Function FetchDatabaseForNewSymbolsAndServerDate_newAsync(ByVal HyDrawSerialNo As String, ByVal Libraryname As String, ByVal DrawingNames() As Object, ByVal IsWholeLibUpdated As Boolean, ByVal DiskID As String, ByVal tempTableNew As System.Data.DataTable) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Takes only Dname; GetDateCreatedOfSelectedItemByLibrary adds a LibraryName before it.
        ''' The Date reply cannot be Nothing.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetDateCreatedOfSelectedItem", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetDateCreatedOfSelectedItemResponse")>  _
        Function GetDateCreatedOfSelectedItem(ByVal Dname As String) As Date
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetDateCreatedOfSelectedItem", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetDateCreatedOfSelectedItemResponse")>  _
        Function GetDateCreatedOfSelectedItemAsync(ByVal Dname As String) As System.Threading.Tasks.Task(Of Date)
        
        ''' <summary>
        ''' Takes one drawingName; GetPathByLibraryName adds LibraryName before it. The String reply
        ''' can be Nothing.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetPath", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetPathResponse")>  _
        Function GetPath(ByVal drawingName As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetPath", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetPathResponse")>  _
        Function GetPathAsync(ByVal drawingName As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Returns a String even though the name ends in ID, while GetCompTypeIDFromCompType_UNI
        ''' returns an Integer. A caller combining the two has to convert between the types.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypeID", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypeIDResponse")>  _
        Function GetComponentTypeID(ByVal Dname As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypeID", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypeIDResponse")>  _
        Function GetComponentTypeIDAsync(ByVal Dname As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Single-argument form of GetDateModifiedOfSelectedItemByLibraryName, with its own Action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetDateModifiedOfSelectedItem", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetDateModifiedOfSelectedItemResponse")>  _
        Function GetDateModifiedOfSelectedItem(ByVal Dname As String) As Date
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetDateModifiedOfSelectedItem", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetDateModifiedOfSelectedItemResponse")>  _
        Function GetDateModifiedOfSelectedItemAsync(ByVal Dname As String) As System.Threading.Tasks.Task(Of Date)
        
        ''' <summary>
        ''' Single-argument form of the VEST date lookup; its Action differs from the date-modified
        ''' lookup just above, though the signature is the same.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetVESTModifiedOfSelectedItem", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetVESTModifiedOfSelectedItemResponse")>  _
        Function GetVESTModifiedOfSelectedItem(ByVal Dname As String) As Date
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetVESTModifiedOfSelectedItem", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetVESTModifiedOfSelectedItemResponse")>  _
        Function GetVESTModifiedOfSelectedItemAsync(ByVal Dname As String) As System.Threading.Tasks.Task(Of Date)
        
        ''' <summary>
        ''' Same Integer input as GetCompTypeFromCompTypeID_UNI without the oCulture string; a
        ''' distinct Action keeps the two apart on the server.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetCompTypeFromCompTypeID", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetCompTypeFromCompTypeIDResponse")>  _
        Function GetCompTypeFromCompTypeID(ByVal ByValcompID As Integer) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetCompTypeFromCompTypeID", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetCompTypeFromCompTypeIDResponse")>  _
        Function GetCompTypeFromCompTypeIDAsync(ByVal ByValcompID As Integer) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Narrows GetNumberOfUpdates_new by one library name string; both return a DataTable.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetNumberOfUpdates_newByLibraryName", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetNumberOfUpdates_newByLibraryNameResponse")>  _
        Function GetNumberOfUpdates_newByLibraryName(ByVal LibraryName As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetNumberOfUpdates_newByLibraryName", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetNumberOfUpdates_newByLibraryNameResponse")>  _
        Function GetNumberOfUpdates_newByLibraryNameAsync(ByVal LibraryName As String) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Takes LibraryName then Dname, the reverse of neither, but both strings, so swapping them
        ''' still compiles.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetDateCreatedOfSelectedItemByLibrary", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetDateCreatedOfSelectedItemByLibraryResponse")>  _
        Function GetDateCreatedOfSelectedItemByLibrary(ByVal LibraryName As String, ByVal Dname As String) As Date
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetDateCreatedOfSelectedItemByLibrary", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetDateCreatedOfSelectedItemByLibraryResponse")>  _
        Function GetDateCreatedOfSelectedItemByLibraryAsync(ByVal LibraryName As String, ByVal Dname As String) As System.Threading.Tasks.Task(Of Date)
        
        ''' <summary>
        ''' LibraryName comes before drawingName; both are strings, so argument order is the only
        ''' guard against mixing them.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetPathByLibraryName", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetPathByLibraryNameResponse")>  _
        Function GetPathByLibraryName(ByVal LibraryName As String, ByVal drawingName As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetPathByLibraryName", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetPathByLibraryNameResponse")>  _
        Function GetPathByLibraryNameAsync(ByVal LibraryName As String, ByVal drawingName As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' compTypeID is a String here, while GetSearchDataBaseModel takes ComponentTypeId as an
        ''' Integer. UnitType is an enum, which the data contract serializer writes by member name,
        ''' so both sides must define the same member names.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentData", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentDataResponse")>  _
        Function GetComponentData(ByVal ApplicationID As Integer, ByVal compTypeID As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal UnitType As SettingsEnumUnitType) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentData", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentDataResponse")>  _
        Function GetComponentDataAsync(ByVal ApplicationID As Integer, ByVal compTypeID As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal UnitType As SettingsEnumUnitType) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Same inputs as GetComponentData, with HydrawSerialNo first and IsMyOnlineData last. The
        ''' other New operations in this group likewise add a serial number and that Boolean to an
        ''' older signature.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentDataNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentDataNewResponse")>  _
        Function GetComponentDataNew(ByVal HydrawSerialNo As String, ByVal ApplicationID As Integer, ByVal compTypeID As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal UnitType As SettingsEnumUnitType, ByVal IsMyOnlineData As Boolean) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentDataNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentDataNewResponse")>  _
        Function GetComponentDataNewAsync(ByVal HydrawSerialNo As String, ByVal ApplicationID As Integer, ByVal compTypeID As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal UnitType As SettingsEnumUnitType, ByVal IsMyOnlineData As Boolean) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Takes a model code and a unit type; GetModelDataNew adds HydrawSerialNo in front and
        ''' IsMyOnlineData at the end.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelData", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelDataResponse")>  _
        Function GetModelData(ByVal modelCode As String, ByVal UnitType As SettingsEnumUnitType) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelData", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelDataResponse")>  _
        Function GetModelDataAsync(ByVal modelCode As String, ByVal UnitType As SettingsEnumUnitType) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Serial number first, Boolean last; the two strings, HydrawSerialNo and modelCode, are
        ''' adjacent, so swapping them compiles.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelDataNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelDataNewResponse")>  _
        Function GetModelDataNew(ByVal HydrawSerialNo As String, ByVal modelCode As String, ByVal UnitType As SettingsEnumUnitType, ByVal IsMyOnlineData As Boolean) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelDataNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelDataNewResponse")>  _
        Function GetModelDataNewAsync(ByVal HydrawSerialNo As String, ByVal modelCode As String, ByVal UnitType As SettingsEnumUnitType, ByVal IsMyOnlineData As Boolean) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Takes no parameters and returns a DataTable; GetManufacturersNew is the separate
        ''' operation that takes a serial number and the flag.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetManufacturers", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetManufacturersResponse")>  _
        Function GetManufacturers() As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetManufacturers", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetManufacturersResponse")>  _
        Function GetManufacturersAsync() As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' HydrawSerialNo then IsMyOnlineData.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetManufacturersNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetManufacturersNewResponse")>  _
        Function GetManufacturersNew(ByVal HydrawSerialNo As String, ByVal IsMyOnlineData As Boolean) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetManufacturersNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetManufacturersNewResponse")>  _
        Function GetManufacturersNewAsync(ByVal HydrawSerialNo As String, ByVal IsMyOnlineData As Boolean) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Takes an Integer applicationID; the New and _UNI variants prepend a serial number and
        ''' append further arguments.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithSymbol", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithSymbolResponse")>  _
        Function GetComponentTypesWithSymbol(ByVal applicationID As Integer) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithSymbol", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithSymbolResponse")>  _
        Function GetComponentTypesWithSymbolAsync(ByVal applicationID As Integer) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Extends GetComponentTypesWithSymbol with a serial number before applicationID and
        ''' IsMyOnlineData after it.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithSymbolNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithSymbolNewResponse")>  _
        Function GetComponentTypesWithSymbolNew(ByVal HydrawSerialNo As String, ByVal applicationID As Integer, ByVal IsMyOnlineData As Boolean) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithSymbolNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithSymbolNewResponse")>  _
        Function GetComponentTypesWithSymbolNewAsync(ByVal HydrawSerialNo As String, ByVal applicationID As Integer, ByVal IsMyOnlineData As Boolean) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' baseModel, HydrawSerialNo and DiskID are all strings, so only their order tells them
        ''' apart.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromBaseModel", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromBaseModelResponse")>  _
        Function GetSymbolNamesFromBaseModel(ByVal baseModel As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromBaseModel", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromBaseModelResponse")>  _
        Function GetSymbolNamesFromBaseModelAsync(ByVal baseModel As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Inserts IsMyOnlineData between HydrawSerialNo and DiskID instead of appending it, so a
        ''' call moved from the older form must add the Boolean in third place, not last.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromBaseModelNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromBaseModelNewResponse")>  _
        Function GetSymbolNamesFromBaseModelNew(ByVal baseModel As String, ByVal HydrawSerialNo As String, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromBaseModelNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromBaseModelNewResponse")>  _
        Function GetSymbolNamesFromBaseModelNewAsync(ByVal baseModel As String, ByVal HydrawSerialNo As String, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Same shape as GetSymbolNamesFromBaseModel with ModelCode in place of baseModel.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromModelCode", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromModelCodeResponse")>  _
        Function GetSymbolNamesFromModelCode(ByVal ModelCode As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromModelCode", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromModelCodeResponse")>  _
        Function GetSymbolNamesFromModelCodeAsync(ByVal ModelCode As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Like its base-model twin, it places IsMyOnlineData third, before DiskID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromModelCodeNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromModelCodeNewResponse")>  _
        Function GetSymbolNamesFromModelCodeNew(ByVal ModelCode As String, ByVal HydrawSerialNo As String, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromModelCodeNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSymbolNamesFromModelCodeNewResponse")>  _
        Function GetSymbolNamesFromModelCodeNewAsync(ByVal ModelCode As String, ByVal HydrawSerialNo As String, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Twenty positional parameters. The three filters each form a triplet (param1,
        ''' param1value1, param1value2, and so on), while their conditions Param1Cond to Param3Cond
        ''' follow the third triplet and come before UnitType. Most are strings, so a shifted
        ''' argument compiles and sends a value in the wrong element; named arguments guard against
        ''' that.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetLinkedCompData", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetLinkedCompDataResponse")>  _
        Function GetLinkedCompData(ByVal compTypeId As String, ByVal manufacturer() As String, ByVal modelCode As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal Param1Cond As String, ByVal Param2Cond As String, ByVal Param3Cond As String, ByVal UnitType As SettingsEnumUnitType, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetLinkedCompData", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetLinkedCompDataResponse")>  _
        Function GetLinkedCompDataAsync(ByVal compTypeId As String, ByVal manufacturer() As String, ByVal modelCode As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal Param1Cond As String, ByVal Param2Cond As String, ByVal Param3Cond As String, ByVal UnitType As SettingsEnumUnitType, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Request/response form of GetLinkedCompData, which moves the twenty inputs into one
        ''' request type with its own Action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetLinkedCompDataNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetLinkedCompDataNewResponse")>  _
        Function GetLinkedCompDataNew(ByVal request As GetLinkedCompDataNewRequest) As GetLinkedCompDataNewResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetLinkedCompDataNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetLinkedCompDataNewResponse")>  _
        Function GetLinkedCompDataNewAsync(ByVal request As GetLinkedCompDataNewRequest) As System.Threading.Tasks.Task(Of GetLinkedCompDataNewResponse)
        
        ''' <summary>
        ''' Also twenty parameters, but laid out differently from GetLinkedCompData: SearchBy and
        ''' ApplicationID follow the triplets, and the conditions propCond1 to propCond3 come after
        ''' UnitType, not before it. Code copied between the two calls has to be reordered.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSearchDataBaseModel", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSearchDataBaseModelResponse")>  _
        Function GetSearchDataBaseModel(ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal modelCode As String, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal SearchBy As String, ByVal ApplicationID As Integer, ByVal UnitType As SettingsEnumUnitType, ByVal propCond1 As String, ByVal propCond2 As String, ByVal propCond3 As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSearchDataBaseModel", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSearchDataBaseModelResponse")>  _
        Function GetSearchDataBaseModelAsync(ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal modelCode As String, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal SearchBy As String, ByVal ApplicationID As Integer, ByVal UnitType As SettingsEnumUnitType, ByVal propCond1 As String, ByVal propCond2 As String, ByVal propCond3 As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Request/response form of GetSearchDataBaseModel with its own Action and message types.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSearchDataBaseModelNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSearchDataBaseModelNewResponse")>  _
        Function GetSearchDataBaseModelNew(ByVal request As GetSearchDataBaseModelNewRequest) As GetSearchDataBaseModelNewResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetSearchDataBaseModelNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetSearchDataBaseModelNewResponse")>  _
        Function GetSearchDataBaseModelNewAsync(ByVal request As GetSearchDataBaseModelNewRequest) As System.Threading.Tasks.Task(Of GetSearchDataBaseModelNewResponse)
        
        ''' <summary>
        ''' Nineteen parameters in the GetSearchDataBaseModel layout without SearchBy and with
        ''' BaseModel in place of modelCode. ApplicationID and UnitType sit between the triplets and
        ''' the conditions.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelsLinkedByModelFamily", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelsLinkedByModelFamilyResponse")>  _
        Function GetModelsLinkedByModelFamily(ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal BaseModel As String, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal ApplicationID As Integer, ByVal UnitType As SettingsEnumUnitType, ByVal propCond1 As String, ByVal propCond2 As String, ByVal propCond3 As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelsLinkedByModelFamily", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelsLinkedByModelFamilyResponse")>  _
        Function GetModelsLinkedByModelFamilyAsync(ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal BaseModel As String, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal ApplicationID As Integer, ByVal UnitType As SettingsEnumUnitType, ByVal propCond1 As String, ByVal propCond2 As String, ByVal propCond3 As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Request/response form; its request type is specific to this operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelsLinkedByModelFamilyNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelsLinkedByModelFamilyNewResponse")>  _
        Function GetModelsLinkedByModelFamilyNew(ByVal request As GetModelsLinkedByModelFamilyNewRequest) As GetModelsLinkedByModelFamilyNewResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelsLinkedByModelFamilyNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelsLinkedByModelFamilyNewResponse")>  _
        Function GetModelsLinkedByModelFamilyNewAsync(ByVal request As GetModelsLinkedByModelFamilyNewRequest) As System.Threading.Tasks.Task(Of GetModelsLinkedByModelFamilyNewResponse)
        
        ''' <summary>
        ''' Returns an Object array, so each element is deserialized by its runtime type. The
        ''' known-type list on this member is what lets elements of ImageData, VisioFilesData, their
        ''' arrays or the enum be read back; other custom types would fail.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelProperties", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelPropertiesResponse")>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(Object()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(String()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(SettingsEnumUnitType))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData()))>  _
        Function GetModelProperties(ByVal CompleteModelcode As String, ByVal unitType As SettingsEnumUnitType, ByVal HydrawSerialNo As String, ByVal DiskID As String) As Object()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelProperties", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelPropertiesResponse")>  _
        Function GetModelPropertiesAsync(ByVal CompleteModelcode As String, ByVal unitType As SettingsEnumUnitType, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Threading.Tasks.Task(Of Object())
        
        ''' <summary>
        ''' Same Object-array reply and known types as GetModelProperties, with IsMyOnlineData
        ''' inserted before DiskID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelPropertiesNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelPropertiesNewResponse")>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(Object()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(ImageData))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(SettingsEnumUnitType))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(VisioFilesData()))>  _
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(String()))>  _
        Function GetModelPropertiesNew(ByVal CompleteModelcode As String, ByVal unitType As SettingsEnumUnitType, ByVal HydrawSerialNo As String, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As Object()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetModelPropertiesNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetModelPropertiesNewResponse")>  _
        Function GetModelPropertiesNewAsync(ByVal CompleteModelcode As String, ByVal unitType As SettingsEnumUnitType, ByVal HydrawSerialNo As String, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Threading.Tasks.Task(Of Object())
        
        ''' <summary>
        ''' Request/response form; the validation result is a member of
        ''' ValidateUserBySerialNumberResponse.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/ValidateUserBySerialNumber", ReplyAction:="http://tempuri.org/IHyDrawDataService/ValidateUserBySerialNumberResponse")>  _
        Function ValidateUserBySerialNumber(ByVal request As ValidateUserBySerialNumberRequest) As ValidateUserBySerialNumberResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/ValidateUserBySerialNumber", ReplyAction:="http://tempuri.org/IHyDrawDataService/ValidateUserBySerialNumberResponse")>  _
        Function ValidateUserBySerialNumberAsync(ByVal request As ValidateUserBySerialNumberRequest) As System.Threading.Tasks.Task(Of ValidateUserBySerialNumberResponse)
        
        ''' <summary>
        ''' Takes only a model code; GetComponentTypeNew and GetComponentType_UNI extend this input
        ''' in steps.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentType", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypeResponse")>  _
        Function GetComponentType(ByVal modelCode As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentType", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypeResponse")>  _
        Function GetComponentTypeAsync(ByVal modelCode As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' SerialNumber, modelCode, IsMyOnlineData; the _UNI form adds oCulture after these.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypeNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypeNewResponse")>  _
        Function GetComponentTypeNew(ByVal SerialNumber As String, ByVal modelCode As String, ByVal IsMyOnlineData As Boolean) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypeNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypeNewResponse")>  _
        Function GetComponentTypeNewAsync(ByVal SerialNumber As String, ByVal modelCode As String, ByVal IsMyOnlineData As Boolean) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Returns a DataTable for one model code; GetLinkDocsNew adds a serial number before it
        ''' and the Boolean after it.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetLinkDocs", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetLinkDocsResponse")>  _
        Function GetLinkDocs(ByVal modelCode As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetLinkDocs", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetLinkDocsResponse")>  _
        Function GetLinkDocsAsync(ByVal modelCode As String) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Same three-argument layout as GetComponentTypeNew.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetLinkDocsNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetLinkDocsNewResponse")>  _
        Function GetLinkDocsNew(ByVal SerialNumber As String, ByVal modelCode As String, ByVal IsMyOnlineData As Boolean) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetLinkDocsNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetLinkDocsNewResponse")>  _
        Function GetLinkDocsNewAsync(ByVal SerialNumber As String, ByVal modelCode As String, ByVal IsMyOnlineData As Boolean) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Takes no parameters; the New form adds a serial number and the flag, and the _UNI form
        ''' then appends oCulture.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithComponentData", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithComponentDataResponse")>  _
        Function GetComponentTypesWithComponentData() As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithComponentData", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithComponentDataResponse")>  _
        Function GetComponentTypesWithComponentDataAsync() As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' SerialNumber then IsMyOnlineData.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithComponentDataNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithComponentDataNewResponse")>  _
        Function GetComponentTypesWithComponentDataNew(ByVal SerialNumber As String, ByVal IsMyOnlineData As Boolean) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithComponentDataNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentTypesWithComponentDataNewResponse")>  _
        Function GetComponentTypesWithComponentDataNewAsync(ByVal SerialNumber As String, ByVal IsMyOnlineData As Boolean) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Takes no parameters and returns a DataTable.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetManufacturersWithComponentData", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetManufacturersWithComponentDataResponse")>  _
        Function GetManufacturersWithComponentData() As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetManufacturersWithComponentData", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetManufacturersWithComponentDataResponse")>  _
        Function GetManufacturersWithComponentDataAsync() As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' SerialNumber then IsMyOnlineData, the same layout as
        ''' GetComponentTypesWithComponentDataNew.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetManufacturersWithComponentDataNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetManufacturersWithComponentDataNewResponse")>  _
        Function GetManufacturersWithComponentDataNew(ByVal SerialNumber As String, ByVal IsMyOnlineData As Boolean) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetManufacturersWithComponentDataNew", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetManufacturersWithComponentDataNewResponse")>  _
        Function GetManufacturersWithComponentDataNewAsync(ByVal SerialNumber As String, ByVal IsMyOnlineData As Boolean) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' ComponentTypeID travels as a String here, not an Integer, so a numeric ID must be
        ''' converted to text first.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentModelProperties", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentModelPropertiesResponse")>  _
        Function GetComponentModelProperties(ByVal ComponentTypeID As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentModelProperties", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentModelPropertiesResponse")>  _
        Function GetComponentModelPropertiesAsync(ByVal ComponentTypeID As String) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' Same String input as GetComponentModelProperties but a distinct Action, so the server
        ''' runs a different operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentDesignProperties", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentDesignPropertiesResponse")>  _
        Function GetComponentDesignProperties(ByVal ComponentTypeID As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/GetComponentDesignProperties", ReplyAction:="http://tempuri.org/IHyDrawDataService/GetComponentDesignPropertiesResponse")>  _
        Function GetComponentDesignPropertiesAsync(ByVal ComponentTypeID As String) As System.Threading.Tasks.Task(Of System.Data.DataTable)
        
        ''' <summary>
        ''' The Date's Kind travels with it: a Utc value is written with a Z suffix, a Local value
        ''' with its offset and an Unspecified value with neither, so the service may read the same
        ''' clock time differently depending on how the caller built the value.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchImages", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchImagesResponse")>  _
        Function FetchImages(ByVal LibraryName As String, ByVal UpdatedServerDate As Date) As ImageData()
        
        ''' <summary>
        ''' Last Task-returning twin; awaiting it yields the ImageData array, which can be Nothing
        ''' or empty.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IHyDrawDataService/FetchImages", ReplyAction:="http://tempuri.org/IHyDrawDataService/FetchImagesResponse")>  _
        Function FetchImagesAsync(ByVal LibraryName As String, ByVal UpdatedServerDate As Date) As System.Threading.Tasks.Task(Of ImageData())
        
    End Interface
    
End Namespace
