' Describes the XML-serialized settings for parts lists as a tree. A ListSettings root holds one
' Lists, which holds named ListFormats, and each of those holds named Formats whose Columns
' describe table columns. XmlSerializer attributes map the ListFormats, Formats and Columns arrays
' to repeated "List", "Format" and "Column" elements, and scalar settings to attributes. Lists are
' found by name case-insensitively, and the Add methods grow their arrays one slot at a time with
' ReDim Preserve. Column widths are kept in both inches and millimetres, and GetWidthinCurrentUnit
' converts or falls back when the requested unit's width is not set.
Imports HyDrawCAD2021_Utility.Settings
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports HyDrawCAD2021_Utility.Units_and_Standards
Imports System.Globalization

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
SerializableAttribute(), System.Diagnostics.DebuggerStepThroughAttribute(), _
System.ComponentModel.DesignerCategoryAttribute("code"), XmlTypeAttribute(AnonymousType:=True), _
XmlRootAttribute(Namespace:="", IsNullable:=False)> _
Public Class ListSettings
    Private itemsField As [Lists]
    <System.Xml.Serialization.XmlElementAttribute("Lists", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Lists() As Lists
        Get
            Return Me.itemsField
        End Get
        Set(ByVal value As Lists)
            Me.itemsField = value
        End Set
    End Property

    Public Sub New()
        Me.itemsField = New Lists()
    End Sub
End Class
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), System.SerializableAttribute(), XmlTypeAttribute(AnonymousType:=True), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class Lists
    ''' <summary>
    ''' Backing array for the "List" elements; it stays Nothing until it is set by deserialization,
    ''' by the Formats property or by AddFormats.
    ''' </summary>
    Private itemsLists() As ListFormats

    <System.Xml.Serialization.XmlElementAttribute("List", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Formats() As ListFormats()
        Get
            Return Me.itemsLists
        End Get
        Set(ByVal value As ListFormats())
            Me.itemsLists = value
        End Set
    End Property

    ''' <summary>
    ''' Name-based access to one list; both names go through ToUpperInvariant before comparing, so
    ''' "Bom" and "BOM" match.
    ''' </summary>
    <XmlAttributeAttribute()> _
    Public Property Formats(ByVal oListName As String) As ListFormats
        Get
            ' The getter returns the first list whose name matches, or Nothing when none does.
            Dim res As ListFormats = Nothing
            Dim i As Integer
            For i = 0 To Me.itemsLists.Length - 1
                If Me.itemsLists(i).ListName.ToUpperInvariant = oListName.ToUpperInvariant Then
                    res = Me.itemsLists(i)
                    Exit For
                End If
            Next
            Return res
        End Get
        Set(ByVal value As ListFormats)
            Dim i As Integer
            ' The setter replaces every list whose name matches, not just the first; when no name
            ' matches, the value is dropped rather than added.
            For i = 0 To Me.itemsLists.Length - 1
                If Me.itemsLists(i).ListName.ToUpperInvariant = oListName.ToUpperInvariant Then
                    Me.itemsLists(i) = value
                End If
            Next
        End Set
    End Property
    ''' <summary>
    ''' Appends a list: ReDim Preserve to index Length adds one slot and keeps the existing entries,
    ''' so with 3 lists ReDim (3) gives 4 slots and the new list goes to index 3; a Nothing array
    ''' first becomes a one-slot array.
    ''' </summary>
    Friend Sub AddFormats(ByVal Format As ListFormats)
        If Me.itemsLists Is Nothing Then
            ReDim Preserve Me.itemsLists(0)
            Me.itemsLists(0) = Format
        Else
            ReDim Preserve Me.itemsLists(Me.itemsLists.Length)
            Me.itemsLists(Me.itemsLists.Length - 1) = Format
        End If
    End Sub

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), System.SerializableAttribute(), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), XmlTypeAttribute(AnonymousType:=True)> _
Public Class ListFormats
    Private formatField() As Formats
    ''' <summary>
    ''' mvarLists backs ListName and mvarDefaultFormat backs DefaultFormat; both are written as
    ''' attributes of the "List" element.
    ''' </summary>
    Private mvarDefaultFormat, mvarLists As String


    <System.Xml.Serialization.XmlElementAttribute("Format", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Format() As Formats()
        Get
            Return Me.formatField
        End Get
        Set(ByVal value As Formats())
            Me.formatField = value
        End Set
    End Property

    <XmlAttribute("ListName")> Public Property ListName() As String
        Get
            ListName = mvarLists
        End Get
        Set(ByVal vdata As String)
            mvarLists = vdata
        End Set
    End Property

    <XmlAttribute("DefaultFormat")> Public Property DefaultFormat() As String
        Get
            DefaultFormat = mvarDefaultFormat
        End Get
        Set(ByVal vdata As String)
            mvarDefaultFormat = vdata
        End Set
    End Property

    ''' <summary>
    ''' Grows the array the same way as Lists.AddFormats. Only the first format added to an empty
    ''' list sets DefaultFormat to its Name; later additions leave the default unchanged.
    ''' </summary>
    Friend Sub AddFormat(ByVal Format As Formats)
        If Me.formatField Is Nothing Then
            ReDim Preserve Me.formatField(0)
            Me.formatField(0) = Format
            Me.mvarDefaultFormat = Format.Name
        Else
            ReDim Preserve Me.formatField(Me.formatField.Length)
            Me.formatField(Me.formatField.Length - 1) = Format
        End If
    End Sub
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), System.SerializableAttribute(), XmlTypeAttribute(AnonymousType:=True)> _
Public Class Formats
    Private columnsField() As Columns, nameField As String
    ''' <summary>
    ''' Text sizes, heading, template path and start row and column are stored and serialized as
    ''' strings, so any conversion to numbers is left to callers.
    ''' </summary>
    Private mvrHeaderunit As Boolean, mvrUpperCase As Boolean, mvrTextSizeInch, mvrTextSizeMM, mvrHeading As String
    Private mvrAscending As Boolean
    Private mvrTemplatepath As String, mvrStartRow, mvrStartColumn As String
    ''' <summary>
    ''' Serializes as a "Columns" wrapper element with one "Column" child per entry.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("Column", GetType(Columns), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
    Public Property Columns() As Columns()
        Get
            Return Me.columnsField
        End Get
        Set(ByVal value As Columns())
            Me.columnsField = value
        End Set
    End Property

    <XmlAttribute("Name")> Public Property Name() As String
        Get
            Name = nameField
        End Get
        Set(ByVal vdata As String)
            nameField = vdata
        End Set
    End Property

    <XmlAttribute("HeaderUnit")> Public Property HeaderUnit() As Boolean
        Get
            HeaderUnit = mvrHeaderunit
        End Get
        Set(ByVal vdata As Boolean)
            mvrHeaderunit = vdata
        End Set
    End Property

    <XmlAttribute("UpperCase")> Public Property UpperCase() As Boolean
        Get
            UpperCase = mvrUpperCase
        End Get
        Set(ByVal vdata As Boolean)
            mvrUpperCase = vdata
        End Set
    End Property

    <XmlAttribute("TextSizeInch")> Public Property TextSizeInch() As String
        Get
            TextSizeInch = mvrTextSizeInch
        End Get
        Set(ByVal vdata As String)
            mvrTextSizeInch = vdata
        End Set
    End Property

    <XmlAttribute("TextSizeMM")> Public Property TextSizeMM() As String
        Get
            TextSizeMM = mvrTextSizeMM
        End Get
        Set(ByVal vdata As String)
            mvrTextSizeMM = vdata
        End Set
    End Property

    <XmlAttribute("Heading")> Public Property Heading() As String
        Get
            Heading = mvrHeading
        End Get
        Set(ByVal vdata As String)
            mvrHeading = vdata
        End Set
    End Property

    <XmlAttribute("Ascending")> Public Property Ascending() As Boolean
        Get
            Ascending = mvrAscending
        End Get
        Set(ByVal vdata As Boolean)
            mvrAscending = vdata
        End Set
    End Property

    <XmlAttribute("TemplatePath")> Public Property TemplatePath() As String
        Get
            TemplatePath = mvrTemplatepath
        End Get
        Set(ByVal vdata As String)
            mvrTemplatepath = vdata
        End Set
    End Property

    <XmlAttribute("StartRow")> Public Property StartRow() As String
        Get
            StartRow = mvrStartRow
        End Get
        Set(ByVal vdata As String)
            mvrStartRow = vdata
        End Set
    End Property

    <XmlAttribute("StartColumn")> Public Property StartColumn() As String
        Get
            StartColumn = mvrStartColumn
        End Get
        Set(ByVal vdata As String)
            mvrStartColumn = vdata
        End Set
    End Property

    ''' <summary>
    ''' i is the old length, so ReDim Preserve to index i adds exactly one slot: with 2 columns the
    ''' new one lands at index 2. columnsField must already hold an array.
    ''' </summary>
    Public Sub AddColumn(ByVal oCol As Columns)
        Dim i As Integer = Me.columnsField.Length

        ReDim Preserve Me.columnsField(i)
        Me.columnsField(i) = oCol
    End Sub


    ''' <summary>
    ''' Shifts every column after quantityIndex one place left, then cuts the last slot; with 4
    ''' columns and index 1, columns 2 and 3 move to 1 and 2, and ReDim to index 2 leaves 3 columns.
    ''' </summary>
    Public Sub RemoveColumn(ByVal quantityIndex As Integer)

        Dim i As Integer = columnsField.Length

        For j As Integer = quantityIndex To columnsField.Length - 2
            columnsField(j) = columnsField(j + 1)
        Next

        ReDim Preserve columnsField(columnsField.Length - 2)

    End Sub

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), System.SerializableAttribute(), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), XmlTypeAttribute(AnonymousType:=True)> _
Public Class Columns
    Private mvrItemID, mvrQuan, mvrname, mvrInternalName, mvrcolAlignment As String
    Private mvarIsDesignProperty As Boolean = False
    ''' <summary>
    ''' Width is stored separately for each unit; a value of zero or less counts as unset, and
    ''' GetWidthinCurrentUnit relies on this to pick a fallback.
    ''' </summary>
    Private mvrcolWidthIN As Double
    Private mvrcolWidthMM As Double
    ''' <summary>
    ''' XmlSerializer needs this parameterless constructor to create columns while reading.
    ''' </summary>
    Sub New()

    End Sub
    <XmlAttribute()> Public Property IsDesignProperty() As Boolean
        Get
            IsDesignProperty = mvarIsDesignProperty
        End Get
        Set(ByVal value As Boolean)
            mvarIsDesignProperty = value
        End Set
    End Property


    <XmlAttribute()> Public Property Name() As String
        Get
            Name = mvrname
        End Get
        Set(ByVal vData As String)
            mvrname = vData
        End Set
    End Property

    <XmlAttribute()> Public Property InternalName() As String
        Get
            Return mvrInternalName
        End Get
        Set(ByVal vdata As String)
            mvrInternalName = vdata
        End Set
    End Property

    <XmlAttribute()> Public Property ColAlignment() As String
        Get
            ColAlignment = mvrcolAlignment
        End Get
        Set(ByVal vdata As String)
            mvrcolAlignment = vdata
        End Set
    End Property

    ''' <summary>
    ''' Upper-cases the alignment under en-US: LEFT gives 0, CENTER 1 and RIGHT 2, and any other
    ''' text falls back to 0 like LEFT. The number is converted to the String return type, so
    ''' callers get "0", "1" or "2".
    ''' </summary>
    Public ReadOnly Property IntColAlignment As String
        Get
            Dim oculInfo As CultureInfo = New CultureInfo("en-US")
            If mvrcolAlignment.ToUpper(oculInfo) = "LEFT" Then
                Return 0
            ElseIf mvrcolAlignment.ToUpper(oculInfo) = "CENTER" Then
                Return 1
            ElseIf mvrcolAlignment.ToUpper(oculInfo) = "RIGHT" Then
                Return 2
            Else
                Return 0
            End If
        End Get
    End Property

    <XmlAttribute()> Public Property ColWidthIN() As Double
        Get
            Return mvrcolWidthIN
        End Get
        Set(ByVal vdata As Double)
            mvrcolWidthIN = vdata
        End Set
    End Property

    <XmlAttribute()> Public Property ColWidthMM() As Double
        Get
            Return mvrcolWidthMM
        End Get
        Set(ByVal vdata As Double)
            mvrcolWidthMM = vdata
        End Set
    End Property

    ''' <summary>
    ''' Prefers the width stored in the requested unit when it is positive, and otherwise converts
    ''' the other unit's width: 50 mm gives 50 / 25.4 = 1.9685, rounded to 1.97 in, and 2 in gives
    ''' 50.8 mm. When neither width is positive the defaults are 1.5 in or 40 mm. Any unit other
    ''' than Inch is treated as millimetres.
    ''' </summary>
    Public Function GetWidthinCurrentUnit(ByVal CurrentUnit As EnumUnitType) As Double
        If CurrentUnit = EnumUnitType.Inch Then
            If Me.mvrcolWidthIN > 0 Then
                Return Me.mvrcolWidthIN
            ElseIf Me.mvrcolWidthMM > 0 Then
                Return Math.Round(Me.mvrcolWidthMM / 25.4, 2)
            Else
                Return 1.5
            End If
        Else
            If Me.mvrcolWidthMM > 0 Then
                Return Me.mvrcolWidthMM
            ElseIf Me.mvrcolWidthIN > 0 Then
                Return Math.Round(Me.mvrcolWidthIN * 25.4, 1)
            Else
                Return 40
            End If
        End If

    End Function
  
    ''' <summary>
    ''' Writes only the field for the given unit and leaves the other unit's width as it was, so
    ''' each unit's stored value is kept independently; any unit other than Inch writes the
    ''' millimetre width.
    ''' </summary>
    Public Function SetWidthInCurrentUnit(ByVal CurrentUnit As EnumUnitType, ByVal Value As Double) As Double
        If CurrentUnit = EnumUnitType.Inch Then
            Me.mvrcolWidthIN = Value
        Else
            Try
                If Value.ToString = "" Then
                    Me.mvrcolWidthMM = 1 * 25.4
                Else
                    Me.mvrcolWidthMM = Value
                End If
            Catch ex As Exception

            End Try
        End If
    End Function
End Class
