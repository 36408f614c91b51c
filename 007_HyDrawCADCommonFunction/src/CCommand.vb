' Part of the CCommand class: it holds shared constants and per-document state, and helpers for
' status-bar messages and for finding envelope lines near a bounding box. It also places
' terminator blocks on symbol ports. Constructors bind an instance to a document and read its
' settings, and every method then works on acDoc. Terminator insertion loads the PortTerminator
' definition from the symbol library when the drawing lacks it, places a reference at the port's
' model-space position, and tags it with XML xdata naming the symbol and port handles.
' ShowStatusMessage must run before UpdateStausMessage or HideStausMessage, which rely on the pane
' state it leaves in fields.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors

Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_InsertSymbol
Imports HyDrawSystem


Imports System.IO

Partial Public Class CCommand

    Private Const StackXData As String = "StackData"

    Private Const SymbolPortBlockName As String = "PORT"

    Private Const SymbolPortNameTag As String = "PORT_NAME"

#Region "Envelope envelope "
    Private Const EnvelopeXdataAppName As String = "VESTHyDrawEnv"
    Public Const StrEnvHandle As String = "HyDrawEnvHandle"
    Public Const DisplayEnvTextAppName As String = "HyDrawEnvText"

    Private Const strRootElement As String = "HyDrawEnveloope"
    Private Const strDisplayText As String = "DisplayText"
#End Region

#Region "Terminator"
    ''' <summary>
    ''' Any xdata application name must exist in the RegAppTable before an entity can carry xdata
    ''' under it; AddXdataToTerminator registers this one on first use.
    ''' </summary>
    Private Const TerminatorXdataAppName As String = "HyDrawTerminator"
