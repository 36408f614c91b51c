' Defines the request and response message contracts for two service operations: one that fetches
' models linked by a model family and one that checks a user by serial number. A caller fills a
' request object, either field by field or through its full constructor. WCF serializes the public
' fields as child elements of a wrapper element. The matching response object is then filled from
' the reply. No state is shared between the classes, and the classes contain no logic beyond
' copying constructor arguments into fields.
Option Strict On
Option Explicit On


Namespace HyDrawDataTestService
    
    ''' <summary>
    ''' Because IsWrapped is true, all body members are written inside one element named
    ''' GetModelsLinkedByModelFamilyNew in the given namespace. The service must expect that wrapper
    ''' name and namespace, or the body will not be matched to the operation.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetModelsLinkedByModelFamilyNew", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class GetModelsLinkedByModelFamilyNewRequest
        
        ''' <summary>
        ''' The Order values from 0 to 20 fix the sequence of the body elements. Renumbering or
        ''' reordering these attributes changes the message layout, which must stay aligned with
        ''' what the service expects.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0)>  _
        Public HydrawSerialNo As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1)>  _
        Public ComponentTypeId As Integer
        
        ''' <summary>
        ''' The array reference is stored as given, so changes to the caller's array before sending
        ''' are reflected in the message. A Nothing array stays Nothing.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=2)>  _
        Public manufacturer As String()
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=3)>  _
        Public BaseModel As String
        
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
        Public ApplicationID As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=14)>  _
        Public UnitType As SettingsEnumUnitType
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=15)>  _
        Public propCond1 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=16)>  _
        Public propCond2 As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=17)>  _
        Public propCond3 As String
        
        ''' <summary>
        ''' MaxData also appears in the response contract. This is how the generated proxy carries a
        ''' ByRef operation argument both ways: the value goes out here and the service's value
        ''' comes back in GetModelsLinkedByModelFamilyNewResponse.MaxData.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=18)>  _
        Public MaxData As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=19)>  _
        Public IsMyOnlineData As Boolean
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=20)>  _
        Public DiskID As String
        
        ''' <summary>
        ''' The parameterless constructor lets the serializer create the object. It leaves the
        ''' strings and the array as Nothing, the Integers at 0, IsMyOnlineData at False and
        ''' UnitType at its zero value.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Each of the 21 arguments is assigned to the field of the same name, in the same order as
        ''' the body members. Misplacing an argument of the same type, such as two of the param
        ''' strings, compiles silently but sends the wrong element.
        ''' </summary>
        Public Sub New(ByVal HydrawSerialNo As String, ByVal ComponentTypeId As Integer, ByVal manufacturer As String(), ByVal BaseModel As String, ByVal param1 As String, ByVal param1value1 As String, ByVal param1value2 As String, ByVal param2 As String, ByVal param2value1 As String, ByVal param2value2 As String, ByVal param3 As String, ByVal param3value1 As String, ByVal param3value2 As String, ByVal ApplicationID As Integer, ByVal UnitType As SettingsEnumUnitType, ByVal propCond1 As String, ByVal propCond2 As String, ByVal propCond3 As String, ByVal MaxData As Integer, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String)
            MyBase.New
            Me.HydrawSerialNo = HydrawSerialNo
            Me.ComponentTypeId = ComponentTypeId
            Me.manufacturer = manufacturer
            Me.BaseModel = BaseModel
            Me.param1 = param1
            Me.param1value1 = param1value1
            Me.param1value2 = param1value2
            Me.param2 = param2
            Me.param2value1 = param2value1
            Me.param2value2 = param2value2
            Me.param3 = param3
            Me.param3value1 = param3value1
            Me.param3value2 = param3value2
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
    ''' This response is wrapped in a GetModelsLinkedByModelFamilyNewResponse element. The DataTable
    ''' result comes first (Order 0), followed by the returned MaxData (Order 1).
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetModelsLinkedByModelFamilyNewResponse", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class GetModelsLinkedByModelFamilyNewResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0)>  _
        Public GetModelsLinkedByModelFamilyNewResult As System.Data.DataTable
        
        ''' <summary>
        ''' This field receives the service's MaxData value, which may differ from the value sent in
        ''' the request.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1)>  _
        Public MaxData As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GetModelsLinkedByModelFamilyNewResult As System.Data.DataTable, ByVal MaxData As Integer)
            MyBase.New
            Me.GetModelsLinkedByModelFamilyNewResult = GetModelsLinkedByModelFamilyNewResult
            Me.MaxData = MaxData
        End Sub
    End Class
    
    ''' <summary>
    ''' The wrapper is ValidateUserBySerialNumber. The three subscription members repeat in the
    ''' response, so they act as values sent out and returned by the service.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="ValidateUserBySerialNumber", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class ValidateUserBySerialNumberRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0)>  _
        Public SerialNumber As String
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1)>  _
        Public SubscriptionExpireFlag As Boolean
        
        ''' <summary>
        ''' Date is a value type. If it is never set, it is sent as the Date default of 1 January
        ''' 0001, not as an empty value.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=2)>  _
        Public SubscriptionStartDate As Date
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=3)>  _
        Public SubscriptionEndDate As Date
        
        ''' <summary>
        ''' With this constructor, SerialNumber is Nothing, SubscriptionExpireFlag is False, and
        ''' both dates hold the Date default until they are assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal SerialNumber As String, ByVal SubscriptionExpireFlag As Boolean, ByVal SubscriptionStartDate As Date, ByVal SubscriptionEndDate As Date)
            MyBase.New
            Me.SerialNumber = SerialNumber
            Me.SubscriptionExpireFlag = SubscriptionExpireFlag
            Me.SubscriptionStartDate = SubscriptionStartDate
            Me.SubscriptionEndDate = SubscriptionEndDate
        End Sub
    End Class
    
    ''' <summary>
    ''' The reply body is read from a ValidateUserBySerialNumberResponse wrapper. The Boolean result
    ''' comes first and the three returned subscription values follow.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="ValidateUserBySerialNumberResponse", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class ValidateUserBySerialNumberResponse
        
        ''' <summary>
        ''' If the reply lacks this element, the field stays at its default of False, which cannot
        ''' be told apart from an explicit False answer.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=0)>  _
        Public ValidateUserBySerialNumberResult As Boolean
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=1)>  _
        Public SubscriptionExpireFlag As Boolean
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=2)>  _
        Public SubscriptionStartDate As Date
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org/", Order:=3)>  _
        Public SubscriptionEndDate As Date
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Arguments are copied straight into the fields with no checks. For example, a start date
        ''' later than the end date is accepted as is.
        ''' </summary>
        Public Sub New(ByVal ValidateUserBySerialNumberResult As Boolean, ByVal SubscriptionExpireFlag As Boolean, ByVal SubscriptionStartDate As Date, ByVal SubscriptionEndDate As Date)
            MyBase.New
            Me.ValidateUserBySerialNumberResult = ValidateUserBySerialNumberResult
            Me.SubscriptionExpireFlag = SubscriptionExpireFlag
            Me.SubscriptionStartDate = SubscriptionStartDate
            Me.SubscriptionEndDate = SubscriptionEndDate
        End Sub
    End Class
    
End Namespace
