' Part of the stand-in for the manifold design program's object library: the XML file in which a
' manifold is handed over. Every public field of the objects is written as an element of its
' name (simple values as text, objects and lists as child elements) and read back
' into the same fields.
Imports System.Reflection
Imports System.Xml.Linq

Namespace VESTManifoldObject

    Friend Module ManifoldXml

        Public Sub Write(ByVal oObject As Object, ByVal FileName As String)
            Dim root As XElement = ToXml(oObject.GetType().Name, oObject)
            root.Save(FileName)
        End Sub

        Public Sub Read(ByVal oObject As Object, ByVal FileName As String)
            Fill(oObject, XElement.Load(FileName))
        End Sub

        Private Function Members(ByVal t As Type) As FieldInfo()
            Return t.GetFields(BindingFlags.Public Or BindingFlags.Instance)
        End Function

        Private Function IsSimple(ByVal t As Type) As Boolean
            Return t.IsPrimitive OrElse t Is GetType(String) OrElse t Is GetType(Decimal) OrElse t.IsEnum
        End Function

        Private Function ToXml(ByVal Name As String, ByVal o As Object) As XElement
            Dim el As New XElement(Name)
            If o Is Nothing Then Return el
            Dim t As Type = o.GetType()
            If IsSimple(t) Then
                el.Value = Convert.ToString(o, Globalization.CultureInfo.InvariantCulture)
            ElseIf TypeOf o Is IDictionary Then
                For Each e As DictionaryEntry In CType(o, IDictionary)
                    Dim item As XElement = ToXml("Item", e.Value)
                    item.SetAttributeValue("Key", e.Key)
                    el.Add(item)
                Next
            ElseIf TypeOf o Is IEnumerable Then
                For Each item As Object In CType(o, IEnumerable)
                    Dim child As XElement = ToXml("Item", item)
                    If item IsNot Nothing Then child.SetAttributeValue("Type", item.GetType().FullName)
                    el.Add(child)
                Next
            Else
                For Each m As FieldInfo In Members(t)
                    el.Add(ToXml(m.Name, m.GetValue(o)))
                Next
            End If
            Return el
        End Function

        Private Function FromXml(ByVal el As XElement, ByVal t As Type) As Object
            If IsSimple(t) Then
                If t.IsEnum Then Return [Enum].Parse(t, el.Value)
                Return Convert.ChangeType(el.Value, t, Globalization.CultureInfo.InvariantCulture)
            End If
            Dim o As Object = Activator.CreateInstance(t)
            Fill(o, el)
            Return o
        End Function

        Private Sub Fill(ByRef o As Object, ByVal el As XElement)
            Dim t As Type = o.GetType()
            If TypeOf o Is IDictionary Then
                Dim args() As Type = t.GetGenericArguments()
                For Each item As XElement In el.Elements("Item")
                    CType(o, IDictionary).Add(Convert.ChangeType(item.Attribute("Key").Value, args(0)), FromXml(item, args(1)))
                Next
            ElseIf TypeOf o Is Collection Then
                For Each item As XElement In el.Elements("Item")
                    CType(o, Collection).Add(FromXml(item, If(GetType(Manifold).Assembly.GetType(item.Attribute("Type").Value, False), Type.GetType(item.Attribute("Type").Value))))
                Next
            ElseIf TypeOf o Is IList Then
                For Each item As XElement In el.Elements("Item")
                    CType(o, IList).Add(FromXml(item, t.GetGenericArguments()(0)))
                Next
            Else
                For Each m As FieldInfo In Members(t)
                    Dim child As XElement = el.Element(m.Name)
                    If child Is Nothing Then Continue For
                    Dim mt As Type = m.FieldType
                    Dim value As Object
                    If IsSimple(mt) Then
                        value = FromXml(child, mt)
                    Else
                        value = Activator.CreateInstance(mt)
                        Fill(value, child)
                    End If
                    m.SetValue(o, value)
                Next
            End If
        End Sub

    End Module

End Namespace
