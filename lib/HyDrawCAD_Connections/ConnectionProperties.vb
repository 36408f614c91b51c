Imports System.Xml
Imports HyDrawSystem

''' <summary>
''' The properties that a connection line keeps in the drawing. A line is marked by XData of
''' XDataAppName; its properties are XML in the Xrecord of that name in its extension dictionary
''' (a root element holding InternalProperties, ModelData and DesignData, each a list of Property
''' elements with InternalName, DisplayName, Value, SortKey, DataType, UnitCategory and
''' DisplayInDrawing), written as UTF-8 in binary chunks (group code 1004). The texts it shows are
''' listed in the Xrecord DisplayProperty: DisplayProperties holding DisplayProperty elements with
''' InternalName, DisplayName and Visible.
''' </summary>
Public Class ConnectionProperties

    Public Const XDataAppName As String = "VESTHyDraw"
    Private Const DisplayRecordName As String = "DisplayProperty"
    Private Const NetInfoAppName As String = "HyDrawNetInfo"

    Private acDoc As Document

    Public Sub New(ByVal acDoc As Document)
        Me.acDoc = acDoc
    End Sub

    Public Function IsValidConnectionLine(ByVal oEntity As Entity) As Boolean
        Return TypeOf oEntity Is Polyline AndAlso oEntity.GetXDataForApplication(XDataAppName) IsNot Nothing
    End Function

    ''' <summary>
    ''' Fills a HyDrawSystem object from the line's stored properties: its property sets, its
    ''' symbol (the handle as ShapeID, ItemID, the connection as SymbolType and the connection type
    ''' as PhysicalConnection) and its display properties.
    ''' </summary>
    Public Sub ReadData(ByVal oEntity As Entity, ByRef HyDrawObject As Object)
        Dim oObject As ComponentBase = HyDrawObject
        Dim xmlDoc As XmlDocument = ReadRecordXml(oEntity, XDataAppName)
        If xmlDoc IsNot Nothing Then
            For Each oNode As XmlNode In xmlDoc.DocumentElement.ChildNodes
                Select Case oNode.Name
                    Case "InternalProperties"
                        oObject.InternalProperties = ReadProperties(oNode)
                    Case "ModelData"
                        oObject.ModelData = ReadProperties(oNode)
                    Case "DesignData"
                        oObject.DesignData = ReadProperties(oNode)
                End Select
            Next
        End If
        With oObject.Symbol
            .ShapeID = oEntity.Handle.Value.ToString()
            .ItemID = If(oObject.InternalProperties("ItemID"), New PropertySpec("ItemID", "Item ID"))
            .SymbolType = oObject.InternalProperties("Connection")
            .PhysicalConnection = oObject.InternalProperties("ConnectionType")
            .ConnectionNet = ReadNetInfoData(oEntity)
            .DisplayProperties = ReadDisplayProperties(oEntity)
        End With
        If oObject.InternalProperties.PropertyExists("Application") Then oObject.Application = oObject.InternalProperties("Application").Value
        oObject.ComponentType = "Connection"
    End Sub

    ''' <summary>
    ''' The value of one property of the line, from the set named by PropertySet
    ''' (InternalProperties, ModelData or DesignData); String.Empty when it has none.
    ''' </summary>
    Public Function GetPropValue(ByVal acTrans As Transaction, ByVal oEntity As Entity, ByVal InternalName As String, ByVal PropertySet As String) As String
        Dim oNode As XmlElement = FindProperty(ReadRecordXml(oEntity, XDataAppName), InternalName, PropertySet)
        If oNode Is Nothing Then Return String.Empty
        Return oNode.GetAttribute("Value")
    End Function

    ''' <summary>
    ''' Stores the spec's value as the internal property of that name, which is added when the line
    ''' has none.
    ''' </summary>
    Public Sub UpadateInternalPropertyValue(ByVal oEntity As Entity, ByVal Prop As PropertySpec)
        Dim xmlDoc As XmlDocument = ReadRecordXml(oEntity, XDataAppName)
        If xmlDoc Is Nothing Then Exit Sub
        Dim oNode As XmlElement = FindProperty(xmlDoc, Prop.InternalName, "InternalProperties")
        If oNode Is Nothing Then
            Dim oSet As XmlNode = xmlDoc.DocumentElement("InternalProperties")
            If oSet Is Nothing Then oSet = xmlDoc.DocumentElement.AppendChild(xmlDoc.CreateElement("InternalProperties"))
            oNode = oSet.AppendChild(xmlDoc.CreateElement("Property"))
            oNode.SetAttribute("InternalName", Prop.InternalName)
            oNode.SetAttribute("DisplayName", Prop.Name)
        End If
        oNode.SetAttribute("Value", Prop.Value)
        WriteRecordXml(oEntity, XDataAppName, xmlDoc.OuterXml)
    End Sub

    ''' <summary>
    ''' The display properties listed for the line; empty when it has none.
    ''' </summary>
    Public Function ReadDisplayProperties(ByVal oEntity As Entity) As DisplayProperties
        Dim oDisplay As New DisplayProperties
        Dim xmlDoc As XmlDocument = ReadRecordXml(oEntity, DisplayRecordName)
        If xmlDoc Is Nothing Then Return oDisplay
        For Each oNode As XmlElement In xmlDoc.DocumentElement.SelectNodes(DisplayRecordName)
            oDisplay.Add(New DisplayPropertySpec(oNode.GetAttribute("InternalName"), oNode.GetAttribute("DisplayName"), String.Equals(oNode.GetAttribute("Visible"), "True", StringComparison.OrdinalIgnoreCase)))
        Next
        Return oDisplay
    End Function

    Public Function IsPropertyVisible(ByVal oEntity As Entity, ByVal InternalName As String) As Boolean
        Return ReadDisplayProperties(oEntity).PropertyVisible(InternalName)
    End Function

    ''' <summary>
    ''' The name of the net that the net list gave the line; String.Empty before one is made.
    ''' </summary>
    Public Function ReadNetInfoData(ByVal oEntity As Entity) As String
        Dim oBuffer As ResultBuffer = oEntity.GetXDataForApplication(NetInfoAppName)
        If oBuffer Is Nothing Then Return String.Empty
        For Each oValue As TypedValue In oBuffer
            If oValue.TypeCode = DxfCode.ExtendedDataAsciiString Then Return CStr(oValue.Value)
        Next
        Return String.Empty
    End Function

    Private Shared Function ReadProperties(ByVal oSetNode As XmlNode) As Properties
        Dim oProps As New Properties
        For Each oNode As XmlElement In oSetNode.SelectNodes("Property")
            Dim oSpec As New PropertySpec(oNode.GetAttribute("InternalName"), oNode.GetAttribute("DisplayName"), oNode.GetAttribute("Value"))
            oSpec.InitalValue = oSpec.Value
            Dim iNumber As Integer
            If Integer.TryParse(oNode.GetAttribute("SortKey"), iNumber) Then oSpec.SortKey = iNumber
            If Integer.TryParse(oNode.GetAttribute("DataType"), iNumber) Then oSpec.Datatype = iNumber
            If Integer.TryParse(oNode.GetAttribute("UnitCategory"), iNumber) Then oSpec.UnitCategory = iNumber
            oSpec.Displayable = String.Equals(oNode.GetAttribute("DisplayInDrawing"), "True", StringComparison.OrdinalIgnoreCase)
            oProps.AddProperty(oSpec)
        Next
        Return oProps
    End Function

    Private Shared Function FindProperty(ByVal xmlDoc As XmlDocument, ByVal InternalName As String, ByVal PropertySet As String) As XmlElement
        If xmlDoc Is Nothing Then Return Nothing
        Dim oSet As XmlNode = xmlDoc.DocumentElement(PropertySet)
        If oSet Is Nothing Then Return Nothing
        For Each oNode As XmlElement In oSet.SelectNodes("Property")
            If oNode.GetAttribute("InternalName") = InternalName Then Return oNode
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The XML of the named Xrecord of the entity's extension dictionary, or Nothing.
    ''' </summary>
    Private Function ReadRecordXml(ByVal oEntity As Entity, ByVal RecordName As String) As XmlDocument
        If oEntity.ExtensionDictionary.IsNull Then Return Nothing
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Dim oDict As DBDictionary = acTrans.GetObject(oEntity.ExtensionDictionary, OpenMode.ForRead)
            If Not oDict.Contains(RecordName) Then Return Nothing
            Dim oRecord As Xrecord = acTrans.GetObject(oDict.GetAt(RecordName), OpenMode.ForRead)
            Dim oBytes As New List(Of Byte)
            For Each oValue As TypedValue In oRecord.Data
                If oValue.TypeCode = DxfCode.ExtendedDataBinaryChunk Then oBytes.AddRange(CType(oValue.Value, Byte()))
            Next
            acTrans.Commit()
            Dim xmlDoc As New XmlDocument With {.XmlResolver = Nothing}
            Try
                xmlDoc.LoadXml(New System.Text.UTF8Encoding().GetString(oBytes.ToArray()))
            Catch ex As XmlException
                Return Nothing
            End Try
            Return xmlDoc
        End Using
    End Function

    ''' <summary>
    ''' Writes the XML into the named Xrecord as the application name and 127-byte chunks.
    ''' </summary>
    Private Sub WriteRecordXml(ByVal oEntity As Entity, ByVal RecordName As String, ByVal Xml As String)
        Dim oBuffer As New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, RecordName))
        Dim oBytes() As Byte = New System.Text.UTF8Encoding().GetBytes(Xml)
        For iPos As Integer = 0 To oBytes.Length - 1 Step 127
            Dim oChunk(Math.Min(127, oBytes.Length - iPos) - 1) As Byte
            Array.Copy(oBytes, iPos, oChunk, 0, oChunk.Length)
            oBuffer.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, oChunk))
        Next
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Dim oDict As DBDictionary = acTrans.GetObject(oEntity.ExtensionDictionary, OpenMode.ForWrite)
            Dim oRecord As Xrecord = acTrans.GetObject(oDict.GetAt(RecordName), OpenMode.ForWrite)
            oRecord.Data = oBuffer
            acTrans.Commit()
        End Using
    End Sub

End Class
