' Helpers for AutoCAD symbol drawings: registering XData application names and attaching XData to
' entities, getting or creating layers, recoloring model space to color index 7, finding attribute
' definitions by tag, and producing preview images. ModelZoomExtents fits the active view to the
' drawing extents by editing the viewport record through SetViewportToExtents. CaptureImage sizes
' the active COM document window, zooms to extents, exports all model-space entities as a BMP
' through a temporary selection set, trims white margins with RemoveWhiteSpaceFromImage and saves
' the result. CreateImage instead makes the background white and saves the document's own preview
' capture as a GIF. The module-level acDoc is shared state: AddXData refreshes it from the active
' document before AddXDataApp uses it.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Module MModifySymbol

    Public Const strItemIDTag As String = "ITEM#"
    Public Const Sol1ID As String = "Solenoid1ID"
    Public Const Sol2ID As String = "Solenoid2ID"
    Public Const Sol1Function As String = "Solenoid1Function"
    Public Const Sol2Function As String = "Solenoid2Function"

    ''' <summary>
    ''' Evaluated once, when the module is first used; a later switch of active document is picked
    ''' up only where a method reassigns it, as AddXData does.
    ''' </summary>
    Public acDoc As Autodesk.AutoCAD.ApplicationServices.Document = _
           Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

    Public oWindows As Autodesk.AutoCAD.Windows.Window = acDoc.Window

    Public acDocMgr As Autodesk.AutoCAD.ApplicationServices.DocumentCollection = _
          Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager

    Public mvrrGIFPath, mvrDwgPath As String
    Public mvrLibraryID, mvrFolderID As Integer
    Public strSymbolName As String


#Region "Add Xdata To Entity"
    ''' <summary>
    ''' Works inside the caller's transaction, so the entity must already be open for write in
    ''' oTrans and nothing is committed here. The application is registered first because AutoCAD
    ''' requires the application named in XData to be registered. The buffer's application name is
    ''' not checked against AppName. AutoCAD runtime exceptions from either step are swallowed, so
    ''' the caller gets no signal of failure.
    ''' </summary>
    Public Sub AddXDataToEntity(ByVal acDocument As Autodesk.AutoCAD.ApplicationServices.Document, _
                   ByVal oTrans As Transaction, ByVal selEnt As Entity, ByVal BufferIn As ResultBuffer, ByVal AppName As String)
        Try

            'create new data in the XData for the selected entities.
            RegisterXDataApp(acDocument, oTrans, AppName)
            selEnt.XData = BufferIn

        Catch ex As Autodesk.AutoCAD.Runtime.Exception


        End Try

    End Sub

#End Region


#Region "Register an application name for using in Xdata"
    ''' <summary>
    ''' ObjectId.GetObject uses the database's top transaction, so this relies on oTrans or an outer
    ''' transaction being active. The new record is handed to oTrans, so it commits or aborts with
    ''' the caller's work. A name already present is left as it is, so repeated calls add nothing.
    ''' </summary>
    Private Sub RegisterXDataApp(ByVal acDocument As Autodesk.AutoCAD.ApplicationServices.Document, ByVal oTrans As Transaction,
                         ByVal AppName As String)


        Dim acRegAppTable As RegAppTable = acDocument.Database.RegAppTableId.GetObject(OpenMode.ForWrite)

        'check whether the input application name is already contained into RegAppTableRecord. if not create it.
        If Not acRegAppTable.Has(AppName) Then
            Dim acRegAppTableRec As New RegAppTableRecord
            acRegAppTableRec.Name = AppName
            acRegAppTable.Add(acRegAppTableRec)
            oTrans.AddNewlyCreatedDBObject(acRegAppTableRec, True)

        End If

    End Sub


#End Region

