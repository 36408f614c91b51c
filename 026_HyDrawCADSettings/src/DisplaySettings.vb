''' <summary>
''' Models display settings as an XML-serializable tree: a DisplaySettings root holds an array of
''' named Properties groups, and each group holds an array of oProperty entries with a display name,
''' an internal name and a check status. The classes only hold data. XmlSerializer fills their
''' arrays on read and writes them back as repeated Properties and Property elements. AddSettings
''' and AddProperty let code in the same assembly build the tree by appending one item at a time.
''' </summary>
<System.Serializable(), _
 System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.42"), _
 System.Diagnostics.DebuggerStepThrough(), _
 System.Xml.Serialization.XmlRoot([Namespace]:="", IsNullable:=False), _
 System.Xml.Serialization.XmlType(AnonymousType:=True), _
 System.ComponentModel.DesignerCategory("code")> _
Public Class DisplaySettings

    ''' <summary>
    ''' Stays Nothing until the first AddSettings call or until deserialization fills it from the
    ''' repeated Properties elements.
    ''' </summary>
    Private itemsField() As Properties

    <System.Xml.Serialization.XmlElement("Properties", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Properties() As Properties()
        Get
            Return itemsField
        End Get
        Set(ByVal value As Properties())
            itemsField = value
        End Set
    End Property

    ''' <summary>
    ''' Appends by growing the array by one slot, so each call copies the existing items; the order
    ''' of calls is the order the groups are written to XML.
    ''' </summary>
    Friend Sub AddSettings(ByVal Oprop As Properties)
        If itemsField Is Nothing Then
            ReDim Preserve itemsField(0)
            itemsField(0) = Oprop
        Else
            ' ReDim takes an upper bound, so passing the old Length adds exactly one slot: with 3
            ' items the bound becomes 3, the length 4, and the new item lands at index 3.
            ReDim Preserve itemsField(itemsField.Length)
            itemsField(itemsField.Length - 1) = Oprop
        End If
    End Sub
End Class

<System.Serializable(), _
 System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.42"), _
 System.ComponentModel.DesignerCategory("code"), _
 System.Xml.Serialization.XmlType(AnonymousType:=True), _
 System.Diagnostics.DebuggerStepThrough()> _
Public Class Properties

    Private formatField() As oProperty
    ''' <summary>
    ''' Backs the group's Name attribute.
    ''' </summary>
    Private mvarDefaultFormat As String

    <System.Xml.Serialization.XmlElement("Property", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property DisplayProperty() As oProperty()
        Get
            Return formatField
        End Get
        Set(ByVal value As oProperty())
            formatField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()> _
    Public Property Name() As String
        Get
            Return mvarDefaultFormat
        End Get
        Set(ByVal value As String)
            mvarDefaultFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Works the same way as AddSettings: it grows the array by one and puts the new entry last.
    ''' </summary>
    Friend Sub AddProperty(ByVal Oprop As oProperty)
        If formatField Is Nothing Then
            ReDim Preserve formatField(0)
            formatField(0) = Oprop
        Else
            ReDim Preserve formatField(formatField.Length)
            formatField(formatField.Length - 1) = Oprop
        End If
    End Sub
End Class

<System.Serializable(), _
 System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.42"), _
 System.Xml.Serialization.XmlType(AnonymousType:=True)> _
Public Class oProperty

    Private mvrInternalName As String
    ''' <summary>
    ''' New entries start checked unless the XML or a caller sets CheckStatus to False.
    ''' </summary>
    Private mvrCheckStatus As Boolean = True
    Private mvarDispName As String = String.Empty

    <System.Xml.Serialization.XmlAttribute()> _
    Public Property DisplayName() As String
        Get
            Return mvarDispName
        End Get
        Set(ByVal value As String)
            mvarDispName = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()> _
    Public Property CheckStatus() As Boolean
        Get
            Return mvrCheckStatus
        End Get
        Set(ByVal value As Boolean)
            mvrCheckStatus = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()> _
    Public Property InternalName() As String
        Get
            Return mvrInternalName
        End Get
        Set(ByVal value As String)
            mvrInternalName = value
        End Set
    End Property
End Class
