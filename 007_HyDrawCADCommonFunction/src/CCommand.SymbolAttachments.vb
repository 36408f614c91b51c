Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports HyDrawCAD_InsertSymbol

''' <summary>
''' What the commands call on the symbol's attached items: its terminators (blocks whose
''' "HyDrawTerminator" XData holds the TerminatorInfo XML of AddXdataToTerminator), its orifice
''' disc (the handle in the symbol's "OrificeDisk" XData), its design note and the drawing's
''' hydraulic system.
''' </summary>
Partial Public Class CCommand

    ''' <summary>
    ''' The symbol handle (decimal text) that a terminator's XData names, or empty.
    ''' </summary>
    Public Shared Function GetTerminatorSymbolID(ByVal TerminatorXData As ResultBuffer) As String
        Dim Info As System.Xml.Linq.XElement = GetTerminatorInfo(TerminatorXData)
        If Info Is Nothing OrElse Info.Element("SymbolHandle") Is Nothing Then Return String.Empty
        Return Info.Element("SymbolHandle").Value
    End Function

    Private Shared Function GetTerminatorInfo(ByVal TerminatorXData As ResultBuffer) As System.Xml.Linq.XElement
        If TerminatorXData Is Nothing Then Return Nothing
        Dim Bytes As New List(Of Byte)
        For Each tv As TypedValue In TerminatorXData
            If tv.TypeCode = DxfCode.ExtendedDataBinaryChunk Then Bytes.AddRange(CType(tv.Value, Byte()))
        Next
        Try
            Return System.Xml.Linq.XElement.Parse(System.Text.Encoding.ASCII.GetString(Bytes.ToArray()))
        Catch ex As System.Xml.XmlException
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The terminators of model space that name this symbol.
    ''' </summary>
    Private Shared Function GetSymbolTerminators(ByVal acDocument As Document, ByVal acTrans As Transaction, ByVal SymbolHandle As Handle) As List(Of BlockReference)
        Dim Terminators As New List(Of BlockReference)
        Dim acBlkTbl As BlockTable = acTrans.GetObject(acDocument.Database.BlockTableId, OpenMode.ForRead)
        Dim acModelSpace As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)
        For Each oID As ObjectId In acModelSpace
            Dim acBlkRef As BlockReference = TryCast(acTrans.GetObject(oID, OpenMode.ForRead), BlockReference)
            If acBlkRef IsNot Nothing AndAlso GetTerminatorSymbolID(acBlkRef.GetXDataForApplication(TerminatorXdataAppName)) = SymbolHandle.Value.ToString Then Terminators.Add(acBlkRef)
        Next
        Return Terminators
    End Function

    ''' <summary>
    ''' Moves the symbol's terminators with it.
    ''' </summary>
    Public Shared Sub RelocateSymbolTerminators(ByVal acDocument As Document, ByVal acTrans As Transaction, ByVal SymbolHandle As Handle, ByVal Displacement As Matrix3d)
        For Each acTerminator As BlockReference In GetSymbolTerminators(acDocument, acTrans, SymbolHandle)
            acTerminator.UpgradeOpen()
            acTerminator.TransformBy(Displacement)
        Next
    End Sub

    ''' <summary>
    ''' Puts each terminator of the symbol back on its port, facing away from the symbol, after the
    ''' symbol was rotated or flipped.
    ''' </summary>
    Private Sub UpdateSymbolTerminater(ByVal acDocument As Document, ByVal acTrans As Transaction, ByVal SymbolBlkRef As BlockReference)
        For Each acTerminator As BlockReference In GetSymbolTerminators(acDocument, acTrans, SymbolBlkRef.Handle)
            Dim Info As System.Xml.Linq.XElement = GetTerminatorInfo(acTerminator.GetXDataForApplication(TerminatorXdataAppName))
            Dim PortID As ObjectId = ObjectId.Null
            If Info.Element("PortHandle") IsNot Nothing Then PortID = acDocument.Database.GetObjectId(False, New Handle(CLng(Info.Element("PortHandle").Value)), 0)
            If PortID.IsNull OrElse PortID.IsErased Then Continue For
            Dim PortBlkRef As BlockReference = acTrans.GetObject(PortID, OpenMode.ForRead)
            Dim Position As Point3d = PortBlkRef.Position.TransformBy(SymbolBlkRef.BlockTransform)
            acTerminator.UpgradeOpen()
            acTerminator.Position = Position
            acTerminator.Rotation = GetTerminatorRotation(Position, SymbolBlkRef, PortBlkRef) * Math.PI / 180
        Next
    End Sub

    ''' <summary>
    ''' The orifice disc placed on the symbol, open for write, or Nothing.
    ''' </summary>
    Private Shared Function GetOrificeDiskBlock(ByVal acDocument As Document, ByVal acTrans As Transaction, ByVal SymbolBlkRef As BlockReference) As BlockReference
        Dim Data As ResultBuffer = SymbolBlkRef.GetXDataForApplication("OrificeDisk")
        If Data Is Nothing Then Return Nothing
        For Each tv As TypedValue In Data
            If tv.TypeCode = DxfCode.ExtendedDataAsciiString Then
                Dim DiskID As ObjectId = acDocument.Database.GetObjectId(False, New Handle(CLng(tv.Value)), 0)
                If Not DiskID.IsNull AndAlso Not DiskID.IsErased Then Return acTrans.GetObject(DiskID, OpenMode.ForWrite)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Moves the symbol's orifice disc with it, once in a move.
    ''' </summary>
    Private Shared Sub RelocateOrificeDisk(ByVal acDocument As Document, ByVal acTrans As Transaction, ByVal SymbolEnt As Entity, ByVal Displacement As Matrix3d, ByVal oSymbolProperty As SymbolProperty)
        If Not TypeOf SymbolEnt Is BlockReference Then Exit Sub
        Dim acDisk As BlockReference = GetOrificeDiskBlock(acDocument, acTrans, SymbolEnt)
        If acDisk Is Nothing OrElse AlreadyMovedOrificeDisks.Contains(acDisk.ObjectId) Then Exit Sub
        AlreadyMovedOrificeDisks.Add(acDisk.ObjectId)
        acDisk.TransformBy(Displacement)
    End Sub

    ''' <summary>
    ''' Sets StackMinPoint and StackMaxPoint to the extents of all symbols of the stack.
    ''' </summary>
    Private Shared Sub GetStackSymbolEXtents(ByVal acTrans As Transaction, ByVal SymbolIDs As ObjectIdCollection)
        Dim StackExtents As Extents3d? = Nothing
        For Each SymbolID As ObjectId In SymbolIDs
            Dim SymbolExtents As Extents3d = CType(acTrans.GetObject(SymbolID, OpenMode.ForRead), BlockReference).GeometryExtentsBestFit
            If StackExtents.HasValue Then SymbolExtents.AddExtents(StackExtents.Value)
            StackExtents = SymbolExtents
        Next
        If Not StackExtents.HasValue Then Exit Sub
        StackMinPoint = StackExtents.Value.MinPoint
        StackMaxPoint = StackExtents.Value.MaxPoint
    End Sub

    ''' <summary>
    ''' The position of the symbol's attribute with this tag, and its id.
    ''' </summary>
    Private Shared Sub GetDesignNoteGeometryData(ByRef AttributeID As ObjectId, ByRef Position As Point3d, ByVal TagName As String, ByVal SymbolBlkRef As BlockReference, ByVal acTrans As Transaction)
        For Each AttID As ObjectId In SymbolBlkRef.AttributeCollection
            Dim acAttribute As AttributeReference = acTrans.GetObject(AttID, OpenMode.ForRead)
            If acAttribute.Tag.ToUpperInvariant = TagName.ToUpperInvariant Then
                AttributeID = AttID
                Position = acAttribute.Position
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Puts the symbol's design note back above its item ID.
    ''' </summary>
    Private Shared Sub UpdateDesignNote(ByVal acTrans As Transaction, ByVal SymbolBlkRef As BlockReference, ByVal acDesignNote As BlockReference)
        ValnoNex.HelperClass.RelocateDesignNoteIcon(acTrans, SymbolBlkRef, Matrix3d.Identity, True)
    End Sub

    ''' <summary>
    ''' Reads the symbol, or the connection line, into the drawing's hydraulic system again.
    ''' </summary>
    Private Shared Sub UpdateSymbolInfo(ByVal SymbolEnt As Entity, ByVal acDocument As Document)
        HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(SymbolEnt.ObjectId)
    End Sub

    Private Shared Sub UpdateConnectionInfo(ByVal ConnectionEnt As Entity, ByVal acDocument As Document)
        HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(ConnectionEnt.ObjectId)
    End Sub

End Class