#Region "Add Xdata to entities"
    ''' <summary>
    ''' Self-contained, unlike AddXDataToEntity: it locks the document and runs its own transaction.
    ''' The value of the buffer's first item is taken as the application name, matching the XData
    ''' layout where the buffer opens with the RegApp name. An empty buffer makes AsArray()(0) throw
    ''' before any lock is taken.
    ''' </summary>
    Public Sub AddXData(ByVal oEntityID As ObjectId, ByVal BufferIn As ResultBuffer)
        ' Refreshes the shared acDoc, so both this method and AddXDataApp act on the document that
        ' is active now rather than the one active when the module loaded.
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' Registration commits in its own transaction and releases its lock before this method
        ' locks, so the name exists by the time the XData is assigned below.
        AddXDataApp(BufferIn.AsArray()(0).Value)
        Dim Lock As DocumentLock
        ' A document lock is needed when this runs outside a command context, such as from a form.
        Lock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try
            Dim selEnt As Entity = acTrans.GetObject(oEntityID, OpenMode.ForWrite)
            ' Assigning XData replaces the entity's existing data for the application named in the
            ' buffer.
            selEnt.XData = BufferIn
            acTrans.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

            ' Only AutoCAD runtime exceptions are caught here; they roll the transaction back and
            ' are not passed on. Other exception types propagate, and the Finally block still
            ' disposes the transaction and the lock in either case.
            acTrans.Abort()
        Finally
            acTrans.Dispose()
            Lock.Dispose()
        End Try
    End Sub
#End Region

