Imports HyDrawCAD2021_Utility

''' <summary>
''' Drawing a connection line of a chosen kind: CustomLine draws a polyline through the picked
''' points, of the connection type of the connection settings that the ribbon's connection menu
''' chose (the first type when the command is typed), on the type's layer with its colour, linetype
''' and lineweight, and marks it as a connection line with its properties. An end picked on a
''' symbol's port meets that port, as Connections finds the ends by their position.
''' </summary>
Public Class CreateConnection

    ''' <summary>
    ''' The kind of connection line that the next line is drawn as, set by the ribbon's custom
    ''' line menu before it starts the command.
    ''' </summary>
    Public Shared oConnectionName As String = String.Empty

    ''' <summary>
    ''' Raised with each line drawn, so that the objects manager (018), which uses this library,
    ''' takes the line into the active hydraulic system.
    ''' </summary>
    Public Shared Event ConnectionCreated(ByVal LineID As ObjectId)

    <CommandMethod("CustomLine")>
    Public Sub CustomLine()
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim oResManager As New RenneRo.ResManager
        Dim oLines As ConnectionConfig.Connections = New ConnectionConfig().ConnectionLines
        ' The ribbon's choice holds for this command only.
        Dim oType As ConnectionConfig.ConnectionType = If(oConnectionName = "", oLines.ConnectionTypes(0), oLines.ConnectionType(oConnectionName))
        oConnectionName = String.Empty
        If oType Is Nothing Then Exit Sub

        ' Enter, or a cancel, ends the line at the last point picked; a cancelled first point
        ' draws nothing.
        Dim oPoints As New Point3dCollection
        Dim oPromptforPoint As New PromptPointOptions(vbLf + oResManager.GetString("PromptoptionSelectFirstPointOfConnection"))
        Dim oPointResult As PromptPointResult = acDoc.Editor.GetPoint(oPromptforPoint)
        While oPointResult.Status = PromptStatus.OK
            oPoints.Add(oPointResult.Value)
            oPromptforPoint = New PromptPointOptions(vbLf + oResManager.GetString("SpecifyNextPoint")) With {.AllowNone = True, .UseBasePoint = True, .BasePoint = oPointResult.Value}
            oPointResult = acDoc.Editor.GetPoint(oPromptforPoint)
        End While
        If oPoints.Count < 2 Then Exit Sub

        Dim oSettings As Settings = CUtility.ReadData(acDoc)
        ' Lines of this format keep their connection type apart from their physical connection
        ' (021's line size dialog tells them by this property).
        Dim oConnection As New HyDrawSystem.Connection
        oConnection.InternalProperties.AddProperty(New HyDrawSystem.PropertySpec("Version", "Version", "1"))
        Dim oProperties As New ConnectionProperties(acDoc)
        Dim Xml As String = oProperties.GetXmlString(oType.ConnectionTypeName, oType.InternalName, oSettings.Application, New HyDrawSystem.Properties, New HyDrawSystem.Properties,
                                                    oSettings.DrawingUnit, oConnection, oType.PhysicalConnectionType, "", "")
        Dim LineID As ObjectId
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Dim oLine As New Polyline
            For Each oPoint As Point3d In oPoints
                oLine.AddVertexAt(oLine.NumberOfVertices, New Point2d(oPoint.X, oPoint.Y), 0, 0, 0)
            Next
            Dim oSpace As BlockTableRecord = acTrans.GetObject(acDoc.Database.CurrentSpaceId, OpenMode.ForWrite)
            LineID = oSpace.AppendEntity(oLine)
            acTrans.AddNewlyCreatedDBObject(oLine, True)
            SetConnectionStyle(acTrans, oLine, oType)
            ' Its XData: the line's XML, with no display texts yet.
            oProperties.RemoveAllDisplayTextHandlesFromLine(oLine)
            HyDrawCAD_InsertSymbol.SymbolProperty.AddXRecordData(acTrans, oLine, HyDrawCAD_InsertSymbol.SymbolProperty.GetBufferFromString(Xml, ConnectionProperties.XDataAppName))
            acTrans.Commit()
        End Using
        RaiseEvent ConnectionCreated(LineID)
    End Sub

    ''' <summary>
    ''' Puts the line on the connection type's layer, made with the type's colour, linetype and
    ''' lineweight where the drawing lacks it, and gives the line these too.
    ''' </summary>
    Friend Shared Sub SetConnectionStyle(ByVal acTrans As Transaction, ByVal oLine As Entity, ByVal oType As ConnectionConfig.ConnectionType)
        ' Reading the pattern loads its linetype into the drawing.
        Dim Pattern As String = oType.LinePattern
        Dim Weight As LineWeight = LineWeight.ByLayer
        If IsNumeric(oType.LineWeight) Then
            ' The standard lineweight at or below the type's, in millimetres.
            Dim Hundredths As Integer = CInt(Math.Round(Val(oType.LineWeight) * 100))
            Weight = [Enum].GetValues(GetType(LineWeight)).Cast(Of LineWeight).Where(Function(w) w >= 0 AndAlso w <= Hundredths).Max()
        End If
        ' The colour is an OLE colour number (red in the lowest byte), or ByLayer.
        Dim oColor As Autodesk.AutoCAD.Colors.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByLayer, 256)
        If IsNumeric(oType.ConnectionLineColor) Then oColor = Autodesk.AutoCAD.Colors.Color.FromColor(System.Drawing.ColorTranslator.FromOle(CInt(oType.ConnectionLineColor)))
        Dim oLayers As LayerTable = acTrans.GetObject(oLine.Database.LayerTableId, OpenMode.ForRead)
        If Not oLayers.Has(oType.Layer) Then
            oLayers.UpgradeOpen()
            Dim oLayer As New LayerTableRecord With {.Name = oType.Layer}
            If Not oColor.IsByLayer Then oLayer.Color = oColor
            If Weight <> LineWeight.ByLayer Then oLayer.LineWeight = Weight
            Dim oLinetypes As LinetypeTable = acTrans.GetObject(oLine.Database.LinetypeTableId, OpenMode.ForRead)
            If oLinetypes.Has(Pattern) Then oLayer.LinetypeObjectId = oLinetypes(Pattern)
            oLayers.Add(oLayer)
            acTrans.AddNewlyCreatedDBObject(oLayer, True)
        End If
        oLine.UpgradeOpen()
        oLine.Layer = oType.Layer
        oLine.Color = oColor
        oLine.Linetype = Pattern
        oLine.LineWeight = Weight
    End Sub

End Class
