' Maintains a design-note icon for a drawing entity: a block reference inserted from
' DesignNote.dwg in the program folder, placed a fixed distance above the entity's item point on
' the non-plottable DesignNote layer. The icon and the entity point at each other through xdata.
' The icon carries HyDrawDesignNotes xdata holding UTF-8 XML with a Tag and the entity's handle
' value, and the entity carries DesignNoteIconToEntity xdata holding the icon's handle value as a
' decimal string. DrawDesignNote and RemoveDesignNote find the icon by scanning every
' HyDrawDesignNotes entity for a matching SymbolID, while GetDesignNote and RelocateDesignNoteIcon
' follow the entity's own link to the icon. Inserting the icon and writing its xdata each start a
' separate transaction inside the caller's.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports ZalviNex2021_Utility
Imports System.Text
Imports ZalviNex_InsertSymbol

Partial Public Class HelperClass
    Public Shared attributeDef As AttributeDefinition

    Private Shared mMe As HelperClass
    ''' <summary>
    ''' The constructor is protected and every member shown is Shared, so callers use the methods
    ''' without creating an instance.
    ''' </summary>
    Protected Sub New()
    End Sub


    ''' <summary>
    ''' Erases the icon found by the xdata scan; AutoCAD runtime errors are swallowed, so a missing
    ''' or locked icon leaves the drawing unchanged. The entity's DesignNoteIconToEntity link is not
    ''' cleared here, but GetDesignNote rejects an erased id, so the stale link then yields False.
    ''' </summary>
    Public Shared Sub RemoveDesignNote(acTrans As Transaction, ByVal oEntity As Entity)

        Dim oDesignNoteEnt As Entity
        Try
            oDesignNoteEnt = GetSymbolDesignNoteIcon(acTrans, oEntity)
            If oDesignNoteEnt Is Nothing = False Then
                ' The scan opened the icon for read, so it must be upgraded before Erase can
                ' modify it.
                oDesignNoteEnt.UpgradeOpen()
                If oDesignNoteEnt.IsErased = False Then
                    oDesignNoteEnt.Erase()
                End If
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws the icon above the entity's ITEM# position unless one already exists, and links a
    ''' newly drawn icon to the entity. Calling it again on the same entity finds the existing icon
    ''' and adds no second one.
    ''' </summary>
    Public Shared Sub DrawDesignNote(acTrans As Transaction, ByVal oEntity As Entity)

        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim iLayerColor As Integer = -1
        Dim ptItem As Point3d
        Dim BlankCollection As Collection = Nothing
        Dim oDesignNoteEnt As Entity
        Dim ItemTagID_DesignNote As ObjectId
        Dim cltSymbolIDs As New ObjectIdCollection
        Dim cltDes_Note_IDs As New ObjectIdCollection

        oDesignNoteEnt = GetSymbolDesignNoteIcon(acTrans, oEntity)
        GetDesignNoteGeometryData(ptItem, "ITEM#", oEntity, acTrans)
        ' The origin is treated as "no item position", so no icon is drawn and the entity's
        ' visibility is left unchanged.
        If ptItem = New Autodesk.AutoCAD.Geometry.Point3d(0, 0, 0) Then

        Else
            ' When an icon already exists, DrawItemIDDesignNote skips insertion and returns a null
            ' ObjectId.
            ItemTagID_DesignNote = DrawItemIDDesignNote(oEntity, ptItem, oDesignNoteEnt)
            ' Xdata is written only for a freshly inserted icon, because the existing icon and the
            ' entity are already linked.
            If oDesignNoteEnt Is Nothing Then
                AddXdataToDesignNote(ItemTagID_DesignNote, oEntity, "ITEM#")
            End If
            oEntity.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Returns the first icon in the drawing whose HyDrawDesignNotes XML names this entity's
    ''' handle, or Nothing. Any exception, including a failed selection, also yields Nothing.
    ''' </summary>
    Private Shared Function GetSymbolDesignNoteIcon(acTrans As Transaction, oEntity As Entity) As Entity
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim filterList As TypedValue()
        Dim sfDesignNote As SelectionFilter
        Dim selresDesignNote As PromptSelectionResult
        Dim mSSDesignNote As SelectionSet
        Dim mObjIDs() As ObjectId
        Dim mobjectId As ObjectId
        Dim mDesignNote As Entity
        Dim SymbolHandle As String
        Dim designNoteRsb As ResultBuffer
        Try


            ReDim filterList(0)
            ' Group code 1001 filters on the xdata application name, so every entity carrying
            ' HyDrawDesignNotes xdata is selected regardless of layer or type.
            filterList(0) = New TypedValue(DxfCode.ExtendedDataRegAppName, "HyDrawDesignNotes")
            sfDesignNote = New SelectionFilter(filterList)

            ' SelectAll searches the whole drawing without prompting, so the cost grows with the
            ' number of icons present.
            selresDesignNote = doc.Editor.SelectAll(sfDesignNote)

            mSSDesignNote = selresDesignNote.Value

            If selresDesignNote.Status = PromptStatus.OK Then
                mSSDesignNote = selresDesignNote.Value

                If mSSDesignNote Is Nothing = False Then
                    mObjIDs = mSSDesignNote.GetObjectIds
                    For Each mobjectId In mObjIDs

                        mDesignNote = acTrans.GetObject(mobjectId, OpenMode.ForRead)
                        designNoteRsb = mDesignNote.GetXDataForApplication("HyDrawDesignNotes")
                        SymbolHandle = String.Empty
                        ' The tag written into SymbolHandle is not used here; only the match
                        ' result decides the return.
                        If isDesignNoteBelongsToSymbol(oEntity.Handle, designNoteRsb, SymbolHandle) Then
                            Return mDesignNote
                        End If
                    Next
                End If
            End If

        Catch ex As System.Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Decodes bytes as UTF-8, the same encoding AddXdataToDesignNote uses when it stores the XML.
    ''' </summary>
    Public Shared Function ByteArrayToStr(ByVal dBytes() As Byte) As String
        Dim UTF As New UTF8Encoding()
        Return UTF.GetString(dBytes)

    End Function

    ''' <summary>
    ''' Walks every xdata item and returns True at the first binary chunk whose XML SymbolID equals
    ''' the handle value, also returning that XML's Tag through TagName. A chunk that fails to parse
    ''' or lacks the elements is skipped, so one bad item does not stop the search.
    ''' </summary>
    Private Shared Function isDesignNoteBelongsToSymbol(SymbolID As Handle, xDataResBuffer As ResultBuffer, ByRef TagName As String) As Boolean

        If xDataResBuffer Is Nothing Then Return False

        Dim enumXDataResbuffer As ResultBufferEnumerator

        enumXDataResbuffer = xDataResBuffer.GetEnumerator
        Dim tValue As TypedValue
        Dim xmlDocument As XDocument
        Dim xmlString As String
        Dim sSymbolID As String

        While enumXDataResbuffer.MoveNext

            tValue = enumXDataResbuffer.Current
            Try
                If tValue.TypeCode = DxfCode.ExtendedDataBinaryChunk Then


                    ' A stored chunk looks like
                    ' <DesignNoteInfo>ITEM#<Tag>ITEM#</Tag><SymbolID>1234</SymbolID></DesignNoteInfo>,
                    ' since AddXdataToDesignNote writes the handle's numeric value in decimal.
                    xmlString = ByteArrayToStr(tValue.Value)
                    xmlDocument = XDocument.Parse(xmlString)

                    'determine SymbolID of DesignNote belongs to
                    sSymbolID = xmlDocument.Descendants("SymbolID")(0).Value

                    ' SymbolID holds the decimal form of Handle.Value, so it is parsed as a number
                    ' and compared with the Long handle value rather than with the hex Handle
                    ' text.
                    If CDbl(sSymbolID) = SymbolID.Value Then

                        'detemine TagName of DesignNote
                        TagName = xmlDocument.Descendants("Tag")(0).Value

                        Return True

                    End If

                End If
            Catch ex As System.Exception

            End Try


        End While

        Return False


    End Function

    ''' <summary>
    ''' Follows the entity's DesignNoteIconToEntity link to the icon and opens it for read into
    ''' oDesignNote. Returns False when the link is absent, unparsable, null or points to an erased
    ''' object.
    ''' </summary>
    Public Shared Function GetDesignNote(acTrans As Transaction, blkEntity As Entity, ByRef oDesignNote As BlockReference) As Boolean
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim objID As ObjectId
        Dim idx As Integer
        Dim rsb As ResultBuffer
        Dim enumRsb As ResultBufferEnumerator
        Dim tValue As TypedValue
        Dim sHandle As String
        Dim DesignNoteHandle As Handle


        Try

            rsb = blkEntity.GetXDataForApplication("DesignNoteIconToEntity")

            If rsb Is Nothing = False Then
                enumRsb = rsb.GetEnumerator


                While enumRsb.MoveNext

                    tValue = enumRsb.Current
                    Try
                        If tValue.TypeCode = DxfCode.ExtendedDataAsciiString Then

                            sHandle = tValue.Value


                            ' Only the first ASCII string is read; AddXdataToDesignNote stores
                            ' exactly one, the icon handle.
                            Exit While

                        End If
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception

                    End Try

                End While

            End If
            Try
                ' The stored string is decimal, so CLng converts it directly. If it is missing or
                ' malformed the inner Catch leaves objID null, and the method returns False.
                DesignNoteHandle = New Handle(CLng(sHandle))
                objID = acDoc.Database.GetObjectId(False, DesignNoteHandle, idx)
            Catch
            End Try
            If objID.IsNull = False And objID.IsErased = False Then

                ' The result is cast to BlockReference, which is the type DrawItemIDDesignNote
                ' appends.
                oDesignNote = acTrans.GetObject(objID, OpenMode.ForRead)
                Return True

            End If


        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Finally
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Moves the linked icon by the translation part of displacement. For port symbols the given
    ''' matrix is ignored and replaced by the offset needed to put the icon at its standard spot
    ''' above the item point.
    ''' </summary>
    Public Shared Sub RelocateDesignNoteIcon(acTrans As Transaction, oEntity As Entity, displacement As Matrix3d, Optional isPortSymbol As Boolean = False)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ptItem As Point3d
        Dim ptItemDeltaXY, pt2 As Point3d
        Dim ptNewDesignNote As Point3d
        Dim oDesignNote As BlockReference
        Dim oSettings As Settings
        Try
            oSettings = ZalviNex2021_Utility.CUtility.ReadData(acDoc)

            oDesignNote = Nothing
            If GetDesignNote(acTrans, oEntity, oDesignNote) Then
                'determine new location for DesignNote
                GetDesignNoteGeometryData(ptItem, "ITEM#", oEntity, acTrans)
                ' DrawingUnit 1 uses the 0.152 offset and any other value uses 3.4, the same
                ' distances DrawItemIDDesignNote applies.
                If oSettings.DrawingUnit = 1 Then
                    ptItemDeltaXY = New Point3d(ptItem.X, ptItem.Y + 0.152, ptItem.Z)
                Else
                    ptItemDeltaXY = New Point3d(ptItem.X, ptItem.Y + 3.4, ptItem.Z)
                End If

                If isPortSymbol Then
                    ' Example: icon at (10,20), item point (12,22), metric gives target (12,25.4)
                    ' and displacement (2,5.4).
                    displacement = Autodesk.AutoCAD.Geometry.Matrix3d.Displacement((oDesignNote.Position).GetVectorTo(ptItemDeltaXY))


                End If
                ' The origin of the matrix's coordinate system is where it maps (0,0,0), i.e. its
                ' translation. The icon is therefore shifted only, never rotated or scaled, even
                ' if the matrix does so.
                pt2 = (displacement.CoordinateSystem3d).Origin

                ' Z is forced to 0, so the icon always lies in the XY plane whatever Z the entity
                ' or displacement has.
                ptNewDesignNote = New Point3d(oDesignNote.Position.X + pt2.X, oDesignNote.Position.Y + pt2.Y, 0.0)
                oDesignNote.UpgradeOpen()
                oDesignNote.Position = ptNewDesignNote

            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Inserts a new icon block above center and returns the new BlockReference id. A null id is
    ''' returned when designNote is already set, when DesignNote.dwg is missing or when the insert
    ''' fails.
    ''' </summary>
    Private Shared Function DrawItemIDDesignNote(ByRef oEntity As Entity, center As Point3d, Optional ByRef designNote As Entity = Nothing) As ObjectId
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim blkObjID As New ObjectId
        Dim oSetting As ZalviNex2021_Utility.Settings = ZalviNex2021_Utility.CUtility.ReadData(acDoc) 'gets ZalviNex setting 

        Dim ptItemTag As Point3d
        Dim scaleDesignNote As Double
        Dim ptCollections As New Point3dCollection
        If oSetting.DrawingUnit = Settings.EnumUnitType.kImperial Then
            ' 1/25.4 rounded to 6 places is 0.03937. The imperial offset of 0.152 and the metric
            ' offset of 3.4 place the icon above the item point.
            scaleDesignNote = Math.Round(1 / 25.4, 6)
            ptItemTag = New Point3d(center.X, center.Y + 0.152, center.Z)
        Else
            scaleDesignNote = 1.0
            ptItemTag = New Point3d(center.X, center.Y + 3.4, center.Z)
        End If
        ' An existing icon is not moved or redrawn; only the screen is refreshed.
        If designNote Is Nothing Then

            ' The document is locked because this may run outside a command context, and a
            ' separate transaction is started even though the caller holds one.
            Using docLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)


                Dim filename As String

                Dim objID As ObjectId
                Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction

                    Try

                        filename = My.Application.Info.DirectoryPath & "\DesignNote.dwg"
                        If System.IO.File.Exists(filename) = False Then
                            acDoc.Editor.WriteMessage("DesignNoteDrawingNotExist" & vbLf)
                            ' Leaving here disposes the transaction without Commit, so nothing
                            ' from this call is kept and a null id is returned.
                            Exit Function

                        End If

                        Using acSourceDb As Database = New Database(False, True)
                            acSourceDb.ReadDwgFile(filename, System.IO.FileShare.Read, True, "")
                            ' The drawing file becomes a new block definition, and objID is its
                            ' BlockTableRecord, not an entity.
                            objID = acDoc.Database.Insert(String.Empty, acSourceDb, True)
                        End Using

                        ' Open the newly-created block table record
                        Dim blkTableRecord As BlockTableRecord
                        blkTableRecord = acTrans.GetObject(objID, OpenMode.ForWrite)
                        ' The definition is renamed with its own ObjectId text, so each insertion
                        ' gets a separate definition with a unique name.
                        blkTableRecord.Name = "HyDrawDesignNotes " & blkTableRecord.ObjectId.ToString

                        ' The two branches build the same reference. A non-polyline entity is cast
                        ' to BlockReference, and any other type throws, which aborts the
                        ' transaction.
                        If TypeOf oEntity Is Polyline Then

                            Dim oPolyLine As Polyline
                            Dim blkRef As BlockReference
                            oPolyLine = oEntity
                            blkRef = New BlockReference(ptItemTag, objID)
                            ' The ShowDesignNote setting decides only the initial visibility of
                            ' the icon.
                            If oSetting.ShowDesignNote = True Then
                                blkRef.Visible = True
                            Else
                                blkRef.Visible = False
                            End If
                            blkRef.LayerId = GetDesignNoteLayerID(acDoc, acTrans, "DesignNote")

                            Dim blkTable As BlockTable
                            Dim acModelSpace As BlockTableRecord

                            blkTable = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForWrite)

                            ' Open the Model space block table record.
                            acModelSpace = acTrans.GetObject(blkTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                            ' Add the new object to the block table record and the transaction
                            blkObjID = acModelSpace.AppendEntity(blkRef)
                            acTrans.AddNewlyCreatedDBObject(blkRef, True)

                            ' Scale is applied after the reference is in model space. Imperial
                            ' gives 0.03937, so a millimetre-sized icon drawn in inches stays the
                            ' same physical size.
                            blkRef.ScaleFactors = New Scale3d(scaleDesignNote)

                            acModelSpace.DowngradeOpen()
                            blkTable.DowngradeOpen()
                        Else
                            Dim oSymbol As BlockReference
                            Dim blkRef As BlockReference
                            oSymbol = oEntity
                            blkRef = New BlockReference(ptItemTag, objID)
                            If oSetting.ShowDesignNote = True Then
                                blkRef.Visible = True
                            Else
                                blkRef.Visible = False
                            End If
                            blkRef.LayerId = GetDesignNoteLayerID(acDoc, acTrans, "DesignNote")
                            Dim blkTable As BlockTable
                            blkTable = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForWrite)

                            Dim acModelSpace As BlockTableRecord

                            ' Open the Model space block table record.
                            acModelSpace = acTrans.GetObject(blkTable(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                            ' Add the new object to the block table record and the transaction
                            blkObjID = acModelSpace.AppendEntity(blkRef)
                            acTrans.AddNewlyCreatedDBObject(blkRef, True)

                            blkRef.ScaleFactors = New Scale3d(scaleDesignNote)

                            acModelSpace.DowngradeOpen()
                            blkTable.DowngradeOpen()
                        End If


                        ' The commit ends this inner transaction; the caller's transaction stays
                        ' open.
                        acTrans.Commit()

                    Catch ex As System.Exception
                        ' Any failure, including the cast of an unexpected entity type, discards
                        ' the block definition and the reference together.
                        acTrans.Abort()
                    End Try
                End Using
            End Using

        End If
        ' The screen is refreshed on every return path except the missing-file exit.
        acDoc.Editor.UpdateScreen()
        Return blkObjID

    End Function
    ''' <summary>
    ''' Returns the id of the named layer and creates it in acTrans when absent. New layers are set
    ''' non-plottable, so icons drawn on them never print.
    ''' </summary>
    Private Shared Function GetDesignNoteLayerID(ByVal acDocument As Document, acTrans As Transaction, ByVal LayerName As String) As ObjectId

        Dim acLayerTable As LayerTable

        acLayerTable = acTrans.GetObject(acDocument.Database.LayerTableId, OpenMode.ForRead)
        ' Check whether the layer user specified is existed
        If acLayerTable.Has(LayerName) = False Then

            Dim acLayerTableRecord As LayerTableRecord = New LayerTableRecord()
            Dim oLayer As ObjectId

            ' Assign properties to new LayerTableRecord
            acLayerTableRecord.Name = LayerName

            acLayerTableRecord.IsPlottable = False
            ' The table was opened for read; it must be upgraded before Add can insert the record.
            acLayerTable.UpgradeOpen()
            ' Add new LayerTableRecord to LayerTable
            oLayer = acLayerTable.Add(acLayerTableRecord)

            acTrans.AddNewlyCreatedDBObject(acLayerTableRecord, True)
            Return oLayer

        Else
            Return acLayerTable(LayerName)

        End If

    End Function

    ''' <summary>
    ''' Returns a centre point for a polyline's item text. For an envelope it uses the extents of
    ''' its ITEMID text; otherwise it uses a point offset below the polyline's first segment. If the
    ''' envelope text cannot be found or does not refer back to this polyline, the origin is
    ''' returned.
    ''' </summary>
    Private Shared Function GetTextObjectCenterPoint(oPolyLine As Polyline, acTrans As Transaction) As Point3d

        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument

        Dim SymbolShape As New SymbolProperty(acDoc)

        Dim oText As DBText
        Dim txt As String
        Dim PolyLineTextID As ObjectId
        Dim textHandleString As String
        Dim ext As Extents3d

        Dim h As Double
        Dim aR As Double
        Dim idx As Integer
        Dim cnt As Integer

        Dim oDBText As DBText
        Dim str As String
        Dim cntStr As Integer
        Dim ptCenter As Point3d
        Dim perpNormal As Vector3d
        Dim oLine As Line
        Dim offset As Double
        Dim oSettings As Settings

        If SymbolShape.IsEnvelope(oPolyLine) Then

            txt = SymbolShape.GetEnvDisplayTextHandle(oPolyLine, "ITEMID")

            ' The stored text handle is a decimal string, so CLng converts it straight into a
            ' Handle.
            PolyLineTextID = Application.DocumentManager.MdiActiveDocument.Database.GetObjectId(False, New Handle(CLng(txt)), idx)

            If PolyLineTextID.IsNull = False And PolyLineTextID.IsErased = False Then

                oText = acTrans.GetObject(PolyLineTextID, OpenMode.ForRead)
                textHandleString = SymbolShape.GetEnvHandleOfDisplayText(oText)


                ' The text must refer back to this polyline's handle value, which guards against a
                ' handle reused by another entity.
                If textHandleString = (oPolyLine.Handle).Value.ToString = True Then

                    If oText Is Nothing = False Then

                        ' A clone is measured so the real text is never changed. The clone is not
                        ' added to the database.
                        oDBText = oText.Clone
                        cntStr = oText.TextString.Trim.Length

                        str = String.Empty
                        ' Each character is replaced by "6", so the measured width depends only on
                        ' the trimmed character count, not on which glyphs the text holds.
                        For cnt = 1 To cntStr
                            str = str & "6"
                        Next
                        oDBText.TextString = str
                        oDBText.AdjustAlignment(oPolyLine.Database)
                        ext = oDBText.GeometricExtents
                        aR = ext.MaxPoint.X - ext.MinPoint.X

                        'The aR is the width of text
                        h = ext.MaxPoint.Y - ext.MinPoint.Y
                        ptCenter = New Point3d(ext.MinPoint.X + (aR / 2), ext.MinPoint.Y + (h / 2), 0)
                        If aR < (h * 1.666) Then aR = (h * 1.666) 'height of design note rectangle
                        oText.Dispose()
                    End If


                End If
            End If

        Else

            offset = 0
            oSettings = ZalviNex2021_Utility.CUtility.ReadData(acDoc)
            If oSettings.DrawingUnit = Settings.EnumUnitType.kImperial Then
                offset = 0.152
            Else
                offset = 3.4
            End If
            oSettings = Nothing


            ' A repeated first vertex gives a zero-length segment with no direction, so vertices 1
            ' and 2 are used instead; that case needs at least three vertices.
            If oPolyLine.GetPoint3dAt(0).IsEqualTo(oPolyLine.GetPoint3dAt(1)) Then
                oLine = New Line(oPolyLine.GetPoint3dAt(1), oPolyLine.GetPoint3dAt(2))

            Else
                oLine = New Line(oPolyLine.GetPoint3dAt(0), oPolyLine.GetPoint3dAt(1))

            End If


            perpNormal = oLine.StartPoint.GetVectorTo(oLine.EndPoint).GetNormal

            If perpNormal.IsParallelTo(Autodesk.AutoCAD.Geometry.Vector3d.XAxis) Then

                ' Horizontal segment: its midpoint, moved down by the offset. Example: (0,0) to
                ' (10,0) metric gives (5,-3.4).
                ptCenter = New Point3d((oLine.StartPoint.X + oLine.EndPoint.X) / 2, oLine.StartPoint.Y - offset, 0)

            Else

                ' Any other direction uses the start X and the middle Y, lowered by the same
                ' offset.
                ptCenter = New Point3d(oLine.StartPoint.X, (oLine.StartPoint.Y + oLine.EndPoint.Y) / 2 - offset, 0)
            End If


        End If

        SymbolShape = Nothing
        Return ptCenter

    End Function

    ''' <summary>
    ''' Links icon and entity in both directions within one transaction, so either both xdata sets
    ''' are written or, on failure, neither is and any new app names are rolled back.
    ''' </summary>
    Private Shared Sub AddXdataToDesignNote(DesignNoteObjectID As ObjectId, Symbol As Entity, ItemTag As String)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
        Dim oDesignNote As Entity

        Try

            Dim acRegAppTbl As RegAppTable
            acRegAppTbl = acTrans.GetObject(acDoc.Database.RegAppTableId, OpenMode.ForWrite)

            ' Xdata can only be attached under a registered application name, so the name is
            ' registered on first use.
            If acRegAppTbl.Has("HyDrawDesignNotes") = False Then
                Dim acRegAppTblRec As RegAppTableRecord
                acRegAppTblRec = New RegAppTableRecord
                acRegAppTblRec.Name = "HyDrawDesignNotes"
                acRegAppTbl.Add(acRegAppTblRec)
                acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
            End If

            Dim xmlDocument As New XDocument
            Dim xmlElementTwo As XElement
            Dim xmlElementdummy As XElement

            ' The tag text is both the root's own content and a Tag child element; readers use
            ' only the Tag and SymbolID children.
            xmlElementTwo = New XElement("DesignNoteInfo", ItemTag)
            xmlElementdummy = New XElement("Tag", ItemTag)
            xmlElementTwo.Add(xmlElementdummy)

            xmlElementdummy = New XElement("SymbolID", Symbol.Handle.Value)
            xmlElementTwo.Add(xmlElementdummy)

            xmlDocument.Add(xmlElementTwo)

            Dim xmlString As String
            xmlString = xmlDocument.ToString



            Dim resbuf As ResultBuffer = New ResultBuffer()
            resbuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "HyDrawDesignNotes"))

            Dim encoding As UTF8Encoding = New UTF8Encoding()
            ' The XML is stored as one UTF-8 binary chunk, which isDesignNoteBelongsToSymbol
            ' decodes and parses back.
            resbuf.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, encoding.GetBytes(xmlString)))

            oDesignNote = acTrans.GetObject(DesignNoteObjectID, OpenMode.ForWrite)
            ' The icon is opened for write here by id, since the caller only has its ObjectId.
            oDesignNote.XData = resbuf

            'Add Xdata to symbol which points to the DesignNote block
            If acRegAppTbl.Has("DesignNoteIconToEntity") = False Then
                Dim acRegAppTblRec As RegAppTableRecord
                acRegAppTblRec = New RegAppTableRecord
                acRegAppTblRec.Name = "DesignNoteIconToEntity"
                acRegAppTbl.Add(acRegAppTblRec)
                acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
            End If
            resbuf = New ResultBuffer()
            resbuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "DesignNoteIconToEntity"))
            ' The handle is written as Handle.Value in decimal, the form GetDesignNote reads back
            ' with CLng.
            resbuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, oDesignNote.Handle.Value.ToString))
            Symbol.XData = resbuf
            acTrans.Commit()
        Catch ex As System.Exception
            ' Exceptions are swallowed after the abort, so a failed link leaves the icon in the
            ' drawing without xdata.
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try


    End Sub
End Class
