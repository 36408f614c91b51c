' Puts a gauge port symbol next to a symbol's port. The command takes the port nearest the picked
' point, and InsertGaugePort does the placement under a document lock. It sets the outward
' direction by the port's side of the symbol's centre, then scans the current space once. That
' scan both counts the existing gauge ports, which gives the next number, and rejects a place
' covered by another block. The new block then gets three records: a symbol summary under the
' shared symbol XData app, a component XRecord, and its own gauge XData. Its item ID attribute is
' also filled in.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD_AlignSymbols
Imports HyDrawCAD_AutoStack
Imports HyDrawCAD_InsertSymbol

Namespace Global.HyDrawCAD_GaugePort

    ''' <summary>
    ''' Gauge ports: an external port of the settings' gauge shape, type and size, put out from a
    ''' symbol's port (away from the symbol, the port-to-port distance of ten millimetres) and named
    ''' with the gauge prefix and the next number (G1, G2, ...). It is a port symbol (component type
    ''' "Port") whose item ID is its name; its "HyDrawGaugePort" XData holds the name, the symbol's
    ''' handle, the port's name, the port type and size. A port whose place is taken by another symbol
    ''' gets none.
    ''' </summary>
    Public Class EditSymbolPort
        ''' <summary>
        ''' This name is both the registered XData application and the marker the placement scan
        ''' counts to number gauge ports.
        ''' </summary>
        Public Const AppName As String = "HyDrawGaugePort"
        ''' <summary>
        ''' The document is captured when the class is created, so calls act on the document that
        ''' was active then.
        ''' </summary>
        Private acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Private oResManager As New RenneRo.ResManager

        ''' <summary>
        ''' Asks for the symbol's port, picked on it.
        ''' </summary>
        Public Sub InsertGaugePort()
            If Not CheckLicense(acDoc) Then Exit Sub
            Dim oPick As PromptEntityResult = acDoc.Editor.GetEntity(New PromptEntityOptions(vbLf & oResManager.GetString("SelectPortsToInsertGaugePort") & ": "))
            If oPick.Status <> PromptStatus.OK Then Exit Sub
            Dim PortName As String = String.Empty
            Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                Dim oSymbol As BlockReference = TryCast(acTrans.GetObject(oPick.ObjectId, OpenMode.ForRead), BlockReference)
                If oSymbol IsNot Nothing AndAlso New SymbolProperty(acDoc).IsValidSymbol(oSymbol) Then
                    Dim oPorts As Dictionary(Of String, Point3d) = AlignSymbols.PortPositions(acTrans, oSymbol)
                    ' The port closest to the picked point wins. With ports at (0,0) and (10,0)
                    ' and a pick at (8,1), the distances are about 8.06 and 2.24, so the second
                    ' port is chosen.
                    If oPorts.Count > 0 Then PortName = oPorts.OrderBy(Function(p) p.Value.DistanceTo(oPick.PickedPoint)).First().Key
                End If
                acTrans.Commit()
            End Using
            ' An empty name means the pick was not a valid symbol or the symbol has no ports.
            If PortName = String.Empty Then
                acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("InvalidSelection") & vbLf)
            ElseIf InsertGaugePort(oPick.ObjectId, PortName).IsNull Then
                acDoc.Editor.WriteMessage(vbLf & oResManager.GetString("ThereIsNoSpaceToInsertGaugePortForItem") & " " & New SymbolProperty(acDoc).GetItemID(oPick.ObjectId) & vbLf)
            End If
        End Sub

        ''' <summary>
        ''' The gauge port put out from the symbol's port of that name; Null when its place lies in
        ''' another symbol or the library has no gauge shape.
        ''' </summary>
        Public Function InsertGaugePort(ByVal SymbolID As ObjectId, ByVal PortName As String) As ObjectId
            Dim oSettings As HyDrawCAD2021_Utility.Settings = HyDrawCAD2021_Utility.CUtility.ReadData(acDoc)
            Dim DrawingPath As String = New HyDrawCAD2021_Utility.CUtility().SymbolLibraryPath & "\Miscellaneous Symbols\dwg\" & oSettings.GaugeOpenPortShapeName & ".dwg"
            If Not IO.File.Exists(DrawingPath) Then Return ObjectId.Null
            ' The gap is 10 units in metric drawings and 10/25.4, about 0.394 units, in imperial
            ' drawings.
            Dim Distance As Double = If(oSettings.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kImperial, 10 / 25.4, 10)
            Using acLckDoc As DocumentLock = acDoc.LockDocument()
                Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                    Dim oSymbol As BlockReference = acTrans.GetObject(SymbolID, OpenMode.ForRead)
                    ' Indexing the dictionary throws KeyNotFoundException when the symbol has no
                    ' port of this name.
                    Dim oPort As Point3d = AlignSymbols.PortPositions(acTrans, oSymbol)(PortName)
                    Dim oOut As Vector3d = AutoStack.Center(AutoStack.SymbolExtents(acTrans, oSymbol)).GetVectorTo(oPort)
                    ' Keeps only the dominant axis, with ties going to X. Centre-to-port (3,-5)
                    ' becomes (0,-1), so a port at (20,5) with a 10-unit gap gives a position of
                    ' (20,-5). If the port sits on the centre, the vector is zero and the gauge
                    ' lands on the port itself.
                    oOut = If(Math.Abs(oOut.X) >= Math.Abs(oOut.Y), New Vector3d(Math.Sign(oOut.X), 0, 0), New Vector3d(0, Math.Sign(oOut.Y), 0))
                    Dim oPosition As Point3d = oPort + oOut * Distance
                    Dim oSpace As BlockTableRecord = acTrans.GetObject(acDoc.Database.CurrentSpaceId, OpenMode.ForRead)
                    Dim Count As Integer = 0
                    For Each oId As ObjectId In oSpace
                        Dim oOther As BlockReference = TryCast(acTrans.GetObject(oId, OpenMode.ForRead), BlockReference)
                        If oOther Is Nothing Then Continue For
                        If oOther.GetXDataForApplication(AppName) IsNot Nothing Then Count += 1
                        Dim oExtents As Extents3d = AutoStack.SymbolExtents(acTrans, oOther)
                        ' The point blocks the placement when it is inside or on the edge of any
                        ' other block reference's extents, including existing gauges; only the
                        ' symbol itself is ignored.
                        If oId <> SymbolID AndAlso oExtents.MinPoint.X <= oPosition.X AndAlso oPosition.X <= oExtents.MaxPoint.X AndAlso
                           oExtents.MinPoint.Y <= oPosition.Y AndAlso oPosition.Y <= oExtents.MaxPoint.Y Then Return ObjectId.Null
                    Next
                    ' The number is the count of gauge-marked blocks in the current space plus
                    ' one, so with prefix "G" and two existing gauges the name is "G3".
                    Dim GaugeName As String = oSettings.GaugePortPrefix & (Count + 1)
                    Dim oGauge As BlockReference = InsertLibrarySymbol(acDoc, acTrans, DrawingPath, oPosition)
                    Dim oSummary As String = "<SymbolProperties>" & Prop("ComponentType", "Port") & Prop("ComponentTypeGroup", "Ports") & "</SymbolProperties>"
                    SymbolProperty.AddXDataToEntity(acDoc, acTrans, oGauge, SymbolProperty.GetBufferFromString(oSummary, SymbolProperty.XDataAppName), SymbolProperty.XDataAppName)
                    Dim oComponent As String = "<Component><InternalProperties>" & Prop("ComponentType", "Port") & Prop("ItemID", GaugeName) & Prop("PortType", oSettings.GaugePortType) &
                                               Prop("PortSize", oSettings.GaugePortSize) & "</InternalProperties><ModelData></ModelData><DesignData></DesignData></Component>"
                    ' The component XRecord repeats the type and carries the item ID, port type
                    ' and port size, with empty model and design data.
                    SymbolProperty.AddXRecordData(acTrans, oGauge, SymbolProperty.GetBufferFromString(oComponent, SymbolProperty.XDataAppName))
                    ' The values follow a fixed order: gauge name, the symbol's handle, port name,
                    ' port type, port size.
                    SymbolProperty.AddXDataToEntity(acDoc, acTrans, oGauge, New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, AppName),
                        New TypedValue(DxfCode.ExtendedDataAsciiString, GaugeName), New TypedValue(DxfCode.ExtendedDataHandle, oSymbol.Handle.ToString()),
                        New TypedValue(DxfCode.ExtendedDataAsciiString, PortName), New TypedValue(DxfCode.ExtendedDataAsciiString, oSettings.GaugePortType),
                        New TypedValue(DxfCode.ExtendedDataAsciiString, oSettings.GaugePortSize)), AppName)
                    For Each oAttId As ObjectId In oGauge.AttributeCollection
                        Dim oAtt As AttributeReference = acTrans.GetObject(oAttId, OpenMode.ForWrite)
                        ' The tag is upper-cased before it is compared with ItemIDTag.
                        If oAtt.Tag.ToUpperInvariant = SymbolProperty.ItemIDTag Then oAtt.TextString = GaugeName
                    Next
                    acTrans.Commit()
                    Return oGauge.ObjectId
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Builds one Property element with the same text as its internal and display name;
        ''' XAttribute escapes characters such as &amp; and quotes in the value.
        ''' </summary>
        Private Shared Function Prop(ByVal Name As String, ByVal Value As String) As String
            Return New XElement("Property", New XAttribute("InternalName", Name), New XAttribute("DisplayName", Name), New XAttribute("Value", Value)).ToString()
        End Function

    End Class

End Namespace
