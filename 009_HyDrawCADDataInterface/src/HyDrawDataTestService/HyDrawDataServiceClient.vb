' Forwards calls from the CAD data interface to a remote data service through a WCF ClientBase
' channel, one public method per service operation and per sync or Task form. Methods whose
' arguments are all ByVal pass them to the channel in declared order and return the reply
' unchanged, Nothing included. Methods with ByRef arguments follow a fixed path: the flattened
' overload copies every argument into a fresh request object, dispatches through the
' IHyDrawDataService interface to the Advanced request overload, writes the response's output
' fields back into the ByRef variables and then returns the result field. The class keeps no
' fields of its own, so all state lives in the base class's channel and every method on one
' instance shares it. Async forms never take ByRef arguments and exchange whole request and
' response objects where the sync form would write values back.
Imports System.ComponentModel
Imports System.ServiceModel


Namespace HyDrawDataTestService
    
    ''' <summary>
    ''' Client proxy for IHyDrawDataService built on ClientBase. Each instance owns one channel,
    ''' opened on the first call through Channel. After a communication fault that channel is
    ''' unusable: every later call fails until the instance is aborted and a new one created. Close
    ''' on a faulted client throws, so Abort is the way to release one. Most operations come in two
    ''' forms. The flattened form takes plain arguments. The request/response form carries the same
    ''' fields as one message object.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class HyDrawDataServiceClient
        Inherits System.ServiceModel.ClientBase(Of HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService)
        Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService
        
        ''' <summary>
        ''' Uses the single client endpoint configured for IHyDrawDataService. WCF throws
        ''' InvalidOperationException when configuration has no such endpoint or more than one, so
        ''' add a name with another constructor once several exist.
        ''' </summary>
        Public Sub New()
            ' The base constructor reads configuration at this point, so a bad or ambiguous
            ' endpoint is reported when the client is built, before any operation runs.
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' endpointConfigurationName must match the name of a client endpoint element for this
        ''' contract, or construction throws.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            ' Pass the name whenever the configuration lists more than one client endpoint for
            ' this contract, since the parameterless constructor cannot choose between them.
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' The string replaces the address from the named endpoint and must parse as an absolute
        ''' URI. The binding and behaviours still come from configuration.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            ' Lets one endpoint element serve several hosts: each instance swaps in its own
            ' address while the binding settings stay shared.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as the string form, but the address is already an EndpointAddress, so no URI
        ''' parsing happens here.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' An EndpointAddress can also carry an identity and headers, which the string overload
            ' has no way to express.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Reads no configuration at all. The binding must match the one the service exposes, or
        ''' calls fail at the transport or message level.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' Because nothing comes from configuration, timeouts, message size quotas and security
            ' settings all come from the Binding object the caller builds.
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Returns the ID as a String, while other methods such as GetCompTypeIDFromCompType_UNI
        ''' return an Integer, so convert before comparing.
        ''' </summary>
        Public Function GetComponentTypeIDByLibraryName(ByVal LibraryName As String, ByVal Dname As String) As String Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentTypeIDByLibraryName
            ' A sync call blocks the calling thread until the reply arrives or the binding's send
            ' timeout runs out, which raises TimeoutException rather than returning an empty
            ' string.
            Return MyBase.Channel.GetComponentTypeIDByLibraryName(LibraryName, Dname)
        End Function
        
        ''' <summary>
        ''' Faults surface when the Task is awaited, not at this call.
        ''' </summary>
        Public Function GetComponentTypeIDByLibraryNameAsync(ByVal LibraryName As String, ByVal Dname As String) As System.Threading.Tasks.Task(Of String) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentTypeIDByLibraryNameAsync
            ' No continuation is attached here, so the Task the channel creates is the one the
            ' caller awaits, and its result is the same String the sync form would return.
            Return MyBase.Channel.GetComponentTypeIDByLibraryNameAsync(LibraryName, Dname)
        End Function
        
        ''' <summary>
        ''' Date is a value type, so an absent item cannot come back as Nothing. The service either
        ''' returns some date or the call faults.
        ''' </summary>
        Public Function GetDateModifiedOfSelectedItemByLibraryName(ByVal LibraryName As String, ByVal Dname As String) As Date Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetDateModifiedOfSelectedItemByLibraryName
            ' The Date is deserialized from the message and keeps the DateTimeKind it was written
            ' with, so check Kind before comparing it with a local time.
            Return MyBase.Channel.GetDateModifiedOfSelectedItemByLibraryName(LibraryName, Dname)
        End Function
        
        ''' <summary>
        ''' Task form of GetDateModifiedOfSelectedItemByLibraryName; its result is also a Date, so a
        ''' completed Task cannot hold Nothing.
        ''' </summary>
        Public Function GetDateModifiedOfSelectedItemByLibraryNameAsync(ByVal LibraryName As String, ByVal Dname As String) As System.Threading.Tasks.Task(Of Date) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetDateModifiedOfSelectedItemByLibraryNameAsync
            ' LibraryName goes first and Dname second, as in the sync form; both are String, so a
            ' swapped pair compiles and only shows up in the reply.
            Return MyBase.Channel.GetDateModifiedOfSelectedItemByLibraryNameAsync(LibraryName, Dname)
        End Function
        
        ''' <summary>
        ''' Returns a Date value type, so a missing result cannot be Nothing.
        ''' </summary>
        Public Function GetVESTModifiedOfSelectedItemByLibraryName(ByVal LibraryName As String, ByVal Dname As String) As Date Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetVESTModifiedOfSelectedItemByLibraryName
            ' Takes the same LibraryName and Dname pair as
            ' GetDateModifiedOfSelectedItemByLibraryName but calls a separate service operation.
            Return MyBase.Channel.GetVESTModifiedOfSelectedItemByLibraryName(LibraryName, Dname)
        End Function
        
        ''' <summary>
        ''' Task form of GetVESTModifiedOfSelectedItemByLibraryName with the same two String
        ''' arguments in the same order.
        ''' </summary>
        Public Function GetVESTModifiedOfSelectedItemByLibraryNameAsync(ByVal LibraryName As String, ByVal Dname As String) As System.Threading.Tasks.Task(Of Date) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetVESTModifiedOfSelectedItemByLibraryNameAsync
            ' The Task completes with the Date, or ends faulted if the call fails.
            Return MyBase.Channel.GetVESTModifiedOfSelectedItemByLibraryNameAsync(LibraryName, Dname)
        End Function
        
        ''' <summary>
        ''' Hidden from the editor's member list at the default level, so callers see the flattened
        ''' overload first. Both reach the same operation.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetLinkedCompDataNew2020(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.GetLinkedCompDataNew2020Request) As HyDrawCAD_DataInterface.HyDrawDataTestService.GetLinkedCompDataNew2020Response Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetLinkedCompDataNew2020
            ' The request goes to the channel as given; the MaxData the service sends back is only
            ' on the response, and the request's MaxData still holds what was sent.
            Return MyBase.Channel.GetLinkedCompDataNew2020(request)
        End Function
        
        ''' <summary>
        ''' Copies each argument into a request object. Arrays and enum values are sent as given,
        ''' and MaxData is the one value written back.
        ''' </summary>
        Public Function GetLinkedCompDataNew2020(ByVal HydrawSerialNo As String, ByVal compTypeId As String, ByVal manufacturer() As String, ByVal modelCode As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal SearchCriteria() As String, ByVal SearchCondition() As String, ByVal UnitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType, ByRef MaxData As Integer, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Data.DataTable
            ' A new request is built on every call, so no field from an earlier search carries
            ' over into this one.
            Dim inValue As HyDrawCAD_DataInterface.HyDrawDataTestService.GetLinkedCompDataNew2020Request = New HyDrawCAD_DataInterface.HyDrawDataTestService.GetLinkedCompDataNew2020Request()
            inValue.HydrawSerialNo = HydrawSerialNo
            inValue.compTypeId = compTypeId
            ' The manufacturer array is stored by reference, so the request and the caller share
            ' one array while the message is written.
            inValue.manufacturer = manufacturer
            inValue.modelCode = modelCode
            inValue.symbolName = symbolName
            inValue.libraryID = libraryID
            ' SearchCriteria and SearchCondition travel as two independent arrays, each sent with
            ' exactly the elements and length the caller built.
            inValue.SearchCriteria = SearchCriteria
            inValue.SearchCondition = SearchCondition
            inValue.UnitType = UnitType
            ' Example: a caller passing 50 sends 50 here; if the response carries 120, the
            ' copy-back below leaves the caller's variable at 120.
            inValue.MaxData = MaxData
            inValue.IsMyOnlineData = IsMyOnlineData
            ' DiskID is forwarded verbatim, as in every wrapper here that takes one.
            inValue.DiskID = DiskID
            ' Calling through the interface reaches the request overload, which forwards to the
            ' channel. If that call throws, none of the copy-back lines below run, so MaxData
            ' keeps the value the caller passed in.
            Dim retVal As HyDrawCAD_DataInterface.HyDrawDataTestService.GetLinkedCompDataNew2020Response = CType(Me,HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService).GetLinkedCompDataNew2020(inValue)
            ' MaxData goes both ways. The caller's value is sent in the request, then replaced by
            ' the value in the response, so after a successful call the variable no longer holds
            ' what was sent.
            MaxData = retVal.MaxData
            ' The table is returned only after MaxData has been written, so the caller receives
            ' both outputs from the same reply; a Nothing table is passed on unchanged.
            Return retVal.GetLinkedCompDataNew2020Result
        End Function
        
        ''' <summary>
        ''' The async form takes and returns the whole message because a Task cannot fill ByRef
        ''' arguments. Read MaxData from the response object, not from a variable.
        ''' </summary>
        Public Function GetLinkedCompDataNew2020Async(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.GetLinkedCompDataNew2020Request) As System.Threading.Tasks.Task(Of HyDrawCAD_DataInterface.HyDrawDataTestService.GetLinkedCompDataNew2020Response) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetLinkedCompDataNew2020Async
            ' The caller builds and owns the request; this method hands it to the channel without
            ' checking or copying any field.
            Return MyBase.Channel.GetLinkedCompDataNew2020Async(request)
        End Function
        
        ''' <summary>
        ''' Advanced hides this request-object form from the default member list; the flattened
        ''' overload below reaches it through the interface.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetSearchDataBaseModelNew2020(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.GetSearchDataBaseModelNew2020Request) As HyDrawCAD_DataInterface.HyDrawDataTestService.GetSearchDataBaseModelNew2020Response Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetSearchDataBaseModelNew2020
            ' Returning the whole response lets a caller read the table and MaxData from one
            ' object instead of through a ByRef variable.
            Return MyBase.Channel.GetSearchDataBaseModelNew2020(request)
        End Function
        
        ''' <summary>
        ''' SearchBy is ByVal here, so the caller's string is never changed. Compare
        ''' GetSearchDataBaseModelNew2021, which writes it back.
        ''' </summary>
        Public Function GetSearchDataBaseModelNew2020(ByVal HydrawSerialNo As String, ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal modelCode As String, ByVal SearchCriteria() As String, ByVal SearchBy As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType, ByVal SearchCondition() As String, ByRef MaxData As Integer, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Data.DataTable
            ' The order of these assignments does not shape the message, because each value lands
            ' in its own named field of the request.
            Dim inValue As HyDrawCAD_DataInterface.HyDrawDataTestService.GetSearchDataBaseModelNew2020Request = New HyDrawCAD_DataInterface.HyDrawDataTestService.GetSearchDataBaseModelNew2020Request()
            inValue.HydrawSerialNo = HydrawSerialNo
            ' ComponentTypeId is an Integer in this search, unlike the String compTypeId of
            ' GetLinkedCompDataNew2020.
            inValue.ComponentTypeId = ComponentTypeId
            inValue.manufacturer = manufacturer
            inValue.modelCode = modelCode
            inValue.SearchCriteria = SearchCriteria
            ' SearchBy is sent, and nothing is copied back into the caller's string after the
            ' reply.
            inValue.SearchBy = SearchBy
            inValue.ApplicationID = ApplicationID
            inValue.UnitType = UnitType
            inValue.SearchCondition = SearchCondition
            ' Whatever the caller's MaxData holds on entry, 0 included, goes out unchanged; the
            ' service receives it as a plain Integer.
            inValue.MaxData = MaxData
            inValue.IsMyOnlineData = IsMyOnlineData
            inValue.DiskID = DiskID
            ' Dispatch through the interface reaches the Advanced request overload above, which is
            ' the only member that touches the channel for this operation.
            Dim retVal As HyDrawCAD_DataInterface.HyDrawDataTestService.GetSearchDataBaseModelNew2020Response = CType(Me,HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService).GetSearchDataBaseModelNew2020(inValue)
            ' The copy-back must come before Return; placed after it, the line would never run and
            ' the ByRef variable would never change.
            MaxData = retVal.MaxData
            ' The result table is returned exactly as received, including Nothing.
            Return retVal.GetSearchDataBaseModelNew2020Result
        End Function
        
        ''' <summary>
        ''' MaxData comes back inside the response object; there is no ByRef copy-back on this path.
        ''' </summary>
        Public Function GetSearchDataBaseModelNew2020Async(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.GetSearchDataBaseModelNew2020Request) As System.Threading.Tasks.Task(Of HyDrawCAD_DataInterface.HyDrawDataTestService.GetSearchDataBaseModelNew2020Response) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetSearchDataBaseModelNew2020Async
            ' With no ByRef arguments, the same request object can be adjusted and sent again for
            ' a follow-up search.
            Return MyBase.Channel.GetSearchDataBaseModelNew2020Async(request)
        End Function
        
        ''' <summary>
        ''' Request-object form of the model-family search, hidden from the default member list like
        ''' the other request overloads.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetModelsLinkedByModelFamilyNew2020(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.GetModelsLinkedByModelFamilyNew2020Request) As HyDrawCAD_DataInterface.HyDrawDataTestService.GetModelsLinkedByModelFamilyNew2020Response Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetModelsLinkedByModelFamilyNew2020
            ' The whole request goes to the channel; the response holds both the table and the
            ' returned MaxData.
            Return MyBase.Channel.GetModelsLinkedByModelFamilyNew2020(request)
        End Function
        
        ''' <summary>
        ''' Same pattern as GetSearchDataBaseModelNew2020, keyed by BaseModel instead of modelCode.
        ''' Only MaxData is returned besides the table.
        ''' </summary>
        Public Function GetModelsLinkedByModelFamilyNew2020(ByVal HydrawSerialNo As String, ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal BaseModel As String, ByVal SearchCriteria() As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType, ByVal SearchCondition() As String, ByRef MaxData As Integer, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Data.DataTable
            ' As in the other flattened wrappers, a fresh request per call keeps searches
            ' independent.
            Dim inValue As HyDrawCAD_DataInterface.HyDrawDataTestService.GetModelsLinkedByModelFamilyNew2020Request = New HyDrawCAD_DataInterface.HyDrawDataTestService.GetModelsLinkedByModelFamilyNew2020Request()
            inValue.HydrawSerialNo = HydrawSerialNo
            inValue.ComponentTypeId = ComponentTypeId
            inValue.manufacturer = manufacturer
            ' BaseModel takes the place modelCode has in GetSearchDataBaseModelNew2020.
            inValue.BaseModel = BaseModel
            inValue.SearchCriteria = SearchCriteria
            ' No SearchBy field is set here, unlike GetSearchDataBaseModelNew2020.
            inValue.ApplicationID = ApplicationID
            inValue.UnitType = UnitType
            inValue.SearchCondition = SearchCondition
            ' Example: passing 10 sends 10; a response carrying 10 leaves the variable unchanged,
            ' and any other value replaces it.
            inValue.MaxData = MaxData
            inValue.IsMyOnlineData = IsMyOnlineData
            inValue.DiskID = DiskID
            ' The interface cast sends this through the request overload above rather than
            ' straight to the channel.
            Dim retVal As HyDrawCAD_DataInterface.HyDrawDataTestService.GetModelsLinkedByModelFamilyNew2020Response = CType(Me,HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService).GetModelsLinkedByModelFamilyNew2020(inValue)
            ' Written only when the call returns normally; a thrown exception skips this and the
            ' caller keeps its original MaxData.
            MaxData = retVal.MaxData
            ' The model-family table comes back exactly as the service sent it.
            Return retVal.GetModelsLinkedByModelFamilyNew2020Result
        End Function
        
        ''' <summary>
        ''' Task form of GetModelsLinkedByModelFamilyNew2020; the returned MaxData is read from the
        ''' response the Task yields.
        ''' </summary>
        Public Function GetModelsLinkedByModelFamilyNew2020Async(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.GetModelsLinkedByModelFamilyNew2020Request) As System.Threading.Tasks.Task(Of HyDrawCAD_DataInterface.HyDrawDataTestService.GetModelsLinkedByModelFamilyNew2020Response) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetModelsLinkedByModelFamilyNew2020Async
            ' No ByRef copy-back is possible on this path, so the caller's own variables are never
            ' touched.
            Return MyBase.Channel.GetModelsLinkedByModelFamilyNew2020Async(request)
        End Function
        
        ''' <summary>
        ''' TableName goes to the service as a plain string; no check is made here.
        ''' </summary>
        Public Function GetTableData(ByVal TableName As String) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetTableData
            ' The DataTable is whatever the service serialized; its columns and row count are not
            ' checked on this side.
            Return MyBase.Channel.GetTableData(TableName)
        End Function
        
        ''' <summary>
        ''' Task form of GetTableData with the same single TableName argument.
        ''' </summary>
        Public Function GetTableDataAsync(ByVal TableName As String) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetTableDataAsync
            ' Completes with the table, or with Nothing if the service sent none.
            Return MyBase.Channel.GetTableDataAsync(TableName)
        End Function
        
        ''' <summary>
        ''' Both strings are forwarded as given; the table returned depends entirely on the service.
        ''' </summary>
        Public Function GetMasterTableByModelFamily(ByVal ModelFamily As String, ByVal TableName As String) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetMasterTableByModelFamily
            ' ModelFamily comes first and TableName second; both are String, so a swapped pair
            ' compiles and is only noticed in the result.
            Return MyBase.Channel.GetMasterTableByModelFamily(ModelFamily, TableName)
        End Function
        
        ''' <summary>
        ''' Task form of GetMasterTableByModelFamily, arguments in the same order.
        ''' </summary>
        Public Function GetMasterTableByModelFamilyAsync(ByVal ModelFamily As String, ByVal TableName As String) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetMasterTableByModelFamilyAsync
            ' The table the Task yields is the one the service returned.
            Return MyBase.Channel.GetMasterTableByModelFamilyAsync(ModelFamily, TableName)
        End Function
        
        ''' <summary>
        ''' Same as GetMasterTableByModelFamily, but selected by CompType.
        ''' </summary>
        Public Function GetMasterTableByComponentType(ByVal CompType As String, ByVal TableName As String) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetMasterTableByComponentType
            ' CompType is a name given as a String, not an Integer ID; TableName stays second as
            ' in the model-family form.
            Return MyBase.Channel.GetMasterTableByComponentType(CompType, TableName)
        End Function
        
        ''' <summary>
        ''' Task form of GetMasterTableByComponentType.
        ''' </summary>
        Public Function GetMasterTableByComponentTypeAsync(ByVal CompType As String, ByVal TableName As String) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetMasterTableByComponentTypeAsync
            ' Arguments go out in the same order as the sync form.
            Return MyBase.Channel.GetMasterTableByComponentTypeAsync(CompType, TableName)
        End Function
        
        ''' <summary>
        ''' LibraryID is an Integer here, while the drawing-file methods identify libraries by name.
        ''' </summary>
        Public Function GetModelDataLinkedToSymbol(ByVal symbolName As String, ByVal LibraryID As Integer) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetModelDataLinkedToSymbol
            ' symbolName comes first; LibraryID is the same kind of Integer key the flattened
            ' search methods take as libraryID.
            Return MyBase.Channel.GetModelDataLinkedToSymbol(symbolName, LibraryID)
        End Function
        
        ''' <summary>
        ''' Task form of GetModelDataLinkedToSymbol.
        ''' </summary>
        Public Function GetModelDataLinkedToSymbolAsync(ByVal symbolName As String, ByVal LibraryID As Integer) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetModelDataLinkedToSymbolAsync
            ' The table the Task yields is passed through unchanged.
            Return MyBase.Channel.GetModelDataLinkedToSymbolAsync(symbolName, LibraryID)
        End Function
        
        ''' <summary>
        ''' The Integer argument is named ByValcompID. oCulture is sent as a plain string and not
        ''' checked on this side.
        ''' </summary>
        Public Function GetCompTypeFromCompTypeID_UNI(ByVal ByValcompID As Integer, ByVal oCulture As String) As String Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetCompTypeFromCompTypeID_UNI
            ' Looks up a String from an Integer; GetCompTypeIDFromCompType_UNI goes the other way
            ' and also takes an AppID.
            Return MyBase.Channel.GetCompTypeFromCompTypeID_UNI(ByValcompID, oCulture)
        End Function
        
        ''' <summary>
        ''' Task form of GetCompTypeFromCompTypeID_UNI with the same two arguments.
        ''' </summary>
        Public Function GetCompTypeFromCompTypeID_UNIAsync(ByVal ByValcompID As Integer, ByVal oCulture As String) As System.Threading.Tasks.Task(Of String) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetCompTypeFromCompTypeID_UNIAsync
            ' The String result may be Nothing if the service sends none; no substitute is made
            ' here.
            Return MyBase.Channel.GetCompTypeFromCompTypeID_UNIAsync(ByValcompID, oCulture)
        End Function
        
        ''' <summary>
        ''' The result is a single string; modelCode and oCulture are sent unchanged.
        ''' </summary>
        Public Function GetComponentType_UNI(ByVal SerialNumber As String, ByVal modelCode As String, ByVal IsMyOnlineData As Boolean, ByVal oCulture As String) As String Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentType_UNI
            ' Four arguments in fixed order: SerialNumber, modelCode, IsMyOnlineData, oCulture;
            ' the two leading Strings can be swapped without a compile error.
            Return MyBase.Channel.GetComponentType_UNI(SerialNumber, modelCode, IsMyOnlineData, oCulture)
        End Function
        
        ''' <summary>
        ''' Task form of GetComponentType_UNI.
        ''' </summary>
        Public Function GetComponentType_UNIAsync(ByVal SerialNumber As String, ByVal modelCode As String, ByVal IsMyOnlineData As Boolean, ByVal oCulture As String) As System.Threading.Tasks.Task(Of String) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentType_UNIAsync
            ' Same four arguments, same order, forwarded unchanged.
            Return MyBase.Channel.GetComponentType_UNIAsync(SerialNumber, modelCode, IsMyOnlineData, oCulture)
        End Function
        
        ''' <summary>
        ''' The table shape is decided by the service; IsMyOnlineData and oCulture are just
        ''' forwarded.
        ''' </summary>
        Public Function GetComponentTypesWithComponentData_UNI(ByVal SerialNumber As String, ByVal IsMyOnlineData As Boolean, ByVal oCulture As String) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentTypesWithComponentData_UNI
            ' SerialNumber leads, then the flag, then the culture string; the reply table is
            ' returned as received.
            Return MyBase.Channel.GetComponentTypesWithComponentData_UNI(SerialNumber, IsMyOnlineData, oCulture)
        End Function
        
        ''' <summary>
        ''' Task form of GetComponentTypesWithComponentData_UNI.
        ''' </summary>
        Public Function GetComponentTypesWithComponentData_UNIAsync(ByVal SerialNumber As String, ByVal IsMyOnlineData As Boolean, ByVal oCulture As String) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentTypesWithComponentData_UNIAsync
            ' Arguments are forwarded in declared order.
            Return MyBase.Channel.GetComponentTypesWithComponentData_UNIAsync(SerialNumber, IsMyOnlineData, oCulture)
        End Function
        
        ''' <summary>
        ''' applicationID and oCulture are forwarded unchanged; no local filtering happens.
        ''' </summary>
        Public Function GetComponentTypesWithSymbol_UNI(ByVal HydrawSerialNo As String, ByVal applicationID As Integer, ByVal IsMyOnlineData As Boolean, ByVal oCulture As String) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentTypesWithSymbol_UNI
            ' HydrawSerialNo and applicationID come first, then IsMyOnlineData and oCulture;
            ' compare GetComponentTypesWithSymbolNew, which takes no culture string.
            Return MyBase.Channel.GetComponentTypesWithSymbol_UNI(HydrawSerialNo, applicationID, IsMyOnlineData, oCulture)
        End Function
        
        ''' <summary>
        ''' Task form of GetComponentTypesWithSymbol_UNI.
        ''' </summary>
        Public Function GetComponentTypesWithSymbol_UNIAsync(ByVal HydrawSerialNo As String, ByVal applicationID As Integer, ByVal IsMyOnlineData As Boolean, ByVal oCulture As String) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentTypesWithSymbol_UNIAsync
            ' The table the Task yields is the service's reply, unfiltered.
            Return MyBase.Channel.GetComponentTypesWithSymbol_UNIAsync(HydrawSerialNo, applicationID, IsMyOnlineData, oCulture)
        End Function
        
        ''' <summary>
        ''' Returns an Integer ID from a name, the reverse direction of
        ''' GetCompTypeFromCompTypeID_UNI.
        ''' </summary>
        Public Function GetCompTypeIDFromCompType_UNI(ByVal compType As String, ByVal AppID As Integer, ByVal oCulture As String) As Integer Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetCompTypeIDFromCompType_UNI
            ' compType is the name and AppID an Integer; a transport failure throws instead of
            ' producing 0, so 0 is never a failure signal from this method.
            Return MyBase.Channel.GetCompTypeIDFromCompType_UNI(compType, AppID, oCulture)
        End Function
        
        ''' <summary>
        ''' Task form of GetCompTypeIDFromCompType_UNI; the Task yields an Integer.
        ''' </summary>
        Public Function GetCompTypeIDFromCompType_UNIAsync(ByVal compType As String, ByVal AppID As Integer, ByVal oCulture As String) As System.Threading.Tasks.Task(Of Integer) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetCompTypeIDFromCompType_UNIAsync
            ' Arguments are forwarded in the same order as the sync form.
            Return MyBase.Channel.GetCompTypeIDFromCompType_UNIAsync(compType, AppID, oCulture)
        End Function
        
        ''' <summary>
        ''' Both flags are sent as given, so every combination is reached by separate calls.
        ''' </summary>
        Public Function GetCompTypeGroup(ByVal ApplicationId As Integer, ByVal IsAccessory As Boolean, ByVal IsSubSystem As Boolean) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetCompTypeGroup
            ' IsAccessory and IsSubSystem are adjacent Booleans, so named arguments guard against
            ' swapping them.
            Return MyBase.Channel.GetCompTypeGroup(ApplicationId, IsAccessory, IsSubSystem)
        End Function
        
        ''' <summary>
        ''' Task form of GetCompTypeGroup.
        ''' </summary>
        Public Function GetCompTypeGroupAsync(ByVal ApplicationId As Integer, ByVal IsAccessory As Boolean, ByVal IsSubSystem As Boolean) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetCompTypeGroupAsync
            ' Both flags go out exactly as passed.
            Return MyBase.Channel.GetCompTypeGroupAsync(ApplicationId, IsAccessory, IsSubSystem)
        End Function
        
        ''' <summary>
        ''' Request-object form of the linked-symbol search, hidden from the default member list.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetLinkedSymbolData2020(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.GetLinkedSymbolData2020Request) As HyDrawCAD_DataInterface.HyDrawDataTestService.GetLinkedSymbolData2020Response Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetLinkedSymbolData2020
            ' The response carries the table and the returned MaxData together.
            Return MyBase.Channel.GetLinkedSymbolData2020(request)
        End Function
        
        ''' <summary>
        ''' No compTypeId here, unlike GetLinkedCompDataNew2020. MaxData is the only value copied
        ''' back.
        ''' </summary>
        Public Function GetLinkedSymbolData2020(ByVal HydrawSerialNo As String, ByVal manufacturer() As String, ByVal modelCode As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal SearchCriteria() As String, ByVal SearchCondition() As String, ByVal UnitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType, ByRef MaxData As Integer, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Data.DataTable
            ' A fresh request per call, as in the other flattened searches.
            Dim inValue As HyDrawCAD_DataInterface.HyDrawDataTestService.GetLinkedSymbolData2020Request = New HyDrawCAD_DataInterface.HyDrawDataTestService.GetLinkedSymbolData2020Request()
            inValue.HydrawSerialNo = HydrawSerialNo
            ' manufacturer is a String array here, while
            ' GetSymbolsLinkedToBaseModelManufacturerNCompTypeID takes a single string.
            inValue.manufacturer = manufacturer
            inValue.modelCode = modelCode
            inValue.symbolName = symbolName
            ' libraryID is an Integer key sent unchanged.
            inValue.libraryID = libraryID
            inValue.SearchCriteria = SearchCriteria
            inValue.SearchCondition = SearchCondition
            inValue.UnitType = UnitType
            ' Example: sending 25 and receiving 40 leaves the caller's variable at 40 once the
            ' call returns.
            inValue.MaxData = MaxData
            inValue.IsMyOnlineData = IsMyOnlineData
            inValue.DiskID = DiskID
            ' Dispatch goes through the interface to the request overload above.
            Dim retVal As HyDrawCAD_DataInterface.HyDrawDataTestService.GetLinkedSymbolData2020Response = CType(Me,HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService).GetLinkedSymbolData2020(inValue)
            ' Written only after a normal return; on an exception the caller's MaxData keeps its
            ' original value.
            MaxData = retVal.MaxData
            ' The linked-symbol table is returned as received.
            Return retVal.GetLinkedSymbolData2020Result
        End Function
        
        ''' <summary>
        ''' The response object holds both the table and the returned MaxData.
        ''' </summary>
        Public Function GetLinkedSymbolData2020Async(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.GetLinkedSymbolData2020Request) As System.Threading.Tasks.Task(Of HyDrawCAD_DataInterface.HyDrawDataTestService.GetLinkedSymbolData2020Response) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetLinkedSymbolData2020Async
            ' As with the other request forms, the request object is not updated; all outputs are
            ' on the response.
            Return MyBase.Channel.GetLinkedSymbolData2020Async(request)
        End Function
        
        ''' <summary>
        ''' CompTypeID is an Integer array while Manfacturer is a single string. Mixing these up
        ''' with GetSymbolsNameFromManufacturerNCompType, which takes String component types, fails
        ''' to compile rather than at the service.
        ''' </summary>
        Public Function GetSymbolsLinkedToBaseModelManufacturerNCompTypeID(ByVal HydrawSerialNo As String, ByVal Manfacturer As String, ByVal LibraryID As Integer, ByVal CompTypeID() As Integer, ByVal baseModel As String, ByVal IsMyOnlineData As Boolean) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetSymbolsLinkedToBaseModelManufacturerNCompTypeID
            ' The CompTypeID array is sent whole; an empty array and Nothing both reach the
            ' service exactly as the caller passed them.
            Return MyBase.Channel.GetSymbolsLinkedToBaseModelManufacturerNCompTypeID(HydrawSerialNo, Manfacturer, LibraryID, CompTypeID, baseModel, IsMyOnlineData)
        End Function
        
        ''' <summary>
        ''' Task form with the same six arguments in the same order.
        ''' </summary>
        Public Function GetSymbolsLinkedToBaseModelManufacturerNCompTypeIDAsync(ByVal HydrawSerialNo As String, ByVal Manfacturer As String, ByVal LibraryID As Integer, ByVal CompTypeID() As Integer, ByVal baseModel As String, ByVal IsMyOnlineData As Boolean) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetSymbolsLinkedToBaseModelManufacturerNCompTypeIDAsync
            ' The Task yields the table the service returned.
            Return MyBase.Channel.GetSymbolsLinkedToBaseModelManufacturerNCompTypeIDAsync(HydrawSerialNo, Manfacturer, LibraryID, CompTypeID, baseModel, IsMyOnlineData)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetSearchDataBaseModelNew2021(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.GetSearchDataBaseModelNew2021Request) As HyDrawCAD_DataInterface.HyDrawDataTestService.GetSearchDataBaseModelNew2021Response Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetSearchDataBaseModelNew2021
            ' Request-object form of GetSearchDataBaseModelNew2021; its response carries SearchBy
            ' and MaxData.
            Return MyBase.Channel.GetSearchDataBaseModelNew2021(request)
        End Function
        
        ''' <summary>
        ''' Unlike GetSearchDataBaseModelNew2020, SearchBy is ByRef here. The service's SearchBy
        ''' replaces the caller's string, so a variable reused across searches may change between
        ''' calls.
        ''' </summary>
        Public Function GetSearchDataBaseModelNew2021(ByVal HydrawSerialNo As String, ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal modelCode As String, ByVal SearchCriteria() As String, ByRef SearchBy As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType, ByVal SearchCondition() As String, ByRef MaxData As Integer, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Data.DataTable
            ' Built fresh per call, so a SearchBy returned earlier is not resent unless the caller
            ' passes it again.
            Dim inValue As HyDrawCAD_DataInterface.HyDrawDataTestService.GetSearchDataBaseModelNew2021Request = New HyDrawCAD_DataInterface.HyDrawDataTestService.GetSearchDataBaseModelNew2021Request()
            inValue.HydrawSerialNo = HydrawSerialNo
            inValue.ComponentTypeId = ComponentTypeId
            inValue.manufacturer = manufacturer
            inValue.modelCode = modelCode
            inValue.SearchCriteria = SearchCriteria
            ' Example: a caller sending "A" whose response carries "B" ends up holding "B" in its
            ' variable.
            inValue.SearchBy = SearchBy
            inValue.ApplicationID = ApplicationID
            inValue.UnitType = UnitType
            inValue.SearchCondition = SearchCondition
            ' The caller's MaxData on entry is what the service receives.
            inValue.MaxData = MaxData
            inValue.IsMyOnlineData = IsMyOnlineData
            inValue.DiskID = DiskID
            ' The interface cast reaches the Advanced request overload above.
            Dim retVal As HyDrawCAD_DataInterface.HyDrawDataTestService.GetSearchDataBaseModelNew2021Response = CType(Me,HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService).GetSearchDataBaseModelNew2021(inValue)
            ' SearchBy is copied back before MaxData. Both assignments happen only after the call
            ' returns without an exception.
            SearchBy = retVal.SearchBy
            ' MaxData follows SearchBy, and both come from the same response object, so they
            ' describe one reply.
            MaxData = retVal.MaxData
            ' The table is returned only after both ByRef variables hold the response values.
            Return retVal.GetSearchDataBaseModelNew2021Result
        End Function
        
        ''' <summary>
        ''' Both SearchBy and MaxData come back only on the response object here.
        ''' </summary>
        Public Function GetSearchDataBaseModelNew2021Async(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.GetSearchDataBaseModelNew2021Request) As System.Threading.Tasks.Task(Of HyDrawCAD_DataInterface.HyDrawDataTestService.GetSearchDataBaseModelNew2021Response) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetSearchDataBaseModelNew2021Async
            ' The returned SearchBy and MaxData must be read from the response; the request keeps
            ' the values that were sent.
            Return MyBase.Channel.GetSearchDataBaseModelNew2021Async(request)
        End Function
        
        ''' <summary>
        ''' Takes no symbol table, unlike FetchMenuDataTable_new.
        ''' </summary>
        Public Function FetchMenuDataTable(ByVal HyDrawSerialNo As String, ByVal LibraryName As String, ByVal DiskID As String) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchMenuDataTable
            ' Three Strings in fixed order: HyDrawSerialNo, LibraryName, DiskID; none is checked
            ' before sending.
            Return MyBase.Channel.FetchMenuDataTable(HyDrawSerialNo, LibraryName, DiskID)
        End Function
        
        ''' <summary>
        ''' Task form of FetchMenuDataTable.
        ''' </summary>
        Public Function FetchMenuDataTableAsync(ByVal HyDrawSerialNo As String, ByVal LibraryName As String, ByVal DiskID As String) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchMenuDataTableAsync
            ' Arguments are forwarded in the same order as the sync form.
            Return MyBase.Channel.FetchMenuDataTableAsync(HyDrawSerialNo, LibraryName, DiskID)
        End Function
        
        ''' <summary>
        ''' Request-object form of FetchUpdatedVisioFiles, hidden from the default member list.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function FetchUpdatedVisioFiles(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchUpdatedVisioFilesRequest) As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchUpdatedVisioFilesResponse Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchUpdatedVisioFiles
            ' The response holds the file array, IsWholeLibraryUpdated and LastModifiedDate.
            Return MyBase.Channel.FetchUpdatedVisioFiles(request)
        End Function
        
        ''' <summary>
        ''' IsWholeLibraryUpdated and LastModifiedDate are sent in and replaced by the response
        ''' values. The library name, drawing list and IsVisioUpdate are input only.
        ''' </summary>
        Public Function FetchUpdatedVisioFiles(ByVal LibraryName As String, ByVal DrawingNames() As Object, ByRef IsWholeLibraryUpdated As Boolean, ByRef LastModifiedDate As Date, ByVal IsVisioUpdate As Boolean) As HyDrawCAD_DataInterface.HyDrawDataTestService.VisioFilesData()
            ' A fresh request per call carries both ByRef values out as they stand on entry.
            Dim inValue As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchUpdatedVisioFilesRequest = New HyDrawCAD_DataInterface.HyDrawDataTestService.FetchUpdatedVisioFilesRequest()
            inValue.LibraryName = LibraryName
            ' DrawingNames is an Object array, so any element type compiles, but only types the
            ' contract's serializer knows can be written into the message.
            inValue.DrawingNames = DrawingNames
            ' Example: True goes out; if the response carries False, the caller's flag reads False
            ' afterwards.
            inValue.IsWholeLibraryUpdated = IsWholeLibraryUpdated
            ' Date is a value type, so a caller with no date yet sends Date.MinValue rather than
            ' Nothing.
            inValue.LastModifiedDate = LastModifiedDate
            inValue.IsVisioUpdate = IsVisioUpdate
            ' Dispatch goes through the interface to the Advanced request overload above.
            Dim retVal As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchUpdatedVisioFilesResponse = CType(Me,HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService).FetchUpdatedVisioFiles(inValue)
            ' Both ByRef values are overwritten only after a successful call; on an exception they
            ' keep the caller's values.
            IsWholeLibraryUpdated = retVal.IsWholeLibraryUpdated
            ' Both ByRef values come from the same response, so they always describe one reply.
            LastModifiedDate = retVal.LastModifiedDate
            ' The VisioFilesData array is returned as received; Nothing and an empty array both
            ' pass through unchanged.
            Return retVal.FetchUpdatedVisioFilesResult
        End Function
        
        ''' <summary>
        ''' IsWholeLibraryUpdated and LastModifiedDate are read from the response; the request
        ''' object is not updated.
        ''' </summary>
        Public Function FetchUpdatedVisioFilesAsync(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchUpdatedVisioFilesRequest) As System.Threading.Tasks.Task(Of HyDrawCAD_DataInterface.HyDrawDataTestService.FetchUpdatedVisioFilesResponse) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchUpdatedVisioFilesAsync
            ' Task form: the caller reads IsWholeLibraryUpdated and LastModifiedDate from the
            ' response it yields.
            Return MyBase.Channel.FetchUpdatedVisioFilesAsync(request)
        End Function
        
        ''' <summary>
        ''' Request-object form of FetchNewVisioFiles, hidden from the default member list.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function FetchNewVisioFiles(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchNewVisioFilesRequest) As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchNewVisioFilesResponse Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchNewVisioFiles
            ' The response carries the file array, the flag and CreatedDate.
            Return MyBase.Channel.FetchNewVisioFiles(request)
        End Function
        
        ''' <summary>
        ''' Same shape as FetchUpdatedVisioFiles, but the date sent and returned is CreatedDate
        ''' rather than LastModifiedDate.
        ''' </summary>
        Public Function FetchNewVisioFiles(ByVal LibraryName As String, ByVal DrawingNames() As Object, ByRef IsWholeLibraryUpdated As Boolean, ByRef CreatedDate As Date, ByVal IsVisioUpdate As Boolean) As HyDrawCAD_DataInterface.HyDrawDataTestService.VisioFilesData()
            ' Built fresh per call, like every request object here.
            Dim inValue As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchNewVisioFilesRequest = New HyDrawCAD_DataInterface.HyDrawDataTestService.FetchNewVisioFilesRequest()
            inValue.LibraryName = LibraryName
            ' The Object array goes out by reference; its elements must be serializable.
            inValue.DrawingNames = DrawingNames
            inValue.IsWholeLibraryUpdated = IsWholeLibraryUpdated
            ' An unset CreatedDate goes out as Date.MinValue, the default of the value type.
            inValue.CreatedDate = CreatedDate
            inValue.IsVisioUpdate = IsVisioUpdate
            ' The interface cast reaches the Advanced request overload above.
            Dim retVal As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchNewVisioFilesResponse = CType(Me,HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService).FetchNewVisioFiles(inValue)
            ' Neither ByRef value changes if the call throws; both change together after a normal
            ' return.
            IsWholeLibraryUpdated = retVal.IsWholeLibraryUpdated
            CreatedDate = retVal.CreatedDate
            ' The file array is returned as received.
            Return retVal.FetchNewVisioFilesResult
        End Function
        
        ''' <summary>
        ''' The returned CreatedDate and IsWholeLibraryUpdated are on the response, not the request.
        ''' </summary>
        Public Function FetchNewVisioFilesAsync(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchNewVisioFilesRequest) As System.Threading.Tasks.Task(Of HyDrawCAD_DataInterface.HyDrawDataTestService.FetchNewVisioFilesResponse) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchNewVisioFilesAsync
            ' Task form; nothing is written into the request object.
            Return MyBase.Channel.FetchNewVisioFilesAsync(request)
        End Function
        
        ''' <summary>
        ''' Request-object form of FetchDatabaseForModifiedSymbolsAndServerDate, hidden from the
        ''' default member list.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function FetchDatabaseForModifiedSymbolsAndServerDate(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchDatabaseForModifiedSymbolsAndServerDateRequest) As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchDatabaseForModifiedSymbolsAndServerDateResponse Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchDatabaseForModifiedSymbolsAndServerDate
            ' Returns the whole response, including the table and the returned lastModifiedDate.
            Return MyBase.Channel.FetchDatabaseForModifiedSymbolsAndServerDate(request)
        End Function
        
        ''' <summary>
        ''' IsWholeLibUpdated is ByVal here, unlike IsWholeLibraryUpdated in FetchUpdatedVisioFiles,
        ''' so this call cannot change the caller's flag. Only lastModifiedDate comes back.
        ''' </summary>
        Public Function FetchDatabaseForModifiedSymbolsAndServerDate(ByVal HyDrawSerialNo As String, ByVal Libraryname As String, ByVal DrawingNames() As Object, ByVal IsWholeLibUpdated As Boolean, ByRef lastModifiedDate As Date, ByVal DiskID As String) As System.Data.DataTable
            ' A fresh request per call.
            Dim inValue As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchDatabaseForModifiedSymbolsAndServerDateRequest = New HyDrawCAD_DataInterface.HyDrawDataTestService.FetchDatabaseForModifiedSymbolsAndServerDateRequest()
            ' HyDrawSerialNo and DiskID are part of this request but not of
            ' FetchUpdatedVisioFiles; the two operations take different message shapes.
            inValue.HyDrawSerialNo = HyDrawSerialNo
            inValue.Libraryname = Libraryname
            inValue.DrawingNames = DrawingNames
            ' IsWholeLibUpdated is copied in and never read back after the call.
            inValue.IsWholeLibUpdated = IsWholeLibUpdated
            ' Example: sending D1 and receiving D2 leaves the caller's variable at D2.
            inValue.lastModifiedDate = lastModifiedDate
            inValue.DiskID = DiskID
            ' The interface cast reaches the request overload above.
            Dim retVal As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchDatabaseForModifiedSymbolsAndServerDateResponse = CType(Me,HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService).FetchDatabaseForModifiedSymbolsAndServerDate(inValue)
            ' The only copy-back; it runs only after a normal return.
            lastModifiedDate = retVal.lastModifiedDate
            ' The table is returned as received, including Nothing.
            Return retVal.FetchDatabaseForModifiedSymbolsAndServerDateResult
        End Function
        
        ''' <summary>
        ''' The returned lastModifiedDate is on the response object.
        ''' </summary>
        Public Function FetchDatabaseForModifiedSymbolsAndServerDateAsync(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchDatabaseForModifiedSymbolsAndServerDateRequest) As System.Threading.Tasks.Task(Of HyDrawCAD_DataInterface.HyDrawDataTestService.FetchDatabaseForModifiedSymbolsAndServerDateResponse) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchDatabaseForModifiedSymbolsAndServerDateAsync
            ' Task form; the returned lastModifiedDate is read from the response the Task yields.
            Return MyBase.Channel.FetchDatabaseForModifiedSymbolsAndServerDateAsync(request)
        End Function
        
        ''' <summary>
        ''' Request-object form of FetchDatabaseForNewSymbolsAndServerDate, hidden from the default
        ''' member list.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function FetchDatabaseForNewSymbolsAndServerDate(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchDatabaseForNewSymbolsAndServerDateRequest) As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchDatabaseForNewSymbolsAndServerDateResponse Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchDatabaseForNewSymbolsAndServerDate
            ' The response holds the table and the returned CreatedDate.
            Return MyBase.Channel.FetchDatabaseForNewSymbolsAndServerDate(request)
        End Function
        
        ''' <summary>
        ''' CreatedDate is the only value copied back. The returned DataTable and the date come from
        ''' the same response.
        ''' </summary>
        Public Function FetchDatabaseForNewSymbolsAndServerDate(ByVal HyDrawSerialNo As String, ByVal Libraryname As String, ByVal DrawingNames() As Object, ByVal IsWholeLibUpdated As Boolean, ByRef CreatedDate As Date, ByVal DiskID As String) As System.Data.DataTable
            ' A fresh request per call.
            Dim inValue As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchDatabaseForNewSymbolsAndServerDateRequest = New HyDrawCAD_DataInterface.HyDrawDataTestService.FetchDatabaseForNewSymbolsAndServerDateRequest()
            inValue.HyDrawSerialNo = HyDrawSerialNo
            inValue.Libraryname = Libraryname
            inValue.DrawingNames = DrawingNames
            ' IsWholeLibUpdated is ByVal, so the caller's flag cannot change here.
            inValue.IsWholeLibUpdated = IsWholeLibUpdated
            ' The caller's CreatedDate goes out; an unset one is Date.MinValue.
            inValue.CreatedDate = CreatedDate
            inValue.DiskID = DiskID
            ' The interface cast reaches the request overload above.
            Dim retVal As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchDatabaseForNewSymbolsAndServerDateResponse = CType(Me,HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService).FetchDatabaseForNewSymbolsAndServerDate(inValue)
            ' Overwritten only after a normal return, from the same response that carries the
            ' table.
            CreatedDate = retVal.CreatedDate
            ' The table is returned as received.
            Return retVal.FetchDatabaseForNewSymbolsAndServerDateResult
        End Function
        
        ''' <summary>
        ''' The returned CreatedDate is on the response object.
        ''' </summary>
        Public Function FetchDatabaseForNewSymbolsAndServerDateAsync(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchDatabaseForNewSymbolsAndServerDateRequest) As System.Threading.Tasks.Task(Of HyDrawCAD_DataInterface.HyDrawDataTestService.FetchDatabaseForNewSymbolsAndServerDateResponse) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchDatabaseForNewSymbolsAndServerDateAsync
            ' Task form; the caller does the copy-back itself by reading the response.
            Return MyBase.Channel.FetchDatabaseForNewSymbolsAndServerDateAsync(request)
        End Function
        
        ''' <summary>
        ''' Implements IHyDrawDataService.GetData under a different member name. Calls to GetData on
        ''' the class bind to the ByRef string overload, and the request/response form is reached
        ''' through this name or the interface.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function HyDrawDataTestService_IHyDrawDataService_GetData(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.GetDataRequest) As HyDrawCAD_DataInterface.HyDrawDataTestService.GetDataResponse Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetData
            ' The only member that sends GetData on the channel; the ByRef overload below depends
            ' on it.
            Return MyBase.Channel.GetData(request)
        End Function
        
        ''' <summary>
        ''' str is ByRef: the caller's string is sent and replaced by the response's str, even when
        ''' the service returns it unchanged.
        ''' </summary>
        Public Function GetData(ByRef str As String) As System.Data.DataTable
            ' A fresh request holds the single str field.
            Dim inValue As HyDrawCAD_DataInterface.HyDrawDataTestService.GetDataRequest = New HyDrawCAD_DataInterface.HyDrawDataTestService.GetDataRequest()
            ' Example: str = "A" goes out; a response str of "B" leaves the caller holding "B",
            ' and a Nothing response str leaves it Nothing.
            inValue.str = str
            ' The cast routes to the interface member, which the class implements under the longer
            ' name above, since the class-level GetData name belongs to this String overload.
            Dim retVal As HyDrawCAD_DataInterface.HyDrawDataTestService.GetDataResponse = CType(Me,HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService).GetData(inValue)
            ' Runs only after a normal return; an exception leaves the caller's string as it was.
            str = retVal.str
            ' The table is returned after str has been written back.
            Return retVal.GetDataResult
        End Function
        
        ''' <summary>
        ''' The returned str is on the response, and the request's str keeps what was sent.
        ''' </summary>
        Public Function GetDataAsync(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.GetDataRequest) As System.Threading.Tasks.Task(Of HyDrawCAD_DataInterface.HyDrawDataTestService.GetDataResponse) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetDataAsync
            ' Task form; the returned str must be read from the response the Task yields.
            Return MyBase.Channel.GetDataAsync(request)
        End Function
        
        ''' <summary>
        ''' The Boolean result is the only outcome reported. A transport failure throws instead of
        ''' returning False.
        ''' </summary>
        Public Function SaveSelectedModelInfo(ByVal Modelcode As String, ByVal ModelFamily As String, ByVal ManufacturerName As String, ByVal ComponentType As String, ByVal SymbolName As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As Boolean Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.SaveSelectedModelInfo
            ' Seven Strings in fixed order; position alone tells ModelFamily from
            ' ManufacturerName, so named arguments prevent silent swaps.
            Return MyBase.Channel.SaveSelectedModelInfo(Modelcode, ModelFamily, ManufacturerName, ComponentType, SymbolName, HydrawSerialNo, DiskID)
        End Function
        
        ''' <summary>
        ''' Task form of SaveSelectedModelInfo, yielding a Boolean.
        ''' </summary>
        Public Function SaveSelectedModelInfoAsync(ByVal Modelcode As String, ByVal ModelFamily As String, ByVal ManufacturerName As String, ByVal ComponentType As String, ByVal SymbolName As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Threading.Tasks.Task(Of Boolean) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.SaveSelectedModelInfoAsync
            ' The same seven Strings are forwarded in the same order.
            Return MyBase.Channel.SaveSelectedModelInfoAsync(Modelcode, ModelFamily, ManufacturerName, ComponentType, SymbolName, HydrawSerialNo, DiskID)
        End Function
        
        ''' <summary>
        ''' Request-object form of FetchUserDetails, hidden from the default member list.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function FetchUserDetails(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchUserDetailsRequest) As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchUserDetailsResponse Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchUserDetails
            ' The response carries both the Boolean result and the returned table.
            Return MyBase.Channel.FetchUserDetails(request)
        End Function
        
        ''' <summary>
        ''' UserDetails travels both ways. The table the caller passes is serialized into the
        ''' request, then the variable is replaced with the table from the response. Rows added
        ''' locally stay only in the old instance, which the variable no longer points to. A
        ''' DataTable needs a TableName to serialize, so an unnamed table makes the call fail before
        ''' it is sent.
        ''' </summary>
        Public Function FetchUserDetails(ByVal Srno As String, ByRef UserDetails As System.Data.DataTable) As Boolean
            ' A fresh request per call.
            Dim inValue As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchUserDetailsRequest = New HyDrawCAD_DataInterface.HyDrawDataTestService.FetchUserDetailsRequest()
            inValue.Srno = Srno
            ' The request holds the caller's table reference; the service receives a serialized
            ' copy, not the object itself.
            inValue.UserDetails = UserDetails
            ' The interface cast reaches the request overload above.
            Dim retVal As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchUserDetailsResponse = CType(Me,HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService).FetchUserDetails(inValue)
            ' The returned Boolean and UserDetails are separate outputs. UserDetails is
            ' overwritten whatever the Boolean says.
            UserDetails = retVal.UserDetails
            ' The Boolean is returned last, after UserDetails has already been replaced.
            Return retVal.FetchUserDetailsResult
        End Function
        
        ''' <summary>
        ''' The returned UserDetails table is on the response. The request still points at the table
        ''' that was sent.
        ''' </summary>
        Public Function FetchUserDetailsAsync(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchUserDetailsRequest) As System.Threading.Tasks.Task(Of HyDrawCAD_DataInterface.HyDrawDataTestService.FetchUserDetailsResponse) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchUserDetailsAsync
            ' Task form; read the returned table from the response.
            Return MyBase.Channel.FetchUserDetailsAsync(request)
        End Function
        
        ''' <summary>
        ''' Request-object form of TotalUpdatedSymbols, hidden from the default member list.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function TotalUpdatedSymbols(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.TotalUpdatedSymbolsRequest) As HyDrawCAD_DataInterface.HyDrawDataTestService.TotalUpdatedSymbolsResponse Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.TotalUpdatedSymbols
            ' The response holds the count and the returned LastModifiedDate.
            Return MyBase.Channel.TotalUpdatedSymbols(request)
        End Function
        
        ''' <summary>
        ''' UpdatedServerDate is input only, while LastModifiedDate is sent in and replaced by the
        ''' response value.
        ''' </summary>
        Public Function TotalUpdatedSymbols(ByVal LibraryName As String, ByVal UpdatedServerDate As Date, ByRef LastModifiedDate As Date) As Integer
            ' A fresh request per call.
            Dim inValue As HyDrawCAD_DataInterface.HyDrawDataTestService.TotalUpdatedSymbolsRequest = New HyDrawCAD_DataInterface.HyDrawDataTestService.TotalUpdatedSymbolsRequest()
            inValue.LibraryName = LibraryName
            inValue.UpdatedServerDate = UpdatedServerDate
            ' Example: passing D1 sends D1; a response carrying D2 leaves the variable at D2.
            inValue.LastModifiedDate = LastModifiedDate
            ' The interface cast reaches the request overload above.
            Dim retVal As HyDrawCAD_DataInterface.HyDrawDataTestService.TotalUpdatedSymbolsResponse = CType(Me,HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService).TotalUpdatedSymbols(inValue)
            ' Overwritten only after a normal return.
            LastModifiedDate = retVal.LastModifiedDate
            ' Failures throw rather than yielding a count, so the Integer always comes from a
            ' reply.
            Return retVal.TotalUpdatedSymbolsResult
        End Function
        
        ''' <summary>
        ''' The returned LastModifiedDate is on the response object.
        ''' </summary>
        Public Function TotalUpdatedSymbolsAsync(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.TotalUpdatedSymbolsRequest) As System.Threading.Tasks.Task(Of HyDrawCAD_DataInterface.HyDrawDataTestService.TotalUpdatedSymbolsResponse) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.TotalUpdatedSymbolsAsync
            ' Task form; the returned date is read from the response the Task yields.
            Return MyBase.Channel.TotalUpdatedSymbolsAsync(request)
        End Function
        
        ''' <summary>
        ''' A transport failure throws rather than returning False, so False means the service
        ''' answered no.
        ''' </summary>
        Public Function IsUserOnlineDataAvailable(ByVal SerialNumber As String) As Boolean Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.IsUserOnlineDataAvailable
            ' SerialNumber is the only argument and goes out unchanged.
            Return MyBase.Channel.IsUserOnlineDataAvailable(SerialNumber)
        End Function
        
        ''' <summary>
        ''' Task form; the Task yields the Boolean, or faults if the call fails.
        ''' </summary>
        Public Function IsUserOnlineDataAvailableAsync(ByVal SerialNumber As String) As System.Threading.Tasks.Task(Of Boolean) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.IsUserOnlineDataAvailableAsync
            ' Forwarded unchanged.
            Return MyBase.Channel.IsUserOnlineDataAvailableAsync(SerialNumber)
        End Function
        
        ''' <summary>
        ''' Returns a String array; the call itself never replaces Nothing with an empty array.
        ''' </summary>
        Public Function UserLicenseUsed(ByVal SerialNumber As String) As String() Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.UserLicenseUsed
            Return MyBase.Channel.UserLicenseUsed(SerialNumber)
        End Function
        
        ''' <summary>
        ''' Task form of UserLicenseUsed; the array the Task yields may be Nothing.
        ''' </summary>
        Public Function UserLicenseUsedAsync(ByVal SerialNumber As String) As System.Threading.Tasks.Task(Of String()) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.UserLicenseUsedAsync
            ' Forwarded unchanged.
            Return MyBase.Channel.UserLicenseUsedAsync(SerialNumber)
        End Function
        
        ''' <summary>
        ''' ModelCodeList is sent as one array, so all prices come back in a single table.
        ''' </summary>
        Public Function GetModelPriceData(ByVal ModelCodeList() As String) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetModelPriceData
            ' The whole list goes in one message, so a long list can exceed the message size the
            ' binding accepts and fail as a whole.
            Return MyBase.Channel.GetModelPriceData(ModelCodeList)
        End Function
        
        ''' <summary>
        ''' Task form of GetModelPriceData.
        ''' </summary>
        Public Function GetModelPriceDataAsync(ByVal ModelCodeList() As String) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetModelPriceDataAsync
            ' The array is forwarded by reference into the outgoing call.
            Return MyBase.Channel.GetModelPriceDataAsync(ModelCodeList)
        End Function
        
        ''' <summary>
        ''' Manufacturer is an array here but a single string in
        ''' GetSymbolsNameFromManufacturerNCompType.
        ''' </summary>
        Public Function GetSymbolNamesFromManufacturer(ByVal Manufacturer() As String, ByVal LibraryID As Integer) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetSymbolNamesFromManufacturer
            ' Manufacturer is the first argument and LibraryID the second.
            Return MyBase.Channel.GetSymbolNamesFromManufacturer(Manufacturer, LibraryID)
        End Function
        
        ''' <summary>
        ''' Task form of GetSymbolNamesFromManufacturer.
        ''' </summary>
        Public Function GetSymbolNamesFromManufacturerAsync(ByVal Manufacturer() As String, ByVal LibraryID As Integer) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetSymbolNamesFromManufacturerAsync
            ' Forwarded in the same order.
            Return MyBase.Channel.GetSymbolNamesFromManufacturerAsync(Manufacturer, LibraryID)
        End Function
        
        ''' <summary>
        ''' Takes no arguments, so every call sends the same request.
        ''' </summary>
        Public Function GetComponetTypeWithManufacturer() As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponetTypeWithManufacturer
            ' With no arguments the parentheses can be left off; the channel method is still
            ' invoked.
            Return MyBase.Channel.GetComponetTypeWithManufacturer
        End Function
        
        ''' <summary>
        ''' Task form of GetComponetTypeWithManufacturer.
        ''' </summary>
        Public Function GetComponetTypeWithManufacturerAsync() As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponetTypeWithManufacturerAsync
            ' Forwarded with no arguments.
            Return MyBase.Channel.GetComponetTypeWithManufacturerAsync
        End Function
        
        ''' <summary>
        ''' CompType here is a String array; the linked-symbol lookup above takes Integer IDs
        ''' instead.
        ''' </summary>
        Public Function GetSymbolsNameFromManufacturerNCompType(ByVal Manufacturer As String, ByVal LibraryID As Integer, ByVal CompType() As String) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetSymbolsNameFromManufacturerNCompType
            ' Manufacturer is a single String and LibraryID sits between it and the CompType
            ' array.
            Return MyBase.Channel.GetSymbolsNameFromManufacturerNCompType(Manufacturer, LibraryID, CompType)
        End Function
        
        ''' <summary>
        ''' Task form of GetSymbolsNameFromManufacturerNCompType.
        ''' </summary>
        Public Function GetSymbolsNameFromManufacturerNCompTypeAsync(ByVal Manufacturer As String, ByVal LibraryID As Integer, ByVal CompType() As String) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetSymbolsNameFromManufacturerNCompTypeAsync
            ' Forwarded in the same order.
            Return MyBase.Channel.GetSymbolsNameFromManufacturerNCompTypeAsync(Manufacturer, LibraryID, CompType)
        End Function
        
        ''' <summary>
        ''' Takes nothing and returns a String; a successful call shows that endpoint, binding and
        ''' channel work end to end.
        ''' </summary>
        Public Function Testing() As String Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.Testing
            ' Like every call here, a failure throws rather than returning an empty string.
            Return MyBase.Channel.Testing
        End Function
        
        ''' <summary>
        ''' Task form of Testing.
        ''' </summary>
        Public Function TestingAsync() As System.Threading.Tasks.Task(Of String) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.TestingAsync
            ' Forwarded with no arguments.
            Return MyBase.Channel.TestingAsync
        End Function
        
        ''' <summary>
        ''' No arguments; GetNumberOfUpdates_newByLibraryName narrows the same request to one
        ''' library.
        ''' </summary>
        Public Function GetNumberOfUpdates_new() As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetNumberOfUpdates_new
            ' The table is returned as received.
            Return MyBase.Channel.GetNumberOfUpdates_new
        End Function
        
        ''' <summary>
        ''' Task form of GetNumberOfUpdates_new.
        ''' </summary>
        Public Function GetNumberOfUpdates_newAsync() As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetNumberOfUpdates_newAsync
            ' Forwarded with no arguments.
            Return MyBase.Channel.GetNumberOfUpdates_newAsync
        End Function
        
        ''' <summary>
        ''' NewAndModifiedSymbolsDT is serialized into the message, so it must have a TableName.
        ''' Changes the service makes to it are not copied back to the caller's table.
        ''' </summary>
        Public Function FetchMenuDataTable_new(ByVal HyDrawSerialNo As String, ByVal LibraryName As String, ByVal DiskID As String, ByVal NewAndModifiedSymbolsDT As System.Data.DataTable) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchMenuDataTable_new
            ' NewAndModifiedSymbolsDT is ByVal, so even the caller's reference cannot be replaced,
            ' unlike UserDetails in FetchUserDetails.
            Return MyBase.Channel.FetchMenuDataTable_new(HyDrawSerialNo, LibraryName, DiskID, NewAndModifiedSymbolsDT)
        End Function
        
        ''' <summary>
        ''' Task form of FetchMenuDataTable_new.
        ''' </summary>
        Public Function FetchMenuDataTable_newAsync(ByVal HyDrawSerialNo As String, ByVal LibraryName As String, ByVal DiskID As String, ByVal NewAndModifiedSymbolsDT As System.Data.DataTable) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchMenuDataTable_newAsync
            ' The table argument is forwarded in fourth position, as in the sync form.
            Return MyBase.Channel.FetchMenuDataTable_newAsync(HyDrawSerialNo, LibraryName, DiskID, NewAndModifiedSymbolsDT)
        End Function
        
        ''' <summary>
        ''' Both tables are serialized and need a TableName. They are input only.
        ''' </summary>
        Public Function FetchImages_new(ByVal LibraryName As String, ByVal NewDataTable As System.Data.DataTable, ByVal ModifiedDataTable As System.Data.DataTable) As HyDrawCAD_DataInterface.HyDrawDataTestService.ImageData() Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchImages_new
            ' LibraryName first, then the new table, then the modified table; both are DataTable,
            ' so swapping them compiles.
            Return MyBase.Channel.FetchImages_new(LibraryName, NewDataTable, ModifiedDataTable)
        End Function
        
        ''' <summary>
        ''' Task form of FetchImages_new, yielding an ImageData array.
        ''' </summary>
        Public Function FetchImages_newAsync(ByVal LibraryName As String, ByVal NewDataTable As System.Data.DataTable, ByVal ModifiedDataTable As System.Data.DataTable) As System.Threading.Tasks.Task(Of HyDrawCAD_DataInterface.HyDrawDataTestService.ImageData()) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchImages_newAsync
            ' Arguments are forwarded in the same order.
            Return MyBase.Channel.FetchImages_newAsync(LibraryName, NewDataTable, ModifiedDataTable)
        End Function
        
        ''' <summary>
        ''' Request-object form of FetchNewVisioFiles_new, hidden from the default member list.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function FetchNewVisioFiles_new(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchNewVisioFiles_newRequest) As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchNewVisioFiles_newResponse Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchNewVisioFiles_new
            ' The response holds the file array and the returned IsWholeLibraryUpdated.
            Return MyBase.Channel.FetchNewVisioFiles_new(request)
        End Function
        
        ''' <summary>
        ''' Unlike FetchNewVisioFiles, no date goes in or out. tempTableNew is sent instead, and
        ''' only IsWholeLibraryUpdated is copied back. tempTableNew needs a TableName or
        ''' serialization fails.
        ''' </summary>
        Public Function FetchNewVisioFiles_new(ByVal LibraryName As String, ByVal DrawingNames() As Object, ByRef IsWholeLibraryUpdated As Boolean, ByVal tempTableNew As System.Data.DataTable, ByVal IsVisioUpdate As Boolean) As HyDrawCAD_DataInterface.HyDrawDataTestService.VisioFilesData()
            ' A fresh request per call.
            Dim inValue As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchNewVisioFiles_newRequest = New HyDrawCAD_DataInterface.HyDrawDataTestService.FetchNewVisioFiles_newRequest()
            inValue.LibraryName = LibraryName
            ' DrawingNames elements must be of types the contract's serializer knows.
            inValue.DrawingNames = DrawingNames
            ' Example: False goes out; a response carrying True leaves the caller's flag at True.
            inValue.IsWholeLibraryUpdated = IsWholeLibraryUpdated
            ' The table reference is stored in the request; the service receives a serialized
            ' copy.
            inValue.tempTableNew = tempTableNew
            inValue.IsVisioUpdate = IsVisioUpdate
            ' The interface cast reaches the request overload above.
            Dim retVal As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchNewVisioFiles_newResponse = CType(Me,HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService).FetchNewVisioFiles_new(inValue)
            ' The only copy-back; it runs only after a normal return.
            IsWholeLibraryUpdated = retVal.IsWholeLibraryUpdated
            ' The file array is returned as received.
            Return retVal.FetchNewVisioFiles_newResult
        End Function
        
        ''' <summary>
        ''' IsWholeLibraryUpdated comes back on the response object.
        ''' </summary>
        Public Function FetchNewVisioFiles_newAsync(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchNewVisioFiles_newRequest) As System.Threading.Tasks.Task(Of HyDrawCAD_DataInterface.HyDrawDataTestService.FetchNewVisioFiles_newResponse) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchNewVisioFiles_newAsync
            ' Task form; the returned flag is read from the response.
            Return MyBase.Channel.FetchNewVisioFiles_newAsync(request)
        End Function
        
        ''' <summary>
        ''' Request-object form of FetchUpdatedVisioFiles_new, hidden from the default member list.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function FetchUpdatedVisioFiles_new(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchUpdatedVisioFiles_newRequest) As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchUpdatedVisioFiles_newResponse Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchUpdatedVisioFiles_new
            ' The response holds the file array and the returned IsWholeLibraryUpdated.
            Return MyBase.Channel.FetchUpdatedVisioFiles_new(request)
        End Function
        
        ''' <summary>
        ''' Modified-file counterpart of FetchNewVisioFiles_new. tempTableModify is input only and
        ''' must have a TableName to be serialized; IsWholeLibraryUpdated is the only value written
        ''' back.
        ''' </summary>
        Public Function FetchUpdatedVisioFiles_new(ByVal LibraryName As String, ByVal DrawingNames() As Object, ByRef IsWholeLibraryUpdated As Boolean, ByVal tempTableModify As System.Data.DataTable, ByVal IsVisioUpdate As Boolean) As HyDrawCAD_DataInterface.HyDrawDataTestService.VisioFilesData()
            ' A fresh request per call.
            Dim inValue As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchUpdatedVisioFiles_newRequest = New HyDrawCAD_DataInterface.HyDrawDataTestService.FetchUpdatedVisioFiles_newRequest()
            inValue.LibraryName = LibraryName
            inValue.DrawingNames = DrawingNames
            ' The caller's flag goes out as it stands on entry.
            inValue.IsWholeLibraryUpdated = IsWholeLibraryUpdated
            ' The table reference is stored in the request; changes the service makes to its copy
            ' never reach this object.
            inValue.tempTableModify = tempTableModify
            inValue.IsVisioUpdate = IsVisioUpdate
            ' The interface cast reaches the request overload above.
            Dim retVal As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchUpdatedVisioFiles_newResponse = CType(Me,HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService).FetchUpdatedVisioFiles_new(inValue)
            ' Overwritten only after a normal return.
            IsWholeLibraryUpdated = retVal.IsWholeLibraryUpdated
            ' The file array is returned as received.
            Return retVal.FetchUpdatedVisioFiles_newResult
        End Function
        
        ''' <summary>
        ''' IsWholeLibraryUpdated comes back on the response object.
        ''' </summary>
        Public Function FetchUpdatedVisioFiles_newAsync(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.FetchUpdatedVisioFiles_newRequest) As System.Threading.Tasks.Task(Of HyDrawCAD_DataInterface.HyDrawDataTestService.FetchUpdatedVisioFiles_newResponse) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchUpdatedVisioFiles_newAsync
            ' Task form; the returned flag is read from the response.
            Return MyBase.Channel.FetchUpdatedVisioFiles_newAsync(request)
        End Function
        
        ''' <summary>
        ''' tempTableModify is input only and needs a TableName to serialize. No date comes back
        ''' from this form, unlike FetchDatabaseForModifiedSymbolsAndServerDate.
        ''' </summary>
        Public Function FetchDatabaseForModifiedSymbolsAndServerDate_new(ByVal HyDrawSerialNo As String, ByVal Libraryname As String, ByVal DrawingNames() As Object, ByVal IsWholeLibUpdated As Boolean, ByVal DiskID As String, ByVal tempTableModify As System.Data.DataTable) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchDatabaseForModifiedSymbolsAndServerDate_new
            ' IsWholeLibUpdated and DiskID come before tempTableModify here, whereas
            ' FetchDatabaseForModifiedSymbolsAndServerDate puts lastModifiedDate between the flag
            ' and DiskID.
            Return MyBase.Channel.FetchDatabaseForModifiedSymbolsAndServerDate_new(HyDrawSerialNo, Libraryname, DrawingNames, IsWholeLibUpdated, DiskID, tempTableModify)
        End Function
        
        ''' <summary>
        ''' Task form with the same six arguments in the same order.
        ''' </summary>
        Public Function FetchDatabaseForModifiedSymbolsAndServerDate_newAsync(ByVal HyDrawSerialNo As String, ByVal Libraryname As String, ByVal DrawingNames() As Object, ByVal IsWholeLibUpdated As Boolean, ByVal DiskID As String, ByVal tempTableModify As System.Data.DataTable) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchDatabaseForModifiedSymbolsAndServerDate_newAsync
            ' Forwarded unchanged.
            Return MyBase.Channel.FetchDatabaseForModifiedSymbolsAndServerDate_newAsync(HyDrawSerialNo, Libraryname, DrawingNames, IsWholeLibUpdated, DiskID, tempTableModify)
        End Function
        
        ''' <summary>
        ''' tempTableNew is input only and needs a TableName to serialize. Unlike
        ''' FetchDatabaseForNewSymbolsAndServerDate, no CreatedDate is returned.
        ''' </summary>
        Public Function FetchDatabaseForNewSymbolsAndServerDate_new(ByVal HyDrawSerialNo As String, ByVal Libraryname As String, ByVal DrawingNames() As Object, ByVal IsWholeLibUpdated As Boolean, ByVal DiskID As String, ByVal tempTableNew As System.Data.DataTable) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchDatabaseForNewSymbolsAndServerDate_new
            ' Same argument order as the modified-symbols _new form, with tempTableNew last.
            Return MyBase.Channel.FetchDatabaseForNewSymbolsAndServerDate_new(HyDrawSerialNo, Libraryname, DrawingNames, IsWholeLibUpdated, DiskID, tempTableNew)
        End Function
        
        ''' <summary>
        ''' Task form of FetchDatabaseForNewSymbolsAndServerDate_new.
        ''' </summary>
        Public Function FetchDatabaseForNewSymbolsAndServerDate_newAsync(ByVal HyDrawSerialNo As String, ByVal Libraryname As String, ByVal DrawingNames() As Object, ByVal IsWholeLibUpdated As Boolean, ByVal DiskID As String, ByVal tempTableNew As System.Data.DataTable) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchDatabaseForNewSymbolsAndServerDate_newAsync
            ' Forwarded unchanged.
            Return MyBase.Channel.FetchDatabaseForNewSymbolsAndServerDate_newAsync(HyDrawSerialNo, Libraryname, DrawingNames, IsWholeLibUpdated, DiskID, tempTableNew)
        End Function
        
        ''' <summary>
        ''' Value-type Date result: there is no Nothing case to test for.
        ''' </summary>
        Public Function GetDateCreatedOfSelectedItem(ByVal Dname As String) As Date Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetDateCreatedOfSelectedItem
            ' Dname is the only key; GetDateCreatedOfSelectedItemByLibrary adds a library name.
            Return MyBase.Channel.GetDateCreatedOfSelectedItem(Dname)
        End Function
        
        ''' <summary>
        ''' Task form of GetDateCreatedOfSelectedItem.
        ''' </summary>
        Public Function GetDateCreatedOfSelectedItemAsync(ByVal Dname As String) As System.Threading.Tasks.Task(Of Date) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetDateCreatedOfSelectedItemAsync
            ' Forwarded unchanged.
            Return MyBase.Channel.GetDateCreatedOfSelectedItemAsync(Dname)
        End Function
        
        ''' <summary>
        ''' Returns the path as a string; no library name is sent, unlike GetPathByLibraryName.
        ''' </summary>
        Public Function GetPath(ByVal drawingName As String) As String Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetPath
            ' drawingName is the only argument.
            Return MyBase.Channel.GetPath(drawingName)
        End Function
        
        ''' <summary>
        ''' Task form of GetPath.
        ''' </summary>
        Public Function GetPathAsync(ByVal drawingName As String) As System.Threading.Tasks.Task(Of String) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetPathAsync
            ' The String the Task yields may be Nothing if the service sends none.
            Return MyBase.Channel.GetPathAsync(drawingName)
        End Function
        
        ''' <summary>
        ''' String ID as in GetComponentTypeIDByLibraryName. Dname is the only key, with no library
        ''' name.
        ''' </summary>
        Public Function GetComponentTypeID(ByVal Dname As String) As String Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentTypeID
            ' Forwarded unchanged.
            Return MyBase.Channel.GetComponentTypeID(Dname)
        End Function
        
        ''' <summary>
        ''' Task form of GetComponentTypeID.
        ''' </summary>
        Public Function GetComponentTypeIDAsync(ByVal Dname As String) As System.Threading.Tasks.Task(Of String) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentTypeIDAsync
            ' Forwarded unchanged.
            Return MyBase.Channel.GetComponentTypeIDAsync(Dname)
        End Function
        
        ''' <summary>
        ''' Value-type Date result: there is no Nothing case to test for.
        ''' </summary>
        Public Function GetDateModifiedOfSelectedItem(ByVal Dname As String) As Date Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetDateModifiedOfSelectedItem
            ' Dname is the only key; the ByLibraryName form adds a library name first.
            Return MyBase.Channel.GetDateModifiedOfSelectedItem(Dname)
        End Function
        
        ''' <summary>
        ''' Task form of GetDateModifiedOfSelectedItem.
        ''' </summary>
        Public Function GetDateModifiedOfSelectedItemAsync(ByVal Dname As String) As System.Threading.Tasks.Task(Of Date) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetDateModifiedOfSelectedItemAsync
            ' Forwarded unchanged.
            Return MyBase.Channel.GetDateModifiedOfSelectedItemAsync(Dname)
        End Function
        
        ''' <summary>
        ''' Value-type Date result: there is no Nothing case to test for.
        ''' </summary>
        Public Function GetVESTModifiedOfSelectedItem(ByVal Dname As String) As Date Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetVESTModifiedOfSelectedItem
            ' Dname is the only key; the ByLibraryName form adds a library name first.
            Return MyBase.Channel.GetVESTModifiedOfSelectedItem(Dname)
        End Function
        
        ''' <summary>
        ''' Task form of GetVESTModifiedOfSelectedItem.
        ''' </summary>
        Public Function GetVESTModifiedOfSelectedItemAsync(ByVal Dname As String) As System.Threading.Tasks.Task(Of Date) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetVESTModifiedOfSelectedItemAsync
            ' Forwarded unchanged.
            Return MyBase.Channel.GetVESTModifiedOfSelectedItemAsync(Dname)
        End Function
        
        ''' <summary>
        ''' Integer-to-String lookup with no culture argument; GetCompTypeFromCompTypeID_UNI adds
        ''' oCulture.
        ''' </summary>
        Public Function GetCompTypeFromCompTypeID(ByVal ByValcompID As Integer) As String Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetCompTypeFromCompTypeID
            ' Forwarded unchanged.
            Return MyBase.Channel.GetCompTypeFromCompTypeID(ByValcompID)
        End Function
        
        ''' <summary>
        ''' Task form of GetCompTypeFromCompTypeID.
        ''' </summary>
        Public Function GetCompTypeFromCompTypeIDAsync(ByVal ByValcompID As Integer) As System.Threading.Tasks.Task(Of String) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetCompTypeFromCompTypeIDAsync
            ' Forwarded unchanged.
            Return MyBase.Channel.GetCompTypeFromCompTypeIDAsync(ByValcompID)
        End Function
        
        ''' <summary>
        ''' Library-scoped form of GetNumberOfUpdates_new.
        ''' </summary>
        Public Function GetNumberOfUpdates_newByLibraryName(ByVal LibraryName As String) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetNumberOfUpdates_newByLibraryName
            ' LibraryName is the only argument.
            Return MyBase.Channel.GetNumberOfUpdates_newByLibraryName(LibraryName)
        End Function
        
        ''' <summary>
        ''' Task form of GetNumberOfUpdates_newByLibraryName.
        ''' </summary>
        Public Function GetNumberOfUpdates_newByLibraryNameAsync(ByVal LibraryName As String) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetNumberOfUpdates_newByLibraryNameAsync
            ' Forwarded unchanged.
            Return MyBase.Channel.GetNumberOfUpdates_newByLibraryNameAsync(LibraryName)
        End Function
        
        ''' <summary>
        ''' Value-type Date result: there is no Nothing case to test for.
        ''' </summary>
        Public Function GetDateCreatedOfSelectedItemByLibrary(ByVal LibraryName As String, ByVal Dname As String) As Date Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetDateCreatedOfSelectedItemByLibrary
            ' LibraryName comes first and Dname second; both are String.
            Return MyBase.Channel.GetDateCreatedOfSelectedItemByLibrary(LibraryName, Dname)
        End Function
        
        ''' <summary>
        ''' Task form of GetDateCreatedOfSelectedItemByLibrary.
        ''' </summary>
        Public Function GetDateCreatedOfSelectedItemByLibraryAsync(ByVal LibraryName As String, ByVal Dname As String) As System.Threading.Tasks.Task(Of Date) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetDateCreatedOfSelectedItemByLibraryAsync
            ' Forwarded in the same order.
            Return MyBase.Channel.GetDateCreatedOfSelectedItemByLibraryAsync(LibraryName, Dname)
        End Function
        
        ''' <summary>
        ''' Library-scoped form of GetPath.
        ''' </summary>
        Public Function GetPathByLibraryName(ByVal LibraryName As String, ByVal drawingName As String) As String Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetPathByLibraryName
            ' LibraryName comes first and drawingName second; both are String, so order matters.
            Return MyBase.Channel.GetPathByLibraryName(LibraryName, drawingName)
        End Function
        
        ''' <summary>
        ''' Task form of GetPathByLibraryName.
        ''' </summary>
        Public Function GetPathByLibraryNameAsync(ByVal LibraryName As String, ByVal drawingName As String) As System.Threading.Tasks.Task(Of String) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetPathByLibraryNameAsync
            ' Forwarded in the same order.
            Return MyBase.Channel.GetPathByLibraryNameAsync(LibraryName, drawingName)
        End Function
        
        ''' <summary>
        ''' compTypeID is a String here, while the search methods take ComponentTypeId as an
        ''' Integer.
        ''' </summary>
        Public Function GetComponentData(ByVal ApplicationID As Integer, ByVal compTypeID As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal UnitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentData
            ' Order is ApplicationID, compTypeID, manufacturer, modelCode, UnitType; manufacturer
            ' is a single String here, not the array the search methods take.
            Return MyBase.Channel.GetComponentData(ApplicationID, compTypeID, manufacturer, modelCode, UnitType)
        End Function
        
        ''' <summary>
        ''' Task form of GetComponentData.
        ''' </summary>
        Public Function GetComponentDataAsync(ByVal ApplicationID As Integer, ByVal compTypeID As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal UnitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentDataAsync
            ' Forwarded in the same order.
            Return MyBase.Channel.GetComponentDataAsync(ApplicationID, compTypeID, manufacturer, modelCode, UnitType)
        End Function
        
        ''' <summary>
        ''' Adds HydrawSerialNo and IsMyOnlineData to the GetComponentData request; the rest is
        ''' identical.
        ''' </summary>
        Public Function GetComponentDataNew(ByVal HydrawSerialNo As String, ByVal ApplicationID As Integer, ByVal compTypeID As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal UnitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType, ByVal IsMyOnlineData As Boolean) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentDataNew
            ' HydrawSerialNo comes first and IsMyOnlineData last, around the same five arguments
            ' GetComponentData takes.
            Return MyBase.Channel.GetComponentDataNew(HydrawSerialNo, ApplicationID, compTypeID, manufacturer, modelCode, UnitType, IsMyOnlineData)
        End Function
        
        ''' <summary>
        ''' Task form of GetComponentDataNew.
        ''' </summary>
        Public Function GetComponentDataNewAsync(ByVal HydrawSerialNo As String, ByVal ApplicationID As Integer, ByVal compTypeID As String, ByVal manufacturer As String, ByVal modelCode As String, ByVal UnitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType, ByVal IsMyOnlineData As Boolean) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentDataNewAsync
            ' Forwarded in the same order.
            Return MyBase.Channel.GetComponentDataNewAsync(HydrawSerialNo, ApplicationID, compTypeID, manufacturer, modelCode, UnitType, IsMyOnlineData)
        End Function
        
        ''' <summary>
        ''' Returns a table for one modelCode in the requested UnitType.
        ''' </summary>
        Public Function GetModelData(ByVal modelCode As String, ByVal UnitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetModelData
            ' modelCode and UnitType are forwarded unchanged.
            Return MyBase.Channel.GetModelData(modelCode, UnitType)
        End Function
        
        ''' <summary>
        ''' Task form of GetModelData.
        ''' </summary>
        Public Function GetModelDataAsync(ByVal modelCode As String, ByVal UnitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetModelDataAsync
            ' Forwarded unchanged.
            Return MyBase.Channel.GetModelDataAsync(modelCode, UnitType)
        End Function
        
        ''' <summary>
        ''' Adds HydrawSerialNo and IsMyOnlineData to GetModelData.
        ''' </summary>
        Public Function GetModelDataNew(ByVal HydrawSerialNo As String, ByVal modelCode As String, ByVal UnitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType, ByVal IsMyOnlineData As Boolean) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetModelDataNew
            ' HydrawSerialNo leads and IsMyOnlineData trails the GetModelData arguments.
            Return MyBase.Channel.GetModelDataNew(HydrawSerialNo, modelCode, UnitType, IsMyOnlineData)
        End Function
        
        ''' <summary>
        ''' Task form of GetModelDataNew.
        ''' </summary>
        Public Function GetModelDataNewAsync(ByVal HydrawSerialNo As String, ByVal modelCode As String, ByVal UnitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType, ByVal IsMyOnlineData As Boolean) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetModelDataNewAsync
            ' Forwarded in the same order.
            Return MyBase.Channel.GetModelDataNewAsync(HydrawSerialNo, modelCode, UnitType, IsMyOnlineData)
        End Function
        
        ''' <summary>
        ''' Takes no arguments, so every call sends the same request.
        ''' </summary>
        Public Function GetManufacturers() As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetManufacturers
            ' The table is returned as received.
            Return MyBase.Channel.GetManufacturers
        End Function
        
        ''' <summary>
        ''' Task form of GetManufacturers.
        ''' </summary>
        Public Function GetManufacturersAsync() As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetManufacturersAsync
            ' Forwarded with no arguments.
            Return MyBase.Channel.GetManufacturersAsync
        End Function
        
        ''' <summary>
        ''' Parameterless GetManufacturers sends nothing; this form scopes the request by serial
        ''' number and IsMyOnlineData.
        ''' </summary>
        Public Function GetManufacturersNew(ByVal HydrawSerialNo As String, ByVal IsMyOnlineData As Boolean) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetManufacturersNew
            ' Forwarded unchanged.
            Return MyBase.Channel.GetManufacturersNew(HydrawSerialNo, IsMyOnlineData)
        End Function
        
        ''' <summary>
        ''' Task form of GetManufacturersNew.
        ''' </summary>
        Public Function GetManufacturersNewAsync(ByVal HydrawSerialNo As String, ByVal IsMyOnlineData As Boolean) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetManufacturersNewAsync
            ' Forwarded in the same order.
            Return MyBase.Channel.GetManufacturersNewAsync(HydrawSerialNo, IsMyOnlineData)
        End Function
        
        ''' <summary>
        ''' Only applicationID goes out; the New and _UNI forms add more arguments.
        ''' </summary>
        Public Function GetComponentTypesWithSymbol(ByVal applicationID As Integer) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentTypesWithSymbol
            ' Forwarded unchanged.
            Return MyBase.Channel.GetComponentTypesWithSymbol(applicationID)
        End Function
        
        ''' <summary>
        ''' Task form of GetComponentTypesWithSymbol.
        ''' </summary>
        Public Function GetComponentTypesWithSymbolAsync(ByVal applicationID As Integer) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentTypesWithSymbolAsync
            ' Forwarded unchanged.
            Return MyBase.Channel.GetComponentTypesWithSymbolAsync(applicationID)
        End Function
        
        ''' <summary>
        ''' Adds serial number and IsMyOnlineData to GetComponentTypesWithSymbol.
        ''' </summary>
        Public Function GetComponentTypesWithSymbolNew(ByVal HydrawSerialNo As String, ByVal applicationID As Integer, ByVal IsMyOnlineData As Boolean) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentTypesWithSymbolNew
            ' HydrawSerialNo comes first, then applicationID, then the flag.
            Return MyBase.Channel.GetComponentTypesWithSymbolNew(HydrawSerialNo, applicationID, IsMyOnlineData)
        End Function
        
        ''' <summary>
        ''' Task form of GetComponentTypesWithSymbolNew.
        ''' </summary>
        Public Function GetComponentTypesWithSymbolNewAsync(ByVal HydrawSerialNo As String, ByVal applicationID As Integer, ByVal IsMyOnlineData As Boolean) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentTypesWithSymbolNewAsync
            ' Forwarded in the same order.
            Return MyBase.Channel.GetComponentTypesWithSymbolNewAsync(HydrawSerialNo, applicationID, IsMyOnlineData)
        End Function
        
        ''' <summary>
        ''' baseModel comes first and HydrawSerialNo second, the reverse of most methods here, so
        ''' positional calls must keep this order.
        ''' </summary>
        Public Function GetSymbolNamesFromBaseModel(ByVal baseModel As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetSymbolNamesFromBaseModel
            ' Forwarded in declared order; DiskID is last.
            Return MyBase.Channel.GetSymbolNamesFromBaseModel(baseModel, HydrawSerialNo, DiskID)
        End Function
        
        ''' <summary>
        ''' Task form of GetSymbolNamesFromBaseModel.
        ''' </summary>
        Public Function GetSymbolNamesFromBaseModelAsync(ByVal baseModel As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetSymbolNamesFromBaseModelAsync
            ' Forwarded in the same order.
            Return MyBase.Channel.GetSymbolNamesFromBaseModelAsync(baseModel, HydrawSerialNo, DiskID)
        End Function
        
        ''' <summary>
        ''' Same order as GetSymbolNamesFromBaseModel, with IsMyOnlineData before DiskID.
        ''' </summary>
        Public Function GetSymbolNamesFromBaseModelNew(ByVal baseModel As String, ByVal HydrawSerialNo As String, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetSymbolNamesFromBaseModelNew
            ' Forwarded in declared order.
            Return MyBase.Channel.GetSymbolNamesFromBaseModelNew(baseModel, HydrawSerialNo, IsMyOnlineData, DiskID)
        End Function
        
        ''' <summary>
        ''' Task form of GetSymbolNamesFromBaseModelNew.
        ''' </summary>
        Public Function GetSymbolNamesFromBaseModelNewAsync(ByVal baseModel As String, ByVal HydrawSerialNo As String, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetSymbolNamesFromBaseModelNewAsync
            ' Forwarded in the same order.
            Return MyBase.Channel.GetSymbolNamesFromBaseModelNewAsync(baseModel, HydrawSerialNo, IsMyOnlineData, DiskID)
        End Function
        
        ''' <summary>
        ''' ModelCode comes before HydrawSerialNo, as in GetSymbolNamesFromBaseModel.
        ''' </summary>
        Public Function GetSymbolNamesFromModelCode(ByVal ModelCode As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetSymbolNamesFromModelCode
            ' Three Strings, so a wrong order compiles; pass them by name where possible.
            Return MyBase.Channel.GetSymbolNamesFromModelCode(ModelCode, HydrawSerialNo, DiskID)
        End Function
        
        ''' <summary>
        ''' Task form of GetSymbolNamesFromModelCode.
        ''' </summary>
        Public Function GetSymbolNamesFromModelCodeAsync(ByVal ModelCode As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetSymbolNamesFromModelCodeAsync
            ' Forwarded in the same order.
            Return MyBase.Channel.GetSymbolNamesFromModelCodeAsync(ModelCode, HydrawSerialNo, DiskID)
        End Function
        
        ''' <summary>
        ''' IsMyOnlineData sits between HydrawSerialNo and DiskID.
        ''' </summary>
        Public Function GetSymbolNamesFromModelCodeNew(ByVal ModelCode As String, ByVal HydrawSerialNo As String, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetSymbolNamesFromModelCodeNew
            ' Forwarded in declared order.
            Return MyBase.Channel.GetSymbolNamesFromModelCodeNew(ModelCode, HydrawSerialNo, IsMyOnlineData, DiskID)
        End Function
        
        ''' <summary>
        ''' Task form of GetSymbolNamesFromModelCodeNew.
        ''' </summary>
        Public Function GetSymbolNamesFromModelCodeNewAsync(ByVal ModelCode As String, ByVal HydrawSerialNo As String, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetSymbolNamesFromModelCodeNewAsync
            ' Forwarded in the same order.
            Return MyBase.Channel.GetSymbolNamesFromModelCodeNewAsync(ModelCode, HydrawSerialNo, IsMyOnlineData, DiskID)
        End Function
        
        ''' <summary>
        ''' No MaxData in this older form, so nothing the caller passes is changed.
        ''' </summary>
        Public Function GetLinkedCompData(ByVal compTypeId As String, ByVal manufacturer() As String, ByVal modelCode As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal Param1Cond As String, ByVal Param2Cond As String, ByVal Param3Cond As String, ByVal UnitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetLinkedCompData
            ' Twenty positional arguments: each of the three criteria is a name plus two values,
            ' with Param1Cond to Param3Cond after them, so a misplaced String compiles without
            ' warning.
            Return MyBase.Channel.GetLinkedCompData(compTypeId, manufacturer, modelCode, symbolName, libraryID, param1, param1value1, param1value2, param2, param2value1, param2value2, param3, param3value1, param3value2, Param1Cond, Param2Cond, Param3Cond, UnitType, HydrawSerialNo, DiskID)
        End Function
        
        ''' <summary>
        ''' Task form of GetLinkedCompData with the same twenty arguments.
        ''' </summary>
        Public Function GetLinkedCompDataAsync(ByVal compTypeId As String, ByVal manufacturer() As String, ByVal modelCode As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal Param1Cond As String, ByVal Param2Cond As String, ByVal Param3Cond As String, ByVal UnitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetLinkedCompDataAsync
            ' Forwarded in the same order.
            Return MyBase.Channel.GetLinkedCompDataAsync(compTypeId, manufacturer, modelCode, symbolName, libraryID, param1, param1value1, param1value2, param2, param2value1, param2value2, param3, param3value1, param3value2, Param1Cond, Param2Cond, Param3Cond, UnitType, HydrawSerialNo, DiskID)
        End Function
        
        ''' <summary>
        ''' Request-object form of GetLinkedCompDataNew, hidden from the default member list.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetLinkedCompDataNew(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.GetLinkedCompDataNewRequest) As HyDrawCAD_DataInterface.HyDrawDataTestService.GetLinkedCompDataNewResponse Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetLinkedCompDataNew
            ' The response holds the table and the returned MaxData.
            Return MyBase.Channel.GetLinkedCompDataNew(request)
        End Function
        
        ''' <summary>
        ''' Flattened form of the three-criterion search: each of param1 to param3 has two values
        ''' and a condition. MaxData is written back after the call.
        ''' </summary>
        Public Function GetLinkedCompDataNew(ByVal HydrawSerialNo As String, ByVal compTypeId As String, ByVal manufacturer() As String, ByVal modelCode As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal Param1Cond As String, ByVal Param2Cond As String, ByVal Param3Cond As String, ByVal UnitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType, ByRef MaxData As Integer, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Data.DataTable
            ' A fresh request per call.
            Dim inValue As HyDrawCAD_DataInterface.HyDrawDataTestService.GetLinkedCompDataNewRequest = New HyDrawCAD_DataInterface.HyDrawDataTestService.GetLinkedCompDataNewRequest()
            inValue.HydrawSerialNo = HydrawSerialNo
            inValue.compTypeId = compTypeId
            inValue.manufacturer = manufacturer
            inValue.modelCode = modelCode
            inValue.symbolName = symbolName
            inValue.libraryID = libraryID
            ' GetLinkedCompDataNew2020 replaces these nine criterion fields and the three
            ' conditions with its SearchCriteria and SearchCondition arrays.
            inValue.param1 = param1
            inValue.param1value1 = param1value1
            inValue.param1value2 = param1value2
            inValue.param2 = param2
            inValue.param2value1 = param2value1
            inValue.param2value2 = param2value2
            inValue.param3 = param3
            inValue.param3value1 = param3value1
            inValue.param3value2 = param3value2
            ' The conditions are set after all three criteria; the message layout comes from the
            ' contract, not from the order of these lines.
            inValue.Param1Cond = Param1Cond
            inValue.Param2Cond = Param2Cond
            inValue.Param3Cond = Param3Cond
            inValue.UnitType = UnitType
            ' Example: passing 100 sends 100; if the response carries 80, the caller's variable
            ' holds 80 afterwards.
            inValue.MaxData = MaxData
            inValue.IsMyOnlineData = IsMyOnlineData
            inValue.DiskID = DiskID
            ' The interface cast reaches the request overload above.
            Dim retVal As HyDrawCAD_DataInterface.HyDrawDataTestService.GetLinkedCompDataNewResponse = CType(Me,HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService).GetLinkedCompDataNew(inValue)
            ' As in the other wrappers, an exception from the call skips this line and leaves
            ' MaxData as passed.
            MaxData = retVal.MaxData
            ' The table is returned after MaxData has been written.
            Return retVal.GetLinkedCompDataNewResult
        End Function
        
        ''' <summary>
        ''' MaxData comes back on the response object.
        ''' </summary>
        Public Function GetLinkedCompDataNewAsync(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.GetLinkedCompDataNewRequest) As System.Threading.Tasks.Task(Of HyDrawCAD_DataInterface.HyDrawDataTestService.GetLinkedCompDataNewResponse) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetLinkedCompDataNewAsync
            ' Task form; read MaxData from the response.
            Return MyBase.Channel.GetLinkedCompDataNewAsync(request)
        End Function
        
        ''' <summary>
        ''' No ByRef arguments, so this form returns only the table.
        ''' </summary>
        Public Function GetSearchDataBaseModel(ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal modelCode As String, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal SearchBy As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType, ByVal propCond1 As String, ByVal propCond2 As String, ByVal propCond3 As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetSearchDataBaseModel
            ' Twenty positional arguments, with SearchBy in the middle and propCond1 to propCond3
            ' after UnitType; HydrawSerialNo is near the end here but first in
            ' GetSearchDataBaseModelNew.
            Return MyBase.Channel.GetSearchDataBaseModel(ComponentTypeId, manufacturer, modelCode, param1, param1value1, param1value2, param2, param2value1, param2value2, param3, param3value1, param3value2, SearchBy, ApplicationID, UnitType, propCond1, propCond2, propCond3, HydrawSerialNo, DiskID)
        End Function
        
        ''' <summary>
        ''' Task form of GetSearchDataBaseModel.
        ''' </summary>
        Public Function GetSearchDataBaseModelAsync(ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal modelCode As String, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal SearchBy As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType, ByVal propCond1 As String, ByVal propCond2 As String, ByVal propCond3 As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetSearchDataBaseModelAsync
            ' Forwarded in the same order.
            Return MyBase.Channel.GetSearchDataBaseModelAsync(ComponentTypeId, manufacturer, modelCode, param1, param1value1, param1value2, param2, param2value1, param2value2, param3, param3value1, param3value2, SearchBy, ApplicationID, UnitType, propCond1, propCond2, propCond3, HydrawSerialNo, DiskID)
        End Function
        
        ''' <summary>
        ''' Request-object form of GetSearchDataBaseModelNew, hidden from the default member list.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetSearchDataBaseModelNew(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.GetSearchDataBaseModelNewRequest) As HyDrawCAD_DataInterface.HyDrawDataTestService.GetSearchDataBaseModelNewResponse Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetSearchDataBaseModelNew
            ' The response holds the table and the returned MaxData.
            Return MyBase.Channel.GetSearchDataBaseModelNew(request)
        End Function
        
        ''' <summary>
        ''' Three-criterion search with propCond1 to propCond3. SearchBy is ByVal, so only MaxData
        ''' changes for the caller.
        ''' </summary>
        Public Function GetSearchDataBaseModelNew(ByVal HydrawSerialNo As String, ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal modelCode As String, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal SearchBy As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType, ByVal propCond1 As String, ByVal propCond2 As String, ByVal propCond3 As String, ByRef MaxData As Integer, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Data.DataTable
            ' A fresh request per call.
            Dim inValue As HyDrawCAD_DataInterface.HyDrawDataTestService.GetSearchDataBaseModelNewRequest = New HyDrawCAD_DataInterface.HyDrawDataTestService.GetSearchDataBaseModelNewRequest()
            ' Because the request fields are named, only the parameter order differs from the
            ' older GetSearchDataBaseModel.
            inValue.HydrawSerialNo = HydrawSerialNo
            inValue.ComponentTypeId = ComponentTypeId
            inValue.manufacturer = manufacturer
            inValue.modelCode = modelCode
            inValue.param1 = param1
            inValue.param1value1 = param1value1
            inValue.param1value2 = param1value2
            inValue.param2 = param2
            inValue.param2value1 = param2value1
            inValue.param2value2 = param2value2
            inValue.param3 = param3
            inValue.param3value1 = param3value1
            inValue.param3value2 = param3value2
            ' SearchBy goes out and nothing is read back into it.
            inValue.SearchBy = SearchBy
            inValue.ApplicationID = ApplicationID
            inValue.UnitType = UnitType
            ' propCond1 to propCond3 are sent as given, one per criterion.
            inValue.propCond1 = propCond1
            inValue.propCond2 = propCond2
            inValue.propCond3 = propCond3
            ' Example: passing 0 sends 0; a response carrying 15 leaves the variable at 15.
            inValue.MaxData = MaxData
            inValue.IsMyOnlineData = IsMyOnlineData
            inValue.DiskID = DiskID
            ' The interface cast reaches the request overload above.
            Dim retVal As HyDrawCAD_DataInterface.HyDrawDataTestService.GetSearchDataBaseModelNewResponse = CType(Me,HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService).GetSearchDataBaseModelNew(inValue)
            ' Runs only after a normal return.
            MaxData = retVal.MaxData
            ' The table is returned as received.
            Return retVal.GetSearchDataBaseModelNewResult
        End Function
        
        ''' <summary>
        ''' MaxData comes back on the response object.
        ''' </summary>
        Public Function GetSearchDataBaseModelNewAsync(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.GetSearchDataBaseModelNewRequest) As System.Threading.Tasks.Task(Of HyDrawCAD_DataInterface.HyDrawDataTestService.GetSearchDataBaseModelNewResponse) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetSearchDataBaseModelNewAsync
            ' Task form; read MaxData from the response.
            Return MyBase.Channel.GetSearchDataBaseModelNewAsync(request)
        End Function
        
        ''' <summary>
        ''' Returns only the table; none of the arguments are written back.
        ''' </summary>
        Public Function GetModelsLinkedByModelFamily(ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal BaseModel As String, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType, ByVal propCond1 As String, ByVal propCond2 As String, ByVal propCond3 As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetModelsLinkedByModelFamily
            ' Nineteen positional arguments, the same as GetSearchDataBaseModel but keyed by
            ' BaseModel and without SearchBy.
            Return MyBase.Channel.GetModelsLinkedByModelFamily(ComponentTypeId, manufacturer, BaseModel, param1, param1value1, param1value2, param2, param2value1, param2value2, param3, param3value1, param3value2, ApplicationID, UnitType, propCond1, propCond2, propCond3, HydrawSerialNo, DiskID)
        End Function
        
        ''' <summary>
        ''' Task form of GetModelsLinkedByModelFamily.
        ''' </summary>
        Public Function GetModelsLinkedByModelFamilyAsync(ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal BaseModel As String, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType, ByVal propCond1 As String, ByVal propCond2 As String, ByVal propCond3 As String, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetModelsLinkedByModelFamilyAsync
            ' Forwarded in the same order.
            Return MyBase.Channel.GetModelsLinkedByModelFamilyAsync(ComponentTypeId, manufacturer, BaseModel, param1, param1value1, param1value2, param2, param2value1, param2value2, param3, param3value1, param3value2, ApplicationID, UnitType, propCond1, propCond2, propCond3, HydrawSerialNo, DiskID)
        End Function
        
        ''' <summary>
        ''' Request-object form of GetModelsLinkedByModelFamilyNew, hidden from the default member
        ''' list.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetModelsLinkedByModelFamilyNew(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.GetModelsLinkedByModelFamilyNewRequest) As HyDrawCAD_DataInterface.HyDrawDataTestService.GetModelsLinkedByModelFamilyNewResponse Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetModelsLinkedByModelFamilyNew
            ' The response holds the table and the returned MaxData.
            Return MyBase.Channel.GetModelsLinkedByModelFamilyNew(request)
        End Function
        
        ''' <summary>
        ''' Model-family variant of the three-criterion search; MaxData is the only value returned
        ''' besides the table.
        ''' </summary>
        Public Function GetModelsLinkedByModelFamilyNew(ByVal HydrawSerialNo As String, ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal BaseModel As String, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal ApplicationID As Integer, ByVal UnitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType, ByVal propCond1 As String, ByVal propCond2 As String, ByVal propCond3 As String, ByRef MaxData As Integer, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Data.DataTable
            ' A fresh request per call.
            Dim inValue As HyDrawCAD_DataInterface.HyDrawDataTestService.GetModelsLinkedByModelFamilyNewRequest = New HyDrawCAD_DataInterface.HyDrawDataTestService.GetModelsLinkedByModelFamilyNewRequest()
            inValue.HydrawSerialNo = HydrawSerialNo
            inValue.ComponentTypeId = ComponentTypeId
            inValue.manufacturer = manufacturer
            ' BaseModel takes the place modelCode has in GetSearchDataBaseModelNew.
            inValue.BaseModel = BaseModel
            inValue.param1 = param1
            inValue.param1value1 = param1value1
            inValue.param1value2 = param1value2
            inValue.param2 = param2
            inValue.param2value1 = param2value1
            inValue.param2value2 = param2value2
            inValue.param3 = param3
            inValue.param3value1 = param3value1
            inValue.param3value2 = param3value2
            ' No SearchBy is set for the model-family search.
            inValue.ApplicationID = ApplicationID
            inValue.UnitType = UnitType
            inValue.propCond1 = propCond1
            inValue.propCond2 = propCond2
            inValue.propCond3 = propCond3
            ' Example: passing 30 and receiving 30 leaves the variable as it was; any other
            ' response value replaces it.
            inValue.MaxData = MaxData
            inValue.IsMyOnlineData = IsMyOnlineData
            inValue.DiskID = DiskID
            ' The interface cast reaches the request overload above.
            Dim retVal As HyDrawCAD_DataInterface.HyDrawDataTestService.GetModelsLinkedByModelFamilyNewResponse = CType(Me,HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService).GetModelsLinkedByModelFamilyNew(inValue)
            ' Runs only after a normal return.
            MaxData = retVal.MaxData
            ' The table is returned as received.
            Return retVal.GetModelsLinkedByModelFamilyNewResult
        End Function
        
        ''' <summary>
        ''' MaxData comes back on the response object.
        ''' </summary>
        Public Function GetModelsLinkedByModelFamilyNewAsync(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.GetModelsLinkedByModelFamilyNewRequest) As System.Threading.Tasks.Task(Of HyDrawCAD_DataInterface.HyDrawDataTestService.GetModelsLinkedByModelFamilyNewResponse) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetModelsLinkedByModelFamilyNewAsync
            ' Task form; read MaxData from the response.
            Return MyBase.Channel.GetModelsLinkedByModelFamilyNewAsync(request)
        End Function
        
        ''' <summary>
        ''' The result is an Object array whose element types are whatever the service sends; cast
        ''' each element after checking its type.
        ''' </summary>
        Public Function GetModelProperties(ByVal CompleteModelcode As String, ByVal unitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType, ByVal HydrawSerialNo As String, ByVal DiskID As String) As Object() Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetModelProperties
            ' CompleteModelcode and unitType come first, then HydrawSerialNo and DiskID.
            Return MyBase.Channel.GetModelProperties(CompleteModelcode, unitType, HydrawSerialNo, DiskID)
        End Function
        
        ''' <summary>
        ''' Task form of GetModelProperties, yielding an Object array.
        ''' </summary>
        Public Function GetModelPropertiesAsync(ByVal CompleteModelcode As String, ByVal unitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType, ByVal HydrawSerialNo As String, ByVal DiskID As String) As System.Threading.Tasks.Task(Of Object()) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetModelPropertiesAsync
            ' Forwarded in the same order.
            Return MyBase.Channel.GetModelPropertiesAsync(CompleteModelcode, unitType, HydrawSerialNo, DiskID)
        End Function
        
        ''' <summary>
        ''' Same Object array result as GetModelProperties, with IsMyOnlineData added to the
        ''' request.
        ''' </summary>
        Public Function GetModelPropertiesNew(ByVal CompleteModelcode As String, ByVal unitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType, ByVal HydrawSerialNo As String, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As Object() Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetModelPropertiesNew
            ' IsMyOnlineData sits between HydrawSerialNo and DiskID.
            Return MyBase.Channel.GetModelPropertiesNew(CompleteModelcode, unitType, HydrawSerialNo, IsMyOnlineData, DiskID)
        End Function
        
        ''' <summary>
        ''' Task form of GetModelPropertiesNew.
        ''' </summary>
        Public Function GetModelPropertiesNewAsync(ByVal CompleteModelcode As String, ByVal unitType As HyDrawCAD_DataInterface.HyDrawDataTestService.SettingsEnumUnitType, ByVal HydrawSerialNo As String, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String) As System.Threading.Tasks.Task(Of Object()) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetModelPropertiesNewAsync
            ' Forwarded in the same order.
            Return MyBase.Channel.GetModelPropertiesNewAsync(CompleteModelcode, unitType, HydrawSerialNo, IsMyOnlineData, DiskID)
        End Function
        
        ''' <summary>
        ''' Request-object form of ValidateUserBySerialNumber, hidden from the default member list.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ValidateUserBySerialNumber(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.ValidateUserBySerialNumberRequest) As HyDrawCAD_DataInterface.HyDrawDataTestService.ValidateUserBySerialNumberResponse Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.ValidateUserBySerialNumber
            ' The response holds the result, the expire flag and both dates.
            Return MyBase.Channel.ValidateUserBySerialNumber(request)
        End Function
        
        ''' <summary>
        ''' The three ByRef values are sent in the request and then overwritten from the response.
        ''' This happens whenever the call returns, including when the result is False, so the dates
        ''' and the expire flag cannot be trusted to still hold the caller's values.
        ''' </summary>
        Public Function ValidateUserBySerialNumber(ByVal SerialNumber As String, ByRef SubscriptionExpireFlag As Boolean, ByRef SubscriptionStartDate As Date, ByRef SubscriptionEndDate As Date) As Boolean
            ' A fresh request per call.
            Dim inValue As HyDrawCAD_DataInterface.HyDrawDataTestService.ValidateUserBySerialNumberRequest = New HyDrawCAD_DataInterface.HyDrawDataTestService.ValidateUserBySerialNumberRequest()
            inValue.SerialNumber = SerialNumber
            ' Example: the caller's False for the expire flag goes out; a response carrying True
            ' leaves the variable True whatever the returned result.
            inValue.SubscriptionExpireFlag = SubscriptionExpireFlag
            ' Date is a value type, so unset dates go out as Date.MinValue.
            inValue.SubscriptionStartDate = SubscriptionStartDate
            inValue.SubscriptionEndDate = SubscriptionEndDate
            ' The interface cast reaches the request overload above.
            Dim retVal As HyDrawCAD_DataInterface.HyDrawDataTestService.ValidateUserBySerialNumberResponse = CType(Me,HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService).ValidateUserBySerialNumber(inValue)
            ' The three assignments run together, only after a normal return.
            SubscriptionExpireFlag = retVal.SubscriptionExpireFlag
            SubscriptionStartDate = retVal.SubscriptionStartDate
            SubscriptionEndDate = retVal.SubscriptionEndDate
            ' Validation outcome is the return value, not the expire flag; both must be read.
            Return retVal.ValidateUserBySerialNumberResult
        End Function
        
        ''' <summary>
        ''' The validation result, expire flag and both subscription dates are all on the response;
        ''' nothing is written into the request.
        ''' </summary>
        Public Function ValidateUserBySerialNumberAsync(ByVal request As HyDrawCAD_DataInterface.HyDrawDataTestService.ValidateUserBySerialNumberRequest) As System.Threading.Tasks.Task(Of HyDrawCAD_DataInterface.HyDrawDataTestService.ValidateUserBySerialNumberResponse) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.ValidateUserBySerialNumberAsync
            ' Task form; the caller reads every output from the response.
            Return MyBase.Channel.ValidateUserBySerialNumberAsync(request)
        End Function
        
        ''' <summary>
        ''' modelCode is the only argument.
        ''' </summary>
        Public Function GetComponentType(ByVal modelCode As String) As String Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentType
            ' Forwarded unchanged.
            Return MyBase.Channel.GetComponentType(modelCode)
        End Function
        
        ''' <summary>
        ''' Task form of GetComponentType.
        ''' </summary>
        Public Function GetComponentTypeAsync(ByVal modelCode As String) As System.Threading.Tasks.Task(Of String) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentTypeAsync
            ' Forwarded unchanged.
            Return MyBase.Channel.GetComponentTypeAsync(modelCode)
        End Function
        
        ''' <summary>
        ''' Adds SerialNumber and IsMyOnlineData to GetComponentType.
        ''' </summary>
        Public Function GetComponentTypeNew(ByVal SerialNumber As String, ByVal modelCode As String, ByVal IsMyOnlineData As Boolean) As String Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentTypeNew
            ' Forwarded in declared order.
            Return MyBase.Channel.GetComponentTypeNew(SerialNumber, modelCode, IsMyOnlineData)
        End Function
        
        ''' <summary>
        ''' Task form of GetComponentTypeNew.
        ''' </summary>
        Public Function GetComponentTypeNewAsync(ByVal SerialNumber As String, ByVal modelCode As String, ByVal IsMyOnlineData As Boolean) As System.Threading.Tasks.Task(Of String) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentTypeNewAsync
            ' Forwarded in the same order.
            Return MyBase.Channel.GetComponentTypeNewAsync(SerialNumber, modelCode, IsMyOnlineData)
        End Function
        
        ''' <summary>
        ''' modelCode is the only argument.
        ''' </summary>
        Public Function GetLinkDocs(ByVal modelCode As String) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetLinkDocs
            ' The table is returned as received.
            Return MyBase.Channel.GetLinkDocs(modelCode)
        End Function
        
        ''' <summary>
        ''' Task form of GetLinkDocs.
        ''' </summary>
        Public Function GetLinkDocsAsync(ByVal modelCode As String) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetLinkDocsAsync
            ' Forwarded unchanged.
            Return MyBase.Channel.GetLinkDocsAsync(modelCode)
        End Function
        
        ''' <summary>
        ''' Adds SerialNumber and IsMyOnlineData to GetLinkDocs.
        ''' </summary>
        Public Function GetLinkDocsNew(ByVal SerialNumber As String, ByVal modelCode As String, ByVal IsMyOnlineData As Boolean) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetLinkDocsNew
            ' Forwarded in declared order.
            Return MyBase.Channel.GetLinkDocsNew(SerialNumber, modelCode, IsMyOnlineData)
        End Function
        
        ''' <summary>
        ''' Task form of GetLinkDocsNew.
        ''' </summary>
        Public Function GetLinkDocsNewAsync(ByVal SerialNumber As String, ByVal modelCode As String, ByVal IsMyOnlineData As Boolean) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetLinkDocsNewAsync
            ' Forwarded in the same order.
            Return MyBase.Channel.GetLinkDocsNewAsync(SerialNumber, modelCode, IsMyOnlineData)
        End Function
        
        ''' <summary>
        ''' Takes no arguments, so every call sends the same request.
        ''' </summary>
        Public Function GetComponentTypesWithComponentData() As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentTypesWithComponentData
            ' The table is returned as received.
            Return MyBase.Channel.GetComponentTypesWithComponentData
        End Function
        
        ''' <summary>
        ''' Task form of GetComponentTypesWithComponentData.
        ''' </summary>
        Public Function GetComponentTypesWithComponentDataAsync() As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentTypesWithComponentDataAsync
            ' Forwarded with no arguments.
            Return MyBase.Channel.GetComponentTypesWithComponentDataAsync
        End Function
        
        ''' <summary>
        ''' Adds SerialNumber and IsMyOnlineData to GetComponentTypesWithComponentData.
        ''' </summary>
        Public Function GetComponentTypesWithComponentDataNew(ByVal SerialNumber As String, ByVal IsMyOnlineData As Boolean) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentTypesWithComponentDataNew
            ' Forwarded in declared order.
            Return MyBase.Channel.GetComponentTypesWithComponentDataNew(SerialNumber, IsMyOnlineData)
        End Function
        
        ''' <summary>
        ''' Task form of GetComponentTypesWithComponentDataNew.
        ''' </summary>
        Public Function GetComponentTypesWithComponentDataNewAsync(ByVal SerialNumber As String, ByVal IsMyOnlineData As Boolean) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentTypesWithComponentDataNewAsync
            ' Forwarded in the same order.
            Return MyBase.Channel.GetComponentTypesWithComponentDataNewAsync(SerialNumber, IsMyOnlineData)
        End Function
        
        ''' <summary>
        ''' Takes no arguments, so every call sends the same request.
        ''' </summary>
        Public Function GetManufacturersWithComponentData() As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetManufacturersWithComponentData
            ' The table is returned as received.
            Return MyBase.Channel.GetManufacturersWithComponentData
        End Function
        
        ''' <summary>
        ''' Task form of GetManufacturersWithComponentData.
        ''' </summary>
        Public Function GetManufacturersWithComponentDataAsync() As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetManufacturersWithComponentDataAsync
            ' Forwarded with no arguments.
            Return MyBase.Channel.GetManufacturersWithComponentDataAsync
        End Function
        
        ''' <summary>
        ''' Adds SerialNumber and IsMyOnlineData to GetManufacturersWithComponentData.
        ''' </summary>
        Public Function GetManufacturersWithComponentDataNew(ByVal SerialNumber As String, ByVal IsMyOnlineData As Boolean) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetManufacturersWithComponentDataNew
            ' Forwarded in declared order.
            Return MyBase.Channel.GetManufacturersWithComponentDataNew(SerialNumber, IsMyOnlineData)
        End Function
        
        ''' <summary>
        ''' Task form of GetManufacturersWithComponentDataNew.
        ''' </summary>
        Public Function GetManufacturersWithComponentDataNewAsync(ByVal SerialNumber As String, ByVal IsMyOnlineData As Boolean) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetManufacturersWithComponentDataNewAsync
            ' Forwarded in the same order.
            Return MyBase.Channel.GetManufacturersWithComponentDataNewAsync(SerialNumber, IsMyOnlineData)
        End Function
        
        ''' <summary>
        ''' ComponentTypeID is a String here; pass the ID in string form.
        ''' </summary>
        Public Function GetComponentModelProperties(ByVal ComponentTypeID As String) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentModelProperties
            ' Forwarded unchanged; the table is returned as received.
            Return MyBase.Channel.GetComponentModelProperties(ComponentTypeID)
        End Function
        
        ''' <summary>
        ''' Task form of GetComponentModelProperties.
        ''' </summary>
        Public Function GetComponentModelPropertiesAsync(ByVal ComponentTypeID As String) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentModelPropertiesAsync
            ' Forwarded unchanged.
            Return MyBase.Channel.GetComponentModelPropertiesAsync(ComponentTypeID)
        End Function
        
        ''' <summary>
        ''' Takes the same String ID as GetComponentModelProperties.
        ''' </summary>
        Public Function GetComponentDesignProperties(ByVal ComponentTypeID As String) As System.Data.DataTable Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentDesignProperties
            ' Forwarded unchanged; the table is returned as received.
            Return MyBase.Channel.GetComponentDesignProperties(ComponentTypeID)
        End Function
        
        ''' <summary>
        ''' Task form of GetComponentDesignProperties.
        ''' </summary>
        Public Function GetComponentDesignPropertiesAsync(ByVal ComponentTypeID As String) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.GetComponentDesignPropertiesAsync
            ' Forwarded unchanged.
            Return MyBase.Channel.GetComponentDesignPropertiesAsync(ComponentTypeID)
        End Function
        
        ''' <summary>
        ''' UpdatedServerDate is passed by value, so unlike TotalUpdatedSymbols no date comes back
        ''' to the caller.
        ''' </summary>
        Public Function FetchImages(ByVal LibraryName As String, ByVal UpdatedServerDate As Date) As HyDrawCAD_DataInterface.HyDrawDataTestService.ImageData() Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchImages
            ' LibraryName comes first and the date second; the ImageData array is returned as
            ' received, Nothing included.
            Return MyBase.Channel.FetchImages(LibraryName, UpdatedServerDate)
        End Function
        
        ''' <summary>
        ''' As with the other async forms, faults appear when the Task is awaited.
        ''' </summary>
        Public Function FetchImagesAsync(ByVal LibraryName As String, ByVal UpdatedServerDate As Date) As System.Threading.Tasks.Task(Of HyDrawCAD_DataInterface.HyDrawDataTestService.ImageData()) Implements HyDrawCAD_DataInterface.HyDrawDataTestService.IHyDrawDataService.FetchImagesAsync
            ' The ImageData array the Task yields is the one the service returned.
            Return MyBase.Channel.FetchImagesAsync(LibraryName, UpdatedServerDate)
        End Function
    End Class
End Namespace
