' Reads port names and flows from the PORT sub-blocks of a valve block, and rewrites the manifold
' model so that slip-in cartridge cavities become CV cavities. GetValvePortFlowInfo works inside
' the caller's open transaction, uses no fields of the class, and returns a list of "port:flow"
' entries joined by "|". ProcessForSlipInCartridge first sorts the slip-in symbols of NetLists
' into three dictionaries. It then edits ObjManifold in two passes: pairs that share a display ID
' are merged into one new CV cavity, and lone cartridges have their head cavity turned into a CV
' cavity in place. The second pass relies on the dictionaries built in the first step, and both
' passes change cavity IDs, footprint IDs and component IDs in ObjManifold.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD_CommonFunction.CommonFunction
Imports HyDrawCAD_InsertSymbol.InsertSymbolClass
Imports SelsaRen
Imports HyDrawSystem
Imports VESTManifoldObject
Imports RenneRoNameSpace
Imports HyDrawCAD2021_Utility.UtilityModule

Partial Public Class ManifoldInterface
    ''' <summary>
    ''' Port blocks and tags are matched after upper-casing, so SymbolPortBlockName and
    ''' SymbolPortNameTag only match if they are upper case. Each port block adds one entry in the
    ''' definition's entity order: two ports P and T with flows 10 and 5 give "P:10|T:5". Only
    ''' AutoCAD runtime exceptions are caught. They are written to the active editor, and whatever
    ''' was built before the failure is returned, which is empty if nothing was read.
    ''' </summary>
    Public Function GetValvePortFlowInfo(ByVal acTrans As Transaction, ByVal blkRef As BlockReference, ByVal Comp As Component) As String
        Dim PortString As String = String.Empty
        Dim appName As String = "PortOpParams"
        Try
            ' Only entities directly inside blkRef's own definition are scanned, so PORT symbols
            ' nested deeper are not found.
            Dim btrTable As BlockTableRecord = CType(acTrans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)

            ' Look for PORT symbols
            For Each acObjId As ObjectId In btrTable
                Dim acEnt As DBObject = acTrans.GetObject(acObjId, OpenMode.ForRead)
                If TypeOf acEnt Is BlockReference Then
                    Dim acBlkRef As BlockReference = CType(acEnt, BlockReference)
                    Dim blkName As String = ""
                    ' A dynamic block reference can point to an anonymous definition, so the name
                    ' is read from the dynamic definition in order to match the symbol name.
                    If acBlkRef.IsDynamicBlock Then
                        Dim dynbtr As BlockTableRecord = CType(acTrans.GetObject(acBlkRef.DynamicBlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                        blkName = dynbtr.Name
                    Else
                        blkName = acBlkRef.Name
                    End If
                    If blkName.ToUpperInvariant = SymbolPortBlockName Then
                        Dim colAttributes As New Collection
                        Dim acAttColl As AttributeCollection = acBlkRef.AttributeCollection
                        For Each AttID As ObjectId In acAttColl
                            Dim acAttRef As AttributeReference = CType(acTrans.GetObject(AttID, OpenMode.ForRead), AttributeReference)
                            ' Only the first attribute with the port-name tag is used, and the
                            ' Exit For below stops there, so one port block gives at most one
                            ' entry.
                            If acAttRef.Tag.ToUpperInvariant = SymbolPortNameTag Then
                                Dim portName As String = GetPortInternalName(Comp.InternalProperties, acAttRef.TextString)
                                Dim designFlow As String = String.Empty
                                Dim pResBuffer As ResultBuffer = acAttRef.GetXDataForApplication(appName)
                                If pResBuffer IsNot Nothing Then
                                    ' nX counts every typed value, so a flow is taken only when
                                    ' the first entry in the buffer is an ASCII string; any other
                                    ' first entry leaves designFlow empty.
                                    Dim nX As Integer = 0
                                    For Each pTypedValue As TypedValue In pResBuffer
                                        If pTypedValue.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                            If nX = 0 Then
                                                designFlow = CType(pTypedValue.Value(), String)
                                                Exit For
                                            End If
                                        End If
                                        nX = nX + 1
                                    Next
                                Else
                                    ' With no PortOpParams XData, the component's DesignFlow is
                                    ' used, then its RatedFlow; if neither exists the entry still
                                    ' gets written with an empty flow, e.g. "P:".
                                    If Comp.DesignData.PropertyExists("DesignFlow") Then
                                        designFlow = Comp.DesignData("DesignFlow").Value()
                                    Else
                                        If Comp.ModelData.PropertyExists("RatedFlow") Then
                                            designFlow = Comp.ModelData("RatedFlow").Value()
                                        End If
                                    End If
                                End If

                                If PortString = String.Empty Then
                                    PortString = portName & ":" & designFlow
                                Else
                                    PortString = PortString & "|" & portName & ":" & designFlow
                                End If
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & ex.ToString())
        End Try
        Return PortString
    End Function

    ''' <summary>
    ''' Merges slip-in cartridge footprints in the manifold model into combined "CV" cavities. Any
    ''' exception ends the merge and goes on to the caller, which then does not use the model.
    ''' </summary>
    Private Sub ProcessForSlipInCartridge()
        Try

            ' dictCara and dictCarb are keyed on "K" plus the symbol's DisplayID and hold its
            ' ItemID. Only symbols whose ItemID differs from their DisplayID are stored, and the
            ' first symbol for a key wins. dictComp is keyed on the bare DisplayID.
            Dim dictCara As New Dictionary(Of String, String)
            Dim dictCarb As New Dictionary(Of String, String)
            Dim dictComp As New Dictionary(Of String, String)

            For Each NetList In NetLists
                For Each tmpNetElement As NetElement In NetList
                    'Step1. Search for the slip-in cartridge symbols
                    If tmpNetElement.IsSlipInCartridgeSymbol Then
                        ' Insert-symbol cartridges go to dictCara; every other slip-in symbol goes
                        ' to dictCarb or, failing that, to dictComp.
                        If IsSlipInInsertSymbol(tmpNetElement.ComponentTypeGroup) Then ' if the symbol Type= SlipInCartridgeInsertSmybol(Slip-in Cartridge with Insert Symbols)
                            'if the Cartridge will Show Insert Symbol
                            'Cara
                            If Not dictCara.ContainsKey("K" & tmpNetElement.DisplayID) And Not tmpNetElement.ItemID = tmpNetElement.DisplayID Then
                                dictCara.Add("K" & tmpNetElement.DisplayID, tmpNetElement.ItemID)
                            End If
                        Else
                            'Carb
                            If Not dictCarb.ContainsKey("K" & tmpNetElement.DisplayID) And Not tmpNetElement.ItemID = tmpNetElement.DisplayID Then
                                ' The Else below runs when the key is already in dictCarb or when
                                ' ItemID equals DisplayID. Since it also requires the key to be
                                ' absent from dictCarb, dictComp only receives symbols whose
                                ' ItemID equals their DisplayID.
                                dictCarb.Add("K" & tmpNetElement.DisplayID, tmpNetElement.ItemID)
                            Else
                                'Comp
                                If Not dictComp.ContainsKey(tmpNetElement.DisplayID) And Not dictCarb.ContainsKey("K" & tmpNetElement.DisplayID) Then
                                    dictComp.Add(tmpNetElement.DisplayID, tmpNetElement.ItemID)
                                End If
                            End If
                        End If
                    End If
                Next
            Next
            If dictCara.Count > 0 Then
                For Each kvp As KeyValuePair(Of String, String) In dictCara
                    Dim kID As String = kvp.Value
                    Dim vID As String = String.Empty
                    ' With no dictCarb entries, the partner ID is read from the DisplayID itself:
                    ' key "KA1&V2" gives "V2". A DisplayID without "&" makes Split return a single
                    ' element, so index 1 throws and the whole method ends through the rethrow.
                    If dictCarb.Count = 0 Then
                        vID = kvp.Key.Split("&"c)(1)
                    Else
                        ' A key with no matching dictCarb entry leaves vID empty, and that pair is
                        ' skipped.
                        If dictCarb.ContainsKey(kvp.Key) Then
                            vID = dictCarb(kvp.Key)
                        End If
                    End If
                    If Not vID = "" Then
                        Dim footPrint = Nothing
                        Dim ValveProp0 As New VESTManifoldObject.Cavity.ValveProperty
                        For Id As Integer = 1 To ObjManifold.NumberOfCavities
                            ' The head cavity of a footprint is the one whose CavityID equals its
                            ' FootPrintID; the footprint and component properties are both taken
                            ' from that cavity.
                            If ObjManifold.GetCavity(Id).IsFootPrint And ObjManifold.GetCavity(Id).ComponentID = kID And ObjManifold.GetCavity(Id).CavityID = ObjManifold.GetCavity(Id).FootPrintID Then

                                footPrint = ObjManifold.GetFootPrint(ObjManifold.GetCavity(Id).FootPrintID)
                                ValveProp0 = ObjManifold.GetCavity(Id).ComponentProperties

                                Exit For
                            End If
                        Next
                        If Not IsNothing(footPrint) Then
                            Dim footPrintCVID As String = String.Empty
                            Dim ValveProp As VESTManifoldObject.Cavity.ValveProperty
                            For Id As Integer = 1 To ObjManifold.NumberOfCavities
                                ' Same head-cavity search for the partner component. ValveProp is
                                ' only read later when footPrintCVID is set, and that happens only
                                ' if it was assigned here.
                                If ObjManifold.GetCavity(Id).IsFootPrint And ObjManifold.GetCavity(Id).ComponentID = vID And ObjManifold.GetCavity(Id).CavityID = ObjManifold.GetCavity(Id).FootPrintID Then
                                    footPrintCVID = ObjManifold.GetCavity(Id).FootPrintID
                                    ValveProp = ObjManifold.GetCavity(Id).ComponentProperties
                                    Exit For
                                End If
                            Next
                            If Not footPrintCVID = String.Empty Then
                                Dim comp0 As VESTManifoldObject.Cavity = Nothing
                                ' Footprint items are indexed from 1, and item(1)'s footprintID
                                ' names the head, so comp0 becomes the head cavity of kID's
                                ' footprint. If no item matches, comp0 stays Nothing and the next
                                ' line throws.
                                For Id As Integer = 1 To footPrint.count
                                    If (footPrint.item(Id).cavityID = footPrint.item(1).footprintID) Then
                                        comp0 = footPrint.item(Id)
                                        Exit For
                                    End If
                                Next
                                ' comp0 becomes the head of its own footprint and takes the
                                ' combined component ID, e.g. kID "12" and vID "34" give "12&34".
                                comp0.FootPrintID = comp0.CavityID
                                comp0.ComponentID = kID & "&" & vID
                                comp0.CavityType = "CV"
                                ' Every cavity of kID's footprint, comp0 included, is removed from
                                ' ObjManifold. Each one's port 1 data is folded onto comp0 at the
                                ' port named by its application name: A or 1 to port 1, B or 2 to
                                ' port 2, C or 3 to port 3, D or 4 to port 4, anything else to
                                ' port 1. Letters are compared case-insensitively and digits as
                                ' written, and a later cavity overwrites an earlier one mapped to
                                ' the same port.
                                For i As Integer = 1 To footPrint.count
                                    Dim cav As Cavity = footPrint.item(i)
                                    ObjManifold.RemoveCavityByCavityID(cav.CavityID)
                                    Dim portAppName As String = cav.PortApplicationName
                                    If cav.PortApplicationName.ToUpperInvariant = "A" Or cav.PortApplicationName = "1" Then
                                        comp0.Port1NetName = cav.Port1NetName
                                        comp0.SetPortFlow(1, cav.GetPortFlow(1))
                                        comp0.SetPortConnectionType(1, cav.GetPortConnectionType(1))
                                    ElseIf cav.PortApplicationName.ToUpperInvariant = "B" Or cav.PortApplicationName = "2" Then
                                        comp0.Port2NetName = cav.Port1NetName
                                        comp0.SetPortFlow(2, cav.GetPortFlow(1))
                                        comp0.SetPortConnectionType(2, cav.GetPortConnectionType(1))

                                    ElseIf cav.PortApplicationName.ToUpperInvariant = "C" Or cav.PortApplicationName = "3" Then
                                        comp0.Port3NetName = cav.Port1NetName
                                        comp0.SetPortFlow(3, cav.GetPortFlow(1))
                                        comp0.SetPortConnectionType(3, cav.GetPortConnectionType(1))
                                    ElseIf cav.PortApplicationName.ToUpperInvariant = "D" Or cav.PortApplicationName = "4" Then
                                        comp0.Port4NetName = cav.Port1NetName
                                        comp0.SetPortFlow(4, cav.GetPortFlow(1))
                                        comp0.SetPortConnectionType(4, cav.GetPortConnectionType(1))
                                    Else  ' any other Port Application Name: by default taking Port[1]
                                        comp0.Port1NetName = cav.Port1NetName
                                        comp0.SetPortFlow(1, cav.GetPortFlow(1))
                                        comp0.SetPortConnectionType(1, cav.GetPortConnectionType(1))
                                    End If
                                Next
                                comp0.PortApplicationName = "CV"

                                ' The partner's cavities stay in the model but are re-pointed to
                                ' comp0's footprint and combined ID. This runs before comp0 is
                                ' added back, so only cavities whose FootPrintID is footPrintCVID
                                ' change.
                                For i As Integer = 1 To ObjManifold.NumberOfCavities
                                    If ObjManifold.GetCavity(i).FootPrintID = footPrintCVID Then
                                        ObjManifold.GetCavity(i).ComponentID = kID & "&" & vID
                                        ObjManifold.GetCavity(i).FootPrintID = comp0.FootPrintID
                                    End If
                                Next
                                ' comp0 gets the merge of both components' properties and is then
                                ' re-added, since its own entry was removed in the loop above.
                                comp0.ComponentProperties = MergeProps(ValveProp0, ValveProp)
                                ObjManifold.AddCavity(comp0)

                                ' Two components now form one cavity group, so the pattern count
                                ' drops by one but never below zero.
                                If ObjManifold.NoOfComponentPatterns > 0 Then
                                    ObjManifold.NoOfComponentPatterns = ObjManifold.NoOfComponentPatterns - 1
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            ' Lone cartridges: the head cavity of each dictComp component is turned into a CV
            ' cavity in place instead of being merged with a partner.
            If dictComp.Count > 0 Then
                For Each kvp As KeyValuePair(Of String, String) In dictComp
                    Dim footPrint = Nothing
                    Dim ValveProp0 As New VESTManifoldObject.Cavity.ValveProperty
                    For Id As Integer = 1 To ObjManifold.NumberOfCavities
                        If ObjManifold.GetCavity(Id).IsFootPrint And ObjManifold.GetCavity(Id).ComponentID = kvp.Value And ObjManifold.GetCavity(Id).CavityID = ObjManifold.GetCavity(Id).FootPrintID Then

                            footPrint = ObjManifold.GetFootPrint(ObjManifold.GetCavity(Id).FootPrintID)
                            ValveProp0 = ObjManifold.GetCavity(Id).ComponentProperties

                            Exit For
                        End If
                    Next

                    If Not IsNothing(footPrint) Then
                        Dim comp0 As VESTManifoldObject.Cavity = Nothing
                        For Id As Integer = 1 To footPrint.count
                            If footPrint.item(Id).cavityID = footPrint.item(1).footprintID Then
                                comp0 = footPrint.item(Id)
                                Exit For
                            End If
                        Next
                        ' Comp is set to comp0, so portNetName, portFlow and portType below hold
                        ' the head's port 1 values from before the loop writes to comp0.
                        Dim Comp = New VESTManifoldObject.Cavity
                        Comp = comp0

                        Dim portNetName As String = Comp.Port1NetName
                        Dim portFlow As String = Comp.GetPortFlow(1)
                        Dim portType As String = Comp.GetPortConnectionType(1)

                        Dim compID As String
                        'Set the Comp#PortAppName to CV and copy properties and connection to Cara
                        For i As Integer = 1 To footPrint.count
                            Dim cav As Cavity = footPrint.item(i)

                            If cav.PortApplicationName.ToUpperInvariant = "A" Or cav.PortApplicationName = "1" Then
                                comp0.Port1NetName = cav.Port1NetName
                                comp0.SetPortFlow(1, cav.GetPortFlow(1))
                                comp0.SetPortConnectionType(1, cav.GetPortConnectionType(1))
                                ' A PILOT type sets only the pilot flag and a DRAIN type only the
                                ' drain flag; any other type clears both.
                                If cav.GetPortConnectionType(1).ToString.ToUpperInvariant = "PILOT" Then
                                    comp0.SetIsPilotPort(1, True)
                                ElseIf cav.GetPortConnectionType(1).ToString.ToUpperInvariant = "DRAIN" Then
                                    comp0.SetIsDrainPort(1, True)
                                Else
                                    comp0.SetIsPilotPort(1, False)
                                    comp0.SetIsDrainPort(1, False)
                                End If

                                'Set the Cara#PortAppName to CV and copy properties and connection to Comp 

                                cav.PortApplicationName = Comp.PortApplicationName
                                ' The A/1 cavity receives the head's saved port 1 data and Comp's
                                ' application name, so port 1 data is exchanged between the head
                                ' and this cavity.
                                cav.Port1NetName = portNetName
                                cav.SetPortFlow(1, portFlow)
                                cav.SetPortConnectionType(1, portType)
                                If portType.ToString.ToUpperInvariant = "PILOT" Then
                                    cav.SetIsPilotPort(1, True)
                                ElseIf portType.ToString.ToUpperInvariant = "DRAIN" Then
                                    cav.SetIsDrainPort(1, True)
                                Else
                                    cav.SetIsPilotPort(1, False)
                                    cav.SetIsDrainPort(1, False)
                                End If
                                ' This only rebinds the loop variable; compID then holds Comp's
                                ' ComponentID for use in the B/2 branch.
                                cav = Comp
                                compID = cav.ComponentID
                                'Remove the CV cavity and change all cav.FootPrintId to Comp.FPID
                            ElseIf cav.PortApplicationName.ToUpperInvariant = "B" Or cav.PortApplicationName = "2" Then
                                comp0.Port2NetName = cav.Port1NetName
                                comp0.SetPortFlow(2, cav.GetPortFlow(1))
                                comp0.SetPortConnectionType(2, cav.GetPortConnectionType(1))
                                ' When the B/2 cavity is the head itself and compID is not blank,
                                ' the cavity found by compID takes over the head's CavityID. The
                                ' B/2 cavity is then removed from ObjManifold in every case.
                                If cav.CavityID = Comp.FootPrintID Then
                                    If Not String.IsNullOrWhiteSpace(compID) Then
                                        ObjManifold.GetCavityByComponentID(compID).CavityID = Comp.FootPrintID
                                    End If
                                End If
                                ObjManifold.RemoveCavityByCavityID(cav.CavityID)
                            End If
                        Next
                        ' Unlike the pair pass, comp0 keeps only its own component properties
                        ' here. It becomes a CV cavity heading its own footprint, and no AddCavity
                        ' call follows.
                        comp0.ComponentProperties = ValveProp0
                        comp0.PortApplicationName = "CV"
                        comp0.CavityType = "CV"
                        comp0.FootPrintID = comp0.CavityID
                    End If

                Next
            End If
        Catch
            ' A bare Throw keeps the original stack trace.
            Throw
        End Try
    End Sub
End Class
