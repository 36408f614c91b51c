' Defines pairs of WCF message contracts, one request class and one response class per service
' operation, that the generated client proxy turns into wrapped SOAP bodies and back. A caller
' fills a request through its full constructor and the proxy sends it; the reply is read into the
' matching response class through its parameterless constructor and public fields. Several
' responses carry a field whose name also appears in the request, such as a date, str, UserDetails
' or MaxData, so the service's value for it has to be read from the response. The classes share no
' state, and the wrapper names, field names and Order values together form the wire format the
' service expects.
Option Strict On
Option Explicit On


Namespace HyDrawDataTestService
    
    ''' <summary>
    ''' Request message whose wrapper element is FetchDatabaseForModifiedSymbolsAndServerDate;
    ''' IsWrapped means all body members sit inside that one element, so WrapperName must match the
    ''' operation element the service expects. DebuggerStepThrough makes the debugger step over
    ''' these members.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="FetchDatabaseForModifiedSymbolsAndServerDate", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class FetchDatabaseForModifiedSymbolsAndServerDateRequest
        
        ''' <summary>
        ''' Order 0 places this element first inside the wrapper, and with no Name set the element
        ''' is named after the field, so renaming the field or its casing changes what is sent.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0)>  _
        Public HyDrawSerialNo As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1)>  _
        Public Libraryname As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=2)>  _
        Public DrawingNames() As Object
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=3)>  _
        Public IsWholeLibUpdated As Boolean
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=4)>  _
        Public lastModifiedDate As Date
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=5)>  _
        Public DiskID As String
        
        ''' <summary>
        ''' Used by the serializer, which creates an empty message and then sets the public fields
        ''' while reading; without a parameterless constructor the type could not be built from an
        ''' incoming message.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Arguments are in the same sequence as the Order values 0 to 5, so the nth argument
        ''' becomes element n minus one; the two String arguments at positions 1 and 2 can be
        ''' swapped without a compile error.
        ''' </summary>
        Public Sub New(ByVal HyDrawSerialNo As String, ByVal Libraryname As String, ByVal DrawingNames() As Object, ByVal IsWholeLibUpdated As Boolean, ByVal lastModifiedDate As Date, ByVal DiskID As String)
            MyBase.New
            Me.HyDrawSerialNo = HyDrawSerialNo
            Me.Libraryname = Libraryname
            ' Arrays are reference types, so this stores the caller's array itself; changing its
            ' elements before the message is sent changes what is sent.
            Me.DrawingNames = DrawingNames
            Me.IsWholeLibUpdated = IsWholeLibUpdated
            Me.lastModifiedDate = lastModifiedDate
            Me.DiskID = DiskID
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply to the modified-symbols fetch, read into this class by the proxy; the wrapper name is
    ''' the request's wrapper name with Response appended.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="FetchDatabaseForModifiedSymbolsAndServerDateResponse", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class FetchDatabaseForModifiedSymbolsAndServerDateResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0)>  _
        Public FetchDatabaseForModifiedSymbolsAndServerDateResult As System.Data.DataTable
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1)>  _
        Public lastModifiedDate As Date
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the table reference and the date as given; the table is not copied.
        ''' </summary>
        Public Sub New(ByVal FetchDatabaseForModifiedSymbolsAndServerDateResult As System.Data.DataTable, ByVal lastModifiedDate As Date)
            MyBase.New
            Me.FetchDatabaseForModifiedSymbolsAndServerDateResult = FetchDatabaseForModifiedSymbolsAndServerDateResult
            Me.lastModifiedDate = lastModifiedDate
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for the new-symbols fetch; its layout matches the modified-symbols request except
    ''' that Order 4 is CreatedDate instead of lastModifiedDate.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="FetchDatabaseForNewSymbolsAndServerDate", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class FetchDatabaseForNewSymbolsAndServerDateRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0)>  _
        Public HyDrawSerialNo As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1)>  _
        Public Libraryname As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=2)>  _
        Public DrawingNames() As Object
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=3)>  _
        Public IsWholeLibUpdated As Boolean
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=4)>  _
        Public CreatedDate As Date
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=5)>  _
        Public DiskID As String
        
        ''' <summary>
        ''' Needed by the serializer to build an empty instance before filling fields.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Argument sequence follows Order 0 to 5; argument five is the date written as element
        ''' CreatedDate.
        ''' </summary>
        Public Sub New(ByVal HyDrawSerialNo As String, ByVal Libraryname As String, ByVal DrawingNames() As Object, ByVal IsWholeLibUpdated As Boolean, ByVal CreatedDate As Date, ByVal DiskID As String)
            MyBase.New
            Me.HyDrawSerialNo = HyDrawSerialNo
            Me.Libraryname = Libraryname
            ' Stores the caller's array reference, not a copy of its elements.
            Me.DrawingNames = DrawingNames
            Me.IsWholeLibUpdated = IsWholeLibUpdated
            Me.CreatedDate = CreatedDate
            Me.DiskID = DiskID
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply to the new-symbols fetch: the result table at Order 0 and a CreatedDate at Order 1.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="FetchDatabaseForNewSymbolsAndServerDateResponse", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class FetchDatabaseForNewSymbolsAndServerDateResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0)>  _
        Public FetchDatabaseForNewSymbolsAndServerDateResult As System.Data.DataTable
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1)>  _
        Public CreatedDate As Date
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Keeps the table reference and date exactly as passed.
        ''' </summary>
        Public Sub New(ByVal FetchDatabaseForNewSymbolsAndServerDateResult As System.Data.DataTable, ByVal CreatedDate As Date)
            MyBase.New
            Me.FetchDatabaseForNewSymbolsAndServerDateResult = FetchDatabaseForNewSymbolsAndServerDateResult
            Me.CreatedDate = CreatedDate
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for the GetData operation, whose body holds a single string element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetData", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class GetDataRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0)>  _
        Public str As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the string as given; Nothing is stored as Nothing.
        ''' </summary>
        Public Sub New(ByVal str As String)
            MyBase.New
            Me.str = str
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply to GetData: a DataTable at Order 0 and a string element named str at Order 1.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetDataResponse", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class GetDataResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0)>  _
        Public GetDataResult As System.Data.DataTable
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1)>  _
        Public str As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Keeps the table reference and string as passed.
        ''' </summary>
        Public Sub New(ByVal GetDataResult As System.Data.DataTable, ByVal str As String)
            MyBase.New
            Me.GetDataResult = GetDataResult
            Me.str = str
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for FetchUserDetails, sending a string and a DataTable together.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="FetchUserDetails", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class FetchUserDetailsRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0)>  _
        Public Srno As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1)>  _
        Public UserDetails As System.Data.DataTable
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the table reference, so changes to the table after construction and before
        ''' sending are included in the message.
        ''' </summary>
        Public Sub New(ByVal Srno As String, ByVal UserDetails As System.Data.DataTable)
            MyBase.New
            Me.Srno = Srno
            Me.UserDetails = UserDetails
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply to FetchUserDetails, pairing a Boolean return value with a DataTable named
    ''' UserDetails.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="FetchUserDetailsResponse", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class FetchUserDetailsResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0)>  _
        Public FetchUserDetailsResult As Boolean
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1)>  _
        Public UserDetails As System.Data.DataTable
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the flag and the table reference as passed.
        ''' </summary>
        Public Sub New(ByVal FetchUserDetailsResult As Boolean, ByVal UserDetails As System.Data.DataTable)
            MyBase.New
            Me.FetchUserDetailsResult = FetchUserDetailsResult
            Me.UserDetails = UserDetails
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for TotalUpdatedSymbols: a library name and two dates.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="TotalUpdatedSymbols", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class TotalUpdatedSymbolsRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0)>  _
        Public LibraryName As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1)>  _
        Public UpdatedServerDate As Date
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=2)>  _
        Public LastModifiedDate As Date
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Argument sequence matches Order 0 to 2; for example, passing the last-modified date
        ''' second would put it into the UpdatedServerDate element.
        ''' </summary>
        Public Sub New(ByVal LibraryName As String, ByVal UpdatedServerDate As Date, ByVal LastModifiedDate As Date)
            MyBase.New
            Me.LibraryName = LibraryName
            Me.UpdatedServerDate = UpdatedServerDate
            Me.LastModifiedDate = LastModifiedDate
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply to TotalUpdatedSymbols with an Integer return value and a date.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="TotalUpdatedSymbolsResponse", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class TotalUpdatedSymbolsResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0)>  _
        Public TotalUpdatedSymbolsResult As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1)>  _
        Public LastModifiedDate As Date
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the count and the date as passed.
        ''' </summary>
        Public Sub New(ByVal TotalUpdatedSymbolsResult As Integer, ByVal LastModifiedDate As Date)
            MyBase.New
            Me.TotalUpdatedSymbolsResult = TotalUpdatedSymbolsResult
            Me.LastModifiedDate = LastModifiedDate
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for FetchNewVisioFiles_new; the underscore and suffix belong to the wrapper name and
    ''' must stay as written.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="FetchNewVisioFiles_new", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class FetchNewVisioFiles_newRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0)>  _
        Public LibraryName As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1)>  _
        Public DrawingNames() As Object
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=2)>  _
        Public IsWholeLibraryUpdated As Boolean
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=3)>  _
        Public tempTableNew As System.Data.DataTable
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=4)>  _
        Public IsVisioUpdate As Boolean
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Parameters follow Order 0 to 4; the two Boolean arguments, second-to-last-but-one and
        ''' last, can be swapped without a compile error.
        ''' </summary>
        Public Sub New(ByVal LibraryName As String, ByVal DrawingNames() As Object, ByVal IsWholeLibraryUpdated As Boolean, ByVal tempTableNew As System.Data.DataTable, ByVal IsVisioUpdate As Boolean)
            MyBase.New
            Me.LibraryName = LibraryName
            ' The array and the table are both stored by reference.
            Me.DrawingNames = DrawingNames
            Me.IsWholeLibraryUpdated = IsWholeLibraryUpdated
            Me.tempTableNew = tempTableNew
            Me.IsVisioUpdate = IsVisioUpdate
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply to FetchNewVisioFiles_new: an array of VisioFilesData followed by the
    ''' IsWholeLibraryUpdated flag.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="FetchNewVisioFiles_newResponse", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class FetchNewVisioFiles_newResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0)>  _
        Public FetchNewVisioFiles_newResult() As VisioFilesData
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1)>  _
        Public IsWholeLibraryUpdated As Boolean
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the array reference and the flag as passed.
        ''' </summary>
        Public Sub New(ByVal FetchNewVisioFiles_newResult() As VisioFilesData, ByVal IsWholeLibraryUpdated As Boolean)
            MyBase.New
            Me.FetchNewVisioFiles_newResult = FetchNewVisioFiles_newResult
            Me.IsWholeLibraryUpdated = IsWholeLibraryUpdated
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for FetchUpdatedVisioFiles_new, laid out like the new-files request except for the
    ''' table's element name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="FetchUpdatedVisioFiles_new", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class FetchUpdatedVisioFiles_newRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0)>  _
        Public LibraryName As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1)>  _
        Public DrawingNames() As Object
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=2)>  _
        Public IsWholeLibraryUpdated As Boolean
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=3)>  _
        Public tempTableModify As System.Data.DataTable
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=4)>  _
        Public IsVisioUpdate As Boolean
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Parameters follow Order 0 to 4, as in the new-files request.
        ''' </summary>
        Public Sub New(ByVal LibraryName As String, ByVal DrawingNames() As Object, ByVal IsWholeLibraryUpdated As Boolean, ByVal tempTableModify As System.Data.DataTable, ByVal IsVisioUpdate As Boolean)
            MyBase.New
            Me.LibraryName = LibraryName
            ' The array and the table are stored by reference, not copied.
            Me.DrawingNames = DrawingNames
            Me.IsWholeLibraryUpdated = IsWholeLibraryUpdated
            Me.tempTableModify = tempTableModify
            Me.IsVisioUpdate = IsVisioUpdate
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply to FetchUpdatedVisioFiles_new, with the same two-member shape as the new-files reply
    ''' under a different wrapper name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="FetchUpdatedVisioFiles_newResponse", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class FetchUpdatedVisioFiles_newResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0)>  _
        Public FetchUpdatedVisioFiles_newResult() As VisioFilesData
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1)>  _
        Public IsWholeLibraryUpdated As Boolean
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the array reference and the flag as passed.
        ''' </summary>
        Public Sub New(ByVal FetchUpdatedVisioFiles_newResult() As VisioFilesData, ByVal IsWholeLibraryUpdated As Boolean)
            MyBase.New
            Me.FetchUpdatedVisioFiles_newResult = FetchUpdatedVisioFiles_newResult
            Me.IsWholeLibraryUpdated = IsWholeLibraryUpdated
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for GetLinkedCompDataNew, with 22 body members numbered Order 0 to 21.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetLinkedCompDataNew", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class GetLinkedCompDataNewRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0)>  _
        Public HydrawSerialNo As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1)>  _
        Public compTypeId As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=2)>  _
        Public manufacturer() As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=3)>  _
        Public modelCode As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=4)>  _
        Public symbolName As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=5)>  _
        Public libraryID As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=6)>  _
        Public param1 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=7)>  _
        Public param1value1 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=8)>  _
        Public param1value2 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=9)>  _
        Public param2 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=10)>  _
        Public param2value1 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=11)>  _
        Public param2value2 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=12)>  _
        Public param3 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=13)>  _
        Public param3value1 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=14)>  _
        Public param3value2 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=15)>  _
        Public Param1Cond As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=16)>  _
        Public Param2Cond As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=17)>  _
        Public Param3Cond As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=18)>  _
        Public UnitType As SettingsEnumUnitType
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=19)>  _
        Public MaxData As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=20)>  _
        Public IsMyOnlineData As Boolean
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=21)>  _
        Public DiskID As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' All 22 parameters are positional and follow the Order values, so the 19th argument
        ''' becomes UnitType at Order 18; most are Strings, so swapping two of them compiles and
        ''' silently sends values under the wrong element names.
        ''' </summary>
        Public Sub New(ByVal HydrawSerialNo As String, ByVal compTypeId As String, ByVal manufacturer() As String, ByVal modelCode As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal Param1Cond As String, ByVal Param2Cond As String, ByVal Param3Cond As String, ByVal UnitType As SettingsEnumUnitType, ByVal MaxData As Integer, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String)
            MyBase.New
            Me.HydrawSerialNo = HydrawSerialNo
            Me.compTypeId = compTypeId
            ' The manufacturer array is stored by reference.
            Me.manufacturer = manufacturer
            Me.modelCode = modelCode
            Me.symbolName = symbolName
            Me.libraryID = libraryID
            Me.param1 = param1
            Me.param1value1 = param1value1
            Me.param1value2 = param1value2
            Me.param2 = param2
            Me.param2value1 = param2value1
            Me.param2value2 = param2value2
            Me.param3 = param3
            Me.param3value1 = param3value1
            Me.param3value2 = param3value2
            Me.Param1Cond = Param1Cond
            Me.Param2Cond = Param2Cond
            Me.Param3Cond = Param3Cond
            Me.UnitType = UnitType
            Me.MaxData = MaxData
            Me.IsMyOnlineData = IsMyOnlineData
            Me.DiskID = DiskID
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply to GetLinkedCompDataNew: the result DataTable and a MaxData value.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetLinkedCompDataNewResponse", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class GetLinkedCompDataNewResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0)>  _
        Public GetLinkedCompDataNewResult As System.Data.DataTable
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1)>  _
        Public MaxData As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the table reference and the integer as passed.
        ''' </summary>
        Public Sub New(ByVal GetLinkedCompDataNewResult As System.Data.DataTable, ByVal MaxData As Integer)
            MyBase.New
            Me.GetLinkedCompDataNewResult = GetLinkedCompDataNewResult
            Me.MaxData = MaxData
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for GetSearchDataBaseModelNew, with 22 body members numbered Order 0 to 21 but in a
    ''' different layout from the linked-component request.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetSearchDataBaseModelNew", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class GetSearchDataBaseModelNewRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0)>  _
        Public HydrawSerialNo As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1)>  _
        Public ComponentTypeId As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=2)>  _
        Public manufacturer() As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=3)>  _
        Public modelCode As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=4)>  _
        Public param1 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=5)>  _
        Public param1value1 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=6)>  _
        Public param1value2 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=7)>  _
        Public param2 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=8)>  _
        Public param2value1 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=9)>  _
        Public param2value2 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=10)>  _
        Public param3 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=11)>  _
        Public param3value1 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=12)>  _
        Public param3value2 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=13)>  _
        Public SearchBy As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=14)>  _
        Public ApplicationID As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=15)>  _
        Public UnitType As SettingsEnumUnitType
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=16)>  _
        Public propCond1 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=17)>  _
        Public propCond2 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=18)>  _
        Public propCond3 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=19)>  _
        Public MaxData As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=20)>  _
        Public IsMyOnlineData As Boolean
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=21)>  _
        Public DiskID As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Parameters follow the Order values 0 to 21, so the 16th argument becomes UnitType at
        ''' Order 15; as with the other long constructor, swapped String arguments compile without
        ''' any error.
        ''' </summary>
        Public Sub New(ByVal HydrawSerialNo As String, ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal modelCode As String, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal SearchBy As String, ByVal ApplicationID As Integer, ByVal UnitType As SettingsEnumUnitType, ByVal propCond1 As String, ByVal propCond2 As String, ByVal propCond3 As String, ByVal MaxData As Integer, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String)
            MyBase.New
            Me.HydrawSerialNo = HydrawSerialNo
            Me.ComponentTypeId = ComponentTypeId
            ' The manufacturer array is stored by reference, so changes to it before sending
            ' appear in the message.
            Me.manufacturer = manufacturer
            Me.modelCode = modelCode
            Me.param1 = param1
            Me.param1value1 = param1value1
            Me.param1value2 = param1value2
            Me.param2 = param2
            Me.param2value1 = param2value1
            Me.param2value2 = param2value2
            Me.param3 = param3
            Me.param3value1 = param3value1
            Me.param3value2 = param3value2
            Me.SearchBy = SearchBy
            Me.ApplicationID = ApplicationID
            Me.UnitType = UnitType
            Me.propCond1 = propCond1
            Me.propCond2 = propCond2
            Me.propCond3 = propCond3
            Me.MaxData = MaxData
            Me.IsMyOnlineData = IsMyOnlineData
            Me.DiskID = DiskID
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply to GetSearchDataBaseModelNew, with the same two-member shape as the linked-component
    ''' reply under its own wrapper name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetSearchDataBaseModelNewResponse", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class GetSearchDataBaseModelNewResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0)>  _
        Public GetSearchDataBaseModelNewResult As System.Data.DataTable
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1)>  _
        Public MaxData As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the table reference and the integer as passed.
        ''' </summary>
        Public Sub New(ByVal GetSearchDataBaseModelNewResult As System.Data.DataTable, ByVal MaxData As Integer)
            MyBase.New
            Me.GetSearchDataBaseModelNewResult = GetSearchDataBaseModelNewResult
            Me.MaxData = MaxData
        End Sub
    End Class
End Namespace
