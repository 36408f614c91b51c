' Highlights and restores the connector polylines of hydraulic nets in the active AutoCAD drawing,
' and fills the cavity and net panels of the browser control. Highlighting thickens each
' connector's lineweight and stores the original in LineWeightDict, and the two unhighlight
' routines later read it back. The connector type of a net comes from XML kept in an Xrecord in
' each polyline's extension dictionary, read through the GetXRecordData overloads. A cavity's face
' preference is an integer of Faces bits that GetNewFaceName decodes, through IsPreferedFace, into
' a comma-separated list, which CheckedListboxItem then uses to tick the face list box. Several
' routines use the shared acDoc field without refreshing it, so one of the highlight routines must
' already have set it.
Imports Autodesk.AutoCad.DatabaseServices
Imports Autodesk.AutoCad.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCad.Colors
Imports VESTManifoldObject.Cavity
Imports System
Imports VESTManifoldObject
Imports HyDrawCAD_DataInterface.HyDrawGenData
Imports HyDrawCAD2021_Utility
Imports System.Math
Imports System.Xml
Imports System.Text
Imports Autodesk.AutoCad.Internal
Imports Autodesk.AutoCad.EditorInput
Imports HyDrawCAD_Exception.ExceptionManager
Imports RenneRo
Imports SelsaRen
Imports VESTManifoldObject.Manifold
Imports HyDrawCAD_CommonFunction.Utility

