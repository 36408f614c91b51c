' Builds the schematic check report panels and runs the symbol checks that feed them.
' CheckForComponentAndPortErrors walks the block references inside one open-close transaction. It
' passes envelopes and components to their own checkers and records port faults in PortsErrorDict,
' keyed by the entity handle value, with messages joined by commas. The four report methods each
' empty their user control's grid, choose between the grid and the no-issues label, and add one
' row per dictionary entry, turning each handle key back into an ObjectId through
' GetObjectIDFromHandle. CheckForOverlappingConnections compares a test polyline's segments with
' the other connections on its layer.
#Region " Imports "

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD2021_Utility


#End Region

Partial Public Class SchematicCheck
    Inherits System.Windows.Forms.Form

#Region "Variables Declaration"

#End Region

#Region " Functions "

    ''' <summary>
    ''' Checks for Connections errors
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ConnectionReport()

        ' Clearing first makes the panel reflect only the current ErrorDict, so running the report
        ' twice does not double the rows.
        Me.ConUC.ShowReportDatagrid.Rows.Clear()
        Me.ConUC.Visible = True
        Me.ConUC.ShowReportDatagrid.Visible = False
        Me.ConUC.PnlTitlename.BackColor = System.Drawing.SystemColors.Control
        Me.ConUC.ControlHeaderText = oResManager.GetString("Connections")

        If ErrorDict.Count > 0 Then

            Me.ConUC.IssuesFound = True
            Me.ConUC.lblTitle.ImageIndex = 0
            Me.ConUC.ShowReportDatagrid.Visible = True
            Me.ConUC.lblnoissuesfound.Visible = False

        Else

            Me.ConUC.IssuesFound = False
            Me.ConUC.lblTitle.ImageIndex = 0
            Me.ConUC.ShowReportDatagrid.Visible = False
            Me.ConUC.lblnoissuesfound.Visible = True
            ' With nothing to list, the panel is set to a height of 24 as adjusted by
            ' ChangeDimValueAccordingToDPI for this form, leaving room for the title and the
            ' no-issues label.
            Me.ConUC.Height = ChangeDimValueAccordingToDPI(24, Me)

        End If

        ' The flag makes the column headers and bold font be set once, on the first entry; with an
        ' empty dictionary the loop does not run and the headers are left as they were.
        Dim IsIssuesTextShown As Boolean = True
        For i As Integer = 0 To ErrorDict.Count - 1

            If IsIssuesTextShown = True Then

                Me.ConUC.ShowReportDatagrid.Visible = True
                Me.ConUC.lblnoissuesfound.Visible = False
                Me.ConUC.ShowReportDatagrid.Columns(0).HeaderText = oResManager.GetString("Items")
                Me.ConUC.ShowReportDatagrid.Columns(1).HeaderText = oResManager.GetString("ErrorType")
                ' The bold font is built from the PortsUC grid's header font, and all four reports
                ' do the same, so that grid sets the base header font for every panel.
                Me.ConUC.ShowReportDatagrid.ColumnHeadersDefaultCellStyle.Font = New Font(Me.PortsUC.ShowReportDatagrid.ColumnHeadersDefaultCellStyle.Font, FontStyle.Bold)
                IsIssuesTextShown = False

            End If
            ' Keys(i) takes the i-th key in the dictionary's enumeration order. The row label uses
            ' i + 1, which is added before the & joins, so the first entry reads as the Connection
            ' text followed by 1.
            Me.ConUC.PopulateGrid(oResManager.GetString("Connection") & " " & i + 1, ErrorDict(ErrorDict.Keys(i)), GetObjectIDFromHandle(ErrorDict.Keys(i)))

        Next

    End Sub

    ''' <summary>
    ''' Checks the port errors
    ''' </summary>
    ''' <param name="PortErrorDict">Port errors dictionary</param>
    ''' <remarks></remarks>
    Private Sub PortsReport(ByVal PortErrorDict As Dictionary(Of String, String))

        Me.PortsUC.ShowReportDatagrid.Rows.Clear()
        Me.PortsUC.Visible = True
        Me.PortsUC.ShowReportDatagrid.Visible = False
        Me.PortsUC.PnlTitlename.BackColor = System.Drawing.SystemColors.Control
        Me.PortsUC.ControlHeaderText = oResManager.GetString("Ports")

        If PortErrorDict.Count > 0 Then

            Me.PortsUC.IssuesFound = True
            Me.PortsUC.lblTitle.ImageIndex = 0
            Me.PortsUC.ShowReportDatagrid.Visible = True
            Me.PortsUC.lblnoissuesfound.Visible = False

        Else

            Me.PortsUC.IssuesFound = False
            Me.PortsUC.lblTitle.ImageIndex = 0
            Me.PortsUC.ShowReportDatagrid.Visible = False
            Me.PortsUC.lblnoissuesfound.Visible = True
            Me.PortsUC.Height = ChangeDimValueAccordingToDPI(24, Me)

        End If

        ' This loop does not set grid visibility itself; the Count check above has already shown
        ' the grid whenever entries exist.
        Dim IsIssuesTextShown As Boolean = True
        Dim PortName As String = String.Empty
        ' Numbers only the fallback labels and advances only when a port has no item ID, so ports
        ' with IDs P1, none, none are listed as P1, Port [1], Port [2].
        Dim PortCount As Integer = 1
        For i As Integer = 0 To PortErrorDict.Count - 1

            PortName = PortErrorDict.Keys(i)
            If IsIssuesTextShown = True Then

                Me.PortsUC.ShowReportDatagrid.Columns(0).HeaderText = oResManager.GetString("Items")
                Me.PortsUC.ShowReportDatagrid.Columns(1).HeaderText = oResManager.GetString("ErrorType")
                Me.PortsUC.ShowReportDatagrid.ColumnHeadersDefaultCellStyle.Font = New Font(Me.PortsUC.ShowReportDatagrid.ColumnHeadersDefaultCellStyle.Font, FontStyle.Bold)
                IsIssuesTextShown = False

            End If

            ' The item ID read from the port's symbol properties is preferred as the row label; an
            ' empty string selects the numbered fallback.
            Dim PortItemId As String = oSymbolproperty.GetItemID(GetObjectIDFromHandle(PortName))
            If PortItemId <> "" Then

                Me.PortsUC.PopulateGrid(PortItemId, PortErrorDict(PortName), GetObjectIDFromHandle(PortName))

            Else

                Me.PortsUC.PopulateGrid(oResManager.GetString("Port") & " [" & PortCount & "]", PortErrorDict(PortName), GetObjectIDFromHandle(PortName))
                PortCount += 1

            End If

        Next

    End Sub

    ''' <summary>
    ''' Checks the envelope errors
    ''' </summary>
    ''' <param name="EnvelopeErrorDict">Envelope errors dictionary</param>
    ''' <remarks></remarks>
    Private Sub EnvelopeReport(ByVal EnvelopeErrorDict As Dictionary(Of String, String))

        Me.EnvelopesUC.ShowReportDatagrid.Rows.Clear()
        Me.EnvelopesUC.Visible = True
        Me.EnvelopesUC.ShowReportDatagrid.Visible = False
        Me.EnvelopesUC.PnlTitlename.BackColor = System.Drawing.SystemColors.Control
        Me.EnvelopesUC.ControlHeaderText = oResManager.GetString("Envelopes")

        If EnvelopeErrorDict.Count > 0 Then

            Me.EnvelopesUC.IssuesFound = True
            Me.EnvelopesUC.lblTitle.ImageIndex = 0
            Me.EnvelopesUC.ShowReportDatagrid.Visible = True
            Me.EnvelopesUC.lblnoissuesfound.Visible = False

        Else

            Me.EnvelopesUC.IssuesFound = False
            Me.EnvelopesUC.lblTitle.ImageIndex = 0
            Me.EnvelopesUC.ShowReportDatagrid.Visible = False
            Me.EnvelopesUC.lblnoissuesfound.Visible = True
            Me.EnvelopesUC.Height = ChangeDimValueAccordingToDPI(24, Me)

        End If

        Dim EnvelopeName As String = String.Empty
        Dim IsIssuesTextShown As Boolean = True
        Dim EnvelopeHandle As String = String.Empty
        ' EnvelopeCount numbers only the envelopes without an envelope item ID, in the same way as
        ' the port fallback labels.
        Dim EnvelopeCount As Integer = 1
        For i As Integer = 0 To EnvelopeErrorDict.Count - 1

            EnvelopeHandle = EnvelopeErrorDict.Keys(i)

            If IsIssuesTextShown = True Then

                Me.EnvelopesUC.ShowReportDatagrid.Visible = True
                Me.EnvelopesUC.lblnoissuesfound.Visible = False
                Me.EnvelopesUC.ShowReportDatagrid.Columns(0).HeaderText = oResManager.GetString("Items")
                Me.EnvelopesUC.ShowReportDatagrid.Columns(1).HeaderText = oResManager.GetString("ErrorType")
                Me.EnvelopesUC.ShowReportDatagrid.ColumnHeadersDefaultCellStyle.Font = New Font(Me.PortsUC.ShowReportDatagrid.ColumnHeadersDefaultCellStyle.Font, FontStyle.Bold)
                IsIssuesTextShown = False

            End If

            Dim EnvID As String = String.Empty
            Dim EnvObjID As ObjectId = GetObjectIDFromHandle(EnvelopeHandle)
            ' Envelopes take their label from GetEnvelopeItemID rather than the GetItemID used for
            ' ports and components.
            EnvID = oSymbolproperty.GetEnvelopeItemID(EnvObjID)

            If EnvID <> "" Then

                Me.EnvelopesUC.PopulateGrid(EnvID, EnvelopeErrorDict(EnvelopeHandle), GetObjectIDFromHandle(EnvelopeHandle))

            Else

                Me.EnvelopesUC.PopulateGrid(oResManager.GetString("Envelope") & " [" & EnvelopeCount & "]", EnvelopeErrorDict(EnvelopeHandle), GetObjectIDFromHandle(EnvelopeHandle))
                EnvelopeCount += 1

            End If

        Next

    End Sub

    ''' <summary>
    ''' Checks the component errors
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ComponentReport(ByVal ComponentErrorDict As Dictionary(Of String, String))

        Me.ComponentsUC.ShowReportDatagrid.Rows.Clear()
        Me.ComponentsUC.Visible = True
        Me.ComponentsUC.ShowReportDatagrid.Visible = False
        Me.ComponentsUC.PnlTitlename.BackColor = System.Drawing.SystemColors.Control
        Me.ComponentsUC.ControlHeaderText = oResManager.GetString("Components")

        If ComponentErrorDict.Count > 0 Then

            Me.ComponentsUC.IssuesFound = True
            Me.ComponentsUC.lblTitle.ImageIndex = 0
            Me.ComponentsUC.ShowReportDatagrid.Visible = True
            Me.ComponentsUC.lblnoissuesfound.Visible = False

        Else

            Me.ComponentsUC.IssuesFound = False
            Me.ComponentsUC.lblTitle.ImageIndex = 0
            Me.ComponentsUC.ShowReportDatagrid.Visible = False
            Me.ComponentsUC.lblnoissuesfound.Visible = True
            Me.ComponentsUC.Height = ChangeDimValueAccordingToDPI(24, Me)

        End If

        Dim ComponentName As String = String.Empty
        Dim IsIssuesTextShown As Boolean = True
        Dim ComponentHandle As String = String.Empty
        ' ComponentCount numbers only the components that have no item ID, starting at 1.
        Dim ComponentCount As Integer = 1
        For i As Integer = 0 To ComponentErrorDict.Count - 1

            ComponentHandle = ComponentErrorDict.Keys(i)

            If IsIssuesTextShown = True Then

                Me.ComponentsUC.ShowReportDatagrid.Visible = True
                Me.ComponentsUC.lblnoissuesfound.Visible = False
                Me.ComponentsUC.ShowReportDatagrid.Columns(0).HeaderText = oResManager.GetString("Items")
                Me.ComponentsUC.ShowReportDatagrid.Columns(1).HeaderText = oResManager.GetString("ErrorType")
                Me.ComponentsUC.ShowReportDatagrid.ColumnHeadersDefaultCellStyle.Font = New Font(Me.PortsUC.ShowReportDatagrid.ColumnHeadersDefaultCellStyle.Font, FontStyle.Bold)
                IsIssuesTextShown = False

            End If

            Dim CompID As String = String.Empty
            Dim CompObjID As ObjectId = GetObjectIDFromHandle(ComponentHandle)
            ' Components are labelled through GetItemID, the same lookup used for ports.
            CompID = oSymbolproperty.GetItemID(CompObjID)

            If CompID <> "" Then

                Me.ComponentsUC.PopulateGrid(CompID, ComponentErrorDict(ComponentHandle), GetObjectIDFromHandle(ComponentHandle))

            Else

                Me.ComponentsUC.PopulateGrid(oResManager.GetString("Component") & " [" & ComponentCount & "]", ComponentErrorDict(ComponentHandle), GetObjectIDFromHandle(ComponentHandle))
                ComponentCount += 1

            End If

        Next

    End Sub

    ''' <summary>
    ''' Gets the Id of an entity based upon its handle
    ''' </summary>
    ''' <param name="EntityHandleValue">Entity handle value</param>
    ''' <returns>ObjectId</returns>
    ''' <remarks></remarks>
    Private Function GetObjectIDFromHandle(ByVal EntityHandleValue As String) As ObjectId

        ' CLng parses the key as a decimal number, matching keys stored from Handle.Value in
        ' CheckForComponentAndPortErrors, and the Handle built from it is looked up with
        ' createIfNotFound set to False; a key that is not numeric makes CLng throw.
        Return oDoc.Database.GetObjectId(False, New Handle(CLng(EntityHandleValue)), 0)

    End Function

    ''' <summary>
    ''' Checks for Overlapping Connections
    ''' </summary>
    ''' <param name="acPline">polyline to be checked against</param>
    ''' <param name="objidColl">Collection of objects in selected layer</param>
    ''' <param name="oTrans">Open Entity</param>
    ''' <param name="drgSettig">Drawing settings object</param>
    ''' <returns>Returns True/False</returns>
    ''' <remarks></remarks>
    Private Function CheckForOverlappingConnections(ByVal acPline As Polyline, ByVal objidColl As ObjectIdCollection, ByVal oTrans As Transaction, ByVal drgSettig As Settings) As Boolean

        ' Unit X and Y vectors used to detect horizontal and vertical segments; IsParallelTo
        ' accepts either direction along the axis.
        Dim vHor As New Vector3d(1, 0, 0)
        Dim vVer As New Vector3d(0, 1, 0)
        Dim oVect1, oVect2 As Vector3d
        ' Tolerance on coordinate differences: 0.01 by default and 0.0004 for imperial drawings.
        ' Because values are halved before comparison, two segments count as on the same line when
        ' their coordinates differ by less than twice this, for example under 0.02 in a metric
        ' drawing.
        Dim dTol As Double = 0.01
        Dim oPoint1, oPoint2, oOpt1, oOpt2 As Point3d
        Dim oPline As Polyline

        If drgSettig.DrawingUnit = Settings.EnumUnitType.kImperial Then dTol = 0.0004

        'Removes the test connection so that it is not compared with itself
        objidColl.Remove(acPline.ObjectId)

        If objidColl.Count > 0 Then      ' If there are connection polyline in that layer then check for overlapping polylines with first segment of Test Connection

            For Each ConnectionID As ObjectId In objidColl
                ' Each other connection is opened for read through the caller's transaction, so
                ' that transaction must stay open for the whole call.
                oPline = oTrans.GetObject(ConnectionID, OpenMode.ForRead)
                ' Segment pairs are compared only when CanLineIntersectWith accepts the two
                ' polylines; otherwise the connection is skipped.
                If CanLineIntersectWith(acPline, oPline) Then
                    ' The NumberOfVertices - 2 bound visits each consecutive vertex pair, so a
                    ' polyline with n vertices yields n - 1 segments.
                    For i As Integer = 0 To acPline.NumberOfVertices - 2
                        oPoint1 = acPline.GetPoint3dAt(i)
                        oPoint2 = acPline.GetPoint3dAt(i + 1)
                        ' Direction vectors come from the unrounded points, before
                        ' ReturnRoundPoint is applied below.
                        oVect1 = oPoint1.GetVectorTo(oPoint2)
                        For j As Integer = 0 To oPline.NumberOfVertices - 2
                            oOpt1 = oPline.GetPoint3dAt(j)
                            oOpt2 = oPline.GetPoint3dAt(j + 1)
                            oVect2 = oOpt1.GetVectorTo(oOpt2)
                            'Rounding points of the Test Connection and existing Connection
                            oPoint1 = ReturnRoundPoint(oPoint1)
                            oPoint2 = ReturnRoundPoint(oPoint2)
                            oOpt1 = ReturnRoundPoint(oOpt1)
                            oOpt2 = ReturnRoundPoint(oOpt2)
                            ' This exact test compares start with start and end with end, so it
                            ' catches identical segments only when both run in the same
                            ' direction; reversed axis-aligned ones are caught below.
                            If oPoint1 = oOpt1 And oPoint2 = oOpt2 Then
                                ' The test polyline is put back into the caller's collection
                                ' before returning True.
                                objidColl.Add(acPline.ObjectId)
                                Return True
                            End If
                            If oVect1.IsParallelTo(vHor) And oVect2.IsParallelTo(vHor) Then
                                ' X ranges overlap when either segment has an endpoint strictly
                                ' inside the other's range, or when the X ends match in reverse.
                                ' Segments that only touch, such as 0 to 10 and 10 to 20, pass
                                ' none of these, while 0 to 10 and 5 to 15 pass the first because
                                ' 5 lies between 0 and 10.
                                If CheckIfPointLiesOnLinesOverlappingNew(oOpt1.X, oOpt2.X, oPoint1.X, oPoint2.X) Or CheckIfPointLiesOnLinesOverlappingNew(oPoint1.X, oPoint2.X, oOpt1.X, oOpt2.X) Or (oPoint1.X = oOpt2.X And oPoint2.X = oOpt1.X) Then
                                    ' Y values are compared start with start and end with end. For
                                    ' (0,0)-(10,0) against (5,0.01)-(15,0.01) in metric, the
                                    ' halved difference is 0.005, below 0.01, so the segments
                                    ' overlap.
                                    If Math.Abs(oPoint1.Y / 2 - oOpt1.Y / 2) < dTol And Math.Abs(oPoint2.Y / 2 - oOpt2.Y / 2) < dTol Then
                                        objidColl.Add(acPline.ObjectId)
                                        Return True
                                    End If
                                End If
                            ElseIf oVect1.IsParallelTo(vVer) And oVect2.IsParallelTo(vVer) Then
                                ' Same test as the horizontal case, with X and Y exchanged.
                                If CheckIfPointLiesOnLinesOverlappingNew(oOpt1.Y, oOpt2.Y, oPoint1.Y, oPoint2.Y) Or CheckIfPointLiesOnLinesOverlappingNew(oPoint1.Y, oPoint2.Y, oOpt1.Y, oOpt2.Y) Or (oPoint1.Y = oOpt2.Y And oPoint2.Y = oOpt1.Y) Then
                                    If Math.Abs(oPoint1.X / 2 - oOpt1.X / 2) < dTol And Math.Abs(oPoint2.X / 2 - oOpt2.X / 2) < dTol Then
                                        objidColl.Add(acPline.ObjectId)
                                        Return True
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
            Next

        End If

    End Function

    ''' <summary>
    ''' Checks whether Point lies between the start and end point
    ''' </summary>
    ''' <param name="oStPt">Start point of first polyline</param>
    ''' <param name="StPt">Start point of second polyline</param>
    ''' <param name="EndPt">End point of second polyline</param>
    ''' <returns>Returns True/False</returns>
    ''' <remarks></remarks>
    Private Function CheckIfPointLiesOnLinesOverlapping(ByVal oStPt As Double, ByVal StPt As Double, ByVal EndPt As Double) As Boolean

        ' Together the four branches cover every ordering in which oStPt differs from both StPt
        ' and EndPt, so the result is False only when oStPt equals one of them; 5 against 0 and 10
        ' gives True, 0 against 0 and 10 gives False.
        If oStPt > StPt And oStPt < EndPt Then
            Return True
        ElseIf oStPt > StPt And oStPt > EndPt Then
            Return True
        ElseIf oStPt < StPt And oStPt < EndPt Then
            Return True
        ElseIf oStPt < StPt And oStPt > EndPt Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    '''  Checks whether Points lies between the start and end point
    ''' </summary>
    ''' <param name="oStPt">First polyline start point  </param>
    ''' <param name="oEndPt">First polyline end point </param>
    ''' <param name="StPt">Second polyline start point</param>
    ''' <param name="EndPt">Second polyline end point</param>
    ''' <returns>Returns True if success</returns>
    ''' <remarks></remarks>
    Private Function CheckIfPointLiesOnLinesOverlappingNew(ByVal oStPt As Double, ByVal oEndPt As Double, ByVal StPt As Double, ByVal EndPt As Double) As Boolean
        ' True when oStPt or oEndPt lies strictly between StPt and EndPt, whichever of those is
        ' larger. Equal values never count, so identical ranges such as 0 to 10 against 0 to 10
        ' give False and are left to the exact point comparison in CheckForOverlappingConnections.
        If oStPt > StPt And oStPt < EndPt Then
            Return True
        ElseIf oStPt < StPt And oStPt > EndPt Then
            Return True
        ElseIf oEndPt > StPt And oEndPt < EndPt Then
            Return True
        ElseIf oEndPt < StPt And oEndPt > EndPt Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Checks for the Component, Envelope and Port Errors
    ''' </summary>
    ''' <param name="drgSettig">Drawing settings object</param>
    ''' <remarks></remarks>
    Private Sub CheckForComponentAndPortErrors(ByVal drgSettig As Settings)

        ' Counts ports with no item ID; it is only incremented here.
        Dim BlRowIndex As Integer = 0
        Dim DuplicateCount As Integer
        ' PortsColl gathers every port item ID seen so far in this run and is the basis of the
        ' duplicate check.
        Dim PortsColl As New Microsoft.VisualBasic.Collection
        Dim PortNamesDict As New Dictionary(Of String, String)
        ' The name collections are recreated before the scan, and SymbolPortHandle is emptied so
        ' that AddSymbolPortHandle starts from nothing.
        EnvNamesCol = New Microsoft.VisualBasic.Collection
        CompNamesCol = New Microsoft.VisualBasic.Collection
        SymbolPortHandle.Clear()
        Dim ErrSymPortTag As String
        Dim CheckTxt As String
        Dim CheckNameTxt As String
        ' 0.5 for imperial and 12.7 otherwise; 12.7 is 0.5 multiplied by 25.4, the
        ' inch-to-millimetre factor.
        Dim DistEnvDb As Double = 0.5

        If drgSettig.DrawingUnit = Settings.EnumUnitType.kImperial Then
            DistEnvDb = 0.5
        Else
            DistEnvDb = 12.7
        End If

        ' One open-close transaction serves the envelope and port checks below and is disposed in
        ' the Finally block whatever happens in the loop.
        Dim ChkTrans As Transaction = oDoc.Database.TransactionManager.StartOpenCloseTransaction

        Try
            For Each oEnt As Entity In BlkRefCollection

                ' Only valid symbols that are not marked as none-component are checked; other
                ' entities in BlkRefCollection are skipped.
                If oSymbolproperty.IsValidSymbol(oEnt) And oSymbolproperty.IsNoneComponentSymbol(oEnt) = False Then

                    ' AddComponent returns a late-bound object, so ComponentType and ModelData are
                    ' resolved at run time.
                    Dim oObjComp As Object = AddComponent(oEnt)

                    ' Port symbols are told apart from the rest by comparing the upper-cased
                    ' ComponentType with SymbolPortBlockName.
                    If oObjComp.ComponentType.ToUpper <> SymbolPortBlockName Then

                        Dim sDescriptionArray As String = String.Empty

                        If oSymbolproperty.IsEnvelope(oEnt) Then
                            CheckForEnvelopeErrors(ChkTrans, oEnt, oObjComp, EnvelopeErrorDict)
                        Else
                            AddAligmentBoxData(CType(oEnt, BlockReference))
                            AddSymbolPortHandle(ChkTrans, CType(oEnt, BlockReference))
                            CheckForComponentErrors(oEnt, oObjComp)
                        End If

                    Else
                        ' Port checks run only while the ChkPorts box is ticked; otherwise port
                        ' symbols add no errors.
                        If ChkPorts.Checked = True Then
                            AddSymbolPortHandle(ChkTrans, CType(oEnt, BlockReference))
                            If oObjComp.ModelData.Item("PortSize").Value = "" Then
                                ' Each port has one entry keyed by its handle value, and later
                                ' faults are appended after a comma, so a port missing both size
                                ' and name gets both messages in one row.
                                If Not PortsErrorDict.ContainsKey(oEnt.ObjectId.Handle.Value) Then
                                    PortsErrorDict.Add(oEnt.ObjectId.Handle.Value, oResManager.GetString("PortSizeMissing"))
                                Else
                                    CheckTxt = PortsErrorDict(oEnt.ObjectId.Handle.Value)
                                    PortsErrorDict(oEnt.ObjectId.Handle.Value) = CheckTxt & "," & oResManager.GetString("PortSizeMissing")
                                End If
                            End If


                            Dim sItemPortId As String = oSymbolproperty.GetItemID(oEnt.ObjectId)

                            If sItemPortId = String.Empty Then

                                BlRowIndex += 1
                                If Not PortsErrorDict.ContainsKey(oEnt.ObjectId.Handle.Value) Then
                                    PortsErrorDict.Add(oEnt.ObjectId.Handle.Value, oResManager.GetString("PortNameMissing"))
                                Else
                                    CheckNameTxt = PortsErrorDict(oEnt.ObjectId.Handle.Value)
                                    PortsErrorDict(oEnt.ObjectId.Handle.Value) = CheckNameTxt & "," & oResManager.GetString("PortNameMissing")
                                End If

                            Else

                                PortsColl.Add(sItemPortId)
                                DuplicateCount = 0

                                ' PortsColl is one-based and already holds the current ID, so
                                ' DuplicateCount is at least 1, and a count above 1 means an
                                ' earlier port used the same ID. With IDs A, B, A only the third
                                ' port is flagged, not the first.
                                For i As Integer = 1 To PortsColl.Count
                                    If PortsColl.Item(i) = sItemPortId Then
                                        Try
                                            DuplicateCount += 1
                                            If DuplicateCount > 1 Then
                                                If Not PortsErrorDict.ContainsKey(oEnt.ObjectId.Handle.Value) Then
                                                    PortsErrorDict.Add(oEnt.ObjectId.Handle.Value, oResManager.GetString("DuplicatePortName"))
                                                Else
                                                    ErrSymPortTag = PortsErrorDict(oEnt.ObjectId.Handle.Value)
                                                    ' The Contains check keeps the duplicate message
                                                    ' from being appended twice to the same entry.
                                                    If Not ErrSymPortTag.Contains(oResManager.GetString("DuplicatePortName")) Then
                                                        PortsErrorDict(oEnt.ObjectId.Handle.Value) = ErrSymPortTag & "," & oResManager.GetString("DuplicatePortName")
                                                    End If
                                                End If
                                            End If

                                        Catch ex As Exception

                                        End Try

                                    End If

                                Next

                            End If

                        End If
                    End If

                    oObjComp = Nothing

                End If

            Next
            ' These collections are released only when the loop finishes without an exception.
            CompNamesCol = Nothing
            EnvNamesCol = Nothing
        Finally
            If ChkTrans IsNot Nothing Then
                ChkTrans.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Checks for stack
    ''' </summary>
    ''' <param name="oEntity">blockref entity</param>
    ''' <returns>Returns True/false</returns>
    ''' <remarks></remarks>
    Private Function IsStack(ByVal oEntity As BlockReference) As Boolean
        ' Any XData registered under StackData marks the block as a stack and its contents are not
        ' inspected; Nothing means the block has no such XData.
        Dim oRbStack As ResultBuffer = oEntity.GetXDataForApplication("StackData")
        If oRbStack Is Nothing Then
            Return False
        End If
        Return True
    End Function

#End Region

End Class