#Region "AddXDataApp"
    ''' <summary>
    ''' Uses the module's acDoc as it stands, so a direct call targets whichever document acDoc last
    ''' pointed to. The registration logic matches RegisterXDataApp, but this method takes its own
    ''' lock and commits its own transaction at once.
    ''' </summary>
    Public Sub AddXDataApp(ByVal AppName As String)

        Dim mLock As DocumentLock
        mLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()

        Try
            Dim acRegAppTable As RegAppTable = acDoc.Database.RegAppTableId.GetObject(OpenMode.ForWrite)

            If Not acRegAppTable.Has(AppName) Then
                Dim acRegAppTableRec As New RegAppTableRecord
                acRegAppTableRec.Name = AppName
                acRegAppTable.Add(acRegAppTableRec)
                acTrans.AddNewlyCreatedDBObject(acRegAppTableRec, True)
            End If
            acTrans.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
            mLock.Dispose()
        End Try
    End Sub
#End Region


#Region "Get or create a layer"
    ''' <summary>
    ''' Returns the ObjectId of the named layer, creating the layer if it is missing. The table is
    ''' opened for read and upgraded only when a record must be added. The caller's transaction owns
    ''' the new record, so nothing persists until that transaction commits. Layer names are matched
    ''' case-insensitively by Has and by the indexer.
    ''' </summary>
    Public Function GetLayer(acDoc As Document, acTrans As Transaction, LayerName As String) As ObjectId
        Dim lyrTable As LayerTable = acTrans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)
        If Not lyrTable.Has(LayerName) Then
            Dim lyrTblRec As New LayerTableRecord
            lyrTblRec.Name = LayerName

            ' Only these two layer names get a color; any other new layer keeps the record's
            ' default color.
            If LayerName = "ISO_TEX_POS" Then
                lyrTblRec.Color = Autodesk.AutoCAD.Colors.Color.FromRgb(0, 255, 255)
            ElseIf LayerName = "ISO_TEX_DES" Then
                lyrTblRec.Color = Autodesk.AutoCAD.Colors.Color.FromColor(System.Drawing.Color.Yellow)
            End If

            lyrTable.UpgradeOpen()
            Dim LyrTableIDReturn As ObjectId = lyrTable.Add(lyrTblRec)
            acTrans.AddNewlyCreatedDBObject(lyrTblRec, True)
            Return LyrTableIDReturn

        Else
            Return lyrTable(LayerName)
        End If
    End Function
#End Region


#Region "Create Image of Symbol"
    ''' <summary>
    ''' Zooms the document's active viewport to the drawing extents by editing its viewport table
    ''' record, rather than running a ZOOM command. The tiled viewports are written to the database
    ''' first, so the record reflects the screen. They are read back after SetViewportToExtents
    ''' changes the record. An AutoCAD runtime exception aborts the transaction and leaves the view
    ''' unchanged.
    ''' </summary>
    Friend Sub ModelZoomExtents(ByVal acTempDoc As Autodesk.AutoCAD.ApplicationServices.Document)

        ' First get the database and editor for the drawing
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = acTempDoc.Database
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = acTempDoc.Editor

        ' Start a transaction
        Dim tr As Autodesk.AutoCAD.DatabaseServices.Transaction =
            db.TransactionManager.StartTransaction()
        Try

            ' Update the viewport to make sure it's current
            ed.UpdateTiledViewportsInDatabase()

            ' Get the current viewport table record and zoom to show
            ' the whole drawing
            Dim acVportTblRec As Autodesk.AutoCAD.DatabaseServices.ViewportTableRecord =
            tr.GetObject(ed.ActiveViewportId,
                         Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

            SetViewportToExtents(db, acVportTblRec)

            ' Update the database with our changes
            ed.UpdateTiledViewportsFromDatabase()

            ' Commit the transaction to complete the update
            tr.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            tr.Abort()
        Finally
            tr.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Fits the extents into the view while keeping the viewport's width-to-height ratio. The
    ''' extents are mapped into display coordinates, their midpoint becomes the view center, and the
    ''' height grows when the extents are relatively wider than the screen. Example: an 800 by 400
    ''' viewport gives screenRatio 2. Extents 100 wide and 30 high exceed 30 * 2, so height becomes
    ''' 100 / 2 = 50 and width 100. Extents 40 by 30 do not exceed 60, so height stays 30 and width
    ''' becomes 60.
    ''' </summary>
    Private Sub SetViewportToExtents(ByVal db As Autodesk.AutoCAD.DatabaseServices.Database,
                                 ByVal viewportTableRec As Autodesk.AutoCAD.DatabaseServices.ViewportTableRecord)

        ' Get the extents of the current space
        db.UpdateExt(True)

        ' Calculate the ratio between the width and height of the current view
        Dim screenRatio As Double = viewportTableRec.Width / viewportTableRec.Height

        ' Store the width and height of the current extents
        Dim width As Double, height As Double

        ' Build the matrix from the viewport's DCS to WCS, then take its
        ' inverse to transform the extents from WCS to DCS

        Dim matWCS2DCS As Autodesk.AutoCAD.Geometry.Matrix3d
        matWCS2DCS = Autodesk.AutoCAD.Geometry.Matrix3d.PlaneToWorld(viewportTableRec.ViewDirection)
        ' Each step pre-multiplies, so points are taken to the world plane of the view direction,
        ' then moved to the target, then rotated by the negative view twist about the target.
        matWCS2DCS = Autodesk.AutoCAD.Geometry.Matrix3d.Displacement(
                                            viewportTableRec.Target -
                                            Autodesk.AutoCAD.Geometry.Point3d.Origin) * matWCS2DCS
        matWCS2DCS = Autodesk.AutoCAD.Geometry.Matrix3d.Rotation(-(viewportTableRec.ViewTwist),
                                             viewportTableRec.ViewDirection,
                                             viewportTableRec.Target) * matWCS2DCS
        Dim ucsWCS2DCS As Autodesk.AutoCAD.Geometry.Matrix3d = matWCS2DCS.Inverse()

        ' Put the drawing extents in an Extents3d object

        Dim NewExt As New Autodesk.AutoCAD.DatabaseServices.Extents3d(db.Extmin, db.Extmax)
        ' Translate to the bounding box of the geometry as laid out on screen
        NewExt.TransformBy(ucsWCS2DCS)
        Dim viewCtr As Autodesk.AutoCAD.Geometry.Point2d

        width = NewExt.MaxPoint.X - NewExt.MinPoint.X
        height = NewExt.MaxPoint.Y - NewExt.MinPoint.Y

        ' The center is the midpoint of the extents in display coordinates, the system CenterPoint
        ' is expressed in.
        viewCtr = New Autodesk.AutoCAD.Geometry.Point2d(
                  CDbl(NewExt.MaxPoint.X + NewExt.MinPoint.X) * 0.5,
                  CDbl(NewExt.MaxPoint.Y + NewExt.MinPoint.Y) * 0.5)

        ' Check to see if the ratios have got significantly skewed and if so
        ' square things up!

        If width > height * screenRatio Then
            height = width / screenRatio
        End If

        ' Set the size, position & view of the model

        viewportTableRec.Height = height
        viewportTableRec.Width = height * screenRatio
        viewportTableRec.CenterPoint = viewCtr
    End Sub

    ''' <summary>
    ''' Works through the COM interface of the application's active document. It sizes the window,
    ''' zooms to extents, exports every model-space entity to a temporary BMP, trims white margins
    ''' and saves the trimmed image at GifFileFullName. Any exception is swallowed, so a failure
    ''' leaves no image and raises no error.
    ''' </summary>
    Friend Sub CaptureImage(ByVal acTempDoc As Autodesk.AutoCAD.ApplicationServices.Document, ByVal GifFileFullName As String,
                            ByVal width As Integer, ByVal height As Integer, ByVal oFOrm As System.Windows.Forms.Form)

        Try


            Dim NewWindow1Size As New System.Drawing.Size(width + ChangeDimValueAccordingToDPI(20, oFOrm), height + ChangeDimValueAccordingToDPI(58, oFOrm))

            Dim objC As Autodesk.AutoCAD.Interop.AcadDocument

            objC = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication.ActiveDocument

            Dim ObjConnectionmanager As New HyDrawCAD_Connections.ConnectionsManager
            ObjConnectionmanager.UpdateSetting()
            ObjConnectionmanager = Nothing

            ' Window offsets are scaled by ChangeDimValueAccordingToDPI, so at 144 DPI this
            ' 40-unit height margin becomes 60.
            objC.Height() = height + ChangeDimValueAccordingToDPI(40, oFOrm)
            objC.Width() = width - ChangeDimValueAccordingToDPI(25, oFOrm)

            ' For requested widths under 180, the width becomes the requested width plus 20 scaled
            ' units, replacing the narrower width set just above.
            If width < 180 Then
                objC.Width() = width + ChangeDimValueAccordingToDPI(20, oFOrm)
            End If
            objC.Regen(Autodesk.AutoCAD.Interop.Common.AcRegenType.acActiveViewport)

            ' Sent as command text, where each vbCr acts as Enter: first to start ZOOM, then to
            ' accept the Extents option.
            objC.SendCommand("_ZOOM" & vbCr & "_E" & vbCr)
            objC.Regen(Autodesk.AutoCAD.Interop.Common.AcRegenType.acActiveViewport)

            Dim ss1 As Autodesk.AutoCAD.Interop.AcadSelectionSet

            ' A set named "EXportImage" left over from an earlier run is deleted first, because
            ' adding a selection set under a name already taken fails.
            If objC.SelectionSets IsNot Nothing Then
                For Each ss1 In objC.SelectionSets
                    If ss1.Name = "EXportImage" Then
                        ss1.Delete()
                        Exit For
                    End If
                Next
            End If

            ss1 = objC.SelectionSets.Add("EXportImage")

            Dim objObjectList() As Autodesk.AutoCAD.Interop.Common.AcadEntity
            ' Sized to the model-space count, so every model-space entity goes into the export.
            ' With an empty model space, the upper bound is -1 and the array is empty.
            ReDim objObjectList(objC.ModelSpace.Count - 1)

            Dim ic As Integer
            For ic = 0 To objC.ModelSpace.Count - 1
                objObjectList(ic) = objC.ModelSpace.Item(ic)
            Next
            ss1.AddItems(objObjectList)

            'Export & Save Image
            Dim SymblImg As String = GifFileFullName.Replace(".gif", String.Empty)

            ' Export Image as .bmp file with Selected Entities only
            objC.Export(SymblImg, "BMP", ss1)
            ss1.Delete()
            ss1 = Nothing

            objC = Nothing

            ' RemoveWhiteSpaceFromImage copies the pixels into a new Bitmap while the stream is
            ' still open, which an image loaded from a stream needs. The stream can then be closed
            ' and the file deleted.
            Dim fs1 As New System.IO.FileStream(SymblImg & ".bmp", IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim image = RemoveWhiteSpaceFromImage(System.Drawing.Image.FromStream(fs1))

            'Close FileStream
            fs1.Close()
            fs1.Dispose()
            'Delete Image File
            System.IO.File.Delete(SymblImg & ".bmp")
            'Save Image with Appropriate Size. The image library saves to the file name as given (under Mono,
            ' libgdiplus, which does not follow MONO_IOMAP), so the path takes the system's separator.
            image.Save(GifFileFullName.Replace("\", IO.Path.DirectorySeparatorChar))
            image.Dispose()

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Scales a length given for 96 DPI to the form's horizontal DPI; at 144 DPI a value of 20
    ''' gives 30. With no form, the value is returned unchanged. An AutoCAD runtime exception leaves
    ''' the Try without a Return, so the function then returns 0.
    ''' </summary>
    Public Function ChangeDimValueAccordingToDPI(ByVal Value As Double, ByVal CurrentForm As System.Windows.Forms.Form) As Double

        Try
            If CurrentForm IsNot Nothing Then
                Dim g As System.Drawing.Graphics = CurrentForm.CreateGraphics

                Dim ZoomFactorXDPI As Double = g.DpiX / 96.0F
                Dim FinalValueX As Double = Value * ZoomFactorXDPI

                g.Dispose()

                Return FinalValueX

            Else
                Return Value
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

    End Function
    ''' <summary>
    ''' Produces a GIF from the document's own preview capture rather than from an export. The model
    ''' background color is saved and set to white before the capture and restored afterwards. Each
    ''' of those preference steps has its own Try, so a preferences failure does not stop the image.
    ''' LTSCALE is set to 4 and left at that value.
    ''' </summary>
    Friend Sub CreateImage(ByVal acTempDoc As Document, ByVal GifFilepath As String, ByVal owidth As Double, ByVal oheight As Double)

        Dim BKColor As UInteger
        Dim vobjC As Autodesk.AutoCAD.Interop.AcadDocument

        Try

            BKColor = Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor

            Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor = Convert.ToUInt32(System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.White))
        Catch ex As Exception
        End Try
        Dim ObjConnectionmanager As New HyDrawCAD_Connections.ConnectionsManager
        ObjConnectionmanager.UpdateSetting()
        ObjConnectionmanager = Nothing

        vobjC = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication.ActiveDocument

        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("LTSCALE", 4)

        vobjC.SendCommand("_ZOOM" & vbCr & "_E" & vbCr)
        vobjC.Regen(Autodesk.AutoCAD.Interop.Common.AcRegenType.acActiveViewport)


        ' CUInt rounds owidth and oheight to whole pixels and throws on negative values.
        Dim image As System.Drawing.Bitmap = acTempDoc.CapturePreviewImage(CUInt(owidth), CUInt(oheight))

        ' Save Image. libgdiplus (under Mono) saves to the name as given, ignoring MONO_IOMAP: the path takes the system's separator.
        image.Save(GifFilepath.Replace("\", IO.Path.DirectorySeparatorChar), System.Drawing.Imaging.ImageFormat.Gif)
        image.Dispose()

        Try
            Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor = BKColor
        Catch ex As Exception
        End Try


    End Sub
#End Region

#Region "Remove White Space From Image"
    ''' <summary>
    ''' Crops white margins: GetNonWhitePixel finds the bottom, left, top and right bounds, and that
    ''' rectangle is cloned from a copy of the input. When an AutoCAD runtime exception is caught,
    ''' the uncropped copy is returned instead.
    ''' </summary>
    Friend Function RemoveWhiteSpaceFromImage(ByVal myImage As System.Drawing.Image) As System.Drawing.Bitmap
        Dim l, t, r, b As Integer

        Dim objBmp As System.Drawing.Bitmap
        objBmp = New System.Drawing.Bitmap(myImage)

        b = GetNonWhitePixel(objBmp, 3) ' Bottom
        l = GetNonWhitePixel(objBmp, 2) ' Left
        t = GetNonWhitePixel(objBmp, 1)  ' Top
        r = GetNonWhitePixel(objBmp, 4)  ' Right
        Try
            ' Example: in a 100-pixel-wide image whose non-white pixels span columns 10 to 19,
            ' left is 9 and right is 20. The crop is then 11 columns wide, starting one white
            ' column before the content and ending just after it. An all-white image makes every
            ' bound 0.
            Dim trimAera As New System.Drawing.Rectangle(l, t, (r - l), (b - t))
            If trimAera.Width Or trimAera.Height <> 0 Then
                Return objBmp.Clone(trimAera, objBmp.PixelFormat)
            Else
                Return objBmp
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Return objBmp
        End Try
    End Function

    ''' <summary>
    ''' SideIndex 1 scans rows from the top, 2 columns from the left, 3 rows from the bottom and 4
    ''' columns from the right. Each scan stops at the first pixel whose hex R, G and B text differs
    ''' from "FFFFFF"; only pure white (255,255,255) gives that text, and alpha is ignored. Top and
    ''' left return one before the first non-white row or column, or 0 at the edge. Bottom and right
    ''' return one past it, which is the full height or width at the edge. A side with no non-white
    ''' pixel gives 0.
    ''' </summary>
    Private Function GetNonWhitePixel(ByVal objBmp As System.Drawing.Bitmap, ByVal SideIndex As Integer) As Integer
        Dim col As System.Drawing.Color ' Color To Check
        Select Case SideIndex
            Case 1
                For i As Integer = 0 To objBmp.Height - 1
                    For j As Integer = 0 To objBmp.Width - 1
                        col = objBmp.GetPixel(j, i) ' Gives The Pixel Color On Given cordinates
                        If Hex(col.R) & Hex(col.G) & Hex(col.B) <> "FFFFFF" Then
                            If i = 0 Then
                                Return i
                            Else
                                Return i - 1
                            End If
                        End If
                    Next
                Next
            Case 2
                For i As Integer = 0 To objBmp.Width - 1
                    For j As Integer = 0 To objBmp.Height - 1
                        col = objBmp.GetPixel(i, j) ' Gives The Pixel Color On Given cordinates
                        If Hex(col.R) & Hex(col.G) & Hex(col.B) <> "FFFFFF" Then
                            If i = 0 Then
                                Return i
                            Else
                                Return i - 1
                            End If
                        End If
                    Next
                Next
            Case 3
                For i As Integer = objBmp.Height - 1 To 0 Step -1
                    For j As Integer = 0 To objBmp.Width - 1
                        col = objBmp.GetPixel(j, i) ' Gives The Pixel Color On Given cordinates
                        If Hex(col.R) & Hex(col.G) & Hex(col.B) <> "FFFFFF" Then
                            If i = objBmp.Height - 1 Then
                                Return objBmp.Height
                            Else
                                Return i + 1
                            End If
                        End If
                    Next
                Next
            Case 4
                For i As Integer = objBmp.Width - 1 To 0 Step -1
                    For j As Integer = 0 To objBmp.Height - 1
                        col = objBmp.GetPixel(i, j) ' Gives The Pixel Color On Given cordinates
                        If Hex(col.R) & Hex(col.G) & Hex(col.B) <> "FFFFFF" Then
                            If i = objBmp.Width - 1 Then
                                Return objBmp.Width
                            Else
                                Return i + 1
                            End If
                        End If
                    Next
                Next
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Stretches the whole source into a new bitmap of the given width and height with bicubic
    ''' interpolation, ignoring the aspect ratio. On success the source is disposed, so callers must
    ''' use only the returned bitmap. On any exception the source is returned undisposed.
    ''' </summary>
    Friend Function resizeimage(ByVal ImageToreszie As System.Drawing.Bitmap, ByVal width As Integer, ByVal height As Integer) As System.Drawing.Bitmap
        Try
            Dim g As System.Drawing.Graphics
            Dim newImage As New System.Drawing.Bitmap(width, height)
            g = System.Drawing.Graphics.FromImage(newImage)
            g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
            g.DrawImage(ImageToreszie, New System.Drawing.Rectangle(0, 0, width, height),
                        New System.Drawing.Rectangle(0, 0, ImageToreszie.Width, ImageToreszie.Height),
                        System.Drawing.GraphicsUnit.Pixel)
            g.Dispose()
            ImageToreszie.Dispose()
            Return newImage
        Catch ex As Exception
            Return ImageToreszie
        End Try
    End Function
#End Region

#Region "Change Color Of All Entity In Dwg to Monochrome"
    ''' <summary>
    ''' Sets every model-space entity to color index 7, descending into block references, then turns
    ''' off the layer named "PORT_SYM". All changes commit together. Disposing an uncommitted
    ''' transaction at the end of Using aborts it, so an exception before Commit discards
    ''' everything.
    ''' </summary>
    Friend Sub ChangeSymbolToNonColor(ByVal CurrentDocs As Document)
        Dim acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction _
                = CurrentDocs.Database.TransactionManager.StartTransaction

        Dim acLyrTbl As Autodesk.AutoCAD.DatabaseServices.LayerTable
        Dim acLyrTblRec As Autodesk.AutoCAD.DatabaseServices.LayerTableRecord

        Using acTrans

            Dim acBlockTable As Autodesk.AutoCAD.DatabaseServices.BlockTable
            acBlockTable = DirectCast(acTrans.GetObject(CurrentDocs.Database.BlockTableId,
                                            OpenMode.ForRead), BlockTable)

            Dim acBlockTableRecord As BlockTableRecord
            acBlockTableRecord = acTrans.GetObject(acBlockTable(BlockTableRecord.ModelSpace),
                                                    OpenMode.ForWrite)


            Dim acBlkTblRecEnum As BlockTableRecordEnumerator = acBlockTableRecord.GetEnumerator()
            Dim Ent As Entity = Nothing

            While acBlkTblRecEnum.MoveNext
                Ent = acTrans.GetObject(acBlkTblRecEnum.Current, OpenMode.ForWrite)
                ' Color index 7 displays as white or black depending on the background.
                Ent.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.None, 7)

                If TypeOf Ent Is BlockReference Then
                    ChangeBlockEnityColorToMonoChrome(acTrans, CType(Ent, BlockReference))
                End If

            End While
            If Ent IsNot Nothing Then Ent.Dispose()

            acLyrTbl = acTrans.GetObject(CurrentDocs.Database.LayerTableId, OpenMode.ForRead)

            ' Each layer record is opened for read and upgraded to write only when its name
            ' matches.
            For Each acObjId As ObjectId In acLyrTbl

                acLyrTblRec = acTrans.GetObject(acObjId, OpenMode.ForRead)

                If acLyrTblRec.Name = "PORT_SYM" Then
                    acLyrTblRec.UpgradeOpen()
                    acLyrTblRec.IsOff = True
                    acLyrTblRec.DowngradeOpen()

                End If
                acLyrTblRec.Dispose()
            Next

            acTrans.Commit()

        End Using

    End Sub

    ''' <summary>
    ''' Sets the reference, each of its attribute references and each entity in its block definition
    ''' to color index 7, recursing into nested block references. The definition is shared, so every
    ''' reference to that block shows the change. A definition reached through several references is
    ''' recolored once per reference.
    ''' </summary>
    Private Sub ChangeBlockEnityColorToMonoChrome(ByVal acTrans As Transaction,
                                            ByVal Blkref As Autodesk.AutoCAD.DatabaseServices.BlockReference)
        Blkref.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.None, 7)


        Dim AttributesCollection As Autodesk.AutoCAD.DatabaseServices.AttributeCollection
        AttributesCollection = Blkref.AttributeCollection

        Dim AttrRef As AttributeReference
        Dim Ent As Entity

        For Attr As Integer = 0 To AttributesCollection.Count - 1

            ' Attribute references belong to the reference, not to the definition, so they are
            ' recolored separately.
            AttrRef = acTrans.GetObject(AttributesCollection(Attr), OpenMode.ForWrite)
            AttrRef.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.None, 7)
            AttrRef.DowngradeOpen()
            AttrRef.Dispose()

        Next

        Dim BlockreferenceEnities As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord

        BlockreferenceEnities = acTrans.GetObject(Blkref.BlockTableRecord, OpenMode.ForWrite)
        Dim BlkEnities As Autodesk.AutoCAD.DatabaseServices.BlockTableRecordEnumerator = BlockreferenceEnities.GetEnumerator

        While BlkEnities.MoveNext()

            Ent = acTrans.GetObject(CType(BlkEnities.Current, ObjectId), OpenMode.ForWrite)

            Ent.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.None, 7)

            If TypeOf Ent Is BlockReference Then
                ChangeBlockEnityColorToMonoChrome(acTrans, CType(Ent, BlockReference))
            End If


            Ent.DowngradeOpen()
            Ent.Dispose()

        End While

        BlockreferenceEnities.DowngradeOpen()
        BlockreferenceEnities.Dispose()

    End Sub

#End Region


#Region "Check Attribute Exist Or Not"
    ''' <summary>
    ''' Searches the block definition for an attribute definition whose tag matches TagName,
    ''' ignoring case. On a match, atrbDef holds that definition and True is returned. Otherwise
    ''' atrbDef is reset to Nothing and False is returned, so callers can test either one.
    ''' </summary>
    Public Function AtrbDefinitionExist(ByRef atrbDef As AttributeDefinition, ByVal TagName As String,
                                        ByVal blkDef As BlockTableRecord,
                                        ByVal acTrans As Transaction) As Boolean
        For Each attrObjId As ObjectId In blkDef
            Dim atrbDb As DBObject = acTrans.GetObject(attrObjId, OpenMode.ForRead)

            If TypeOf atrbDb Is AttributeDefinition Then
                atrbDef = atrbDb
                If atrbDef.Tag.ToUpper = TagName.ToUpper Then Return True
            End If
        Next
        atrbDef = Nothing
        Return False

    End Function

    ''' <summary>
    ''' Returns the text inside the braces: "Pressure {bar}" gives "bar", and a name without "{"
    ''' gives an empty string. Only the second split piece is kept and every "}" is removed from it,
    ''' so "a{b}c{d}" gives "bc".
    ''' </summary>
    Public Function GetUnitsString(ByVal DisplayName As String) As String
        If DisplayName.Contains("{") = True Then
            Dim Units() As String = DisplayName.Split(New Char() {"{"c})
            Return Units(1).Replace("}", String.Empty)
        Else
            Return String.Empty

        End If
    End Function
#End Region


End Module
