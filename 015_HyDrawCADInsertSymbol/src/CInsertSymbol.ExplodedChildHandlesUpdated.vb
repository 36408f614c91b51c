' Re-links a set of newly created entities to each other by rewriting the handles stored in their
' XData. For every valid symbol (a block reference or polyline) in the collection, it reads the
' symbol's SymbolID from its ComponentHandleStr XML. It then scans the same collection for
' balloons, envelope display DBTexts and port symbols whose stored handle matches that ID, and
' rewrites their XData to point at the new entity. For connector polylines, the MText display
' texts in the collection are paired by ProcessOtherSideDisplayText before and after the main
' linking pass. Everything runs in one transaction that is shared with the helpers that take it,
' committed once at the end and aborted on any exception.
Option Explicit On

Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports RenneRo.Localization
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Windows
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports HydrawSystem
Imports HyDrawCAD_Connections
Imports HyDrawCAD_CommonFunction
Imports System.Math
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Windows.Data
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Internal
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_DataInterface
Imports System.Windows

Partial Public Class CInsertSymbol
    ''' <summary>
    ''' The outer loop picks each owner entity and the inner loops rescan the whole collection, so
    ''' work grows with the square of its size. Matching is plain string equality between the
    ''' owner's SymbolID and the handle that each dependent entity's XData still holds. oDocument
    ''' must already refer to the document that owns these IDs.
    ''' </summary>
    Public Sub UpdateExplodedChildEntitiesNewHAndleUpdated(NewEntitiesIDColl As ObjectIdCollection)
        Using tr As Transaction = oDocument.Database.TransactionManager.StartTransaction
            Dim oBalloonManang As SymbolProperty
            Dim oConProperty As ConnectionProperties
            Try
                oBalloonManang = New SymbolProperty(oDocument)
                oConProperty = New ConnectionProperties(oDocument)
                For Each objID As ObjectId In NewEntitiesIDColl
                    Dim oEnt As Entity = tr.GetObject(objID, OpenMode.ForRead)
                    ' Only block references and polylines can be owners here. A polyline that is
                    ' not a valid symbol can still reach the connector branch below through the
                    ' ElseIf.
                    If TypeOf oEnt Is BlockReference Or TypeOf oEnt Is Polyline Then
                        If oBalloonManang.IsValidSymbol(oEnt) Then
                            ' The binary chunk holds an XML document. The first chunk that parses
                            ' and has a SymbolID element wins. Chunks that throw are skipped
                            ' silently and the next one is tried, so if none qualify the ID stays
                            ' an empty string and is compared as it is.
                            Dim EntBuff As ResultBuffer = oEnt.GetXDataForApplication("ComponentHandleStr")
                            Dim sEnvHandlefromSymbol As String = String.Empty
                            ' Without ComponentHandleStr XData the symbol gets no dependents
                            ' re-linked at all.
                            If Not EntBuff Is Nothing Then
                                For Each TypeV As TypedValue In EntBuff
                                    Try
                                        If TypeV.TypeCode = DxfCode.ExtendedDataBinaryChunk Then
                                            Dim oDDoc As XDocument = XDocument.Parse(ByteArrayToStr(TypeV.Value))
                                            sEnvHandlefromSymbol = oDDoc.Descendants("SymbolID")(0).Value
                                            Exit For
                                        End If
                                    Catch ex As System.Exception

                                    End Try
                                Next

                                'Envelope Mapping
                                Dim EnvHandle As Handle
                                Dim sEnvHandleEnt As String
                                ' EnvHandle is assigned only for envelopes. The DBText branch
                                ' below checks IsEnvelope again, so it reads EnvHandle only when
                                ' it has been set.
                                If oBalloonManang.IsEnvelope(oEnt) Then
                                    EnvHandle = oEnt.Handle
                                    sEnvHandleEnt = oEnt.Handle.Value
                                End If
                                ' This inner scan includes oEnt itself, which is harmless because
                                ' each branch is gated by XData or type checks.
                                For Each BallonID As ObjectId In NewEntitiesIDColl
                                    Dim oBalloonEnt As Entity = tr.GetObject(BallonID, OpenMode.ForRead)
                                    ' A balloon is recognised only by the presence of
                                    ' HyDrawBalloon XData. Entities without it fall through to the
                                    ' envelope and port checks.
                                    Dim oBallBuff As ResultBuffer = oBalloonEnt.GetXDataForApplication("HyDrawBalloon")
                                    If Not oBallBuff Is Nothing Then
                                        'Ballon Handle Mapping
                                        Dim sEnvHandlefromBalloon As String = oBalloonManang.GetEntityHandleFromBalloon(oBalloonEnt)
                                        If sEnvHandlefromSymbol = sEnvHandlefromBalloon Then
                                            ' The tag and balloon type must be read before the
                                            ' XData is wiped below, because UpdateHandleForBalloon
                                            ' needs them to rebuild the record.
                                            Dim sReceivedData As String = GetStrFromBuffer(oBallBuff)
                                            Dim oDDoc As XDocument = XDocument.Parse(sReceivedData)
                                            Dim sBalloonTag As String = oDDoc.Descendants("Tag")(0).Value
                                            Dim oBalloonType As XElement = oDDoc.Descendants("BalloonType")(0)
                                            ' The BalloonType text is converted with CInt and then
                                            ' used as the enum value. Text that is not numeric
                                            ' throws, which aborts the whole transaction.
                                            Dim nBalloonTypeIndex As Settings.EnumBalloonType = CInt(oBalloonType.Value)
                                            ' The entity was opened ForRead, so it has to be
                                            ' upgraded before XData can be assigned, and it is
                                            ' downgraded again once the rewrite is done.
                                            oBalloonEnt.UpgradeOpen()
                                            ' A buffer holding only the registered application
                                            ' name removes that application's XData from the
                                            ' entity. This clears the old handle before
                                            ' UpdateHandleForBalloon writes the new one.
                                            oBalloonEnt.XData = New ResultBuffer(
                                        New TypedValue(DxfCode.ExtendedDataRegAppName, "HyDrawBalloon"))
                                            oBallBuff.Dispose()

                                            ' The owner's current handle, oEnt.Handle, is what the
                                            ' balloon will now reference.
                                            oBalloonManang.UpdateHandleForBalloon(oBalloonEnt, oEnt.Handle, nBalloonTypeIndex, sBalloonTag)
                                            oBalloonEnt.DowngradeOpen()
                                        End If
                                    Else
                                        If oBalloonManang.IsEnvelope(oEnt) Then
                                            'Envelope DbText Mapping
                                            If TypeOf oBalloonEnt Is DBText Then
                                                Dim oEnvehDBText As DBText = CType(oBalloonEnt, DBText)
                                                Dim objEnvID As ObjectId
                                                ' The ObjectId is resolved back from the saved
                                                ' handle, which yields the envelope entity that oEnt
                                                ' already refers to. It is then reopened in this
                                                ' transaction.
                                                objEnvID = oDocument.Database.GetObjectId(False, EnvHandle, 0)
                                                Dim oEnvEnt As Entity = tr.GetObject(objEnvID, OpenMode.ForRead)
                                                ' The envelope's VESTHyDrawEnv XML has a DisplayText
                                                ' element whose attribute names are internal text
                                                ' names. The attribute that matches this DBText's
                                                ' internal name receives the DBText's handle.
                                                Dim EnvBuff As ResultBuffer = oEnvEnt.GetXDataForApplication("VESTHyDrawEnv")
                                                Dim sEnvTextInternalName As String = String.Empty
                                                If Not EnvBuff Is Nothing Then
                                                    Dim sEnvHandlefromDbtext As String = oBalloonManang.GetEnvHandleOfDisplayText(oEnvehDBText)
                                                    If sEnvHandlefromSymbol = sEnvHandlefromDbtext Then
                                                        Dim oDDoc As XDocument = XDocument.Parse(GetStrFromBuffer(EnvBuff))
                                                        Dim oDispText As XElement = oDDoc.Descendants("DisplayText")(0)
                                                        For Each EnvchTextData As XAttribute In oDispText.Attributes()
                                                            Dim sAttribName As String = EnvchTextData.Name.ToString
                                                            ' This value is reassigned on every attribute, and
                                                            ' the last one computed is reused below. If the
                                                            ' envelope has no XData or the handles differ, an
                                                            ' empty internal name is passed at the
                                                            ' AddEnvXdataToDisplayText call.
                                                            sEnvTextInternalName = oBalloonManang.ReturnDbTextInternalName(oEnvehDBText)
                                                            If sEnvTextInternalName = sAttribName Then
                                                                oBalloonManang.AddEnvelopeDisplayTextHandle(CType(oEnvEnt, Polyline), sAttribName, oEnvehDBText.Handle.Value)
                                                                Exit For
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                                ' A second, independent step updates the DBText's
                                                ' own HyDrawEnvText XData. It is cleared and rebuilt
                                                ' with the envelope's handle value, written as a
                                                ' decimal string, plus the internal name found
                                                ' above.
                                                Dim oEnvDisplayTextbuff As ResultBuffer = oBalloonEnt.GetXDataForApplication("HyDrawEnvText")
                                                If Not oEnvDisplayTextbuff Is Nothing Then
                                                    Dim sEnvHandlefromDbtext As String = oBalloonManang.GetEnvHandleOfDisplayText(oEnvehDBText)
                                                    If sEnvHandlefromSymbol = sEnvHandlefromDbtext Then
                                                        oBalloonEnt.UpgradeOpen()
                                                        oBalloonEnt.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, "HyDrawEnvText"))
                                                        oEnvDisplayTextbuff.Dispose()
                                                        oBalloonManang.AddEnvXdataToDisplayText(oDocument, tr, oEnvehDBText, EnvHandle.Value.ToString, sEnvTextInternalName)
                                                        oBalloonEnt.DowngradeOpen()
                                                    End If
                                                End If
                                                'Port Symbol envelop mapping
                                            ElseIf TypeOf oBalloonEnt Is BlockReference AndAlso oBalloonManang.IsPortSymbol(oBalloonEnt) Then
                                                ' In the port's EnvelopeData, the ASCII string is
                                                ' the envelope handle, the real is the text index
                                                ' and the distance value is the box flag. If a type
                                                ' code repeats, the last occurrence wins.
                                                Dim EnvelopeDataBuffer As ResultBuffer = oBalloonEnt.GetXDataForApplication("EnvelopeData")
                                                Dim sEnvhandleOfPort As String
                                                Dim nEnvTextIndex As Integer
                                                Dim bEnvBox As Boolean
                                                If Not EnvelopeDataBuffer Is Nothing Then
                                                    For Each TypeV As TypedValue In EnvelopeDataBuffer
                                                        If TypeV.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                                            sEnvhandleOfPort = TypeV.Value.ToString
                                                        ElseIf TypeV.TypeCode = DxfCode.ExtendedDataReal Then
                                                            ' CInt rounds the real to the nearest integer, with
                                                            ' halves going to even. For example, 2.5 gives 2 and
                                                            ' 3.5 gives 4.
                                                            nEnvTextIndex = CInt(TypeV.Value)
                                                        ElseIf TypeV.TypeCode = DxfCode.ExtendedDataDist Then
                                                            bEnvBox = CBool(TypeV.Value)
                                                        End If
                                                    Next
                                                    ' If no ASCII string was present, sEnvhandleOfPort
                                                    ' is Nothing. VB string comparison treats Nothing as
                                                    ' an empty string here.
                                                    If sEnvHandlefromSymbol = sEnvhandleOfPort Then
                                                        oBalloonEnt.UpgradeOpen()
                                                        oBalloonEnt.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, "EnvelopeData"))
                                                        EnvelopeDataBuffer.Dispose()
                                                        ' The port's EnvelopeData is rebuilt with the new
                                                        ' owner's handle, keeping the index and box flag
                                                        ' read above.
                                                        oBalloonManang.UpdatePortXDatawithEnvHandle(oBalloonEnt, oEnt.Handle, nEnvTextIndex, bEnvBox)
                                                        oBalloonEnt.DowngradeOpen()
                                                    End If
                                                End If

                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        ElseIf oBalloonManang.IsHyDrawConnector(oEnt) Then
                            ' Line display text mapping
                            Dim sLineHandlefromSymbol As String = String.Empty
                            ' Connector lines reuse the same ComponentHandleStr XML layout as
                            ' symbols to find their SymbolID.
                            Dim MPropBuff As ResultBuffer = oEnt.GetXDataForApplication("ComponentHandleStr")
                            If Not MPropBuff Is Nothing Then
                                ' Every MText in the new set is gathered here, not only this
                                ' connector's. The handle comparisons below filter out the texts
                                ' that belong to other lines.
                                Dim ObjIDCol As New ObjectIdCollection
                                For Each TypeV As TypedValue In MPropBuff
                                    Try
                                        If TypeV.TypeCode = DxfCode.ExtendedDataBinaryChunk Then
                                            Dim oDDoc As XDocument = XDocument.Parse(ByteArrayToStr(TypeV.Value))
                                            sLineHandlefromSymbol = oDDoc.Descendants("SymbolID")(0).Value
                                            Exit For
                                        End If
                                    Catch ex As System.Exception
                                    End Try
                                Next
                                For Each TempObjID As ObjectId In NewEntitiesIDColl
                                    Dim oTempEnt As Entity = tr.GetObject(TempObjID, OpenMode.ForRead)
                                    If TypeOf oTempEnt Is MText Then
                                        ObjIDCol.Add(oTempEnt.ObjectId)
                                    End If
                                Next
                                If ObjIDCol.Count > 0 Then
                                    ' The pre-pass cross-links paired display texts before the
                                    ' rewrite loop. That loop then skips the other-side partner of
                                    ' each pair.
                                    ProcessOtherSideDisplayText(ObjIDCol, tr, True)
                                    For Each DispObjID As ObjectId In ObjIDCol
                                        Dim oDisp As MText = tr.GetObject(DispObjID, OpenMode.ForRead)
                                        ' Other-side texts are left alone here, and the post-pass
                                        ' copies the rewritten XData onto them from their primary
                                        ' partner.
                                        If Not IsOtherSideDispText(oDisp) Then
                                            Dim objConID As ObjectId
                                            ' This resolves oEnt's own handle back to its
                                            ' ObjectId, so oConnectorEnt is the connector line
                                            ' itself.
                                            objConID = oDocument.Database.GetObjectId(False, oEnt.Handle, 0)
                                            Dim oConnectorEnt As Entity = tr.GetObject(objConID, OpenMode.ForRead)
                                            ' The display-text handle is added to the line only
                                            ' when the line carries VESTHyDraw XData and the
                                            ' text's stored line handle matches the SymbolID.
                                            Dim MTextPropBuff As ResultBuffer = oConnectorEnt.GetXDataForApplication("VESTHyDraw")
                                            Dim sConnectorInternalName As String = String.Empty
                                            If Not MTextPropBuff Is Nothing Then
                                                'add attribute DisplayText handle to connecting line
                                                Dim sDisTextHandlefromLine As String = oConProperty.GetLineHandleOfDispText(oDisp)
                                                If sLineHandlefromSymbol = sDisTextHandlefromLine Then
                                                    oConProperty.AddDisplayTextHandleinConLine(CType(oEnt, Polyline), oDisp.Handle.Value.ToString)
                                                End If

                                            End If

                                            Dim MTextBuff As ResultBuffer = oDisp.GetXDataForApplication("HyDrawConText")
                                            If Not MTextBuff Is Nothing Then
                                                Dim sDisTextHandlefromLine As String = oConProperty.GetLineHandleOfDispText(oDisp)
                                                If sLineHandlefromSymbol = sDisTextHandlefromLine Then
                                                    oDisp.UpgradeOpen()
                                                    ' The text's old HyDrawConText XData is removed,
                                                    ' then rebuilt from the connector polyline by
                                                    ' AddConXdataToDisplayText.
                                                    oDisp.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, "HyDrawConText"))
                                                    MTextBuff.Dispose()
                                                    oConProperty.AddConXdataToDisplayText(tr, oDisp, CType(oConnectorEnt, Polyline))
                                                    oDisp.DowngradeOpen()
                                                End If
                                            End If
                                        End If
                                    Next
                                    ' The post-pass runs after the primaries are rewritten, so the
                                    ' XData copied to other-side texts already points at the new
                                    ' line.
                                    ProcessOtherSideDisplayText(ObjIDCol, tr, False)
                                End If
                            End If

                        End If
                    End If
                Next
                ' Commit is reached only when no exception occurred. Exit Sub skips the Catch, and
                ' the Finally block still runs.
                tr.Commit()
                oBalloonManang = Nothing
                Exit Sub
            Catch ex As System.Exception
                ' Aborting discards every XData rewrite made in this call, including those done
                ' through helpers that received tr.
                tr.Abort()
            Finally
                tr.Dispose()
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Visits each unordered pair (i, j) with i less than j once. With n texts there are n(n-1)/2
    ''' pairs, for example 3 texts give 3 pairs. When BeforeProcessing is True, pairs whose
    ''' HyDrawConText buffers compare equal each store the other's handle. When it is False, the
    ''' other-side text of each linked pair receives its partner's HyDrawConText XData.
    ''' </summary>
    Private Sub ProcessOtherSideDisplayText(TempObjIDCol As ObjectIdCollection, acTrans As Transaction, BeforeProcessing As Boolean)
        Dim i, j As Integer
        Try
            If BeforeProcessing Then
                For i = 0 To TempObjIDCol.Count - 1
                    For j = i + 1 To TempObjIDCol.Count - 1
                        Dim oEntForDelObjID As MText = acTrans.GetObject(TempObjIDCol(i), OpenMode.ForRead)
                        Dim oEntForDelAnnotation As MText = acTrans.GetObject(TempObjIDCol(j), OpenMode.ForRead)

                        ' Texts whose HyDrawConText buffers compare equal are treated as the two
                        ' sides of one display text. Each gets the other's handle, written as a
                        ' decimal string, through UpdateXdataForOtherDisplayText.
                        If oEntForDelObjID.GetXDataForApplication("HyDrawConText") = oEntForDelAnnotation.GetXDataForApplication("HyDrawConText") Then
                            UpdateXdataForOtherDisplayText(oDocument, acTrans, oEntForDelObjID, oEntForDelAnnotation.Handle.Value.ToString)
                            UpdateXdataForOtherDisplayText(oDocument, acTrans, oEntForDelAnnotation, oEntForDelObjID.Handle.Value.ToString)
                        End If
                    Next
                Next
            Else
                For i = 0 To TempObjIDCol.Count - 1
                    For j = i + 1 To TempObjIDCol.Count - 1
                        Dim oEntForDelObjID As MText = acTrans.GetObject(TempObjIDCol(i), OpenMode.ForRead)
                        Dim oEntForDelAnnotation As MText = acTrans.GetObject(TempObjIDCol(j), OpenMode.ForRead)
                        ' A link is recognised only in the i-to-j direction, using i's stored
                        ' OtherDisplayText value. It matches because the pre-pass stored
                        ' Handle.Value.ToString in the same decimal form.
                        If GetOtherDisplayTextHandle(oEntForDelObjID).Equals(oEntForDelAnnotation.Handle.Value.ToString) Then
                            ' Whichever of the two is flagged as the other side becomes the copy
                            ' target, so the flag decides the direction of the copy.
                            If IsOtherSideDispText(oEntForDelObjID) Then
                                oEntForDelObjID.UpgradeOpen()
                                ' Assigning the partner's HyDrawConText buffer replaces this
                                ' text's XData for that application with the partner's rewritten
                                ' data.
                                oEntForDelObjID.XData = oEntForDelAnnotation.GetXDataForApplication("HyDrawConText")
                                oEntForDelObjID.DowngradeOpen()
                            Else
                                oEntForDelAnnotation.UpgradeOpen()
                                oEntForDelAnnotation.XData = oEntForDelObjID.GetXDataForApplication("HyDrawConText")
                                oEntForDelAnnotation.DowngradeOpen()
                            End If
                        End If
                        ' Draw order is adjusted for both texts on every pair, whether or not they
                        ' are linked. With 3 texts, each one is processed twice, and a single text
                        ' is never processed because the inner loop does not run.
                        ChangeDrawOrderForMasking(acTrans, oEntForDelObjID)
                        ChangeDrawOrderForMasking(acTrans, oEntForDelAnnotation)
                    Next
                Next
            End If
        Catch ex As System.Exception

        End Try
    End Sub
    ''' <summary>
    ''' GetXDataForApplication returns the registered application name first, so index 1 is the
    ''' stored partner handle string. A missing buffer, or one with fewer than two items, yields an
    ''' empty string, and the Catch turns the out-of-range access into that same result.
    ''' </summary>
    Public Function GetOtherDisplayTextHandle(DisplayText As MText) As String
        Try
            Dim Xbuffer As ResultBuffer = DisplayText.GetXDataForApplication("OtherDisplayText")
            If Not Xbuffer Is Nothing Then
                Return CStr(Xbuffer.AsArray()(1).Value)
            End If
        Catch

        End Try
        Return String.Empty
    End Function
End Class
