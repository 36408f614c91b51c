' Copies connectivity data from a drawn AutoCAD symbol onto a manifold Cavity: port net names,
' port flows, and each port's connection type (Pilot, Drain, Tank, Suction, Pressure, or empty
' when the port is terminated). SetNetName and SetExternalPortNetName read the symbol's NetInfo,
' PortNames and PortFlow properties and hand each port to SetIsPilotOrdrain. That method settles
' the type in two steps. First it looks in model space for a HyDrawTerminator entity whose XData
' port handle equals the handle of the symbol's nested port block. Otherwise it takes the type
' from the XML Xrecord of the connection polyline that touches the port's position. The helpers
' walk only the direct children of the symbol's block definition to find port sub-blocks.
Imports System.Text
Imports System.Xml
Imports System.Runtime.InteropServices

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Windows.Forms

Imports HyDrawCAD_CommonFunction.CCommand
Imports HyDrawCAD_InsertSymbol
Imports RenneRo
Imports HyDrawSystem
Imports VESTManifoldObject
Imports SelsaRen
Imports HyDrawCAD2021_Utility

Partial Public Class ManifoldInterface

#Region ""
    ''' <summary>
    ''' For cavity symbols with a "|"-separated PortNames list, each name is resolved to an internal
    ''' port id, which picks the cavity port for the net name, connection type and flow. AutoCAD and
    ''' cast errors are caught per port, so one bad port does not stop the rest.
    ''' </summary>
    Private Sub SetNetName(ByVal oEntity As Entity, ByVal IntProps As Properties, ByRef ManifoldCavity As Cavity)
        Dim strNetInfor As String = IntProps.Item("NetInfo").Value
        Dim strPorts As String = IntProps.Item("PortNames").Value
        Dim strFlowInfo As String = IntProps.Item("PortFlow").Value

        ' With no port list, only cavity port 1 is filled. A port symbol reads its net from the
        ' key formed by SymbolPortBlockName plus "1"; any other symbol gets an empty net name.
        If strPorts = String.Empty Then
            If HyDrawInsertSymb.IsPortSymbol(oEntity) Then
                ManifoldCavity.SetPortNetName(1, ReadPortNetName(strNetInfor, SymbolPortBlockName & "1"))
            Else
                ManifoldCavity.SetPortNetName(1, String.Empty)
            End If
            ManifoldCavity.SetPortFlow(1, GetPortFlowFromFlowInfo(1, strFlowInfo))
            Exit Sub
        End If

        ' For example, "P|T" yields two entries, each resolved separately below.
        Dim arrPortNames As String() = strPorts.Split("|")
        Dim shPortHandle As String
        For i As Integer = 0 To arrPortNames.Length - 1
            Try

                shPortHandle = GetPortInternalName(IntProps, arrPortNames(i))
                If shPortHandle <> String.Empty Then

                    Try
                        ' Only a CV cavity with a numeric internal id addresses the port by that
                        ' number, e.g. id "2" writes net name, type and flow to port 2. Only this
                        ' branch also sets a port depth.
                        If ManifoldCavity.CavityType = "CV" And IsNumeric(shPortHandle) Then
                            ManifoldCavity.SetPortNetName(CShort(shPortHandle), ReadPortNetName(strNetInfor, shPortHandle))
                            SetIsPilotOrdrain(shPortHandle, oEntity, ManifoldCavity)
                            ManifoldCavity.SetPortDepth(shPortHandle, "0.001")
                            ManifoldCavity.SetPortFlow(shPortHandle, GetPortFlowFromFlowInfo(shPortHandle, strFlowInfo))

                        Else
                            ' Other cavities keep a single net name on port 1, while the type and
                            ' flow still use the resolved id.
                            ManifoldCavity.SetPortNetName(1, ReadPortNetName(strNetInfor, shPortHandle))
                            SetIsPilotOrdrain(shPortHandle, oEntity, ManifoldCavity)
                            ManifoldCavity.SetPortFlow(shPortHandle, GetPortFlowFromFlowInfo(shPortHandle, strFlowInfo))
                        End If
                    Catch ex As InvalidCastException
                    End Try

                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception 'in case cav is not a cav block
            End Try
        Next

    End Sub
    ''' <summary>
    ''' External-port variant. The symbol's single PortFlow value goes to cavity port 1, and at most
    ''' one net name is stored, always on cavity port 1.
    ''' </summary>
    Private Sub SetExternalPortNetName(ByVal oEntity As Entity, ByVal IntProps As Properties, ByRef ManifoldCavity As Cavity)
        Dim strNetInfor As String = IntProps.Item("NetInfo").Value
        Dim strPort1NetName As String
        Dim strPort2NetName As String
        Dim strPorts As String = IntProps.Item("PortNames").Value

        Dim dFlow As Double = 0.0
        ' A missing or non-numeric PortFlow leaves dFlow at 0.0 rather than throwing.
        Double.TryParse(IntProps.Item("PortFlow").Value, dFlow)
        ManifoldCavity.SetPortFlow(1, dFlow)

        If strPorts = String.Empty Then
            If HyDrawInsertSymb.IsPortSymbol(oEntity) Then
                ManifoldCavity.SetPortNetName(1, ReadPortNetName(strNetInfor, SymbolPortBlockName & "1"))
                SetIsPilotOrdrain(1, oEntity, ManifoldCavity)
            Else
                ManifoldCavity.SetPortNetName(1, String.Empty)
            End If
            Exit Sub
        End If

        ' The symbol's net names for ports 1 and 2 are read by number, not from the PortNames
        ' list. That list only decides whether this branch runs.
        strPort1NetName = ReadPortNetName(strNetInfor, 1)
        strPort2NetName = ReadPortNetName(strNetInfor, 2)

        ' Port 1's net wins. Port 2's net is used only when port 1 has none, and then the
        ' connection type is taken from symbol port 2. When both are empty, nothing is set.
        If strPort1NetName <> String.Empty Then
            ManifoldCavity.SetPortNetName(1, strPort1NetName)
            SetIsPilotOrdrain(1, oEntity, ManifoldCavity)
        ElseIf strPort2NetName <> String.Empty Then
            ManifoldCavity.SetPortNetName(1, strPort2NetName)
            SetIsPilotOrdrain(2, oEntity, ManifoldCavity)
        End If

    End Sub


    ''' <summary>
    ''' Sets the cavity port's connection type, plus the pilot or drain flag, from what is attached
    ''' to the symbol's port.
    ''' </summary>
    Private Sub SetIsPilotOrdrain(portname As String, oEntity As Object, ByRef manifoldCavity As Cavity)
        Dim tern As Boolean = False
        ' ConnectionType returns the type text of a connection line touching the port, or an empty
        ' string when none is found. It is upper-cased here so it can be compared with the
        ' constants below.
        Dim ocontype As String = ConnectionType(portname, oEntity).ToUpper(oResManager.GetEnCurrentCulture())
        If (IsPortTerminated(portname, CType(oEntity, BlockReference))) Then
            tern = True
        End If
        ' Footprints and port-symbol cavities store everything on port 1. The String parameter is
        ' overwritten with 1, so it becomes "1", but only after the lookups above have used the
        ' real port name.
        If manifoldCavity.IsFootPrint Or manifoldCavity.CavityType.ToUpper(oResManager.GetEnCurrentCulture()) = SymbolPortBlockName Then
            portname = 1
        End If
        Try
            ' Termination takes precedence over any connection line and clears the type to an
            ' empty string.
            If (tern) Then
                manifoldCavity.SetPortConnectionType(portname, "")
            ElseIf ((ocontype).Trim() = oResManager.GetString("Pilot").ToUpperInvariant() Or (ocontype).Trim() = "PILOT") Then
                manifoldCavity.SetIsPilotPort(portname, True)
                manifoldCavity.SetPortConnectionType(portname, "Pilot")
            ElseIf ((ocontype).Trim() = oResManager.GetString("Drain").ToUpperInvariant() Or (ocontype).Trim() = "DRAIN") Then
                manifoldCavity.SetIsDrainPort(portname, True)
                manifoldCavity.SetPortConnectionType(portname, "Drain")
            ElseIf ((ocontype).Trim() = oResManager.GetString("Tank").ToUpperInvariant() Or (ocontype).Trim() = "TANK" Or (ocontype).Trim() = "Scarico".ToUpperInvariant()) Then
                manifoldCavity.SetPortConnectionType(portname, "Tank")
            ElseIf ((ocontype).Trim() = oResManager.GetString("Suction").ToUpperInvariant() Or (ocontype).Trim() = "SUCTION") Then
                manifoldCavity.SetPortConnectionType(portname, "Suction")
            Else
                manifoldCavity.SetPortConnectionType(portname, "Pressure")
            End If
        Catch ex As InvalidCastException
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when any HyDrawTerminator entity in model space records this port's handle. It
    ''' uses its own transaction on acDoc's database.
    ''' </summary>
    Private Function IsPortTerminated(ByVal PortName As String, ByVal Symbol As BlockReference) As Boolean
        Dim acTrans As Transaction = Nothing
        Dim acBlkTbl As BlockTable
        Dim acBlkTblRec As BlockTableRecord
        Dim acEnt As Entity
        Dim acBlkEnumerator As BlockTableRecordEnumerator

        Dim acResultBuffer As ResultBuffer
        Dim ster As String
        Dim acFilterName As String = "HyDrawTerminator"

        Dim PortcavHandle As String


        Try
            acTrans = acDoc.Database.TransactionManager.StartTransaction

            ' Open the block table
            acBlkTbl = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)

            ' We want to index the block table (it is a container)
            ' and the the entry in the table for model space
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)

            ' iterate the model space record for terminators
            ' compare the terminator data with the handle of the symbol's port,
            ' if matched the port is terminated
            acBlkEnumerator = acBlkTblRec.GetEnumerator

            ' Every model-space entity is opened. Only entities that carry XData for the
            ' HyDrawTerminator application are compared.
            While acBlkEnumerator.MoveNext
                acEnt = acTrans.GetObject(acBlkEnumerator.Current, OpenMode.ForRead)
                acResultBuffer = acEnt.GetXDataForApplication(acFilterName)
                If Not acResultBuffer Is Nothing Then ' Is there an entry for my.application
                    ' The port handle is looked up again for every terminator found, so its cost
                    ' grows with the number of terminators.
                    PortcavHandle = GetPortHandlefromSybol(acTrans, Symbol, PortName)
                    ster = GetTerminatorPortID(acResultBuffer)
                    ' GetPortHandlefromSybol returns the handle's Long value, or an empty String.
                    ' The Long converts to its decimal text, so a terminator must store the handle
                    ' in decimal to match.
                    If PortcavHandle = ster Then
                        ' The early return skips Commit. The Finally block still disposes the
                        ' transaction.
                        Return True
                    End If
                End If
            End While

            acTrans.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

            acTrans.Abort()

        Finally
            acTrans.Dispose()
        End Try

        Return False
    End Function
    ''' <summary>
    ''' Searches the symbol's block definition for a nested port block whose port-name attribute
    ''' equals PortName, ignoring case, and returns that nested block's handle value.
    ''' </summary>
    Private Function GetPortHandlefromSybol(ByVal acTrans As Transaction, ByVal Symbol As BlockReference, ByVal PortName As String) As Object
        Dim acBlkTblRec As BlockTableRecord
        Dim acEnt As Entity
        Dim strBlockName As String
        Dim acBlkRef As BlockReference

        acBlkTblRec = acTrans.GetObject(Symbol.BlockTableRecord, OpenMode.ForRead)
        Dim acBlkEnumerator = acBlkTblRec.GetEnumerator

        While acBlkEnumerator.MoveNext
            acEnt = acTrans.GetObject(acBlkEnumerator.Current, OpenMode.ForRead)

            If TypeOf acEnt Is BlockReference Then
                acBlkRef = acEnt
                strBlockName = ""
                ' For a dynamic block reference, the name is taken from its dynamic base record,
                ' because the reference's own Name can be an anonymous block.
                If (acBlkRef.IsDynamicBlock) Then
                    Dim acBlkTblRecDyn As BlockTableRecord = acTrans.GetObject(acBlkRef.DynamicBlockTableRecord, OpenMode.ForRead)
                    strBlockName = acBlkTblRecDyn.Name
                Else
                    strBlockName = acBlkRef.Name
                End If

                ' The name is upper-cased before comparing, so SymbolPortBlockName and
                ' SymbolPortNameTag must be upper-case to match anything.
                If strBlockName.ToUpperInvariant = SymbolPortBlockName Then
                    Dim portNameLst As New Collection

                    Dim portAttribColl As AttributeCollection = acBlkRef.AttributeCollection
                    For Each objID As ObjectId In portAttribColl
                        Dim attRef As AttributeReference = CType(acTrans.GetObject(objID, OpenMode.ForRead), AttributeReference)

                        If attRef.Tag.ToUpperInvariant = SymbolPortNameTag Then
                            If (attRef.TextString.ToUpperInvariant = PortName.ToUpperInvariant) Then
                                Dim strH As Handle = acBlkRef.Handle
                                Return strH.Value
                            End If
                        End If

                    Next
                End If
            End If
        End While

        ' No matching port returns an empty string, which IsPortTerminated then compares against
        ' each terminator's PortHandle text.
        Return String.Empty
    End Function

    ''' <summary>
    ''' Decodes each binary XData chunk as an XML document and returns the first PortHandle
    ''' element's text. When several chunks parse, the last one wins.
    ''' </summary>
    Private Shared Function GetTerminatorPortID(ByVal xDataResBuffer As ResultBuffer) As String

        If xDataResBuffer Is Nothing Then Return String.Empty
        Dim PORTESTR As String = String.Empty
        For Each acRbItem As TypedValue In xDataResBuffer
            Try
                If acRbItem.TypeCode = DxfCode.ExtendedDataBinaryChunk Then
                    ' Each chunk is parsed alone, so the terminator's XML must fit in one binary
                    ' chunk. This differs from GetStrFromBuffer, which joins the chunks.
                    Dim neDoc As XDocument = XDocument.Parse(ByteArrayToStr(acRbItem.Value))
                    PORTESTR = neDoc.Descendants("PortHandle").ElementAtOrDefault(0).Value
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try
        Next
        Return PORTESTR
    End Function

    ''' <summary>
    ''' Returns the stored selection collection, or Nothing when none is set.
    ''' </summary>
    Public Function GetSelectedEntities() As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
        If Not SelectedsymolId Is Nothing Then
            Return SelectedsymolId
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' ASCII decoding turns every byte above 127 into '?'. GetStrFromBuffer relies on this when
    ''' stripping a leading "???".
    ''' </summary>
    Shared Function ByteArrayToStr(ByVal dBytes() As Byte) As String
        Dim enc As ASCIIEncoding = New ASCIIEncoding
        Return enc.GetString(dBytes)
    End Function


    ''' <summary>
    ''' Finds a HyDraw connection polyline passing within 0.01 drawing units of the port's world
    ''' position. The first such line whose Xrecord XML yields a type decides the result.
    ''' </summary>
    Private Function ConnectionType(ByVal PortName As String, oEntity As Object) As String
        Dim polyarr As New Point3dCollection
        Dim Empt As IntPtr = IntPtr.Zero
        Dim ecmt As IntPtr = IntPtr.Zero

        Dim acTrans = acDoc.Database.TransactionManager.StartTransaction()
        Try
            Dim acPortPt As Point3d = GetPortPosition(acTrans, PortName, oEntity)
            Dim polyCollection As ObjectIdCollection = SelectAllHyDrawConnectionLines(acDoc)
            For Each poolineid As ObjectId In polyCollection
                Dim polyentt As Entity = acTrans.GetObject(poolineid, OpenMode.ForRead)
                If TypeOf polyentt Is Polyline Then

                    Dim plineobjee As Polyline = polyentt
                    ' The temporary circle is never added to the database and is disposed right
                    ' after the test. For example, a polyline ending exactly at the port point
                    ' crosses it once, so polyarr.Count becomes 1.
                    Dim circleobj As New Circle(acPortPt, Vector3d.ZAxis, 0.01)
                    polyarr.Clear()
                    circleobj.IntersectWith(plineobjee, Intersect.OnBothOperands, polyarr, Empt, ecmt)
                    circleobj.Dispose()
                    If polyarr.Count > 0 Then

                        ' Reads the polyline's "VESTHyDraw" Xrecord and rebuilds its XML text from
                        ' the joined binary chunks.
                        Dim strExamp As ResultBuffer = GetXRecordData(acTrans, plineobjee)
                        Dim xmlstr As String = GetStrFromBuffer(strExamp)
                        Dim tdXdoc4 As New XmlDocument

                        Try
                            tdXdoc4.LoadXml(xmlstr)
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception

                        Catch ex As XmlException
                            ' A line whose Xrecord is not valid XML is skipped, and the search
                            ' moves on to the next touching polyline.
                            Continue For
                        End Try
                        ' ChildNodes.Item(0) is the document's first node, so InternalProperties
                        ' is reached only when that node is the root element.
                        If tdXdoc4.ChildNodes.Item(0).ChildNodes.Count > 0 Then
                            Dim xnodes As XmlNode = Nothing

                            For indexx = 0 To tdXdoc4.ChildNodes.Item(0).ChildNodes.Count - 1
                                If tdXdoc4.ChildNodes.Item(0).ChildNodes.Item(indexx).Name = "InternalProperties" Then
                                    For Each xnodes In tdXdoc4.ChildNodes.Item(0).ChildNodes.Item(indexx).ChildNodes
                                        ' The type lookup uses the value of the third attribute of
                                        ' the InternalProperties child whose InternalName
                                        ' attribute reads "InternalName".
                                        If xnodes.Attributes.GetNamedItem("InternalName").InnerText = "InternalName" Then

                                            Return GetConnectionType(xnodes.Attributes.Item(2).Value)
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    End If
                End If
            Next


            ' No touching line with a usable type gives an empty string, which SetIsPilotOrdrain
            ' treats as Pressure.
            Return String.Empty

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try

        Return String.Empty
    End Function

    ''' <summary>
    ''' Builds a new ConnectionConfig on every call and asks its ConnectionLines for the type mapped
    ''' to the line's internal name.
    ''' </summary>
    Private Function GetConnectionType(ByVal oInternalName As String) As String
        Dim conConfig As New ConnectionConfig
        Dim conectionType As String = "Pressure"
        ' The "Pressure" initial value is always replaced, so the result is whatever the lookup
        ' returns.
        conectionType = conConfig.ConnectionLines.GetConnectionType(oInternalName)
        conConfig = Nothing
        Return conectionType
    End Function

    ''' <summary>
    ''' Returns the Data of the "VESTHyDraw" Xrecord in the entity's extension dictionary. The
    ''' entity is late-bound as Object.
    ''' </summary>
    Private Function GetXRecordData(ByVal Trans As Transaction, ByVal oEntity As Object) As Object
        Dim macEntExtDict As DBDictionary
        macEntExtDict = Trans.GetObject(oEntity.ExtensionDictionary, OpenMode.ForRead)
        Dim macrecOID As ObjectId
        Dim macXrec As Xrecord
        Dim acResultBuffer As Object

        Try
            macrecOID = macEntExtDict.GetAt("VESTHyDraw")
            macXrec = Trans.GetObject(macrecOID, OpenMode.ForRead)
            acResultBuffer = macXrec.Data
        Catch
            acResultBuffer = Nothing
        End Try

        Return acResultBuffer

    End Function

    ''' <summary>
    ''' Joins every binary chunk of the buffer, in order, into one byte array and decodes it as
    ''' ASCII text.
    ''' </summary>
    Private Function GetStrFromBuffer(ByVal myResBuffer As ResultBuffer) As String
        Dim bytesArr As Byte()
        Dim arLen, cntr, indx As Integer
        Dim tempArray As Byte()

        If myResBuffer Is Nothing Then Return String.Empty
        cntr = 1
        Dim sData As String = String.Empty
        For Each acRbItem As TypedValue In myResBuffer
            Try
                If acRbItem.TypeCode = DxfCode.ExtendedDataBinaryChunk Then
                    tempArray = acRbItem.Value
                    ' The first chunk starts at index 0, and later ones append after the current
                    ' end. For example, chunks of 127 and 50 bytes give an upper bound of 126,
                    ' then 176, for 177 bytes in all.
                    If cntr = 1 Then
                        indx = 0
                        cntr = 2
                    Else
                        indx = bytesArr.Length
                        cntr += 1
                    End If
                    arLen = indx + tempArray.Length - 1
                    ReDim Preserve bytesArr(arLen)
                    tempArray.CopyTo(bytesArr, indx)
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try
        Next


        If Not IsNothing(bytesArr) Then
            sData = ByteArrayToStr(bytesArr)
        End If
        Try
            ' A leading "???" is removed when the text does not start with an XML declaration. A
            ' UTF-8 byte-order mark, for one, decodes to exactly these three characters under
            ' ASCII.
            If Not sData.StartsWith("<?") Then
                If sData.StartsWith("???") Then
                    sData = sData.Remove(0, 3)
                End If
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try


        Return sData
    End Function

    ''' <summary>
    ''' Returns the world position of the symbol's nested port block whose resolved port name equals
    ''' PortName. If none matches, the function ends without Return, so VB yields the default
    ''' Point3d (0,0,0).
    ''' </summary>
    Private Function GetPortPosition(ByVal acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal PortName As String,
                                     ByVal oEntity As Autodesk.AutoCAD.DatabaseServices.BlockReference) As Autodesk.AutoCAD.Geometry.Point3d

        Dim acBlkTblRec As BlockTableRecord
        Dim acEnt As DBObject
        Dim acBlkEnumerator As BlockTableRecordEnumerator

        acBlkTblRec = acTrans.GetObject(oEntity.BlockTableRecord, OpenMode.ForRead)
        acBlkEnumerator = acBlkTblRec.GetEnumerator

        While acBlkEnumerator.MoveNext
            acEnt = acTrans.GetObject(acBlkEnumerator.Current, OpenMode.ForRead)
            Dim acBlkRef As BlockReference
            Dim strBlockName As String
            If TypeOf acEnt Is BlockReference Then
                acBlkRef = acEnt
                strBlockName = ""
                If (acBlkRef.IsDynamicBlock) Then
                    Dim acBlkTblRecDyn As BlockTableRecord = acTrans.GetObject(acBlkRef.DynamicBlockTableRecord, OpenMode.ForRead)
                    strBlockName = acBlkTblRecDyn.Name
                Else
                    strBlockName = acBlkRef.Name
                End If


                If strBlockName.ToUpperInvariant = SymbolPortBlockName Then

                    Dim portAttribColl As AttributeCollection = acBlkRef.AttributeCollection
                    For Each objID As ObjectId In portAttribColl
                        Dim attRef As AttributeReference = CType(acTrans.GetObject(objID, OpenMode.ForRead), AttributeReference)

                        If attRef.Tag.ToUpperInvariant = SymbolPortNameTag Then
                            Dim strPortCavName As String = String.Empty
                            Dim strPortCavPort As String = String.Empty
                            ' GetPortNameOfShape fills the cavity name and port name through its
                            ' ByRef arguments. Only the port part is compared, and the comparison
                            ' is case-sensitive.
                            GetPortNameOfShape(acTrans, attRef, strPortCavName, strPortCavPort)
                            If strPortCavPort = PortName Then
                                Dim PortPos As Point3d = acBlkRef.Position
                                ' The nested block's position is in block-definition coordinates.
                                ' Transforming it by the symbol's BlockTransform places it where
                                ' the symbol sits in the drawing, which is where the connection
                                ' polylines are tested.
                                Return PortPos.TransformBy(oEntity.BlockTransform)
                            End If
                        End If

                    Next

                End If

            End If
        End While
    End Function

#End Region

End Class
