' Builds the manifold's port cavities from the drawing's hydraulic system ports. addPortsCavity
' reads each port's model data, symbol entity, accessories and linked documents inside one
' read-only AutoCAD transaction, then passes the resulting cavity to ObjManifold. CheckStackSymbol
' and ISStackedSymbol follow chains of symbols that sit edge to edge with a given extent and
' gather their linked CAD files, recording each visited symbol in the shared CheckedSymbol
' collection. The remaining helpers pull per-port values out of pipe-separated property strings.
Imports VB = Microsoft.VisualBasic
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices
Imports AcadDb = Autodesk.AutoCAD.DatabaseServices
Imports AcadGeo = Autodesk.AutoCAD.Geometry
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_InsertSymbol
Imports HyDrawSystem
Imports VESTManifoldObject
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD_CommonFunction
Imports SelsaRen
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class ManifoldInterface

    ''' <summary>
    ''' Collects the linked CAD geometry files of every unconnected symbol stacked against the box
    ''' given by min1Ext/max1Ext, then repeats from each match, so a whole chain of touching symbols
    ''' is gathered. The caller must supply an open transaction, and it should fill CheckedSymbol
    ''' with anything it wants excluded before calling.
    ''' </summary>
    Private Sub CheckStackSymbol(ByVal acTrans As AcadDb.Transaction, ByRef oCADFiles As VB.Collection, ByVal min1Ext As Double(), ByVal max1Ext As Double())
        Dim i As Integer
        Dim acBlkRef As AcadDb.BlockReference
        Dim oComp As New HyDrawSystem.Component
        Dim max2Ext(1) As Double
        Dim min2Ext(1) As Double
        Dim exten3d As AcadDb.Extents3d
        Dim CADDoc As VESTManifoldObject.Cavity.Documents
        Dim mainStandard As Boolean
        Dim oCADFile As Object

        ' UnconnectedsymolId is class state and is walked from the start on every recursive call,
        ' so symbols already handled are filtered only by the CheckedSymbol test.
        For i = 0 To UnconnectedsymolId.Count - 1
            acBlkRef = acTrans.GetObject(UnconnectedsymolId(i), AcadDb.OpenMode.ForRead)
            HyDrawInsertSymb.ReadData(acBlkRef, oComp)
            ' CheckedSymbol is keyed by the ObjectId string, and a symbol is added before the
            ' recursive call. A symbol is therefore expanded at most once, which also ends the
            ' recursion.
            If CheckedSymbol.Contains(acBlkRef.ObjectId.ToString) = False Then
                'check Overlap
                exten3d = acBlkRef.GeometryExtentsBestFit
                ' Only the X and Y of the best-fit extents are kept: index 0 is X and index 1 is
                ' Y, the layout ISStackedSymbol expects.
                max2Ext(0) = exten3d.MaxPoint.X
                max2Ext(1) = exten3d.MaxPoint.Y
                min2Ext(0) = exten3d.MinPoint.X
                min2Ext(1) = exten3d.MinPoint.Y
                mainStandard = ISStackedSymbol(max1Ext, min1Ext, max2Ext, min2Ext)
                If mainStandard = True Then
                    CheckedSymbol.Add(acBlkRef, acBlkRef.ObjectId.ToString)
                    HyDrawInsertSymb.ReadData(acBlkRef, oComp)
                    If Not oComp.LinkedData.LinkedGeometries Is Nothing Then
                        If oComp.LinkedData.LinkedGeometries.Count > 0 Then
                            For Each oCADFile In oComp.LinkedData.LinkedGeometries
                                CADDoc = New VESTManifoldObject.Cavity.Documents
                                CADDoc.FileName = oCADFile.FileName
                                CADDoc.FolderPath = oCADFile.FolderPath
                                CADDoc.Description = oCADFile.Description
                                oCADFiles.Add(CADDoc)
                            Next
                        End If
                    End If

                    ' The matched symbol's own extents become the reference box. If A touches B
                    ' and B touches C, C is found even when it does not touch A.
                    CheckStackSymbol(acTrans, oCADFiles, min2Ext, max2Ext)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Parameters are untyped, so the arrays are indexed late-bound; index 0 is X and 1 is Y.
    ''' Returns True when the two boxes are aligned on one axis and abut on the other.
    ''' </summary>
    Private Function ISStackedSymbol(ByVal max1Ext, ByVal min1Ext, ByVal max2Ext, ByVal min2Ext) As Boolean

        Dim tolerance1X As Double
        Dim tolerance1y As Double
        Dim tolerance2 As Double

        ' The alignment tolerance is 20% of the wider box on each axis. For example, widths of 10
        ' and 12 give tolerance1X = 12 * 0.2 = 2.4.
        tolerance1X = (max1Ext(0) - min1Ext(0)) * 0.2
        If tolerance1X < (max2Ext(0) - min2Ext(0)) * 0.2 Then tolerance1X = (max2Ext(0) - min2Ext(0)) * 0.2
        tolerance1y = (max1Ext(1) - min1Ext(1)) * 0.2
        If tolerance1y < (max2Ext(1) - min2Ext(1)) * 0.2 Then tolerance1y = (max2Ext(1) - min2Ext(1)) * 0.2

        ' tolerance2 is the allowed gap between touching edges: 0.1 for imperial drawings,
        ' otherwise 2.54, the same 0.1 inch in millimetres.
        If drgSettig.DrawingUnit = Settings.EnumUnitType.kImperial Then tolerance2 = 0.1 Else tolerance2 = 2.54

        ' Vertical stacking is tested first. Take box 1 with X 0..10 and Y 0..5, and box 2 with X
        ' 0.5..10.5 and Y 5.05..9, in imperial units. Both X edges differ by 0.5, which is under
        ' 2, and the gap between max1 Y = 5 and min2 Y = 5.05 is 0.05, under 0.1, so the result is
        ' True. If the X edges align but neither Y gap fits, the horizontal test in the ElseIf is
        ' never tried and False is returned.
        If Math.Abs(min1Ext(0) - min2Ext(0)) < tolerance1X And Math.Abs(max1Ext(0) - max2Ext(0)) < tolerance1X Then
            If Math.Abs(min1Ext(1) - max2Ext(1)) < tolerance2 Then Return True
            If Math.Abs(max1Ext(1) - min2Ext(1)) < tolerance2 Then Return True
        ElseIf Math.Abs(max1Ext(1) - max2Ext(1)) < tolerance1y And Math.Abs(min1Ext(1) - min2Ext(1)) < tolerance1y Then
            If Math.Abs(max1Ext(0) - min2Ext(0)) < tolerance2 Then Return True
            If Math.Abs(min1Ext(0) - max2Ext(0)) < tolerance2 Then Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Copies each linked document and linked geometry into new Cavity.Documents objects carrying
    ''' FileName, FolderPath and Description. Documents go to oCollDoces and geometries to
    ''' oCADFiles; a list that is Nothing adds nothing.
    ''' </summary>
    Private Sub ReadLinkedData(ByVal oLinkedData As HyDrawSystem.LinkedData, ByRef oCollDoces As VB.Collection, ByRef oCADFiles As VB.Collection)
        Dim oDocument As HyDrawSystem.LinkedDocument
        Dim olinkedDoc As VESTManifoldObject.Cavity.Documents

        If Not oLinkedData.LinkedDocuments Is Nothing Then
            For Each oDocument In oLinkedData.LinkedDocuments
                olinkedDoc = New VESTManifoldObject.Cavity.Documents
                olinkedDoc.FileName = oDocument.FileName
                olinkedDoc.FolderPath = oDocument.FolderPath
                olinkedDoc.Description = oDocument.Description
                oCollDoces.Add(olinkedDoc)
            Next
        End If

        If Not oLinkedData.LinkedGeometries Is Nothing Then
            For Each oDocument In oLinkedData.LinkedGeometries
                olinkedDoc = New VESTManifoldObject.Cavity.Documents
                olinkedDoc.FileName = oDocument.FileName
                olinkedDoc.FolderPath = oDocument.FolderPath
                olinkedDoc.Description = oDocument.Description
                oCADFiles.Add(olinkedDoc)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Creates one cavity per entry in hydSysPort and adds it to ObjManifold. Returns True only
    ''' when every port is processed. Cavities added before an AutoCAD runtime exception stay in
    ''' ObjManifold.
    ''' </summary>
    Private Function addPortsCavity() As Boolean
        Dim i As Integer
        Dim acTrans As AcadDb.Transaction = acDoc.TransactionManager.StartTransaction()

        Try
            Dim j As Integer
            Dim symbId As AcadDb.ObjectId
            Dim SymbEnt As AcadDb.Entity
            Dim OrificeFlang As String
            Dim oCavity As VESTManifoldObject.Cavity
            Dim oAccesories As HyDrawSystem.Accessories
            Dim oCavityCADFiles As VB.Collection
            Dim oLinkedData As HyDrawSystem.LinkedData
            Dim oCollDoces As VB.Collection

            For j = 0 To hydSysPort.Count - 1
                oCavity = New VESTManifoldObject.Cavity()
                oCavity.ComponentID = hydSysPort(j).Symbol.ItemID.Value
                oCavity.CavityName = hydSysPort(j).ModelData.Item("CavityName").Value()
                ' The ID is a fresh GUID on every call, so repeated runs give different IDs for
                ' the same port. FootPrintID simply reuses it.
                oCavity.CavityID = Guid.NewGuid().ToString()

                oCavity.FootPrintID = oCavity.CavityID
                oCavity.IsFootPrint = hydSysPort(j).InternalProperties.Item("IsFootPrint").Value()
                Dim PortInfo As Cavity.ValveProperty = New Cavity.ValveProperty()
                ' Each model-data field is read in its own Try. A field whose lookup throws
                ' NullReferenceException is left at its default, and the remaining fields are
                ' still read.
                Try
                    PortInfo.ModelCode = hydSysPort(j).ModelData.Item("PortSize").Value()
                Catch ex As NullReferenceException

                End Try
                Try
                    PortInfo.PartNumber = hydSysPort(j).ModelData.Item("PartNumber").Value()
                Catch ex As NullReferenceException

                End Try
                Try
                    PortInfo.Description = hydSysPort(j).ModelData.Item("Description").Value()
                Catch ex As NullReferenceException
                End Try
                Try
                    PortInfo.Manufacturer = hydSysPort(j).ModelData.Item("PortType").Value()
                Catch ex As NullReferenceException
                End Try
                Try
                    PortInfo.Price = hydSysPort(j).ModelData.Item("Price").Value()
                Catch ex As NullReferenceException

                End Try
                Try
                    PortInfo.MaximumFlowGPM = hydSysPort(j).ModelData.Item("RatedFlow").Value()
                Catch ex As NullReferenceException
                End Try
                Try
                    PortInfo.MaximumPressurePSI = hydSysPort(j).ModelData.Item("RatedPressure").Value()
                Catch ex As NullReferenceException
                End Try
                Try
                    PortInfo.SealKit = hydSysPort(j).ModelData.Item("SealKit").Value()
                Catch ex As NullReferenceException
                End Try
                Try
                    PortInfo.TighteningTorqueSteel = hydSysPort(j).ModelData.Item("InstallationTorqueSteel").Value()
                Catch ex As NullReferenceException
                End Try
                Try
                    PortInfo.TighteningTorqueAluminum = hydSysPort(j).ModelData.Item("InstallationTorqueAluminum").Value()
                Catch ex As NullReferenceException

                End Try
                Try
                    ' Unlike its neighbours, this read swallows every exception type, not only
                    ' NullReferenceException.
                    PortInfo.CoilTorque = hydSysPort(j).ModelData.Item("CoilTorque").Value()
                Catch

                End Try
                Try
                    PortInfo.Label = hydSysPort(j).ModelData.Item("Label").Value()
                Catch ex As NullReferenceException
                End Try
                Try
                    PortInfo.Free1 = hydSysPort(j).ModelData.Item("BaseModel").Value()
                Catch ex As NullReferenceException
                End Try

                OrificeFlang = hydSysPort(j).Symbol.ShapeID
                Try
                    PortInfo.Free15 = OrificeFlang 'schematic's display symbolId
                Catch ex As NullReferenceException

                End Try

                ' ShapeID must be numeric text, because CLng turns it into the entity handle used
                ' to find the symbol. GetObjectId is asked not to create an id when the handle is
                ' absent.
                symbId = acDoc.Database.GetObjectId(False, New AcadDb.Handle(CLng(OrificeFlang)), 0)
                SymbEnt = CType(acTrans.GetObject(symbId, AcadDb.OpenMode.ForRead), AcadDb.Entity)
                Dim ComponentTypeGrpName As String = HyDrawInsertSymb.GetComponentTypeGroup(SymbEnt)

                Try
                    PortInfo.Free2 = ComponentTypeGrpName
                Catch ex As NullReferenceException

                End Try

                oAccesories = HyDrawInsertSymb.ReadAccessory(SymbEnt)
                ' A non-blank orifice disc ID is appended to the component ID with an ampersand.
                ' For example, "X" with disc "Y" becomes "X&Y".
                Dim OrificeDiscID As String = ReadOrificeDisc(acTrans, SymbEnt, oAccesories)
                If OrificeDiscID.Trim <> "" Then
                    oCavity.ComponentID = oCavity.ComponentID & "&" & OrificeDiscID
                End If

                AddAccesories(oAccesories, PortInfo)
                oLinkedData = HyDrawInsertSymb.ReadLinkedData(SymbEnt)
                oCollDoces = New Collection
                oCavityCADFiles = New Collection
                ReadLinkedData(oLinkedData, oCollDoces, oCavityCADFiles)
                PortInfo.LinkedDocs = oCollDoces
                PortInfo.LinkedCADFiles = oCavityCADFiles

                oCavity.ComponentProperties = PortInfo
                oCavity.ComponentProperties = PortInfo
                ' Footprint ports get the fixed type "DH"; all others use SymbolPortBlockName.
                If oCavity.IsFootPrint = False Then
                    oCavity.CavityType = SymbolPortBlockName
                Else
                    oCavity.CavityType = "DH"
                End If

                SetExternalPortNetName(SymbEnt, hydSysPort(j).InternalProperties, oCavity)
                ' Copied after SetExternalPortNetName, so it holds the final CavityType value.
                oCavity.PortApplicationName = oCavity.CavityType

                ObjManifold.AddCavity(oCavity)
                oCavity = Nothing
            Next
            addPortsCavity = True

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' On an AutoCAD runtime exception the loop stops and the function keeps its default
            ' False. Other exception types propagate to the caller, still passing through Finally.
            acTrans.Abort()

        Finally
            ' Objects are only opened for read, so disposing the transaction here ends it on both
            ' the success and failure paths.
            acTrans.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Parses text such as "P:12.5|T:3". Names are compared case-insensitively, so PortName "t"
    ''' returns "3". A missing name or an unparseable value returns "0", because the Double is
    ''' converted to the String result.
    ''' </summary>
    Private Function GetPortFlowFromFlowInfo(PortName As String, PortFlowInfo As String) As String

        Dim RetVal As Double = 0
        Dim strArray() As String
        Dim Arr2() As String
        strArray = PortFlowInfo.Split("|")
        Dim i As Integer
        For i = 0 To strArray.Length - 1
            Arr2 = strArray(i).Split(":")
            If Arr2(0).ToUpperInvariant = PortName.ToUpperInvariant Then
                Double.TryParse(Arr2(1), RetVal)
                Exit For
            End If
        Next

        Return RetVal

    End Function

    ''' <summary>
    ''' PortNames and PortInternalNames are parallel pipe-separated lists, matched by position with
    ''' a case-sensitive comparison. For example, names "A|B" and internal names "P1|P2" return "P2"
    ''' for "B".
    ''' </summary>
    Private Function GetPortInternalName(ByVal IntProps As HyDrawSystem.Properties, ByVal PortName As String) As String
        Dim RetInternalName As String
        Dim InternalNames As String = IntProps.Item("PortInternalNames").Value
        Dim PortNames As String = IntProps.Item("PortNames").Value
        Dim InrArray() As String = InternalNames.Split("|")
        Dim PortNameArray() As String = PortNames.Split("|")
        Dim i As Integer
        For i = 0 To PortNameArray.Length - 1
            If PortName = PortNameArray(i) Then
                RetInternalName = InrArray(i)
                Exit For
            End If
        Next
        ' Returns Nothing when no port name matches.
        Return RetInternalName
    End Function
End Class