Partial Public Class CavityBrowser
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' to set the face(s) for which the net is applicable.  0 for all faces.
    ''' </summary>
    Private Enum Faces
        ''' <summary>
        ''' The members are single bits that combine into one preference index, for example Top +
        ''' Bottom + Back = 1 + 4 + 32 = 37; 63 sets all six bits and, like 0, is shown as All.
        ''' </summary>
        [All] = 0
        ''' <summary>
        ''' 32
        ''' </summary>
        [Back] = 1 << 5
        ''' <summary>
        ''' 16
        ''' </summary>
        [Right] = 1 << 4
        ''' <summary>
        ''' 8
        ''' </summary>
        [Left] = 1 << 3
        ''' <summary>
        ''' 4
        ''' </summary>
        [Bottom] = 1 << 2
        ''' <summary>
        ''' 2
        ''' </summary>
        [Front] = 1 << 1
        ''' <summary>
        ''' 1
        ''' </summary>
        [Top] = 1 << 0
    End Enum

    ''' <summary>
    ''' Highlights every connector element of each net list whose name matches exactly, and draws it
    ''' with lineweight 0.30 until one of the unhighlight routines restores it.
    ''' </summary>
    Private Sub HighLightNet(ByVal StrNetName As String)

        ' acDoc is refreshed here and later read by PopulateConnectionType and GetXRecordData,
        ' which do not fetch it themselves.
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        If Not acDoc Is Nothing Then
            If acDoc.Database Is Nothing Then Exit Sub

            Dim Trans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            ' The lock is taken before any entity is upgraded to write, because changing
            ' lineweight needs write access to the document.
            Dim oDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

            Try
                For Each oSingleNetList As NetList In NetLists
                    If oSingleNetList.NetName = StrNetName Then


                        For Each oSingleNetElement As NetElement In oSingleNetList
                            If oSingleNetElement.IsConnectorElement Then

                                Dim oEntity As Entity = CType(Trans.GetObject(oSingleNetElement.ObjectID, OpenMode.ForRead), Entity)
                                oEntity.UpgradeOpen()
                                oEntity.Highlight()

                                ' Only the first lineweight seen for an ObjectId is saved, so
                                ' highlighting the same net twice does not replace the original
                                ' weight with 0.30.
                                If Not LineWeightDict.ContainsKey(oSingleNetElement.ObjectID) Then LineWeightDict.Add(oSingleNetElement.ObjectID, oEntity.LineWeight)
                                oEntity.LineWeight = LineWeight.LineWeight030

                                oEntity.DowngradeOpen()
                                oEntity.Dispose()
                            End If
                        Next
                    End If
                Next

                Trans.Commit()
            Catch ex As Exception
                ' Any failure rolls back every lineweight change made so far in this call.
                Trans.Abort()
            Finally
                oDocLock.Dispose()
                Trans.dispose()
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Restores every connector of every net, not only the highlighted one, using an open/close
    ''' transaction; otherwise it matches UnHighLightAllNet.
    ''' </summary>
    Public Sub UnHighLightAllNetForPalletClose()

        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        If acDoc IsNot Nothing Then

            Dim oEditor As Editor

            If acDoc.Database Is Nothing Then Exit Sub

            Dim Trans As OpenCloseTransaction = acDoc.Database.TransactionManager.StartOpenCloseTransaction()
            Dim oDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

            Try


                For Each oSingleNetList As NetList In NetLists


                    For Each oSingleNetElement As NetElement In oSingleNetList
                        If oSingleNetElement.IsConnectorElement Then

                            Dim oEntity As Entity = CType(Trans.GetObject(oSingleNetElement.ObjectID, OpenMode.ForRead), Entity)
                            oEntity.UpgradeOpen()
                            oEntity.Unhighlight()
                            ' Connectors never highlighted have no saved entry and keep their
                            ' current lineweight; saved entries stay in LineWeightDict after
                            ' restoring.
                            If LineWeightDict.ContainsKey(oSingleNetElement.ObjectID) Then oEntity.LineWeight = LineWeightDict.Item(oSingleNetElement.ObjectID)

                            oEntity.DowngradeOpen()
                            oEntity.Dispose()
                        End If
                    Next

                Next
                oEditor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
                ' The screen is redrawn before the commit so the removed highlight is shown at
                ' once.
                oEditor.UpdateScreen()
                Trans.Commit()
            Catch
                Trans.Abort()
            Finally
                oDocLock.Dispose()
                Trans.dispose()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same restore pass as UnHighLightAllNetForPalletClose, but with a regular transaction.
    ''' </summary>
    Public Sub UnHighLightAllNet()

        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        If acDoc IsNot Nothing Then

            Dim oEditor As Editor

            If acDoc.Database Is Nothing Then Exit Sub

            Dim Trans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Dim oDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

            Try

                For Each oSingleNetList As NetList In NetLists


                    For Each oSingleNetElement As NetElement In oSingleNetList
                        If oSingleNetElement.IsConnectorElement Then

                            Dim oEntity As Entity = CType(Trans.GetObject(oSingleNetElement.ObjectID, OpenMode.ForRead), Entity)
                            oEntity.UpgradeOpen()
                            oEntity.Unhighlight()
                            If LineWeightDict.ContainsKey(oSingleNetElement.ObjectID) Then oEntity.LineWeight = LineWeightDict.Item(oSingleNetElement.ObjectID)

                            oEntity.DowngradeOpen()
                            oEntity.Dispose()
                        End If
                    Next

                Next

                oEditor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
                oEditor.UpdateScreen()
                Trans.Commit()
            Catch ex As Exception
                Trans.Abort()
            Finally
                oDocLock.Dispose()
                Trans.dispose()
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Shows one connector type for the named net, or "Varies" when its connectors disagree, in
    ''' CmbNetInfoType.
    ''' </summary>
    Private Sub PopulateConnectionType(ByVal NetName As String)
        Dim StrConnectionType As String = String.Empty
        Dim oTempString As String
        Dim oTrans As Transaction = acDoc.TransactionManager.StartTransaction
        Try
            For Each oSingleNetLoop As NetList In NetLists

                If oSingleNetLoop.NetName = NetName Then
                    For Each oNetElement As NetElement In oSingleNetLoop
                        If oNetElement.IsConnectorElement Then
                            ' GetConnTypeFromConnection returns Nothing when the XML is missing or
                            ' has no ConnectorType, so that case is treated as an empty string.
                            oTempString = If(GetConnTypeFromConnection(oTrans, oNetElement.ObjectID), String.Empty)
                            ' The first non-empty type becomes the baseline. For types "Pipe",
                            ' "PIPE", "Hose": "Pipe" is set, "PIPE" matches case-insensitively,
                            ' and "Hose" differs, which gives "Varies".
                            If StrConnectionType.Trim = "" Then
                                StrConnectionType = oTempString
                            End If
                            ' Once a baseline exists, an empty type also counts as different and
                            ' yields "Varies".
                            If Not oTempString.ToUpperInvariant = StrConnectionType.ToUpperInvariant Then
                                StrConnectionType = "Varies"
                                ' Only the scan of this net's elements stops; the outer loop keeps
                                ' checking other net lists.
                                Exit For
                            Else
                                StrConnectionType = oTempString
                            End If
                        End If

                    Next
                End If
            Next
            ' The combo text is set inside the Try, so an exception leaves its previous text in
            ' place.
            Me.CmbNetInfoType.Text = StrConnectionType
            oTrans.Commit()
        Catch ex As Exception
            oTrans.Abort()
        Finally
            oTrans.dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the connector type from the XML text stored in the polyline's Xrecord; the object must
    ''' be a Polyline or the cast throws.
    ''' </summary>
    Private Function GetConnTypeFromConnection(ByVal oTrans As Transaction, ByVal ObjID As ObjectId) As String

        Dim oPolyline As Polyline = CType(oTrans.GetObject(ObjID, OpenMode.ForRead), Polyline)

        ' The one-argument overload opens its own transaction, nested inside the caller's oTrans.
        Dim StrNet As String = GetStrFromBuffer(Me.GetXRecordData(oPolyline))

        Dim xd As New XmlDocument()

        Try
            xd.LoadXml(StrNet)
        Catch ex As Exception
            ' Unparseable or missing XML makes the function return Nothing.
            Exit Function
        End Try

        ' Searches the first node's children for an InternalProperties element, whose child nodes
        ' each have InternalName and Value attributes; the Value of the ConnectorType node is
        ' returned, and if none matches the result is Nothing.
        If xd.ChildNodes.Item(0).ChildNodes.Count > 0 Then
            For i = 0 To xd.ChildNodes.Item(0).ChildNodes.Count - 1
                If xd.ChildNodes.Item(0).ChildNodes(i).Name = "InternalProperties" Then
                    For Each oXmlNode As XmlNode In xd.ChildNodes.Item(0).ChildNodes(i).ChildNodes
                        If oXmlNode.Attributes.GetNamedItem("InternalName").InnerText = "ConnectorType" Then
                            Return oXmlNode.Attributes.GetNamedItem("Value").InnerText
                        End If
                    Next
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' to read out the associated resultbuffer of a specific entity.
    ''' </summary>
    Friend Function GetXRecordData(ByVal oEntity As Polyline) As ResultBuffer

        ' Convenience overload that runs the two-argument lookup in its own transaction and
        ' returns Nothing if that transaction fails.
        Dim oTrans As Transaction = acDoc.TransactionManager.StartTransaction()
        Dim oResultBuffer As ResultBuffer = Nothing

        Try

            oResultBuffer = GetXRecordData(oTrans, oEntity)

            oTrans.Commit()

        Catch ex As System.Exception

            oTrans.Abort()

        Finally

            oTrans.Dispose()

        End Try

        Return oResultBuffer

    End Function

    ''' <summary>
    ''' to read out the eResbuf associated with the specified entity within the specified transaction.
    ''' </summary>
    Friend Function GetXRecordData(ByVal Trans As Transaction, ByVal oEntity As Entity) As ResultBuffer

        Dim oXrecord As Xrecord
        Dim oResBuf As ResultBuffer

        Try
            ' The Xrecord is stored under this fixed key in the entity's extension dictionary.
            Dim ObjectDescription As String = "VESTHyDraw"

            ' An entity without an extension dictionary has no stored data, so Nothing is returned
            ' instead of an exception.
            If oEntity.ExtensionDictionary.IsNull Then
                GetXRecordData = Nothing
            Else
                Dim oExtensionDictionary As DBDictionary = CType(Trans.GetObject(oEntity.ExtensionDictionary, OpenMode.ForRead), DBDictionary)

                Dim oLytDictObjId As ObjectId

                Try


                    ' GetAt throws when the key is absent, and the inner Catch turns that into
                    ' Nothing.
                    oLytDictObjId = oExtensionDictionary.GetAt(ObjectDescription)


                    oXrecord = Trans.GetObject(oLytDictObjId, OpenMode.ForRead)
                    oResBuf = oXrecord.Data
                    GetXRecordData = oResBuf


                Catch
                    GetXRecordData = Nothing
                End Try

            End If

        Catch
            GetXRecordData = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Tests whether FaceName's bit is set in FPIndex by removing bits from highest to lowest. For
    ''' 37: odd, so Top is set and 36 remains; 36 &gt;= 32 sets Back, leaving 4; 16 and 8 are not
    ''' set; 4 sets Bottom, leaving 0; Front is not set. The chain assumes FPIndex is between 0 and
    ''' 63.
    ''' </summary>
    Private Function IsPreferedFace(ByVal FPIndex As Integer, ByVal FaceName As String) As Boolean

        Dim Remainder As Integer
        ' An odd index means the Top bit (1) is set; removing it leaves only the even bits for the
        ' checks below.
        Remainder = FPIndex Mod 2

        If Remainder = 0 Then
            ' Face names are compared case-insensitively with the resource strings, so FaceName
            ' must be a resource name such as the ones GetNewFaceName passes.
            If FaceName.ToUpperInvariant = resManager.GetString("Top").ToUpperInvariant Then
                IsPreferedFace = False
                Exit Function
            End If
        Else
            FPIndex = FPIndex - 1
            If FaceName.ToUpperInvariant = resManager.GetString("Top").ToUpperInvariant Then
                IsPreferedFace = True
                Exit Function
            End If
        End If

        If (FPIndex - 32) >= 0 Then

            If FaceName.ToUpperInvariant = resManager.GetString("BackMDTools").ToUpperInvariant Then
                IsPreferedFace = True
                Exit Function
            End If
            ' The bit is removed only when FaceName was not Back, so the lower bits can still be
            ' tested for other faces.
            FPIndex -= 32
        Else
            If FaceName.ToUpperInvariant = resManager.GetString("BackMDTools").ToUpperInvariant Then
                IsPreferedFace = FALSE
                Exit Function
            End If
        End If

        If (FPIndex - 16) >= 0 Then
            If FaceName.ToUpperInvariant = resManager.GetString("RightMDTools").ToUpperInvariant Then
                IsPreferedFace = True
                Exit Function
            End If
            FPIndex -= 16
        Else
            If FaceName.ToUpperInvariant = resManager.GetString("RightMDTools").ToUpperInvariant Then
                IsPreferedFace = FALSE
                Exit Function
            End If
        End If

        If (FPIndex - 8) >= 0 Then
            If FaceName.ToUpperInvariant = resManager.GetString("LeftMDTools").ToUpperInvariant Then
                IsPreferedFace = True
                Exit Function
            End If
            FPIndex -= 8
        Else
            If FaceName.ToUpperInvariant = resManager.GetString("LeftMDTools").ToUpperInvariant Then
                IsPreferedFace = FALSE
                Exit Function
            End If
        End If

        If (FPIndex - 4) >= 0 Then
            If FaceName.ToUpperInvariant = resManager.GetString("Bottom").ToUpperInvariant Then
                IsPreferedFace = True
                Exit Function
            End If
            FPIndex -= 4
        Else
            If FaceName.ToUpperInvariant = resManager.GetString("Bottom").ToUpperInvariant Then
                IsPreferedFace = FALSE
                Exit Function
            End If
        End If

        ' A FaceName that matches none of the six resource names falls through, and the function
        ' returns its default, False.
        If (FPIndex - 2) >= 0 Then
            If FaceName.ToUpperInvariant = resManager.GetString("Front").ToUpperInvariant Then
                IsPreferedFace = True
                Exit Function
            Else
                FPIndex -= 2
            End If
        Else
            If FaceName.ToUpperInvariant = resManager.GetString("Front").ToUpperInvariant Then
                IsPreferedFace = FALSE
                Exit Function
            Else

            End If
        End If

    End Function

    ''' <summary>
    ''' Turns a face-preference index into a comma-separated list of face names in the fixed order
    ''' Top, Bottom, Front, Back, Left, Right; for example 37 gives Top,Bottom,Back.
    ''' </summary>
    Private Function GetNewFaceName(ByVal Index As Integer) As String
        Dim Reminder As Integer
        Reminder = Index Mod 2

        ' Both 0 and 63 (all six bits) are shown as the single name All.
        If Index = 63 Or Index = 0 Then
            Return resManager.GetString("All")
        Else
            Dim FaceName As String = String.Empty

            If IsPreferedFace(Index, resManager.GetString("Top")) Then FaceName &= resManager.GetString("Top")
            If IsPreferedFace(Index, resManager.GetString("Bottom")) Then
                ' A comma is added only before the second and later names, so the list never
                ' starts with one.
                If FaceName.Trim = "" Then
                    FaceName &= resManager.GetString("Bottom")
                Else
                    FaceName &= "," & resManager.GetString("Bottom")
                End If
            End If

            If IsPreferedFace(Index, resManager.GetString("Front")) Then
                If FaceName.Trim = "" Then
                    FaceName &= resManager.GetString("Front")
                Else
                    FaceName &= "," & resManager.GetString("Front")

                End If

            End If

            If IsPreferedFace(Index, resManager.GetString("BackMDTools")) Then
                If FaceName.Trim = "" Then
                    FaceName &= resManager.GetString("BackMDTools")
                Else
                    FaceName &= "," & resManager.GetString("BackMDTools")
                End If
            End If

            If IsPreferedFace(Index, resManager.GetString("LeftMDTools")) Then
                If FaceName.Trim = "" Then
                    FaceName &= resManager.GetString("LeftMDTools")
                Else
                    FaceName &= "," & resManager.GetString("LeftMDTools")
                End If
            End If

            If IsPreferedFace(Index, resManager.GetString("RightMDTools")) Then
                If FaceName.Trim = "" Then
                    FaceName &= resManager.GetString("RightMDTools")
                Else
                    FaceName &= "," & resManager.GetString("RightMDTools")
                End If
            End If

            Return FaceName
        End If
    End Function

    ''' <summary>
    ''' Maps a single-bit value to its face name; 0, combined bits and unknown values all fall back
    ''' to Top.
    ''' </summary>
    Private Function GetFaceName(ByVal Index As Integer) As String

        Select Case Index

            Case Faces.Top
                Return resManager.GetString("Top")
            Case Faces.Bottom
                Return resManager.GetString("Bottom")
            Case Faces.Front
                Return resManager.GetString("Front")
            Case Faces.Back
                Return resManager.GetString("BackMDTools")
            Case Faces.Left
                Return resManager.GetString("LeftMDTools")
            Case Faces.Right
                Return resManager.GetString("RightMDTools")
            Case Else
                Return resManager.GetString("Top")
        End Select

    End Function

    ''' <summary>
    ''' Ticks the list-box item for each name in a comma-separated list such as GetNewFaceName
    ''' returns, matching case-insensitively and stopping at the first match per name; names with no
    ''' item are ignored.
    ''' </summary>
    Private Sub CheckedListboxItem(ByVal strFace As String)

        Dim faces As String = strFace
        Dim splitfaces() As String
        ' Spaces are kept, so "Top, Bottom" would not match a "Bottom" item; GetNewFaceName joins
        ' names without spaces.
        splitfaces = faces.Split(",")
        Dim i, j As Integer

        If splitfaces.Length > 0 Then
            For i = 0 To splitfaces.Length - 1
                For j = 0 To Me.oFaceListBox.Items.Count - 1
                    If splitfaces(i).ToUpperInvariant = Me.oFaceListBox.Items(j).ToString.ToUpperInvariant Then
                        oFaceListBox.SetItemChecked(j, True)
                        Exit For
                    End If
                Next

            Next
        End If
    End Sub

    ''' <summary>
    ''' Clears every check so that CheckedListboxItem starts from an empty selection.
    ''' </summary>
    Private Sub UnCheckedListboxItem()
        For i = 0 To Me.oFaceListBox.Items.Count - 1
            oFaceListBox.SetItemChecked(i, False)
        Next
    End Sub

    ''' <summary>
    ''' this sub is to populate the cavitycomponent information into the cavity info groupbox.
    ''' </summary>
    ''' <param name="oCavity">the Cavity class.</param>
    Private Sub PopulateCavityInfo(ByVal oCavity As Cavity, ByVal tmpNode As String)

        ' A Nothing cavity leaves the grids and face controls unchanged.
        If Not oCavity Is Nothing Then
            Dim index As Integer

            ' The info grid always holds exactly one row for the current cavity.
            Me.DGVCavityInfo.Rows.Clear()

            PreferaedFace.Tag = tmpNode

            index = Me.DGVCavityInfo.Rows.Add

            'Cavity Name
            Me.DGVCavityInfo.Rows(index).Cells(0).Value = oCavity.CavityName

            'Stamping type.
            Me.DGVCavityInfo.Rows(index).Cells(1).Value = GetAttachedStampingAsTextHI(oCavity)
            ' A copy of the initial stamping text is kept in the cell's Tag alongside the
            ' displayed value.
            Me.DGVCavityInfo.Rows(index).Cells(1).Tag = Me.DGVCavityInfo.Rows(index).Cells(1).Value

            Dim Prefarece As Integer
            Dim Facename As String
            ' The stored preference bitmask is decoded into display names, for example 5 = Top +
            ' Bottom gives "Top,Bottom".
            Prefarece = GetFacePreferancefromQM(oCavity)
            Facename = GetNewFaceName(Prefarece)

            ' The face combo is reduced to one item so the grid's face cell can hold that exact
            ' combo entry.
            Me.PreferaedFace.Items.Clear()

            Me.PreferaedFace.Items.Add(Facename)

            Me.DGVCavityInfo.Rows(index).Cells(2).Value = Me.PreferaedFace.Items(0)

            UnCheckedListboxItem()
            ' The list box is ticked to match the decoded preference but stays hidden here.
            Me.oFaceListBox.Visible = False

            Me.CheckedListboxItem(Facename)

            Dim cadPath As New Collection
            Dim cadDescription As New Collection
            Dim ArrCADFiles(1) As Object

            ' Each linked CAD document adds one row of file name and description; this method does
            ' not clear DGVCADFiles first.
            With oCavity.ComponentProperties
                If Not .LinkedCADFiles Is Nothing Then
                    For Each oCAD As VESTManifoldObject.Cavity.Documents In oCavity.ComponentProperties.LinkedCADFiles
                        ArrCADFiles(0) = oCAD.FileName
                        ArrCADFiles(1) = oCAD.Description
                        Me.DGVCADFiles.Rows.Add(ArrCADFiles)
                    Next
                End If
            End With
        End If

    End Sub

    ''' <summary>
    ''' 'this sub is to populate the nets information into the net info groupbox.
    ''' </summary>
    ''' <param name="SelectedNetName">the net name that is selected from the nettree.</param>
    Private Sub PopulateNetInfoFromHS(ByVal SelectedNetName As String)
        Dim Type As String = "Pressure"
        Dim CurrentNet As New VESTManifoldObject.Net
        Dim oSettings As Settings
        Dim oHyDrawGenDataInterface As HyDrawCAD_DataInterface.HyDrawGenData
        Dim oNumberOfNets As Integer = objManifoldHI.NumberOfNets

        ' GetNet is called with indexes from 1 to NumberOfNets.
        For i = 1 To oNumberOfNets
            ' Each index has its own Try, so an exception for one net skips it and the search
            ' moves on to the next.
            Try
                If objManifoldHI.GetNet(i).NetName.ToUpperInvariant = SelectedNetName.ToUpperInvariant Then
                    'Set the net group box label according to the net selected
                    Me.GroupCavInfoHI.Enabled = True
                    Me.GroupCavInfoHI.Text = SelectedNetName
                    GroupCavInfoHI.Refresh()

                    CurrentNet = objManifoldHI.GetNet(i)
                    CmbNetInfoFlow.Text = CurrentNet.Flow

                    ' The type box always shows "Pressure" in proper case, whatever the net holds.
                    CmbNetInfoType.Text = StrConv(Type, VbStrConv.ProperCase)

                    Dim CurrentUnit As String = "psi"

                    TxtNetInfoMaxPressure.Text = CurrentNet.Pressure
                    Dim oHyDrawUnits As New HyDrawUnits(Me.acDoc, False)
                    oSettings = CUtility.ReadData(acDoc)
                    Dim PrimaryUnit As String
                    ' The unit label follows the drawing's unit setting: the primary imperial
                    ' pressure unit for imperial drawings and the primary metric unit otherwise.
                    If oSettings.DrawingUnit = Settings.EnumUnitType.kImperial Then
                        PrimaryUnit = oHyDrawUnits.Categories.UnitByInternalName("Pressure").PrimaryUnitImperial
                    Else
                        PrimaryUnit = oHyDrawUnits.Categories.UnitByInternalName("Pressure").PrimaryUnitMetric
                    End If
                    oHyDrawGenDataInterface = New HyDrawCAD_DataInterface.HyDrawGenData
                    Me.lblHWNetPressureUnit.Text = oHyDrawGenDataInterface.GetUnitDisplayName(PrimaryUnit)
                    oHyDrawGenDataInterface.Dispose()
                    oHyDrawGenDataInterface = Nothing
                    Exit For
                End If
            Catch ex As Exception
            End Try
        Next
        CurrentNet = Nothing
    End Sub

    ''' <summary>
    ''' Returns the text before the unit with semicolons removed; for "3000psi" and "psi" the result
    ''' is "3000".
    ''' </summary>
    Private Function SplitPreesurevalueAndUnit(ByVal Pressure As String, ByVal CurrentUnit As String)
        Dim SplitValues() As Object
        SplitValues = Pressure.Split(CurrentUnit)
        Return CStr(SplitValues(0)).Replace(";", "")
    End Function

End Class
