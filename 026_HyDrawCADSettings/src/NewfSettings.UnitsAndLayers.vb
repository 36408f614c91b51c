' Reacts to the unit radio buttons on the settings form and prepares layer and linetype data from
' the active drawing. When imperial or metric is chosen, the matching handler relabels the unit
' captions, loads the unit-specific values kept on CommonFunc.oConfig, resets numeric limits,
' rebuilds the line-weight list and asks ConnectionAppCtl1 to convert its connection lines. Both
' handlers return at once while isInitialise is false. Other helpers use AutoCAD transactions to
' create the ISO_LIN_* layers once, load a linetype from a .lin file and fill the envelope layer
' and linetype combo boxes. The remaining members copy stored proxy settings into the internet tab
' and check that three text sizes are positive.
Imports HyDrawCAD2021_Utility
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports HyDrawCAD2021_Utility.Settings
Imports System.IO
Partial Public Class NewfSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on the UnitsCtl1 event but acts only when RadImperial is checked. UnitMetricChanged
    ''' follows the same steps in the same order with mm captions and the MM config values.
    ''' </summary>
    Public Sub UnitImperialChanged() Handles UnitsCtl1.UnitImperialChanged
        If Not isInitialise Then Return
        If UnitsCtl1.RadImperial.Checked = True Then
            Me.ConnectionDocCtl1.IsImperial = True
            ' IsImperial is set first, so SetDistanceBetweenLines runs after the control already
            ' holds the new unit.
            Me.ConnectionDocCtl1.SetDistanceBetweenLines()
            ConnectionAppCtl1.ImperialUnit = True
            ListsCtl1.IsMetricUnitType = False
            GaugePortCtl1.LblUnitDstFrmPort.Text = "inch"
            GaugePortCtl1.LblUnitConnDst.Text = "inch"
            MiscDocClt1.LblUnitCaption1.Text = "inch"
            MiscDocClt1.LblUnitCaption2.Text = "inch"
            MiscDocClt1.LblUnitCaption4.Text = "inch"
            MiscDocClt1.LblEnvelopeUnit.Text = "inch"
            Me.ConnectionDocCtl1.Lbldotsizeunit.Text = "inch"
            Me.ConnectionDocCtl1.Lbljumperunit.Text = "inch"
            Me.ConnectionDocCtl1.LblUnitDistanceBwLine.Text = "inch"
            Me.ConnectionDocCtl1.LblMinLengthUnit.Text = "inch"
            ' The advanced unit display is refreshed only while its checkbox is on. Otherwise it
            ' is left unchanged.
            If UnitsCtl1.ChkAdvancedUnit.Checked = True Then
                UnitsCtl1.DisplayUnits()
            End If
            ' Both velocity labels end up with the same text, because the second copies the first.
            Me.ConnectionDocCtl1.lblVelocityUnit1.Text = CUtility.GetVelocityUnit(EnumUnitType.kImperial)
            Me.ConnectionDocCtl1.lblVelocityUnit2.Text = Me.ConnectionDocCtl1.lblVelocityUnit1.Text
            ' A NumericUpDown rejects a Value outside Minimum..Maximum. The cap of 2 is therefore
            ' set before the stored inch sizes are assigned, and each stored size must be at most
            ' 2 or the assignment throws.
            MiscDocClt1.NumericItemID.Maximum = 2
            MiscDocClt1.NumericDisplayProp.Maximum = 2
            MiscDocClt1.NumericSolTextProp.Maximum = 2
            MiscDocClt1.NumericItemID.Value = CDec(CommonFunc.oConfig.ItemNoTextSizeIN)
            MiscDocClt1.NumericDisplayProp.Value = CDec(CommonFunc.oConfig.DisplayTextSizeIN)
            MiscDocClt1.NumericSolTextProp.Value = CDec(CommonFunc.oConfig.SolenoidTextSizeIN)
            GaugePortCtl1.TxtDstfrmPort.Text = CommonFunc.oConfig.PortDistanceIN
            GaugePortCtl1.TxtConnDist.Text = CommonFunc.oConfig.ConnectionDistanceIN
            Me.ConnectionDocCtl1.TxtDotSize.Text = CommonFunc.oConfig.ConnectorSizeIN
            Me.ConnectionDocCtl1.TxtJumperSize.Text = CommonFunc.oConfig.JumperRadiusIN
            Me.ConnectionDocCtl1.TxtMinLength.Text = CommonFunc.oConfig.ConnectionLengthDispTextIN
            ' The stored distance is clamped into the spinner's range before assignment. For
            ' example, with bounds 1 and 10 and a stored 12, Math.Min gives 10 and Math.Max keeps
            ' 10. A stored 0.5 becomes 1.
            Me.ConnectionDocCtl1.Distancebwlines.Value = Math.Max(Me.ConnectionDocCtl1.Distancebwlines.Minimum, Math.Min(Me.ConnectionDocCtl1.Distancebwlines.Maximum, CDec(CommonFunc.oConfig.DistanceBwLinesIN)))

            ' The list spinners keep their current Maximum in this branch. If a value is
            ' unreadable or out of range, the exception is swallowed and every later assignment in
            ' the block is skipped, so those spinners keep their previous values.
            Try
                ListsCtl1.PartListTextSize.Value = CDec(ListsCtl1.GetTextSize("PARTLIST", "INCH"))
                ListsCtl1.PortListTextSize.Value = CDec(ListsCtl1.GetTextSize("PORTLIST", "INCH"))
                ListsCtl1.HoseAssemblyListTextSize.Value = CDec(ListsCtl1.GetTextSize("HOSEASSEMBLYLIST", "INCH"))
                ListsCtl1.NetListTextSize.Value = CDec(ListsCtl1.GetTextSize("NETLIST", "INCH"))
                ListsCtl1.ActuationListTextSize.Value = CDec(ListsCtl1.GetTextSize("ACTUATIONLIST", "INCH"))
                ListsCtl1.DesignNoteTextSize.Value = CDec(ListsCtl1.GetTextSize("DESIGNLIST", "INCH"))
                ListsCtl1.Pipe_TubeTextSize.Value = CDec(ListsCtl1.GetTextSize("PIPEANDTUBELIST", "INCH"))
                ListsCtl1.HoseConnectorTextSize.Value = CDec(ListsCtl1.GetTextSize("HOSECONNECTORLIST", "INCH"))

            Catch ex As Exception

            End Try
            ListsCtl1.LblUnit1.Text = "inch"
            ListsCtl1.LblUnit2.Text = "inch"
            ListsCtl1.LblUnit3.Text = "inch"
            ListsCtl1.LblUnit4.Text = "inch"
            ListsCtl1.LblUnit5.Text = "inch"
            ListsCtl1.LblUnit6.Text = "inch"
            ListsCtl1.LblPipe_TubeUnit.Text = "inch"
            ListsCtl1.LblHoseConnectorUnit.Text = "inch"
            ' Runs after IsMetricUnitType was updated above.
            ListsCtl1.PopulateFormatsSettingsValue("")
            ' SetLineWeightDropdownlist clears the items and picks the imperial list, because
            ' RadMetric is unchecked here. The index must be set afterwards, since clearing drops
            ' the selection.
            SetLineWeightDropdownlist()
            MiscDocClt1.ComboEnvLweight.SelectedIndex = CommonFunc.GetLineWeightindex(CommonFunc.oConfig.EnvelopeLineWeight, True)
            ' The unit arguments are passed here in the reverse order of the metric handler's
            ' call.
            ConnectionAppCtl1.UpdateConnectionLines("Imperial", "MM")
        End If

    End Sub
    ''' <summary>
    ''' Mirrors UnitImperialChanged for the metric radio button. Unlike that handler, it also raises
    ''' the list spinners' Maximum before loading their sizes.
    ''' </summary>
    Private Sub UnitMetricChanged() Handles UnitsCtl1.UnitMetricChanged
        If Not isInitialise Then Return

        If UnitsCtl1.RadMetric.Checked = True Then

            Me.ConnectionDocCtl1.IsImperial = False
            Me.ConnectionDocCtl1.SetDistanceBetweenLines()
            ConnectionAppCtl1.ImperialUnit = False
            ListsCtl1.IsMetricUnitType = True
            GaugePortCtl1.LblUnitDstFrmPort.Text = "mm"
            GaugePortCtl1.LblUnitConnDst.Text = "mm"
            MiscDocClt1.LblUnitCaption1.Text = "mm"
            MiscDocClt1.LblUnitCaption2.Text = "mm"
            MiscDocClt1.LblUnitCaption4.Text = "mm"
            MiscDocClt1.LblEnvelopeUnit.Text = "mm"
            Me.ConnectionDocCtl1.Lbljumperunit.Text = "mm"
            Me.ConnectionDocCtl1.Lbldotsizeunit.Text = "mm"
            Me.ConnectionDocCtl1.LblUnitDistanceBwLine.Text = "mm"
            Me.ConnectionDocCtl1.LblMinLengthUnit.Text = "mm"
            If UnitsCtl1.ChkAdvancedUnit.Checked = True Then
                UnitsCtl1.DisplayUnits()
            End If
            Me.ConnectionDocCtl1.lblVelocityUnit1.Text = CUtility.GetVelocityUnit(EnumUnitType.kMetric)
            Me.ConnectionDocCtl1.lblVelocityUnit2.Text = Me.ConnectionDocCtl1.lblVelocityUnit1.Text
            ' The cap of 25 must be in place before the MM sizes are assigned, so stored values up
            ' to 25 are accepted.
            MiscDocClt1.NumericItemID.Maximum = 25
            MiscDocClt1.NumericDisplayProp.Maximum = 25
            MiscDocClt1.NumericSolTextProp.Maximum = 25
            MiscDocClt1.NumericItemID.Value = CDec(CommonFunc.oConfig.ItemNoTextSizeMM)
            MiscDocClt1.NumericDisplayProp.Value = CDec(CommonFunc.oConfig.DisplayTextSizeMM)
            MiscDocClt1.NumericSolTextProp.Value = CDec(CommonFunc.oConfig.SolenoidTextSizeMM)

            GaugePortCtl1.TxtDstfrmPort.Text = CommonFunc.oConfig.PortDistanceMM
            GaugePortCtl1.TxtConnDist.Text = CommonFunc.oConfig.ConnectionDistanceMM
            Me.ConnectionDocCtl1.TxtDotSize.Text = CommonFunc.oConfig.ConnectorSizeMM
            Me.ConnectionDocCtl1.TxtJumperSize.Text = CommonFunc.oConfig.JumperRadiusMM
            Me.ConnectionDocCtl1.TxtMinLength.Text = CommonFunc.oConfig.ConnectionLengthDispTextMM
            Me.ConnectionDocCtl1.Distancebwlines.Value = Math.Max(Me.ConnectionDocCtl1.Distancebwlines.Minimum, Math.Min(Me.ConnectionDocCtl1.Distancebwlines.Maximum, CDec(CommonFunc.oConfig.DistanceBwLinesMM)))

            ' The list spinners are raised to 25 here so that the mm sizes loaded in the Try below
            ' fit their range.
            ListsCtl1.PartListTextSize.Maximum = 25
            ListsCtl1.PortListTextSize.Maximum = 25
            ListsCtl1.NetListTextSize.Maximum = 25
            ListsCtl1.HoseAssemblyListTextSize.Maximum = 25
            ListsCtl1.ActuationListTextSize.Maximum = 25
            ListsCtl1.DesignNoteTextSize.Maximum = 25
            ListsCtl1.Pipe_TubeTextSize.Maximum = 25
            ListsCtl1.HoseConnectorTextSize.Maximum = 25
            Try
                ListsCtl1.PartListTextSize.Value = CDec(ListsCtl1.GetTextSize("PARTLIST", "MM"))
                ListsCtl1.PortListTextSize.Value = CDec(ListsCtl1.GetTextSize("PORTLIST", "MM"))
                ListsCtl1.HoseAssemblyListTextSize.Value = CDec(ListsCtl1.GetTextSize("HOSEASSEMBLYLIST", "MM"))
                ListsCtl1.NetListTextSize.Value = CDec(ListsCtl1.GetTextSize("NETLIST", "MM"))
                ListsCtl1.ActuationListTextSize.Value = CDec(ListsCtl1.GetTextSize("ACTUATIONLIST", "MM"))
                ListsCtl1.DesignNoteTextSize.Value = CDec(ListsCtl1.GetTextSize("DESIGNLIST", "MM"))
                ListsCtl1.Pipe_TubeTextSize.Value = CDec(ListsCtl1.GetTextSize("PIPEANDTUBELIST", "MM"))
                ListsCtl1.HoseConnectorTextSize.Value = CDec(ListsCtl1.GetTextSize("HOSECONNECTORLIST", "MM"))
            Catch ex As Exception

            End Try
            ListsCtl1.LblUnit1.Text = "mm"
            ListsCtl1.LblUnit2.Text = "mm"
            ListsCtl1.LblUnit3.Text = "mm"
            ListsCtl1.LblUnit4.Text = "mm"
            ListsCtl1.LblUnit5.Text = "mm"
            ListsCtl1.LblUnit6.Text = "mm"
            ListsCtl1.LblPipe_TubeUnit.Text = "mm"
            ListsCtl1.LblHoseConnectorUnit.Text = "mm"
            ListsCtl1.PopulateFormatsSettingsValue("")
            SetLineWeightDropdownlist()
            MiscDocClt1.ComboEnvLweight.SelectedIndex = CommonFunc.GetLineWeightindex(CommonFunc.oConfig.EnvelopeLineWeight, True)
            ConnectionAppCtl1.UpdateConnectionLines("MM", "Imperial")
        End If

    End Sub

    ''' <summary>
    ''' Clears the connection grid, then creates five ISO_LIN_* layers in a single transaction.
    ''' ISO_LIN_PRE is the only layer tested for: if it exists, none of the others is checked or
    ''' added, and the grid stays cleared.
    ''' </summary>
    Private Sub LoadISOLayers()
        Try
            ConnectionAppCtl1.DGVConnections.Rows.Clear()
            Using tr As Transaction = acDoc.Database.TransactionManager.StartTransaction
                Try
                    Dim IsISOLayerCreated As Boolean = False
                    Dim acLayT As LayerTable
                    acLayT = tr.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)

                    ' Commit ends the read-only transaction before the early return. The Using
                    ' block still disposes it.
                    If acLayT.Has("ISO_LIN_PRE") Then
                        tr.Commit()
                        Return
                    End If
                    ' The table must be open for write before Add. It was opened ForRead so that
                    ' the early-exit check needs no write lock.
                    acLayT.UpgradeOpen()
                    Dim colind As New Dictionary(Of String, Integer)

                    Dim Col As Color
                    Dim acLayT1 As LayerTableRecord

                    Col = Color.FromColorIndex(ColorMethod.ByColor, 30)
                    acLayT1 = New LayerTableRecord With {
                        .Name = "ISO_LIN_PRE",
                        .Color = Col,
                        .LineWeight = LineWeight.LineWeight020
                    }
                    acLayT.Add(acLayT1)
                    ' Registering the new record with the transaction ties it to this commit or
                    ' abort. A failure later in the method therefore rolls back every layer added
                    ' so far.
                    tr.AddNewlyCreatedDBObject(acLayT1, True)
                    colind.Add("ISO_LIN_PRE", 30)


                    Col = Color.FromColorIndex(ColorMethod.ByColor, 140)
                    acLayT1 = New LayerTableRecord With {
                        .Name = "ISO_LIN_RES",
                        .Color = Col,
                        .LineWeight = LineWeight.LineWeight020
                    }
                    acLayT.Add(acLayT1)
                    tr.AddNewlyCreatedDBObject(acLayT1, True)
                    colind.Add("ISO_LIN_RES", 140)


                    Col = Color.FromColorIndex(ColorMethod.ByColor, 30)
                    acLayT1 = New LayerTableRecord With {
                        .Name = "ISO_LIN_CON",
                        .Color = Col,
                        .LineWeight = LineWeight.LineWeight020
                    }
                    Dim acLineType As LinetypeTable

                    acLineType = tr.GetObject(acDoc.Database.LinetypeTableId, OpenMode.ForRead)
                    ' ISO_LIN_CON and ISO_LIN_DRA take the DASHED linetype. If it is missing,
                    ' LoadLineType loads it in its own transaction and the table is indexed again.
                    ' Indexing throws if DASHED is still absent, which sends control to the Catch
                    ' that aborts all five layers.
                    If acLineType.Has("DASHED") Then
                        acLayT1.LinetypeObjectId = acLineType("DASHED")
                    Else
                        LoadLineType("DASHED")
                        acLayT1.LinetypeObjectId = acLineType("DASHED")
                    End If


                    acLayT.Add(acLayT1)
                    tr.AddNewlyCreatedDBObject(acLayT1, True)
                    colind.Add("ISO_LIN_CON", 30)

                    Col = Color.FromColorIndex(ColorMethod.ByColor, 140)
                    acLayT1 = New LayerTableRecord With {
                        .Name = "ISO_LIN_DRA",
                        .Color = Col,
                        .LineWeight = LineWeight.LineWeight020
                    }
                    If acLineType.Has("DASHED") Then
                        acLayT1.LinetypeObjectId = acLineType("DASHED")
                    Else
                        LoadLineType("DASHED")
                        acLayT1.LinetypeObjectId = acLineType("DASHED")
                    End If

                    acLayT.Add(acLayT1)
                    tr.AddNewlyCreatedDBObject(acLayT1, True)
                    colind.Add("ISO_LIN_DRA", 140)
                    acLineType.Dispose()


                    Col = Color.FromColorIndex(ColorMethod.ByColor, 70)
                    acLayT1 = New LayerTableRecord With {
                        .Name = "ISO_LIN_WOR",
                        .Color = Col,
                        .LineWeight = LineWeight.LineWeight020
                    }
                    acLayT.Add(acLayT1)
                    tr.AddNewlyCreatedDBObject(acLayT1, True)
                    colind.Add("ISO_LIN_WOR", 70)

                    tr.Commit()
                Catch
                    tr.Abort()
                End Try
            End Using
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' The name is upper-cased for both the lookup and the load. HyDrawiso.lin is tried first, and
    ''' HyDraw.lin only if that load throws. If the fallback also throws, the outer Catch aborts.
    ''' Nothing is returned, so callers must look the linetype up again.
    ''' </summary>
    Private Sub LoadLineType(ByVal LineTypeName As String)
        Using tr As Transaction = acDoc.Database.TransactionManager.StartTransaction
            Try

                Dim acLineType As LinetypeTable
                acLineType = tr.GetObject(acDoc.Database.LinetypeTableId, OpenMode.ForRead)
                If Not acLineType.Has(LineTypeName.ToUpperInvariant) Then
                    ' Load the linetype from file if it is not in the drawing
                    Try
                        acDoc.Database.LoadLineTypeFile(LineTypeName.ToUpperInvariant, "HyDrawiso.lin")
                    Catch
                        acDoc.Database.LoadLineTypeFile(LineTypeName.ToUpperInvariant, "HyDraw.lin")
                    End Try
                End If
                tr.Commit()
            Catch ex As System.Exception
                tr.Abort()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Builds a new ConnectionConfig and passes its ConnectionLines, with the active document, to
    ''' the connection grid. Errors are swallowed, leaving the grid as it was.
    ''' </summary>
    Private Sub LoadConnectionLineData()
        Try
            Dim conConfig As New ConnectionConfig()
            ConnectionAppCtl1.LoadConnectionLines(conConfig.ConnectionLines, acDoc)
        Catch ex As System.Exception

        End Try
    End Sub
    ''' <summary>
    ''' Appends the drawing's layers and linetypes to the envelope combo boxes without clearing them
    ''' first. Layer names are added without a duplicate check, while a linetype name is added only
    ''' if it is not already listed.
    ''' </summary>
    Private Sub PopulateLayerAndLineType()
        Using tr As Transaction = acDoc.Database.TransactionManager.StartTransaction
            Try
                Dim acLayT As LayerTable
                acLayT = tr.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)
                Dim acLineType As LinetypeTable
                acLineType = tr.GetObject(acDoc.Database.LinetypeTableId, OpenMode.ForRead)

                For Each sy As ObjectId In acLayT
                    Dim acLayerTable As LayerTableRecord
                    acLayerTable = tr.GetObject(sy, OpenMode.ForRead)
                    ' The comparison is lower-cased, so Defpoints is skipped whatever its casing.
                    If acLayerTable.Name.ToLowerInvariant() <> "defpoints" Then
                        MiscDocClt1.ComEnvelopeLayer.Items.Add(acLayerTable.Name)
                    End If
                Next
                For Each sy As ObjectId In acLineType
                    Dim acLineTable As LinetypeTableRecord
                    acLineTable = tr.GetObject(sy, OpenMode.ForRead)
                    ' This comparison is case-sensitive, so only the exact name ByBlock is
                    ' skipped.
                    If acLineTable.Name <> "ByBlock" Then
                        If Not MiscDocClt1.ComEnvelopeLineType.Items.Contains(acLineTable.Name) Then
                            MiscDocClt1.ComEnvelopeLineType.Items.Add(acLineTable.Name)
                        End If
                    End If
                Next

                tr.Commit()
            Catch ex As System.Exception
                tr.Abort()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' ReadProxySettings fills the ByRef locals. The form is updated only when it returns True;
    ''' otherwise the internet tab keeps its current values.
    ''' </summary>
    Private Sub ReadConnectionSettings()
        Dim returnValue As Boolean
        Dim IsProxyAuth As Boolean
        Dim IsProxyConn As Boolean
        Try
            Dim strProxyhost As String = String.Empty
            Dim strProxyPort As String = String.Empty
            Dim straPwd As String = String.Empty
            Dim straUserName As String = String.Empty

            Dim objDataInterface As CUtility
            objDataInterface = New CUtility()
            returnValue = objDataInterface.ReadProxySettings(strProxyhost, strProxyPort, straUserName, straPwd, IsProxyConn, IsProxyAuth)

            If returnValue Then

                Me.InternetSettingCtl1.TxtHost.Text = strProxyhost.Trim
                Me.InternetSettingCtl1.TxtPort.Text = strProxyPort.Trim
                Me.InternetSettingCtl1.TxtUserName.Text = straUserName.Trim
                Me.InternetSettingCtl1.TxtPwd.Text = straPwd.Trim

                ' The locals share names with the form's fields, so the Me qualifier is what
                ' stores them on the form.
                Me.IsProxyConn = IsProxyConn
                Me.IsProxyAuth = IsProxyAuth

                ' Both radio buttons are set explicitly in each branch so the pair never shows
                ' both or neither option selected.
                If (Me.IsProxyConn = True) Then
                    Me.InternetSettingCtl1.RadDirectConn.Checked = False
                    Me.InternetSettingCtl1.RadProxy.Checked = True
                Else
                    Me.InternetSettingCtl1.RadDirectConn.Checked = True
                    Me.InternetSettingCtl1.RadProxy.Checked = False
                End If

                ' The user name and password boxes are enabled only while authentication is
                ' checked. This matches the state of ChkAuth.
                If Me.IsProxyAuth = True Then
                    Me.InternetSettingCtl1.ChkAuth.Checked = True
                    Me.InternetSettingCtl1.TxtUserName.Enabled = True
                    Me.InternetSettingCtl1.TxtPwd.Enabled = True
                Else
                    Me.InternetSettingCtl1.ChkAuth.Checked = False
                    Me.InternetSettingCtl1.TxtUserName.Enabled = False
                    Me.InternetSettingCtl1.TxtPwd.Enabled = False
                End If

            End If
        Catch ex As System.Exception

        End Try
    End Sub
    ''' <summary>
    ''' Clears the envelope line-weight list and refills it from the metric or imperial table. Any
    ''' state other than RadMetric checked loads the imperial table. Callers must set SelectedIndex
    ''' afterwards, because clearing removes the selection.
    ''' </summary>
    Private Sub SetLineWeightDropdownlist()
        Try

            MiscDocClt1.ComboEnvLweight.Items.Clear()
            If UnitsCtl1.RadMetric.Checked = True Then
                MiscDocClt1.ComboEnvLweight.Items.AddRange(CommonFunc.LineWeightMetric)
            Else
                MiscDocClt1.ComboEnvLweight.Items.AddRange(CommonFunc.LineWeightImperial)
            End If
        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Checks the three text-size spinners in a fixed order and treats zero as invalid. At the
    ''' first non-positive value it shows the message, focuses that spinner and returns False, so
    ''' later spinners are not checked. It returns True only when all three are above zero.
    ''' </summary>
    Private Function ValidateMiscData() As Boolean

        If Convert.ToDouble(MiscDocClt1.NumericItemID.Value) <= 0 Then
            MsgBox(resManager.GetString("TextSizeShouldNotBeZero"), MsgBoxStyle.OkOnly, msgCaption)
            MiscDocClt1.NumericItemID.Focus()
            Return False
        End If
        If Convert.ToDouble(MiscDocClt1.NumericDisplayProp.Value) <= 0 Then
            MsgBox(resManager.GetString("TextSizeShouldNotBeZero"), MsgBoxStyle.OkOnly, msgCaption)
            MiscDocClt1.NumericDisplayProp.Focus()
            Return False
        End If
        If Convert.ToDouble(MiscDocClt1.NumericSolTextProp.Value) <= 0 Then
            MsgBox(resManager.GetString("TextSizeShouldNotBeZero"), MsgBoxStyle.OkOnly, msgCaption)
            MiscDocClt1.NumericSolTextProp.Focus()
            Return False
        End If
        Return True
    End Function

End Class
