' These are XML-serializable types for the manufacturer settings file. The root element holds a
' Manufacturers element, which holds repeated Manufacturer elements with Name and IsChecked
' attributes. Constructing the root also creates an empty ManufacturerFormats, while the array
' inside it stays Nothing until something is assigned or added. Count reports that Nothing array
' as 0.
Option Strict Off
Option Explicit On

Imports System
Imports System.Xml.Serialization
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=false)>  _
Public Class ManufacturersSettings
    
    Private itemsField As ManufacturerFormats
    
    <System.Xml.Serialization.XmlElementAttribute("Manufacturers", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Manufacturers() As ManufacturerFormats
        Get
            Return Me.itemsField
        End Get
        Set
            Me.itemsField = value
        End Set
    End Property
    
    Public Sub New()
        MyBase.New()
        ' Created here so that code reading Manufacturers.Count on fresh settings needs no null
        ' check.
        Me.itemsField = New ManufacturerFormats
    End Sub
End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class ManufacturerFormats

    Private formatField() As Manufacturer

    Public Sub New()
        MyBase.New()
    End Sub

    <System.Xml.Serialization.XmlElementAttribute("Manufacturer", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property ManufacturerNames() As Manufacturer()
        Get
            Return Me.formatField
        End Get
        Set(ByVal value As Manufacturer())
            Me.formatField = value
        End Set
    End Property

    ''' <summary>
    ''' Add Display format
    ''' </summary>
    Friend Sub AddFormat(ByVal Manufacturer As Manufacturer)
        ' Each call grows the array by one and stores the item in the new last slot. For example,
        ' a two-item array is resized to indices 0 to 2 and the item goes to index 2.
        If formatField Is Nothing Then
            ReDim Preserve formatField(0)
            formatField(0) = Manufacturer
        Else
            ReDim Preserve formatField(formatField.Length)
            formatField(formatField.Length - 1) = Manufacturer
        End If
    End Sub

    ''' <summary>
    ''' Count of the Displayformat 
    ''' </summary>
    ''' <value>Count of the Display format </value>
    Public ReadOnly Property Count() As Int32
        Get
            ' A Nothing array, as after construction, counts as empty.
            If formatField Is Nothing Then
                Return 0
            Else
                Return formatField.Length
            End If
        End Get
    End Property
End Class

''' <summary>
''' Both properties are written as attributes. A file written without IsChecked reads back as False,
''' which is why the dialog checks for that attribute before trusting the stored flags.
''' </summary>
Public Class Manufacturer

    Private nameField As String
    Private oIsChecked As Boolean

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property IsChecked() As Boolean
        Get
            Return oIsChecked
        End Get
        Set(ByVal value As Boolean)
            oIsChecked = value
        End Set
    End Property
End Class