#End Region

    ''' <summary>
    ''' Shared, so its contents persist across CCommand instances and command invocations in the
    ''' same session rather than being reset per object.
    ''' </summary>
    Private Shared AlreadyMovedOrificeDisks As New ObjectIdCollection

    Private Shared IsInsideDict As New System.Collections.Generic.Dictionary(Of String, Boolean)

    Private acDoc As Document
    Private oSymbolProperty As SymbolProperty
    Private oUtility As HyDrawCAD2021_Utility.Settings
    ''' <summary>
    ''' Filled by ShowStatusMessage with every pane it hid; HideStausMessage walks it to make those
    ''' panes visible again.
    ''' </summary>
    Private acPanesMadeInvisible As Collection
    ''' <summary>
    ''' The one pane ShowStatusMessage adds. It stays Nothing until that call, so UpdateStausMessage
    ''' must not run earlier.
    ''' </summary>
    Private statusPane As Autodesk.AutoCAD.Windows.Pane

    Private Shared acEnvColor As Color

    Private TopPortObjID As ObjectId
    Private LeftPortObjID As ObjectId
    Private ReferenceName As String
    Private DS As String
    Private SGP As String
    Private CT As String
    Private btrname As String
    Private Alignment As String
    Private NewLineHandle As String
    ''' <summary>
    ''' Declared WithEvents so Handles clauses in this class can react to events raised by whatever
    ''' database is assigned here.
    ''' </summary>
    Private WithEvents odb As Database
    Private PrevEnvelopeLine As String = String.Empty
    Private CurrentEnvelopeLine As String = String.Empty
    Public ErasedConn As List(Of Polyline)


    ''' <summary>
    ''' Binds to whichever document is active when the instance is created, and reads that
    ''' document's settings into oUtility.
    ''' </summary>
    Sub New()
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        oSymbolProperty = New SymbolProperty(acDoc)
        oUtility = CUtility.ReadData(acDoc)
    End Sub


    ''' <summary>
    ''' Same setup as the parameterless constructor, but for an explicitly given document, which
    ''' need not be the active one.
    ''' </summary>
    Public Sub New(ByVal Doc As Document)

        acDoc = Doc
        oSymbolProperty = New SymbolProperty(acDoc)
        oUtility = CUtility.ReadData(acDoc)
    End Sub

    Private oResManager As RenneRo.ResManager
    ''' <summary>
    ''' Creates the resource manager lazily on first use and reuses it for every later lookup on
    ''' this instance.
    ''' </summary>
    Private Function GetResManagerObject() As RenneRo.ResManager
        If oResManager Is Nothing Then
            oResManager = New RenneRo.ResManager
        End If
        Return oResManager
    End Function

    Private oConnCompletedCollection As ObjectIdCollection
    Private mvarComponent As HyDrawSystem.Component
    Private oHydrwSystem As New HyDrawSystem.HyDSystem

    Private Shared StackMaxPoint, StackMinPoint As Point3d
    ''' <summary>
    ''' Walks model space and keeps each line that isEnvelopeLine accepts and that lies near the
    ''' box's min or max corner. A horizontal line qualifies within DeltaY and a vertical one within
    ''' DeltaX. Example: extents (0,0)-(10,4) give DeltaY 2.2 and DeltaX 5.5. A horizontal segment
    ''' at y=2 spanning x=-5..20 is 2 from (0,0), so it is kept. Lines that are neither horizontal
    ''' nor vertical are never collected.
    ''' </summary>
    Private Shared Function GetEnvelopeLinePassingThrough(ByVal acDoc As Document, ByVal acTrans As Transaction, ByVal Extents As Extents3d) As ObjectIdCollection
        ' Half the box height or width, widened by 10 percent so lines slightly outside the box
        ' still count.
        Dim DeltaY As Double = (Extents.MaxPoint.Y - Extents.MinPoint.Y) / 2 * 1.1
        Dim DeltaX As Double = (Extents.MaxPoint.X - Extents.MinPoint.X) / 2 * 1.1
        Dim EnvelopeLineCol As New ObjectIdCollection
        Try
            Dim acBlkTbl As BlockTable
            Dim acBlkTblRec As BlockTableRecord
            Dim acBlkTblRecEnum As BlockTableRecordEnumerator

            acBlkTbl = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)

            acBlkTblRec = acTrans.GetObject(acBlkTbl.Item(BlockTableRecord.ModelSpace),
                                           OpenMode.ForRead)
            acBlkTblRecEnum = acBlkTblRec.GetEnumerator()
            While acBlkTblRecEnum.MoveNext
                Dim DBObj As DBObject = acTrans.GetObject(acBlkTblRecEnum.Current, OpenMode.ForRead)
                If TypeOf (DBObj) Is Line Then
                    If isEnvelopeLine(acTrans, DBObj) Then
                        Dim Lin As Line = DBObj
                        Dim LineVector = Lin.StartPoint.GetVectorTo(Lin.EndPoint)
                        Dim LineNormalVector = LineVector.GetNormal
                        ' With extend False the closest point lies on the finite segment, so a
                        ' short line far to one side of the corner measures its end distance.
                        Dim MinPointDist As Double = Extents.MinPoint.DistanceTo(Lin.GetClosestPointTo(Extents.MinPoint, False))
                        ' A direction parallel to the X axis means a horizontal line, whose offset
                        ' from the corner is vertical, hence the comparison with DeltaY.
                        If LineNormalVector.IsParallelTo(Vector3d.XAxis) Then
                            If MinPointDist <= DeltaY Then
                                EnvelopeLineCol.Add(Lin.ObjectId)
                            End If
                        ElseIf LineNormalVector.IsParallelTo(Vector3d.YAxis) Then
                            If MinPointDist <= DeltaX Then
                                EnvelopeLineCol.Add(Lin.ObjectId)
                            End If
                        End If
                        ' The max corner is tested only when the min corner did not already add
                        ' the line, so no ID is added twice.
                        If Not EnvelopeLineCol.Contains(Lin.ObjectId) Then
                            Dim MaxPointDist As Double = Extents.MaxPoint.DistanceTo(Lin.GetClosestPointTo(Extents.MaxPoint, False))
                            If LineNormalVector.IsParallelTo(Vector3d.XAxis) Then
                                If MaxPointDist <= DeltaY Then
                                    EnvelopeLineCol.Add(Lin.ObjectId)
                                End If
                            ElseIf LineNormalVector.IsParallelTo(Vector3d.YAxis) Then
                                If MaxPointDist <= DeltaX Then
                                    EnvelopeLineCol.Add(Lin.ObjectId)
                                End If
                            End If
                        End If
                    End If
                End If
            End While
        Catch
        End Try
        ' Any exception during the walk is swallowed, and the lines collected up to that point are
        ' returned.
        Return EnvelopeLineCol
    End Function


    ''' <summary>
    ''' Hides every currently visible status-bar pane, remembers them, and adds a single plain-text
    ''' pane showing Message.
    ''' </summary>
    Public Sub ShowStatusMessage(ByVal Message As String)
        Try
            acPanesMadeInvisible = New Collection
            For Each acPane As Autodesk.AutoCAD.Windows.Pane In Application.StatusBar.Panes
                If acPane.Visible Then
                    acPanesMadeInvisible.Add(acPane)
                    acPane.Visible = False
                End If
            Next
            statusPane = New Autodesk.AutoCAD.Windows.Pane
            With statusPane
                .Enabled = True
                .Visible = True
                .Style = Autodesk.AutoCAD.Windows.PaneStyles.PlainText
                .Text = Message
            End With
            Autodesk.AutoCAD.ApplicationServices.Application.StatusBar.Panes.Add(statusPane)
            Autodesk.AutoCAD.ApplicationServices.Application.StatusBar.Update()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime exceptions are caught here; the error text is followed by a
            ' localized resource string.
            MsgBox(ex.Message + GetResManagerObject.GetString("ShowStatusMessage"))
        End Try
    End Sub


    ''' <summary>
    ''' Restores the panes hidden by ShowStatusMessage and removes the added pane. Any exception is
    ''' swallowed, including the one raised when ShowStatusMessage was never called and the
    ''' collection is Nothing.
    ''' </summary>
    Public Sub HideStausMessage()
        Try

            For Each acPane As Autodesk.AutoCAD.Windows.Pane In acPanesMadeInvisible
                acPane.Visible = True
            Next
            Application.StatusBar.Panes.Remove(statusPane)
            Application.StatusBar.Update()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Changes the text of the existing pane in place; it requires statusPane to have been created
    ''' by ShowStatusMessage.
    ''' </summary>
    Public Sub UpdateStausMessage(ByVal NewMessage As String)
        statusPane.Text = NewMessage
        Application.StatusBar.Update()
    End Sub

