' Defines the XML-serialized tree of list settings. ListSettings wraps a Lists holder, which keeps
' an array of named ListFormats; each of those holds an array of Formats, and each Formats holds
' text, sort and template options plus an array of Columns. XmlSerializer attributes map the
' arrays to repeated List, Format and Column elements and the scalar properties to XML attributes.
' Lists are found by name regardless of case, and the arrays grow or shrink one slot at a time
' with ReDim Preserve. Column widths are kept in both inches and millimetres, and
' GetWidthinCurrentUnit picks one or converts between them.
Imports System.Xml.Serialization
Imports HyDrawCAD2021_Utility

#Region "Lists"

<Serializable()> _
<System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.42")> _
<System.Diagnostics.DebuggerStepThrough()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<XmlType(AnonymousType:=True)> _
        <XmlRoot(Namespace:="", IsNullable:=False)> _
        Public Class ListSettings
    ''' <summary>
    ''' Starts as an empty Lists, so a new ListSettings can be indexed by list name without a null
    ''' check on Lists.
    ''' </summary>
    Private itemsField As New Lists

    <System.Xml.Serialization.XmlElementAttribute("Lists", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Lists() As Lists
        Get
            Return itemsField
        End Get
        Set(ByVal value As Lists)
            itemsField = value
        End Set
    End Property
End Class

<Serializable()> _
<System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.42")> _
<System.Diagnostics.DebuggerStepThrough()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<XmlType(AnonymousType:=True)> _
Public Class Lists
        ''' <summary>
        ''' Stays Nothing until the first AddFormats call or until Formats is assigned.
        ''' </summary>
        Private itemsLists() As ListFormats

        <System.Xml.Serialization.XmlElementAttribute("List", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Property Formats() As ListFormats()
            Get
                Return itemsLists
            End Get
            Set(ByVal value As ListFormats())
                itemsLists = value
            End Set
        End Property

        ''' <summary>
        ''' Names are compared after upper-casing with the invariant culture, so "hoseconnectorlist"
        ''' finds "HoseConnectorList". The first match is returned. With no match the loop ends
        ''' without assigning Item, and the getter returns Nothing.
        ''' </summary>
        <XmlAttribute()> _
        Default Public Property Item(ByVal oListName As String) As ListFormats
            Get
                ' With no Formats loaded, no list matches and Nothing is returned.
                If itemsLists Is Nothing Then Return Nothing
                For i = 0 To itemsLists.Length - 1
                    If itemsLists(i).ListName.ToUpperInvariant = oListName.ToUpperInvariant Then
                        Item = itemsLists(i)
                        Exit For
                    End If
                Next i
            End Get
            Set(value As ListFormats)
                ' The setter replaces every entry whose name matches, not only the first. With no
                ' match, nothing changes.
                For i = 0 To itemsLists.Length - 1
                    If itemsLists(i).ListName.ToUpperInvariant = oListName.ToUpperInvariant Then
                        itemsLists(i) = value
                    End If
                Next i
            End Set
        End Property
#Region "Procedures"
        ''' <summary>
        ''' Grows the array by exactly one slot and puts Format at the end. ReDim Preserve to upper
        ''' bound Length gives Length + 1 entries, so 3 entries become 4 with the new one at index
        ''' 3.
        ''' </summary>
        Public Sub AddFormats(ByVal Format As ListFormats)

            If (itemsLists Is Nothing) Then
                ReDim itemsLists(0)
                itemsLists(0) = Format
            Else
                ReDim Preserve itemsLists(itemsLists.Length)
                itemsLists(itemsLists.Length - 1) = Format
            End If
        End Sub
#End Region

End Class

<Serializable()> _
<System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.42")> _
<System.Diagnostics.DebuggerStepThrough()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<XmlType(AnonymousType:=True)> _
Public Class ListFormats

    Private formatField() As Formats
    Private mvarDefaultFormat As String
    Private mvarLists As String

    <System.Xml.Serialization.XmlElementAttribute("Format", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Format() As Formats()
        Get
            Return formatField
        End Get
        Set(ByVal value As Formats())
            formatField = value
        End Set
    End Property

    ''' <summary>
    ''' ListName is the key that the Lists indexer matches, ignoring case.
    ''' </summary>
    <XmlAttribute("ListName")> _
    Public Property ListName() As String
        Get
            ListName = mvarLists
        End Get
        Set(ByVal value As String)
            mvarLists = value
        End Set
    End Property

    <XmlAttribute("DefaultFormat")> _
    Public Property DefaultFormat() As String
        Get
            DefaultFormat = mvarDefaultFormat
        End Get
        Set(ByVal value As String)
            mvarDefaultFormat = value
        End Set
    End Property

#Region "Procedures"
    ''' <summary>
    ''' The first Format added also becomes the DefaultFormat, by its Name. Later additions are
    ''' appended without changing the default.
    ''' </summary>
    Public Sub AddFormat(ByVal Format As Formats)

        If (formatField Is Nothing) Then
            ReDim formatField(0)
            formatField(0) = Format
            mvarDefaultFormat = Format.Name
        Else
            ReDim Preserve formatField(formatField.Length)
            formatField(formatField.Length - 1) = Format
        End If

    End Sub
#End Region
End Class

<Serializable()> _
<System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.42"), System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class Formats
    Private columnsField() As Columns
    Private nameField As String
    Private mvrHeaderunit As Boolean
    Private mvrUpperCase As Boolean
    ''' <summary>
    ''' The defaults are 0.13 in and 2.54 mm text and start row and column "1". They apply until
    ''' another value is assigned.
    ''' </summary>
    Private mvrTextSizeInch As Double = 0.13
    Private mvrTextSizeMM As Double = 2.54
    Private mvrHeading As String
    Private mvrAscending As Boolean
    Private mvrTemplatepath As String
    ''' <summary>
    ''' Start row and column are kept as strings, not numbers, and are written as XML attributes.
    ''' </summary>
    Private mvrStartRow As String = "1"
    Private mvrStartColumn As String = "1"

    <System.Xml.Serialization.XmlArrayItemAttribute("Column", GetType(Columns), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
    <System.Xml.Serialization.XmlArray(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Columns() As Columns()
        Get
            Return columnsField
        End Get
        Set(ByVal value As Columns())
            ' Every assignment renumbers each element's Index to its array position. For example,
            ' after entries 1 and 2 are swapped and the array is assigned back, they again carry
            ' Index 1 and 2.
            columnsField = value
            If value IsNot Nothing Then
                For i As Integer = 0 To value.Length - 1
                    value(i).Index = i
                Next
            End If
        End Set
    End Property

    <XmlAttribute("Name")> _
    Public Property Name() As String
        Get
            Name = nameField
        End Get
        Set(ByVal value As String)
            nameField = value
        End Set
    End Property


    <XmlAttribute("HeaderUnit")> _
Public Property HeaderUnit() As Boolean
        Get
            HeaderUnit = mvrHeaderunit
        End Get
        Set(ByVal value As Boolean)
            mvrHeaderunit = value
        End Set
    End Property

    <XmlAttribute("UpperCase")> _
    Public Property UpperCase() As Boolean
        Get
            UpperCase = mvrUpperCase
        End Get
        Set(ByVal value As Boolean)
            mvrUpperCase = value
        End Set
    End Property

    <XmlAttribute("TextSizeInch")> _
    Public Property TextSizeInch() As Double
        Get
            TextSizeInch = mvrTextSizeInch
        End Get
        Set(ByVal value As Double)
            mvrTextSizeInch = value
        End Set
    End Property

    <XmlAttribute("TextSizeMM")> _
    Public Property TextSizeMM() As Double
        Get
            TextSizeMM = mvrTextSizeMM
        End Get
        Set(ByVal value As Double)
            mvrTextSizeMM = value
        End Set
    End Property

    <XmlAttribute("Heading")> _
    Public Property Heading() As String
        Get
            Heading = mvrHeading
        End Get
        Set(ByVal value As String)
            mvrHeading = value
        End Set
    End Property

    <XmlAttribute("Ascending")> _
    Public Property Ascending() As Boolean
        Get
            Ascending = mvrAscending
        End Get
        Set(ByVal value As Boolean)
            mvrAscending = value
        End Set
    End Property

    <XmlAttribute("TemplatePath")> _
    Public Property TemplatePath() As String
        Get
            TemplatePath = mvrTemplatepath
        End Get
        Set(ByVal value As String)
            mvrTemplatepath = value
        End Set
    End Property

    <XmlAttribute("StartRow")> _
    Public Property StartRow() As String
        Get
            StartRow = mvrStartRow
        End Get
        Set(ByVal value As String)
            mvrStartRow = value
        End Set
    End Property

    <XmlAttribute("StartColumn")> _
    Public Property StartColumn() As String
        Get
            StartColumn = mvrStartColumn
        End Get
        Set(ByVal value As String)
            mvrStartColumn = value
        End Set
    End Property

#Region "Procedures"
    ''' <summary>
    ''' Appends one column in place. The array grows by one slot at index LastIndex, the old Length.
    ''' This path does not run the Columns setter, so the new column's Index is not set here.
    ''' </summary>
    Public Sub AddColumn(ByVal oCol As Columns)
        Dim LastIndex As Integer
        LastIndex = columnsField.Length
        ReDim Preserve columnsField(columnsField.Length)
        columnsField(LastIndex) = oCol
    End Sub
    ''' <summary>
    ''' Shifts every later column down one place, overwriting position quantityIndex, then trims the
    ''' last slot. ReDim Preserve to upper bound Length - 2 leaves Length - 1 entries, so removing
    ''' index 1 from A, B, C, D gives A, C, D. Index values are not renumbered here.
    ''' </summary>
    Public Sub RemoveColumn(ByVal quantityIndex As Integer)
        Dim LastIndex As Integer
        LastIndex = columnsField.Length
        For i = quantityIndex To columnsField.Length - 2
            columnsField(i) = columnsField(i + 1)
        Next i
        ReDim Preserve columnsField(columnsField.Length - 2)

    End Sub

#End Region

End Class

<Serializable()> _
<System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.42"), System.Diagnostics.DebuggerStepThrough(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class Columns
    Private mvrItemID As String
    Private mvrQuan As String
    Private mvrname As String
    Private mvrInternalName As String
    Private mvrcolAlignment As String
    Private mvarIsDesignProperty As Boolean = False
    ''' <summary>
    ''' A width of zero or less in one unit counts as not stored for that unit when
    ''' GetWidthinCurrentUnit resolves a width.
    ''' </summary>
    Private mvrcolWidthIN As Double
    Private mvrcolWidthMM As Double

    <XmlAttribute()> _
    Public Property IsDesignProperty() As Boolean
        Get
            IsDesignProperty = mvarIsDesignProperty
        End Get
        Set(ByVal value As Boolean)
            mvarIsDesignProperty = value
        End Set
    End Property

    <XmlAttribute()> _
    Public Property Name() As String
        Get
            Name = mvrname
        End Get
        Set(ByVal value As String)
            mvrname = value
        End Set
    End Property

    <XmlAttribute()> _
    Public Property InternalName() As String
        Get
            InternalName = mvrInternalName
        End Get
        Set(ByVal value As String)
            mvrInternalName = value
        End Set
    End Property
    <XmlAttribute()> _
    Public Property ColAlignment() As String
        Get
            ColAlignment = mvrcolAlignment
        End Get
        Set(ByVal value As String)
            mvrcolAlignment = value
        End Set
    End Property

    <XmlAttribute()> _
    Public Property ColWidthIN() As Double
        Get
            ColWidthIN = mvrcolWidthIN
        End Get
        Set(ByVal value As Double)
            mvrcolWidthIN = value
        End Set
    End Property

    <XmlAttribute()> _
    Public Property ColWidthMM() As Double
        Get
            ColWidthMM = mvrcolWidthMM
        End Get
        Set(ByVal value As Double)
            mvrcolWidthMM = value
        End Set
    End Property

    ''' <summary>
    ''' Prefers the width stored for the requested unit, converts from the other unit when only that
    ''' one is positive, and otherwise falls back to 1.5 in or 40 mm. For example, imperial with IN
    ''' 0 and MM 50.8 gives 50.8 / 25.4 = 2. Metric with MM 0 and IN 1.5 gives 1.5 × 25.4 = 38.1.
    ''' </summary>
    Public Function GetWidthinCurrentUnit(ByVal CurrentUnit As Settings.EnumUnitType) As Double
        If CurrentUnit = Settings.EnumUnitType.kImperial Then
            If mvrcolWidthIN > 0 Then
                Return mvrcolWidthIN
            ElseIf mvrcolWidthMM > 0 Then
                ' Converted inch widths are rounded to two decimals, and converted millimetre
                ' widths to one.
                Return Math.Round(mvrcolWidthMM / 25.4, 2)
            Else
                Return 1.5
            End If
        Else
            If mvrcolWidthMM > 0 Then
                Return mvrcolWidthMM
            ElseIf mvrcolWidthIN > 0 Then
                Return Math.Round(mvrcolWidthIN * 25.4, 1)
            Else
                Return 40.0
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes only the field for the given unit. The other unit's width keeps its old value, so the
    ''' two widths can disagree after an edit, and GetWidthinCurrentUnit returns whichever belongs
    ''' to the unit asked for.
    ''' </summary>
    Public Function SetWidthInCurrentUnit(ByVal CurrentUnit As Settings.EnumUnitType, ByVal Value As Double) As Double
        If CurrentUnit = Settings.EnumUnitType.kImperial Then
            mvrcolWidthIN = Value
        Else
            Try
                If Value.ToString = "" Then
                    mvrcolWidthMM = 25.4
                Else
                    mvrcolWidthMM = Value

                End If
            Catch ex As Exception


            End Try
        End If
    End Function

End Class

#End Region
