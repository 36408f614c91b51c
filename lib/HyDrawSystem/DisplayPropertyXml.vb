''' <summary>
''' The display-property list that a symbol or a connection line keeps in its "DisplayProperty"
''' Xrecord: a DisplayProperties element holding DisplayProperty elements (InternalName,
''' DisplayName, Visible); a display format's element holds the Property elements it is made of
''' (InternalName, Prefix, Suffix, ShowUnit, PrimaryUnit). Used where the properties are refreshed
''' from the library and their texts written again.
''' </summary>
Public Module DisplayPropertyXml

    ''' <summary>
    ''' Brings the list in line with the library's display properties of the object (rows with
    ''' InternalName, DisplayName and, where given, isVisible): adds those it lacks (AddNew, hidden
    ''' unless the library shows them), gives those it has the library's display name
    ''' (UpdateDefinition) and drops those the library no longer lists (DeleteUnused; a display
    ''' format made by the user stays). Returns the internal names dropped.
    ''' </summary>
    Public Function RefreshFromLibrary(ByVal Root As XElement, ByVal Library As DataTable, ByVal AddNew As Boolean, ByVal UpdateDefinition As Boolean, ByVal DeleteUnused As Boolean) As List(Of String)
        Dim Removed As New List(Of String)
        If Library Is Nothing Then Return Removed
        Dim Names As New List(Of String)
        For Each row As DataRow In Library.Rows
            Dim InternalName As String = CStr(row("InternalName"))
            Names.Add(InternalName.ToUpperInvariant)
            Dim el As XElement = Find(Root, InternalName)
            If el Is Nothing AndAlso AddNew Then
                Dim Visible As Boolean = Library.Columns.Contains("isVisible") AndAlso Not IsDBNull(row("isVisible")) AndAlso CBool(row("isVisible"))
                Root.Add(New XElement("DisplayProperty", New XAttribute("InternalName", InternalName), New XAttribute("DisplayName", CStr(row("DisplayName"))), New XAttribute("Visible", Visible)))
            ElseIf el IsNot Nothing AndAlso UpdateDefinition Then
                el.SetAttributeValue("DisplayName", CStr(row("DisplayName")))
            End If
        Next
        If DeleteUnused Then
            For Each el As XElement In Root.Elements("DisplayProperty").ToList()
                If el.Elements("Property").Any() OrElse Names.Contains(CStr(el.Attribute("InternalName")).ToUpperInvariant) Then Continue For
                Removed.Add(CStr(el.Attribute("InternalName")))
                el.Remove()
            Next
        End If
        Return Removed
    End Function

    ''' <summary>
    ''' The text that a display property shows for the object: the value of its property, or for a
    ''' display format each part's prefix, value, unit (when shown) and suffix, a part without a
    ''' value left out.
    ''' </summary>
    Public Function DisplayText(ByVal DisplayProperty As XElement, ByVal Obj As ComponentBase) As String
        If Not DisplayProperty.Elements("Property").Any() Then Return ValueOf(Obj, CStr(DisplayProperty.Attribute("InternalName")))
        Dim Text As String = String.Empty
        For Each p As XElement In DisplayProperty.Elements("Property")
            Dim Value As String = ValueOf(Obj, CStr(p.Attribute("InternalName")))
            If Value = "" Then Continue For
            If CStr(p.Attribute("ShowUnit")) = "True" AndAlso CStr(p.Attribute("PrimaryUnit")) <> "" Then Value &= " " & CStr(p.Attribute("PrimaryUnit"))
            Text &= CStr(p.Attribute("Prefix")) & Value & CStr(p.Attribute("Suffix"))
        Next
        Return Text
    End Function

    ''' <summary>
    ''' The internal names of the properties that the list's display formats are made of, each
    ''' keyed by itself.
    ''' </summary>
    Public Function LinkedProperties(ByVal Root As XElement) As Collection
        Dim Props As New Collection
        If Root Is Nothing Then Return Props
        For Each p As XElement In Root.Elements("DisplayProperty").Elements("Property")
            Dim InternalName As String = CStr(p.Attribute("InternalName"))
            If Not Props.Contains(InternalName) Then Props.Add(InternalName, InternalName)
        Next
        Return Props
    End Function

    ''' <summary>The list's display property of the internal name (any case), or Nothing.</summary>
    Public Function Find(ByVal Root As XElement, ByVal InternalName As String) As XElement
        Return Root.Elements("DisplayProperty").FirstOrDefault(Function(x) String.Equals(CStr(x.Attribute("InternalName")), InternalName, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Function ValueOf(ByVal Obj As ComponentBase, ByVal InternalName As String) As String
        Dim p As PropertySpec = If(Obj.ModelData(InternalName), Obj.DesignData(InternalName))
        Return If(p Is Nothing, String.Empty, If(p.Value, String.Empty))
    End Function

End Module