#Region "Terminator"


    ''' <summary>
    ''' To add terminator in drawing
    ''' </summary>
    ''' 
    <Autodesk.AutoCAD.Runtime.CommandMethod("Ter")>
    Public Sub InsertTermininator()
        ' The "Ter" command loops, placing one terminator per port selection. It stops when
        ' SelectSymbolPort returns False or an AutoCAD exception occurs. Each pass runs in its own
        ' transaction and document lock.
        Dim bLeave As Boolean = False
        Dim SymbolObjID, PortObjID As ObjectId
        Dim TerminatorBlkName As String = "PortTerminator"
        Dim oUtility As New HyDrawCAD2021_Utility.CUtility
        Dim dwgFileName As String = oUtility.SymbolLibraryPath + "\Miscellaneous Symbols\dwg\" + TerminatorBlkName + ".dwg"

        ' The library file is checked once before the loop; without it the command reports the
        ' problem and ends without prompting.
        If System.IO.File.Exists(dwgFileName) = False Then
            MsgBox(GetResManagerObject.GetString("TerminatorSymbolNotExistInLibrary"), vbOKOnly, GetResManagerObject.GetString("InsertTerminator"))
            Exit Sub
        End If
        While bLeave = False
            If SelectSymbolPort(acDoc, SymbolObjID, PortObjID, GetResManagerObject.GetString("SelectSymbolPort"), False) = True Then
                Dim acDbtrans As Transaction
                ' Get the current document and database
                acDbtrans = acDoc.Database.TransactionManager.StartTransaction
                ' The lock allows writing to the document while the command modifies it outside
                ' the normal command context.
                Dim LockDoc As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, Nothing)
                Try
                    ' Get the block table from the drawing
                    Dim acBlkTbl As BlockTable
                    acBlkTbl = acDbtrans.GetObject(acDoc.Database.BlockTableId,
                                                    OpenMode.ForRead)

                    ' Get the block table record (BTR) objects from the BT
                    Dim BlkTblRecArrow As BlockTableRecord
                    Dim BlkRecArrow_InClick As BlockTableRecord
                    Dim ArwObjID As ObjectId

                    BlkTblRecArrow = acDbtrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                            OpenMode.ForWrite)

                    ' An existing definition is reused. Otherwise the library drawing is inserted
                    ' as a new block and renamed, so later calls find it by name.
                    If acBlkTbl.Has(TerminatorBlkName) Then
                        BlkRecArrow_InClick = acDbtrans.GetObject(acBlkTbl.Item(TerminatorBlkName),
                                                                  OpenMode.ForRead)

                        ArwObjID = BlkRecArrow_InClick.Id
                    Else
                        ' Load the Arrow
                        Using extDB As New Database(False, True)
                            extDB.ReadDwgFile(dwgFileName, IO.FileShare.Read, True, "")
                            ArwObjID = acDoc.Database.Insert(String.Empty, extDB, True)
                        End Using

                        Dim BlkTblRecArrowExtDwg As BlockTableRecord = acDbtrans.GetObject(ArwObjID,
                                                                                                OpenMode.ForWrite)

                        BlkTblRecArrowExtDwg.Name = TerminatorBlkName
                        BlkTblRecArrowExtDwg.Dispose()
                    End If

                    Dim TerminatorBlkRef As BlockReference
                    Dim PortBlkRef As BlockReference
                    PortBlkRef = acDbtrans.GetObject(PortObjID, OpenMode.ForRead)

                    Dim SymbolBlkRef As BlockReference
                    SymbolBlkRef = acDbtrans.GetObject(SymbolObjID, OpenMode.ForWrite)

                    ' The port's Position is in the symbol's block coordinates. BlockTransform
                    ' maps it to model space, e.g. port (2,0) in a symbol inserted unrotated at
                    ' scale 1 at (100,50) becomes (102,50).
                    Dim InsPoint As Point3d = PortBlkRef.Position
                    Dim ArwPoint3D As Point3d = InsPoint.TransformBy(SymbolBlkRef.BlockTransform)
                    TerminatorBlkRef = New BlockReference(ArwPoint3D, ArwObjID)
                    Dim oUtil As Settings = CUtility.ReadData(acDoc)
                    Dim DefaultScale As Double = 1.0
                    ' Metric drawings get a fixed scale of 0.03937 and others 1.0. The other
                    ' overload instead copies the symbol's scale.
                    If oUtil.DrawingUnit = Settings.EnumUnitType.kMetric Then
                        DefaultScale = 0.03937
                    End If
                    TerminatorBlkRef.ScaleFactors = New Scale3d(DefaultScale)

                    DefaultScale = 0

                    Dim AngleInX As Double = GetTerminatorRotation(ArwPoint3D, SymbolBlkRef, PortBlkRef)

                    ' GetTerminatorRotation returns degrees while Rotation takes radians, so 90
                    ' becomes about 1.5708.
                    TerminatorBlkRef.Rotation = (AngleInX * System.Math.PI) / 180

                    BlkTblRecArrow.AppendEntity(TerminatorBlkRef)
                    acDbtrans.AddNewlyCreatedDBObject(TerminatorBlkRef, True)
                    AddXdataToTerminator(acDbtrans, TerminatorBlkRef, SymbolBlkRef.Handle.Value, PortBlkRef.Handle.Value)
                    ' The port was opened for read; it must be upgraded to write before its XData
                    ' can be assigned.
                    PortBlkRef.UpgradeOpen()


                    ' Add Xdata which contains connection Object ID. 
                    ' This Xdata will be use while connecting symbol which has Terminator Symbol.
                    Dim oRegAppTable As RegAppTable
                    oRegAppTable = acDbtrans.GetObject(acDoc.Database.RegAppTableId, OpenMode.ForRead)
                    Dim TerminatorHandleRegAppName As String = "TerminatorHandle"
                    ' The "TerminatorHandle" application name is registered on first use, because
                    ' assigning xdata under an unregistered name fails.
                    If oRegAppTable.Has(TerminatorHandleRegAppName) = False Then
                        oRegAppTable.UpgradeOpen()
                        Dim oRegAppTableRecord As New RegAppTableRecord
                        oRegAppTableRecord.Name = TerminatorHandleRegAppName
                        oRegAppTable.Add(oRegAppTableRecord)
                        acDbtrans.AddNewlyCreatedDBObject(oRegAppTableRecord, True)
                    End If
                    Dim rb As ResultBuffer
                    rb = New ResultBuffer
                    rb.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, TerminatorHandleRegAppName))
                    ' Stores the new terminator's handle on the port, so a later connection to
                    ' this port can find its terminator. Assigning XData for this application
                    ' replaces any earlier value under it.
                    rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, TerminatorBlkRef.Handle.Value))
                    ' Save XData to entity 
                    PortBlkRef.XData = rb
                    PortBlkRef.DowngradeOpen()

                    ' Flags the symbol's graphics as changed so it is redrawn after commit.
                    SymbolBlkRef.RecordGraphicsModified(True)
                    SymbolBlkRef.DowngradeOpen()

                    acDbtrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' An AutoCAD exception discards this pass's changes and also ends the loop.
                    ' Other exception types are not caught and leave the command after Finally
                    ' runs.
                    acDbtrans.Abort()
                    bLeave = True
                Finally
                    ' Runs on every path, releasing the lock and then disposing the transaction
                    ' whether it was committed or aborted.
                    LockDoc.Dispose()
                    acDbtrans.Dispose()
                End Try

            Else
                bLeave = True
            End If
        End While
    End Sub


    ''' <summary>
    ''' Non-interactive variant: the port is located by handle inside the given symbol, and one
    ''' terminator is placed in a single transaction. Unlike the command, it copies the symbol's
    ''' scale and does not write TerminatorHandle xdata onto the port.
    ''' </summary>
    Public Sub InsertTermininator(ByVal SymbolObjID As ObjectId, ByVal PortHandle As String)
        Dim TerminatorBlkName As String = "PortTerminator"
        Dim oUtility As New HyDrawCAD2021_Utility.CUtility
        Dim dwgFileName As String = oUtility.SymbolLibraryPath + "\Miscellaneous Symbols\dwg\" + TerminatorBlkName + ".dwg"

        If System.IO.File.Exists(dwgFileName) = False Then
            MsgBox(GetResManagerObject.GetString("TerminatorSymbolNotExistInLibrary"), vbOKOnly, GetResManagerObject.GetString("InsertTerminator"))
            Exit Sub
        End If
        Dim acDbtrans As Transaction
        ' Get the current document and database
        acDbtrans = acDoc.Database.TransactionManager.StartTransaction
        Dim LockDoc As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, Nothing)
        Try
            ' Get the block table from the drawing
            Dim acBlkTbl As BlockTable
            acBlkTbl = acDbtrans.GetObject(acDoc.Database.BlockTableId,
                                            OpenMode.ForRead)

            ' Get the block table record (BTR) objects from the BT
            Dim BlkTblRecArrow As BlockTableRecord
            Dim BlkRecArrow_InClick As BlockTableRecord
            Dim ArwObjID As ObjectId

            BlkTblRecArrow = acDbtrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                    OpenMode.ForWrite)

            If acBlkTbl.Has(TerminatorBlkName) Then
                BlkRecArrow_InClick = acDbtrans.GetObject(acBlkTbl.Item(TerminatorBlkName),
                                                          OpenMode.ForRead)

                ArwObjID = BlkRecArrow_InClick.Id
            Else
                ' Load the Arrow
                Using extDB As New Database(False, True)
                    extDB.ReadDwgFile(dwgFileName, IO.FileShare.Read, True, "")
                    ArwObjID = acDoc.Database.Insert(String.Empty, extDB, True)
                End Using

                Dim BlkTblRecArrowExtDwg As BlockTableRecord = acDbtrans.GetObject(ArwObjID,
                                                                                        OpenMode.ForWrite)

                BlkTblRecArrowExtDwg.Name = TerminatorBlkName
                BlkTblRecArrowExtDwg.Dispose()
            End If

            Dim SymbolBlkRef As BlockReference = acDbtrans.GetObject(SymbolObjID, OpenMode.ForWrite)

            ' Resolves the port handle to the port block's ObjectId within this symbol, so the
            ' same lookup as for an interactive pick can follow.
            Dim PortObjID As ObjectId = GetPortObjId(acDbtrans, SymbolBlkRef, PortHandle)

            Dim PortBlkRef As BlockReference = acDbtrans.GetObject(PortObjID, OpenMode.ForRead)

            Dim InsPoint As Point3d = PortBlkRef.Position
            Dim ArwPoint3D As Point3d = InsPoint.TransformBy(SymbolBlkRef.BlockTransform)
            Dim TerminatorBlkRef As BlockReference = New BlockReference(ArwPoint3D, ArwObjID)
            ' Get the Terminator Symbol scale from symbol.
            TerminatorBlkRef.ScaleFactors = SymbolBlkRef.ScaleFactors
            Dim AngleInX As Double = GetTerminatorRotation(ArwPoint3D, SymbolBlkRef, PortBlkRef)

            TerminatorBlkRef.Rotation = (AngleInX * System.Math.PI) / 180

            BlkTblRecArrow.AppendEntity(TerminatorBlkRef)
            acDbtrans.AddNewlyCreatedDBObject(TerminatorBlkRef, True)
            AddXdataToTerminator(acDbtrans, TerminatorBlkRef, SymbolBlkRef.Handle.Value, PortBlkRef.Handle.Value)
            acDbtrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

            ' On an AutoCAD exception nothing is committed, and the caller gets no indication of
            ' failure.
            acDbtrans.Abort()

        Finally
            LockDoc.Dispose()
            acDbtrans.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' To save inserted terminator block reference id in symbol
    ''' </summary>
    ''' <param name="acTrans"></param>
    ''' <param name="TerminBlkRef"></param>
    ''' <param name="SymbolHandle"></param>
    ''' <param name="PortHandle"></param>
    ''' <remarks></remarks>
    Private Sub AddXdataToTerminator(ByVal acTrans As Transaction, ByVal TerminBlkRef As BlockReference, ByVal SymbolHandle As String, ByVal PortHandle As String)
        Dim oRegAppTable As RegAppTable
        Dim oResultBuffer As ResultBuffer
        Try
            ' Opened for write up front because the application name may need to be added.
            oRegAppTable = acTrans.GetObject(acDoc.Database.RegAppTableId, OpenMode.ForWrite)

            If oRegAppTable.Has(TerminatorXdataAppName) = False Then
                ' Add Regappid for terminator xdata.
                Dim oRegAppTableRecord As New RegAppTableRecord()
                oRegAppTableRecord.Name = TerminatorXdataAppName
                oRegAppTable.Add(oRegAppTableRecord)
                acTrans.AddNewlyCreatedDBObject(oRegAppTableRecord, True)
            End If
            Dim xDoc As New System.Xml.Linq.XDocument
            Dim RootElement As New System.Xml.Linq.XElement("TerminatorInfo")
            Dim xElem As New System.Xml.Linq.XElement("SymbolHandle", SymbolHandle)
            RootElement.Add(xElem)
            xElem = New System.Xml.Linq.XElement("PortHandle", PortHandle)
            RootElement.Add(xElem)
            xDoc.Add(RootElement)
            Dim xmlString As String = xDoc.ToString()
            oResultBuffer = New ResultBuffer()
            oResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, TerminatorXdataAppName))

            ' ASCII encoding maps any non-ASCII character to '?'. The handle values written here
            ' are digits only, so they survive unchanged.
            Dim enc As New System.Text.ASCIIEncoding()
            oResultBuffer.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, enc.GetBytes(xmlString)))
            ' Replaces whatever xdata the terminator already had under this application name.
            TerminBlkRef.XData = oResultBuffer
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' A failure leaves the terminator without xdata, but the caller's transaction
            ' continues and may still commit the block reference.
            Exit Sub
        End Try
    End Sub


#End Region


End Class
