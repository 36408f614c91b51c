' Holds search criteria that can be saved and loaded as XML. A SearchCriteria root stores the
' chosen search mode as an attribute and an ordered array of oPropertyy entries, and each entry's
' settings are written as attributes of its own element. Callers fill the array with AddProperty
' or by assigning DisplayProperty. They then look up entries by internal name with IsContains and
' GetPropertyy, which ignore case. Both lookups loop over the array directly, so it must be set
' before either one runs.
#Region "Imports"
Imports System.Xml
Imports System.Xml.Serialization
Imports hydrawCAD_ObjectManager

#End Region
<System.Serializable(),
System.Diagnostics.DebuggerStepThrough(),
System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.42"),
System.ComponentModel.DesignerCategory("code"),
System.Xml.Serialization.XmlType(AnonymousType:=True),
System.Xml.Serialization.XmlRoot([Namespace]:="", IsNullable:=False)>
 Public Class SearchCriteria


    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Backs SearchUsing. It starts as an empty string rather than Nothing, so the serializer
    ''' writes the attribute as empty instead of leaving it out.
    ''' </summary>
    Private SelectedRadioButton As String = String.Empty
    ''' <summary>
    ''' Backs DisplayProperty. It stays Nothing until the first AddProperty call or assignment.
    ''' </summary>
    Private formatField() As oPropertyy
    ''' <summary>
    ''' Each array item becomes a sibling Property element directly under the root, with no wrapping
    ''' array element.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Property",
                                              Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property DisplayProperty() As oPropertyy()
        Get
            Return Me.formatField
        End Get
        Set(ByVal value As oPropertyy())
            Me.formatField = value
        End Set
    End Property

    Public Sub AddProperty(ByVal Oprop As oPropertyy)
        ' For the first add, ReDim creates a one-element array. After that, each add grows the
        ' array by one: with a length of 2, ReDim to upper bound 2 gives a length of 3, and the
        ' new item goes at index 2.
        If formatField Is Nothing Then
            ReDim Preserve formatField(0)
            formatField(0) = Oprop
        Else
            ReDim Preserve formatField(formatField.Length)
            formatField(formatField.Length - 1) = Oprop
        End If
    End Sub


    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property SearchUsing() As String
        Get
            Return Me.SelectedRadioButton
        End Get
        Set(ByVal value As String)
            Me.SelectedRadioButton = value
        End Set
    End Property

    ''' <summary>
    ''' Returns True at the first InternalName that matches when both are upper-cased. If nothing
    ''' matches, the loop ends and the function returns the default False.
    ''' </summary>
    Public Function IsContains(ByVal Internalname As String) As Boolean
        For Each Oprop As oPropertyy In Me.DisplayProperty
            If Oprop.InternalName.ToUpperInvariant = Internalname.ToUpperInvariant Then Return True
        Next
    End Function
    ''' <summary>
    ''' Returns the first matching entry in array order. If there is no match, it returns Nothing.
    ''' </summary>
    Public Function GetPropertyy(ByVal ModelInternalName As String) As oPropertyy
        For Each Oprop As oPropertyy In Me.DisplayProperty
            If Oprop.InternalName.ToUpperInvariant = ModelInternalName.ToUpperInvariant Then Return Oprop
        Next
    End Function


End Class


<System.Serializable(),
System.Xml.Serialization.XmlType(AnonymousType:=True),
System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.42")>
Public Class oPropertyy

    Private mvrInternalName As String = String.Empty
    Private mvarDispName As String = String.Empty
    Private mvarCondition As String = String.Empty
    Private mvarRange As String = String.Empty
    Private mvarUseMaster As Boolean = False
    Private mvarTableName As String = String.Empty
    ''' <summary>
    ''' Stored as an Integer that defaults to 1, but DataType exposes it as a String. The getter
    ''' turns the number into text, and the setter turns text back into an Integer, so "1"
    ''' round-trips unchanged.
    ''' </summary>
    Private MvarDataType As Integer = 1
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property DisplayName() As String
        Get
            Return Me.mvarDispName
        End Get
        Set(ByVal value As String)
            Me.mvarDispName = value
        End Set
    End Property
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property InternalName() As String
        Get
            Return Me.mvrInternalName
        End Get
        Set(ByVal value As String)
            Me.mvrInternalName = value
        End Set
    End Property
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Condition() As String
        Get
            Return Me.mvarCondition
        End Get
        Set(ByVal value As String)
            Me.mvarCondition = value
        End Set
    End Property
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Range() As String
        Get
            Return Me.mvarRange
        End Get
        Set(ByVal value As String)
            Me.mvarRange = value
        End Set
    End Property
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property UseMaster() As Boolean
        Get
            Return Me.mvarUseMaster
        End Get
        Set(ByVal value As Boolean)
            Me.mvarUseMaster = value
        End Set
    End Property
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property TableName() As String
        Get
            Return Me.mvarTableName
        End Get
        Set(ByVal value As String)
            Me.mvarTableName = value
        End Set
    End Property
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property DataType() As String
        Get
            Return Me.MvarDataType
        End Get
        Set(ByVal value As String)
            Me.MvarDataType = value
        End Set
    End Property

End Class
