Imports System.Xml
Imports HyDrawSystem

''' <summary>
''' What the property palette (021) asks of a connection line when a value is edited in it: its
''' texts updated, shown or hidden, its connection and connection type changed, and the component
''' XML that the line size dialog writes anew.
''' </summary>
Partial Public Class ConnectionProperties

    ''' <summary>
    ''' Shows the property's value in the line's text for it.
    ''' </summary>
    Public Sub UpdateDisplayPropertyValue(ByVal oConnection As ComponentBase, ByVal LineID As ObjectId, ByVal Prop As PropertySpec)
        Dim oLine As Polyline = TryCast(LineID.GetObject(OpenMode.ForRead), Polyline)
        If oLine IsNot Nothing Then UpdateDisplayText(oLine, Prop.InternalName, Prop.Value)
    End Sub

    Public Sub ShowHideDisplayText(ByVal oLine As Entity, ByVal Prop As DisplayPropertySpec, ByVal Show As Boolean)
        ShowHideDisplayText(oLine, Prop.InternalName, Show)
    End Sub

    ''' <summary>
    ''' Keeps the line's connection (its symbol type) and connection type (pipe, tube, hose...) as
    ''' its internal properties Connection and ConnectionType.
    ''' </summary>
    Public Sub ChangePhysicalConnectionProperties(ByVal acTrans As Transaction, ByVal oEntity As Entity, ByVal DrawingSettings As Object, ByVal SymbolType As String,
                                                  ByVal PhysicalConnection As String, ByVal OldValue As String)
        UpadateInternalPropertyValue(oEntity, New PropertySpec("Connection", "Connection", SymbolType))
        UpadateInternalPropertyValue(oEntity, New PropertySpec("ConnectionType", "Connection Type", PhysicalConnection))
    End Sub

    Public Sub ChangeConnectionType(ByVal LineID As ObjectId, ByVal Prop As PropertySpec)
        UpadateInternalPropertyValue(LineID.GetObject(OpenMode.ForRead), Prop)
    End Sub

    ''' <summary>
    ''' The component XML of a line: its internal properties with the connection, connection type,
    ''' application, item ID and connector type given, and the model and design data given.
    ''' </summary>
    Public Function GetXmlString(ByVal ConnectionType As String, ByVal ConnectionInternalName As String, ByVal Application As String, ByVal oModelData As Properties,
                                 ByVal oDesignData As Properties, ByVal UnitType As Utilities.EnumUnitType, ByVal oConnection As HyDrawSystem.Connection, ByVal LineType As String,
                                 ByVal ItemID As String, ByVal ConnectorType As String) As String
        Dim Internal As New Properties
        For Each p As PropertySpec In oConnection.InternalProperties
            Internal.AddProperty(New PropertySpec(p.InternalName, p.Name, p.Value))
        Next
        For Each p As String() In {({"Connection", "Connection", ConnectionType}), ({"ConnectionType", "Connection Type", LineType}), ({"Application", "Application", Application}),
                                   ({"ItemID", "Item ID", ItemID}), ({"ConnectorType", "Connector Type", ConnectorType})}
            Internal.AddProperty(New PropertySpec(p(0), p(1), If(p(2), "")))
        Next
        Dim Root As New XElement("Component")
        For Each PropSet As KeyValuePair(Of String, Properties) In {New KeyValuePair(Of String, Properties)("InternalProperties", Internal),
                                                                     New KeyValuePair(Of String, Properties)("ModelData", oModelData), New KeyValuePair(Of String, Properties)("DesignData", oDesignData)}
            Dim el As New XElement(PropSet.Key)
            For Each p As PropertySpec In If(PropSet.Value, New Properties)
                el.Add(New XElement("Property", New XAttribute("InternalName", p.InternalName), New XAttribute("DisplayName", p.Name), New XAttribute("Value", If(p.Value, "")),
                                    New XAttribute("SortKey", p.SortKey), New XAttribute("DataType", CInt(p.Datatype)), New XAttribute("UnitCategory", p.UnitCategory),
                                    New XAttribute("DisplayInDrawing", p.Displayable)))
            Next
            Root.Add(el)
        Next
        Return Root.ToString(SaveOptions.DisableFormatting)
    End Function

    ''' <summary>
    ''' The properties of an InternalProperties node; PreviousData gets the node's XML.
    ''' </summary>
    Public Function GetInternalPropertyDataFromXMLNode(ByVal oNode As XmlNode, ByVal Application As String, ByRef PreviousData As String) As Properties
        PreviousData = oNode.OuterXml
        Return ReadProperties(oNode)
    End Function

End Class
