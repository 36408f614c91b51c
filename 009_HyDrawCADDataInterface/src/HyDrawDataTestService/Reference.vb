' Describes the messages exchanged with a remote service through WCF. It holds one data-contract
' type, ImageData, which notifies listeners when a property changes, and request/response pairs
' for six operations. Each request class is a wrapped message contract: its public fields become
' child elements of a single wrapper element, written in the sequence set by each field's Order
' value. The matching response class carries the service's result, a DataTable or an array, plus
' values the service sends back, such as MaxData, SearchBy, or the library flag and date. No state
' is shared between classes and no call order is needed; each instance is filled by a constructor
' or by the serializer and then sent or read.
Option Strict On
Option Explicit On


Namespace HyDrawDataTestService
    
    ''' <summary>
    ''' The DataContract name and namespace set the XML element name and namespace the
    ''' DataContractSerializer uses for this type, so they must match what the service uses or
    ''' incoming elements cannot be mapped to this class. Serializable also lets the type pass
    ''' through formatter-based serialization, which works on the fields rather than the properties.
    ''' DebuggerStepThrough makes the debugger step over these accessors.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ImageData", [Namespace]:="http://schemas.datacontract.org/2004/07/HyDrawDataService"),  _
     System.SerializableAttribute()>  _
    Public Class ImageData
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds any XML members the serializer received but could not map to a property of this
        ''' class, so they are written out again if the same instance is sent back. NonSerialized
        ''' keeps formatter-based serialization, enabled by Serializable above, from trying to
        ''' include this object.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField only affects formatter-based serialization: a stream written without this
        ''' field still deserializes and leaves the field Nothing. The same attribute on each field
        ''' below gives Nothing, False or 0 for any missing member.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DrawingNameField As String
        
        ''' <summary>
        ''' Holds the array reference exactly as passed to the Image setter, with no copy made.
        ''' Changing bytes inside that array afterwards therefore alters this object's data without
        ''' raising PropertyChanged.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ImageField() As Byte
        
        ''' <summary>
        ''' Like the two other Boolean flags below, this field is False when the incoming data lacks
        ''' the member, which cannot be told apart from an explicit False.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IsNewSymbolsField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IsUpdatedField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IsUserModifyField As Boolean
        
        ''' <summary>
        ''' Left at 0 when the member is absent, the same value an explicit 0 gives.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NodeIDField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PathField As String
        
        ''' <summary>
        ''' The DataContractSerializer fills this during deserialization and reads it back when
        ''' serializing, which is how unknown members survive a round trip. Browsable(False) hides
        ''' it from property grids. Assigning Nothing discards those members, and unlike every other
        ''' property here, the setter raises no PropertyChanged.
        ''' </summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' DataMember without Name uses the property name as the element name. Since no member here
        ''' sets Order, members are written alphabetically: DrawingName, Image, IsNewSymbols,
        ''' IsUpdated, IsUserModify, NodeID, Path. Renaming a property changes both its element name
        ''' and possibly its position.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DrawingName() As String
            Get
                Return Me.DrawingNameField
            End Get
            Set
                ' ReferenceEquals compares object identity, not text. Setting the same String
                ' instance again does nothing. A different instance with equal content, such as
                ' one built at run time by concatenation, is stored and raises PropertyChanged
                ' even though the text is unchanged. Replacing Nothing with Nothing raises
                ' nothing.
                If (Object.ReferenceEquals(Me.DrawingNameField, value) <> true) Then
                    Me.DrawingNameField = value
                    ' Raised only after the field is updated, so a handler that reads DrawingName
                    ' sees the new value.
                    Me.RaisePropertyChanged("DrawingName")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Image() As Byte()
            Get
                Return Me.ImageField
            End Get
            Set
                ' Uses the same identity test as the strings. Passing the array already held
                ' raises no event even if its bytes were edited in between, while a new array with
                ' identical bytes raises one.
                If (Object.ReferenceEquals(Me.ImageField, value) <> true) Then
                    Me.ImageField = value
                    Me.RaisePropertyChanged("Image")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property IsNewSymbols() As Boolean
            Get
                Return Me.IsNewSymbolsField
            End Get
            Set
                ' Boolean.Equals compares values, so assigning True when the flag is already True
                ' neither stores nor notifies. Only a real change from False to True, or back,
                ' raises PropertyChanged.
                If (Me.IsNewSymbolsField.Equals(value) <> true) Then
                    Me.IsNewSymbolsField = value
                    Me.RaisePropertyChanged("IsNewSymbols")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property IsUpdated() As Boolean
            Get
                Return Me.IsUpdatedField
            End Get
            Set
                If (Me.IsUpdatedField.Equals(value) <> true) Then
                    Me.IsUpdatedField = value
                    Me.RaisePropertyChanged("IsUpdated")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property IsUserModify() As Boolean
            Get
                Return Me.IsUserModifyField
            End Get
            Set
                If (Me.IsUserModifyField.Equals(value) <> true) Then
                    Me.IsUserModifyField = value
                    Me.RaisePropertyChanged("IsUserModify")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property NodeID() As Integer
            Get
                Return Me.NodeIDField
            End Get
            Set
                ' Value comparison on an Integer: setting NodeID to 5 when it already holds 5 is
                ' ignored, while going from 5 to 6 stores 6 and raises PropertyChanged with
                ' "NodeID".
                If (Me.NodeIDField.Equals(value) <> true) Then
                    Me.NodeIDField = value
                    Me.RaisePropertyChanged("NodeID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Path() As String
            Get
                Return Me.PathField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PathField, value) <> true) Then
                    Me.PathField = value
                    ' The string passed here must match the property name exactly, because
                    ' bindings look up the changed property by that text.
                    Me.RaisePropertyChanged("Path")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' RaiseEvent in VB does nothing when no handler is attached. Changes made before anyone
        ''' subscribes, such as those made while a fresh instance is being deserialized, go
        ''' unnoticed.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so a derived class can raise the event for its own properties. The sender is
        ''' always this instance, and the arguments carry only the property name, not the old or new
        ''' value.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' IsWrapped with WrapperName puts every body field inside one element named
    ''' GetLinkedCompDataNew2020 in the namespace given. Each field below sets that same namespace,
    ''' so the whole body sits in a single namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetLinkedCompDataNew2020", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class GetLinkedCompDataNew2020Request
        
        ''' <summary>
        ''' Order fixes where each field is written inside the wrapper: 0 through 11 here, with
        ''' HydrawSerialNo first and DiskID last. Changing an Order value moves that element within
        ''' the message body.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public HydrawSerialNo As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1)>  _
        Public compTypeId As String
        
        ''' <summary>
        ''' Sent as one element holding the array items. The field keeps the caller's array
        ''' reference, so editing that array before the call changes what is sent.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=2)>  _
        Public manufacturer() As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=3)>  _
        Public modelCode As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=4)>  _
        Public symbolName As String
        
        ''' <summary>
        ''' An Integer always has a value, so an unset libraryID goes out as 0 rather than being
        ''' left out.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=5)>  _
        Public libraryID As Integer
        
        ''' <summary>
        ''' SearchCriteria and SearchCondition are separate string arrays, and nothing in this class
        ''' ties their lengths or contents together.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=6)>  _
        Public SearchCriteria() As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=7)>  _
        Public SearchCondition() As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=8)>  _
        Public UnitType As SettingsEnumUnitType
        
        ''' <summary>
        ''' MaxData appears in both this request and the matching response. A call sends a value
        ''' here and receives one back in the response's own MaxData field; the two are separate
        ''' fields.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=9)>  _
        Public MaxData As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=10)>  _
        Public IsMyOnlineData As Boolean
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=11)>  _
        Public DiskID As String
        
        ''' <summary>
        ''' The parameterless constructor leaves strings and arrays Nothing, Integers 0 and Booleans
        ''' False. Any field the caller does not set afterwards is sent at that default.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Each parameter has the same name as a field and shadows it, so the Me. prefix is what
        ''' makes each assignment reach the field; without it the parameter would be assigned to
        ''' itself. Arrays are stored by reference, not copied. Parameters follow the Order sequence
        ''' of the fields.
        ''' </summary>
        Public Sub New(ByVal HydrawSerialNo As String, ByVal compTypeId As String, ByVal manufacturer() As String, ByVal modelCode As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal SearchCriteria() As String, ByVal SearchCondition() As String, ByVal UnitType As SettingsEnumUnitType, ByVal MaxData As Integer, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String)
            MyBase.New
            Me.HydrawSerialNo = HydrawSerialNo
            Me.compTypeId = compTypeId
            Me.manufacturer = manufacturer
            Me.modelCode = modelCode
            Me.symbolName = symbolName
            Me.libraryID = libraryID
            Me.SearchCriteria = SearchCriteria
            Me.SearchCondition = SearchCondition
            Me.UnitType = UnitType
            Me.MaxData = MaxData
            Me.IsMyOnlineData = IsMyOnlineData
            Me.DiskID = DiskID
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetLinkedCompDataNew2020Response", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class GetLinkedCompDataNew2020Response
        
        ''' <summary>
        ''' The service's result table. Serializing a DataTable requires its TableName to be set, so
        ''' any table built locally for this member needs one.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public GetLinkedCompDataNew2020Result As System.Data.DataTable
        
        ''' <summary>
        ''' The service's value for MaxData, carried next to the table at Order 1.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1)>  _
        Public MaxData As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Lets a response be built by hand. The same Me. qualification guards against the
        ''' parameter shadowing the field.
        ''' </summary>
        Public Sub New(ByVal GetLinkedCompDataNew2020Result As System.Data.DataTable, ByVal MaxData As Integer)
            MyBase.New
            Me.GetLinkedCompDataNew2020Result = GetLinkedCompDataNew2020Result
            Me.MaxData = MaxData
        End Sub
    End Class
    
    ''' <summary>
    ''' In this request, ComponentTypeId is an Integer where the first request has compTypeId as a
    ''' String. SearchBy and ApplicationID are added, which pushes UnitType to Order 7 and
    ''' SearchCondition to 8, the reverse of the first request. Values therefore cannot be copied
    ''' between these two request types by matching Order numbers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetSearchDataBaseModelNew2020", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class GetSearchDataBaseModelNew2020Request
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public HydrawSerialNo As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1)>  _
        Public ComponentTypeId As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=2)>  _
        Public manufacturer() As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=3)>  _
        Public modelCode As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=4)>  _
        Public SearchCriteria() As String
        
        ''' <summary>
        ''' SearchBy is only sent in this 2020 pair. In the 2021 pair it is also returned in the
        ''' response.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=5)>  _
        Public SearchBy As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=6)>  _
        Public ApplicationID As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=7)>  _
        Public UnitType As SettingsEnumUnitType
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=8)>  _
        Public SearchCondition() As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=9)>  _
        Public MaxData As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=10)>  _
        Public IsMyOnlineData As Boolean
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=11)>  _
        Public DiskID As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Arguments follow the Order values, so UnitType comes before SearchCondition here, unlike
        ''' the first request's constructor. With Option Strict On, swapping those two by mistake
        ''' fails to compile because their types differ, but swapping two String arguments such as
        ''' modelCode and SearchBy compiles and sends them in the wrong elements.
        ''' </summary>
        Public Sub New(ByVal HydrawSerialNo As String, ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal modelCode As String, ByVal SearchCriteria() As String, ByVal SearchBy As String, ByVal ApplicationID As Integer, ByVal UnitType As SettingsEnumUnitType, ByVal SearchCondition() As String, ByVal MaxData As Integer, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String)
            MyBase.New
            Me.HydrawSerialNo = HydrawSerialNo
            Me.ComponentTypeId = ComponentTypeId
            Me.manufacturer = manufacturer
            Me.modelCode = modelCode
            Me.SearchCriteria = SearchCriteria
            Me.SearchBy = SearchBy
            Me.ApplicationID = ApplicationID
            Me.UnitType = UnitType
            Me.SearchCondition = SearchCondition
            Me.MaxData = MaxData
            Me.IsMyOnlineData = IsMyOnlineData
            Me.DiskID = DiskID
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetSearchDataBaseModelNew2020Response", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class GetSearchDataBaseModelNew2020Response
        
        ''' <summary>
        ''' Result table for this search, with MaxData following at Order 1.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public GetSearchDataBaseModelNew2020Result As System.Data.DataTable
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1)>  _
        Public MaxData As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GetSearchDataBaseModelNew2020Result As System.Data.DataTable, ByVal MaxData As Integer)
            MyBase.New
            Me.GetSearchDataBaseModelNew2020Result = GetSearchDataBaseModelNew2020Result
            Me.MaxData = MaxData
        End Sub
    End Class
    
    ''' <summary>
    ''' This request has BaseModel where the search request has modelCode and has no SearchBy. Its
    ''' Order values therefore run from 0 to 10, with DiskID last at 10.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetModelsLinkedByModelFamilyNew2020", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class GetModelsLinkedByModelFamilyNew2020Request
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public HydrawSerialNo As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1)>  _
        Public ComponentTypeId As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=2)>  _
        Public manufacturer() As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=3)>  _
        Public BaseModel As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=4)>  _
        Public SearchCriteria() As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=5)>  _
        Public ApplicationID As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=6)>  _
        Public UnitType As SettingsEnumUnitType
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=7)>  _
        Public SearchCondition() As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=8)>  _
        Public MaxData As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=9)>  _
        Public IsMyOnlineData As Boolean
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=10)>  _
        Public DiskID As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Eleven arguments, one per body field in Order sequence. Each is stored in the field of
        ''' the same name, with arrays kept by reference.
        ''' </summary>
        Public Sub New(ByVal HydrawSerialNo As String, ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal BaseModel As String, ByVal SearchCriteria() As String, ByVal ApplicationID As Integer, ByVal UnitType As SettingsEnumUnitType, ByVal SearchCondition() As String, ByVal MaxData As Integer, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String)
            MyBase.New
            Me.HydrawSerialNo = HydrawSerialNo
            Me.ComponentTypeId = ComponentTypeId
            Me.manufacturer = manufacturer
            Me.BaseModel = BaseModel
            Me.SearchCriteria = SearchCriteria
            Me.ApplicationID = ApplicationID
            Me.UnitType = UnitType
            Me.SearchCondition = SearchCondition
            Me.MaxData = MaxData
            Me.IsMyOnlineData = IsMyOnlineData
            Me.DiskID = DiskID
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetModelsLinkedByModelFamilyNew2020Response", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class GetModelsLinkedByModelFamilyNew2020Response
        
        ''' <summary>
        ''' Result table for the model-family lookup, with MaxData returned at Order 1.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public GetModelsLinkedByModelFamilyNew2020Result As System.Data.DataTable
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1)>  _
        Public MaxData As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GetModelsLinkedByModelFamilyNew2020Result As System.Data.DataTable, ByVal MaxData As Integer)
            MyBase.New
            Me.GetModelsLinkedByModelFamilyNew2020Result = GetModelsLinkedByModelFamilyNew2020Result
            Me.MaxData = MaxData
        End Sub
    End Class
    
    ''' <summary>
    ''' This request has neither compTypeId nor ComponentTypeId. After HydrawSerialNo it follows the
    ''' first request's sequence (manufacturer, modelCode, symbolName, libraryID, SearchCriteria,
    ''' SearchCondition, UnitType, MaxData, IsMyOnlineData, DiskID), each shifted down by one Order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetLinkedSymbolData2020", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class GetLinkedSymbolData2020Request
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public HydrawSerialNo As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1)>  _
        Public manufacturer() As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=2)>  _
        Public modelCode As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=3)>  _
        Public symbolName As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=4)>  _
        Public libraryID As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=5)>  _
        Public SearchCriteria() As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=6)>  _
        Public SearchCondition() As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=7)>  _
        Public UnitType As SettingsEnumUnitType
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=8)>  _
        Public MaxData As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=9)>  _
        Public IsMyOnlineData As Boolean
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=10)>  _
        Public DiskID As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal HydrawSerialNo As String, ByVal manufacturer() As String, ByVal modelCode As String, ByVal symbolName As String, ByVal libraryID As Integer, ByVal SearchCriteria() As String, ByVal SearchCondition() As String, ByVal UnitType As SettingsEnumUnitType, ByVal MaxData As Integer, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String)
            MyBase.New
            Me.HydrawSerialNo = HydrawSerialNo
            Me.manufacturer = manufacturer
            Me.modelCode = modelCode
            Me.symbolName = symbolName
            Me.libraryID = libraryID
            Me.SearchCriteria = SearchCriteria
            Me.SearchCondition = SearchCondition
            Me.UnitType = UnitType
            Me.MaxData = MaxData
            Me.IsMyOnlineData = IsMyOnlineData
            Me.DiskID = DiskID
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetLinkedSymbolData2020Response", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class GetLinkedSymbolData2020Response
        
        ''' <summary>
        ''' Result table for the symbol lookup, with MaxData returned at Order 1.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public GetLinkedSymbolData2020Result As System.Data.DataTable
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1)>  _
        Public MaxData As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GetLinkedSymbolData2020Result As System.Data.DataTable, ByVal MaxData As Integer)
            MyBase.New
            Me.GetLinkedSymbolData2020Result = GetLinkedSymbolData2020Result
            Me.MaxData = MaxData
        End Sub
    End Class
    
    ''' <summary>
    ''' Same fields, types and Order values as GetSearchDataBaseModelNew2020Request; only the
    ''' wrapper name differs. The same set of values can be sent through either operation, but the
    ''' two responses differ in shape.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetSearchDataBaseModelNew2021", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class GetSearchDataBaseModelNew2021Request
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public HydrawSerialNo As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1)>  _
        Public ComponentTypeId As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=2)>  _
        Public manufacturer() As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=3)>  _
        Public modelCode As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=4)>  _
        Public SearchCriteria() As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=5)>  _
        Public SearchBy As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=6)>  _
        Public ApplicationID As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=7)>  _
        Public UnitType As SettingsEnumUnitType
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=8)>  _
        Public SearchCondition() As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=9)>  _
        Public MaxData As Integer
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=10)>  _
        Public IsMyOnlineData As Boolean
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=11)>  _
        Public DiskID As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal HydrawSerialNo As String, ByVal ComponentTypeId As Integer, ByVal manufacturer() As String, ByVal modelCode As String, ByVal SearchCriteria() As String, ByVal SearchBy As String, ByVal ApplicationID As Integer, ByVal UnitType As SettingsEnumUnitType, ByVal SearchCondition() As String, ByVal MaxData As Integer, ByVal IsMyOnlineData As Boolean, ByVal DiskID As String)
            MyBase.New
            Me.HydrawSerialNo = HydrawSerialNo
            Me.ComponentTypeId = ComponentTypeId
            Me.manufacturer = manufacturer
            Me.modelCode = modelCode
            Me.SearchCriteria = SearchCriteria
            Me.SearchBy = SearchBy
            Me.ApplicationID = ApplicationID
            Me.UnitType = UnitType
            Me.SearchCondition = SearchCondition
            Me.MaxData = MaxData
            Me.IsMyOnlineData = IsMyOnlineData
            Me.DiskID = DiskID
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetSearchDataBaseModelNew2021Response", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class GetSearchDataBaseModelNew2021Response
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public GetSearchDataBaseModelNew2021Result As System.Data.DataTable
        
        ''' <summary>
        ''' Unlike the 2020 response, this one returns SearchBy at Order 1, which moves MaxData to
        ''' Order 2. The caller therefore receives a SearchBy value back alongside MaxData.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1)>  _
        Public SearchBy As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=2)>  _
        Public MaxData As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Three arguments in Order sequence: table, SearchBy, MaxData.
        ''' </summary>
        Public Sub New(ByVal GetSearchDataBaseModelNew2021Result As System.Data.DataTable, ByVal SearchBy As String, ByVal MaxData As Integer)
            MyBase.New
            Me.GetSearchDataBaseModelNew2021Result = GetSearchDataBaseModelNew2021Result
            Me.SearchBy = SearchBy
            Me.MaxData = MaxData
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="FetchUpdatedVisioFiles", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class FetchUpdatedVisioFilesRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public LibraryName As String
        
        ''' <summary>
        ''' An Object array: each element is written with its run-time type, so every element must
        ''' be a type the serializer knows. Strings and other primitives are known by default; any
        ''' other type must be declared to the serializer or serialization fails.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1)>  _
        Public DrawingNames() As Object
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=2)>  _
        Public IsWholeLibraryUpdated As Boolean
        
        ''' <summary>
        ''' Date is a value type, so if never set it goes out as Date.MinValue rather than being
        ''' left out.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=3)>  _
        Public LastModifiedDate As Date
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=4)>  _
        Public IsVisioUpdate As Boolean
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores each argument in the field of the same name. DrawingNames keeps the caller's
        ''' array reference, so later edits to that array change what is sent.
        ''' </summary>
        Public Sub New(ByVal LibraryName As String, ByVal DrawingNames() As Object, ByVal IsWholeLibraryUpdated As Boolean, ByVal LastModifiedDate As Date, ByVal IsVisioUpdate As Boolean)
            MyBase.New
            Me.LibraryName = LibraryName
            Me.DrawingNames = DrawingNames
            Me.IsWholeLibraryUpdated = IsWholeLibraryUpdated
            Me.LastModifiedDate = LastModifiedDate
            Me.IsVisioUpdate = IsVisioUpdate
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="FetchUpdatedVisioFilesResponse", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class FetchUpdatedVisioFilesResponse
        
        ''' <summary>
        ''' The returned items. IsWholeLibraryUpdated and LastModifiedDate come back at Orders 1 and
        ''' 2; they share names with request fields but are separate fields on this response object.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public FetchUpdatedVisioFilesResult() As VisioFilesData
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1)>  _
        Public IsWholeLibraryUpdated As Boolean
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=2)>  _
        Public LastModifiedDate As Date
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal FetchUpdatedVisioFilesResult() As VisioFilesData, ByVal IsWholeLibraryUpdated As Boolean, ByVal LastModifiedDate As Date)
            MyBase.New
            Me.FetchUpdatedVisioFilesResult = FetchUpdatedVisioFilesResult
            Me.IsWholeLibraryUpdated = IsWholeLibraryUpdated
            Me.LastModifiedDate = LastModifiedDate
        End Sub
    End Class
    
    ''' <summary>
    ''' Matches FetchUpdatedVisioFilesRequest field for field, except that CreatedDate takes the
    ''' place of LastModifiedDate at Order 3. The wrapper element here is named FetchNewVisioFiles.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="FetchNewVisioFiles", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class FetchNewVisioFilesRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public LibraryName As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1)>  _
        Public DrawingNames() As Object
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=2)>  _
        Public IsWholeLibraryUpdated As Boolean
        
        ''' <summary>
        ''' Like LastModifiedDate, this goes out as Date.MinValue if never set.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=3)>  _
        Public CreatedDate As Date
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=4)>  _
        Public IsVisioUpdate As Boolean
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal LibraryName As String, ByVal DrawingNames() As Object, ByVal IsWholeLibraryUpdated As Boolean, ByVal CreatedDate As Date, ByVal IsVisioUpdate As Boolean)
            MyBase.New
            Me.LibraryName = LibraryName
            Me.DrawingNames = DrawingNames
            Me.IsWholeLibraryUpdated = IsWholeLibraryUpdated
            Me.CreatedDate = CreatedDate
            Me.IsVisioUpdate = IsVisioUpdate
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="FetchNewVisioFilesResponse", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class FetchNewVisioFilesResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public FetchNewVisioFilesResult() As VisioFilesData
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1)>  _
        Public IsWholeLibraryUpdated As Boolean
        
        ''' <summary>
        ''' The CreatedDate value the service sends back, separate from the one in the request.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=2)>  _
        Public CreatedDate As Date
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Three arguments in Order sequence: the returned array, the library flag and the date.
        ''' </summary>
        Public Sub New(ByVal FetchNewVisioFilesResult() As VisioFilesData, ByVal IsWholeLibraryUpdated As Boolean, ByVal CreatedDate As Date)
            MyBase.New
            Me.FetchNewVisioFilesResult = FetchNewVisioFilesResult
            Me.IsWholeLibraryUpdated = IsWholeLibraryUpdated
            Me.CreatedDate = CreatedDate
        End Sub
    End Class
    
End Namespace
