' Describes a list of ERP property mappings for XML serialization. ERPPropertiesList writes its
' data sheet name, model code or part number column, password and search flag as attributes, and
' each entry as an ERPProperty element. Each ERPProperty holds a display name, an internal name
' and a column name, all as attributes. AddColumn appends one entry to the array.
Imports System
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.Serialization

Public Class ERPPropertiesList


    Private PropertiesField() As ERPProperty
    Private modelCodeColumnField As String
    Private dataSheetNAmeField As String
    Private PasswordField As String
    ''' <summary>
    ''' Defaults to True, so the flag stays True when it is never set or when the XML has no such
    ''' attribute.
    ''' </summary>
    Private SerachUsingPartNumberField As Boolean = True
    <XmlArrayItem("ERPProperty", GetType(ERPProperty), IsNullable:=False, Form:=Schema.XmlSchemaForm.Unqualified)> _
    Public Property ERPProperties() As ERPProperty()
        Get
            Return Me.PropertiesField
        End Get
        Set
            Me.PropertiesField = value
        End Set
    End Property
    <XmlAttribute()> _
    Public Property DataSheetName() As String
        Get
            Return Me.dataSheetNAmeField
        End Get
        Set
            Me.dataSheetNAmeField = value
        End Set
    End Property
    ''' <summary>
    ''' The Boolean field is exposed as a String: Get yields "True" or "False", and Set converts the
    ''' text back, throwing on text that does not convert to Boolean.
    ''' </summary>
    <XmlAttribute()> _
    Public Property SearchUsingPartnumber() As String
        Get
            Return Me.SerachUsingPartNumberField
        End Get
        Set
            Me.SerachUsingPartNumberField = value
        End Set
    End Property
    <XmlAttribute()> _
    Public Property ModelCodeOrPartNoColumn() As String
        Get
            Return Me.modelCodeColumnField
        End Get
        Set
            Me.modelCodeColumnField = value
        End Set
    End Property
    <XmlAttribute()> _
    Public Property Password() As String
        Get
            Return Me.PasswordField
        End Get
        Set
            Me.PasswordField = value
        End Set
    End Property
    ''' <summary>
    ''' Grows the array by one and stores oCol at the end. For example, with 2 entries i is 2, ReDim
    ''' Preserve sets the upper bound to 2, which gives 3 slots, and oCol goes to index 2. A Nothing
    ''' array starts empty, so the first call stores at index 0.
    ''' </summary>
    Public Sub AddColumn(ByVal oCol As ERPProperty)
        Dim i As Integer
        If PropertiesField Is Nothing Then
            PropertiesField = New ERPProperty() {}
        End If
        i = PropertiesField.Length()
        ReDim Preserve PropertiesField(PropertiesField.Length())
        PropertiesField(i) = oCol
    End Sub


End Class

''' <summary>
''' AnonymousType makes the serializer treat this class as an unnamed schema type, with no named
''' type of its own.
''' </summary>
<Global.System.SerializableAttribute(), _
Global.System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class ERPProperty

    Private displayNameField As String

    Private internalNameField As String

    Private ColumnNameField As String


    <XmlAttribute()> _
    Public Property DisplayName() As String
        Get
            Return Me.displayNameField
        End Get
        Set(ByVal value As String)
            Me.displayNameField = value
        End Set
    End Property


    <XmlAttribute()> _
    Public Property InternalName() As String
        Get
            Return Me.internalNameField
        End Get
        Set(ByVal value As String)
            Me.internalNameField = value
        End Set
    End Property
    <XmlAttribute()> _
    Public Property ColumnName() As String
        Get
            Return Me.ColumnNameField
        End Get
        Set(ByVal value As String)
            Me.ColumnNameField = value
        End Set
    End Property
End Class
