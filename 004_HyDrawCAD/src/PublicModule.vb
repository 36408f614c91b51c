' Provides shared helpers for an AutoCAD plug-in, built around two Xrecords kept in the extension
' dictionary of the active drawing's named objects dictionary. ReadDocumentXData is the one reader
' of those records. UpdateEditTypeInXData and UpdateNestedBlockListXData rewrite them,
' DeleteExtensionData removes the edit record, and several readers pick fields out of the edit
' record by fixed position. The stored grid, snap and linetype-scale values flow back into drawing
' settings through SetgridSpacingAndLTSToDefault and SetgridSpacingAndLTS. Other helpers scale
' model space and zoom to the result, create missing layers from layer XData, erase marker points,
' read product settings from a companion config file and scale images to the screen DPI.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.Drawing
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports System.IO
Imports System.Text
Imports Autodesk.AutoCAD.Windows
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports System.Reflection
Imports System.Configuration

Module PublicModule

    ''' <summary>
    ''' Set to the active document on each call of GetColorByLayerFromLayersXData, so it holds
    ''' whichever document that method last used.
    ''' </summary>
    Dim asdoc As Autodesk.AutoCAD.ApplicationServices.Document
    Public Const strName As String = "Name"
    Public Const strColor As String = "Color"
    Public Const strLineType As String = "LineType"
    Public Const strLineWeight As String = "LineWeight"
    Public Const strPlotStyleName As String = "PlotStyleName"
    'distribution function module -global var
    Public oItemChecked As ItemCheckedEnum = ItemCheckedEnum.Component
    Public oComponentType As String = "Port"
    Public oManagePorts As HyDrawCAD_ManagePorts.VESTCommands
    Public oManageComponent As HyDrawCAD_ManageSymbols.VESTCommands
    Public oManageSubsystems As HyDrawCAD_ManageSubSystems.VESTCommands
    Public oActiveSaveDocument As Document
    ''' <summary>
    ''' Key of the edit-state Xrecord. UpdateEditTypeInXData writes eight values in this order: 0
    ''' file path, 1 EditMode, 2 grid spacing, 3 library type, 4 angle, 5 linetype scale, 6 snap
    ''' unit spacing, 7 EditorType. Every reader indexes by these positions.
    ''' </summary>
    Public Const EditXRecordName As String = "AddEditType"
    ''' <summary>
    ''' Key of the Xrecord holding ASCII-string block names; UpdateNestedBlockListXData keeps it at
    ''' no more than two entries when it adds a name.
    ''' </summary>
    Public Const NestedBlockXRecordName As String = "NestedBlockList"
    ''' <summary>
    ''' Stored as an Int32 at position 1 of the edit record; readers return None when the record is
    ''' missing or cannot be read.
    ''' </summary>
    Public Enum EditMode
        IsEditMaster = 1
        IsAddMaster = 2
        IsEditSymbol = 3
        IsBuildSymbol = 4
        None = 5
    End Enum

    ''' <summary>
    ''' Stored as an Int32 at position 7 of the edit record.
    ''' </summary>
    Public Enum EditorType


        IsSymbolEditor = 1
        IsBlockEditor = 2
        IsLibraryEditor = 3
        None = 4
    End Enum

    Public Enum ItemCheckedEnum
        Component = 0
        ExternalPorts = 1
        SubSystems = 2

    End Enum


    Public RemoveHandles As Boolean = False
    Public FirstTimeCount As Integer = 0
    ''' <summary>
    ''' Joins the binary-chunk values of a result buffer, in order, into one byte array and decodes
    ''' it as UTF-8; values of any other type are skipped, and a Nothing buffer or one with no
    ''' binary chunks gives an empty string.
    ''' </summary>
    Public Function GetStrFromBuffer(ByVal myResBuffer As ResultBuffer) As String

        If (myResBuffer Is Nothing) Then Return String.Empty

        Dim myTypedValue As TypedValue
        Dim myByte As Byte()
        Dim myArray As Byte()
        Dim currentIndex As Integer
        Dim headIndex As Integer = 1
        Dim tailIndex As Integer
        Dim myStr As String = String.Empty

        For Each myTypedValue In myResBuffer

            Try
                If myTypedValue.TypeCode = DxfCode.ExtendedDataBinaryChunk Then

                    myArray = myTypedValue.Value

                    ' headIndex only marks whether this is the first chunk: the first chunk starts
                    ' at offset 0, and each later one is appended at the current end of myByte.
                    If headIndex = 1 Then
                        currentIndex = 0
                        headIndex = 2
                    Else
                        currentIndex = myByte.Length
                        headIndex += 1
                    End If

                    ' Example: a 3-byte chunk gives tail 2 and a 3-byte array; a following 2-byte
                    ' chunk starts at 3, gives tail 4 and grows the array to 5 bytes.
                    tailIndex = currentIndex + myArray.Length - 1

                    ' Preserve keeps the bytes already copied while the array grows to fit the new
                    ' chunk.
                    ReDim Preserve myByte(tailIndex)

                    myArray.CopyTo(myByte, currentIndex)

                End If

            Catch err As System.Exception

            End Try
        Next

        ' myByte stays Nothing when no binary chunk was found, so decoding is skipped and the
        ' empty string is returned.
        If Not IsNothing(myByte) Then

            myStr = ByteArrayToStr(myByte)

        End If


        Return myStr

    End Function

    ''' <summary>
    ''' A default UTF8Encoding does not throw on invalid byte sequences; it replaces them with the
    ''' replacement character.
    ''' </summary>
    Public Function ByteArrayToStr(ByVal dBytes As Byte()) As String

        Dim MyUTF As New UTF8Encoding()

        Return MyUTF.GetString(dBytes)

    End Function

    ''' <summary>
    ''' Returns True only when the active document holds the edit-state Xrecord, whatever its
    ''' contents.
    ''' </summary>
    Public Function IsOpenForEditing(Optional ByRef EditType As String = "") As Boolean
        Dim rb As ResultBuffer
        rb = PublicModule.ReadDocumentXData(EditXRecordName)
        If Not rb Is Nothing Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Removes an existing entry first, so a repeated key replaces the stored value instead of
    ''' throwing from Add.
    ''' </summary>
    Public Sub AddUserDataInDoc(oDoc As Document, Key As String, Val As Object)
        If oDoc.UserData.ContainsKey(Key) Then
            oDoc.UserData.Remove(Key)
        End If
        oDoc.UserData.Add(Key, Val)

    End Sub

    ''' <summary>
    ''' Returns Nothing both when the key is absent and when Nothing was stored under it; callers
    ''' cannot tell the two apart.
    ''' </summary>
    Public Function GetUserDataFromDoc(oDoc As Document, Key As String) As Object

        If oDoc.UserData.ContainsKey(Key) Then
            Return oDoc.UserData(Key)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Always works on the active document, whatever document a caller has in hand. It returns
    ''' Nothing when there is no active document, when the named objects dictionary has no extension
    ''' dictionary, when the named Xrecord is absent, or when any step throws.
    ''' </summary>
    Public Function ReadDocumentXData(ByVal XRecordName As String) As ResultBuffer

        Dim oActiveDocument As Document = Application.DocumentManager.MdiActiveDocument
        Dim myRes As ResultBuffer = Nothing
        If Not (oActiveDocument Is Nothing) Then
            ' An open-close transaction is enough here because objects are only opened for read.
            Dim Trans As OpenCloseTransaction = oActiveDocument.Database.TransactionManager.StartOpenCloseTransaction()
            Try
                Dim NODict As DBDictionary = Trans.GetObject(oActiveDocument.Database.NamedObjectsDictionaryId, OpenMode.ForRead)
                Dim XDictObjId As ObjectId = NODict.ExtensionDictionary

                If Not XDictObjId.IsNull Then
                    Dim XDict As DBDictionary = Trans.GetObject(XDictObjId, OpenMode.ForRead)
                    myRes = ReadDictionary(Trans, XDict, XRecordName)
                End If
                Trans.Commit()
            Catch
                Trans.Abort()
            Finally
                Trans.Dispose()
            End Try

        End If

        Return myRes

    End Function

    ''' <summary>
    ''' Returns the data of the named Xrecord in the given dictionary, or Nothing when the name is
    ''' absent or opening the record fails.
    ''' </summary>
    Private Function ReadDictionary(ByVal acTrans As OpenCloseTransaction, ByVal DictionaryIn As Autodesk.AutoCAD.DatabaseServices.DBDictionary, ByVal XRecordName As String) As ResultBuffer
        Dim myRes As ResultBuffer = Nothing
        Try
            If DictionaryIn.Contains(XRecordName) Then
                Dim myXrecord As Xrecord = acTrans.GetObject(DictionaryIn.GetAt(XRecordName), OpenMode.ForRead)
                myRes = myXrecord.Data
            End If
        Catch ex As System.Exception

        End Try
        Return myRes
    End Function

    ''' <summary>
    ''' Returns the layer's colour as an OLE colour integer. When no layer of that name exists, it
    ''' creates one using the colour index and linetype read through LayerSettings from layer XData.
    ''' </summary>
    Public Function GetColorByLayerFromLayersXData(ByVal LayerName As String) As Integer
        log("GetColorByLayerFromLayersXData")
        ' With no active document the result is red, whose OLE value is R + G*256 + B*65536 = 255.
        If (Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument Is Nothing) Then Return System.Drawing.ColorTranslator.ToOle(Drawing.Color.Red)

        Dim LayerColor As System.Drawing.Color = Drawing.Color.Red
        Dim FoundFlag As Boolean = False
        asdoc = Application.DocumentManager.MdiActiveDocument
        Dim asdocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
        ' Locking is needed because the method may add a layer to the layer table.
        asdocLock = asdoc.LockDocument
        Dim asdb As Autodesk.AutoCAD.DatabaseServices.Transaction = asdoc.Database.TransactionManager.StartOpenCloseTransaction
        Try

            'GetLayer 
            Dim aclyrtbl As LayerTable = asdb.GetObject(asdoc.Database.LayerTableId, OpenMode.ForRead)
            Dim aclytblrcrd As LayerTableRecord
            For Each acObjId As ObjectId In aclyrtbl
                aclytblrcrd = asdb.GetObject(acObjId, OpenMode.ForRead)
                ' Names are compared case-insensitively, so "Ports" matches an existing "PORTS".
                If (aclytblrcrd.Name.ToUpperInvariant = LayerName.ToUpperInvariant) Then
                    LayerColor = aclytblrcrd.Color.ColorValue
                    FoundFlag = True
                    Exit For
                End If
            Next
            If FoundFlag = False Then
                Dim strLayerColor As String = String.Empty
                ' The layer table was opened for read and must be upgraded before Add can insert
                ' the new record.
                aclyrtbl.UpgradeOpen()
                aclytblrcrd = New LayerTableRecord
                aclytblrcrd.Name = LayerName

                Dim oLay As New HyDrawCAD2021_Utility.LayerSettings
                strLayerColor = oLay.ReadLayerColorFromLayerXData(asdoc, asdb, aclytblrcrd.Name)
                log("After colorName" + strLayerColor)
                ' Convert.ToInt16 throws on an empty or non-numeric value; the Catch then aborts,
                ' no layer is created and red is returned.
                Dim colorindex As Int16 = Convert.ToInt16(strLayerColor)
                aclytblrcrd.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.None, colorindex)
                Dim strType As String = oLay.ReadLayerLineTypeLayerXData(asdoc, asdb, aclytblrcrd.Name)
                oLay = Nothing
                Dim acLinTbl As LinetypeTable
                acLinTbl = asdb.GetObject(asdoc.Database.LinetypeTableId, OpenMode.ForRead)
                log("after  acLinTbl")

                ' The linetype table indexer throws when the name is not loaded in the drawing,
                ' which likewise aborts the new layer and leaves the result red.
                If strType = "DASHED" Then
                    aclytblrcrd.LinetypeObjectId = acLinTbl("DASHED")
                Else
                    aclytblrcrd.LinetypeObjectId = acLinTbl(strType)
                End If

                ' LayerColor is only replaced once the linetype lookup has succeeded, so any
                ' earlier failure keeps the red default.
                LayerColor = aclytblrcrd.Color.ColorValue

                aclyrtbl.Add(aclytblrcrd)
                ' The new record must be registered with the transaction after Add so it is
                ' committed along with the table change.
                asdb.AddNewlyCreatedDBObject(aclytblrcrd, True)
            End If

            asdb.Commit()
        Catch ex As System.Exception
            log("Error In GetColorByLayerFromLayerXData" + LayerColor.Name)
            asdb.Abort()
        Finally
            asdb.Dispose()
            asdocLock.Dispose()
        End Try
        Return System.Drawing.ColorTranslator.ToOle(LayerColor)
    End Function


    ''' <summary>
    ''' Reads the library type (position 3) and edit mode (position 1) from the edit record; any
    ''' failure, such as too few values, returns None and may leave LibraryType already set.
    ''' </summary>
    Public Function ReadEditModeFromXData(ByRef LibraryType As String) As EditMode
        Try
            Dim IsEditMaster As EditMode


            Dim rb As ResultBuffer
            rb = ReadDocumentXData(EditXRecordName)
            If Not rb Is Nothing Then
                Dim RbArray As TypedValue() = rb.AsArray()
                LibraryType = RbArray(3).Value.ToString
                ' The Int32 is turned into a string and then implicitly converted back to the
                ' EditMode value, for example "3" gives IsEditSymbol.
                IsEditMaster = RbArray(1).Value.ToString
                Return IsEditMaster
            End If
        Catch ex As System.Exception
        End Try

        Return EditMode.None
    End Function
    ''' <summary>
    ''' Same as ReadEditModeFromXData, but also reads EditorType from position 7, so a record
    ''' written with fewer than eight values returns None.
    ''' </summary>
    Public Function ReadEditModeAndTypeFromXData(ByRef oEditType As EditorType, ByRef LibraryType As String) As EditMode


        Try
            Dim IsEditMaster As EditMode


            Dim rb As ResultBuffer
            rb = ReadDocumentXData(EditXRecordName)
            If Not rb Is Nothing Then
                Dim RbArray As TypedValue() = rb.AsArray()
                oEditType = RbArray(7).Value.ToString
                LibraryType = RbArray(3).Value.ToString
                IsEditMaster = RbArray(1).Value.ToString
                Return IsEditMaster
            End If
        Catch ex As System.Exception
        End Try

        Return EditMode.None
    End Function

    Public Function IsOpenINBE() As Boolean


        ' BLOCKEDITOR is 1 while the block editor is open; the string comparison goes through VB's
        ' implicit numeric conversion.
        Dim IsBlockEdit As Integer = Application.GetSystemVariable("BLOCKEDITOR")
        If IsBlockEdit = "1" Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Copies the text of the selected item in the ID_ComponentType ribbon combo into
    ''' ComponentType; if the tab, panel or combo cannot be found, the exception is swallowed and
    ''' ComponentType keeps its value.
    ''' </summary>
    Public Sub GetComponentType(ByRef ComponentType As String)
        Try
            Dim local As New RenneRo.ResManager
            Dim ribbonControl As Autodesk.Windows.RibbonControl = Autodesk.Windows.ComponentManager.Ribbon
            Dim Line2DButtonCombo As Autodesk.Windows.RibbonCombo
            Dim ribPanel As Autodesk.Windows.RibbonPanel
            Dim ribTab As Autodesk.Windows.RibbonTab
            ' The ribbon tab id depends on whether ResManager reports the en-US culture; every
            ' other culture uses the second id.
            If local.GetCurrentCulture().ToString() = "en-US" Then
                ribTab = ribbonControl.FindTab("HYDRAWCAD.RBNU_240_62CB5")
            Else
                ribTab = ribbonControl.FindTab("HYDRAWCAD.RBNU_240_7B877")

            End If
            ribPanel = ribTab.FindPanel("ID_ModifyProperty")
            Line2DButtonCombo = ribPanel.FindItem("ID_ComponentType")
            ComponentType = Line2DButtonCombo.Current.text
        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reads three app settings from the .config file of the companion DataInterface assembly
    ''' beside this one and returns False when that file is missing or a key cannot be read.
    ''' </summary>
    Public Function GetProductDetails(ByRef BuildVersion As String, ByRef Copyright As String, ByRef ProductVersion As String) As Boolean
        Dim ConfigFilePath As String = String.Empty
        Dim OpenExecutablePath As String = Assembly.GetExecutingAssembly().CodeBase
        OpenExecutablePath = New Uri(OpenExecutablePath).LocalPath
        ' The swap only works when the running assembly file is named exactly HyDrawCAD.dll,
        ' because String.Replace is case-sensitive.
        OpenExecutablePath = OpenExecutablePath.Replace("HyDrawCAD.dll", "HyDrawCAD DataInterface.dll")
        ' The configuration is opened before the existence check; the check on the .config file
        ' then decides whether it is read.
        Dim config As System.Configuration.Configuration = System.Configuration.ConfigurationManager.OpenExeConfiguration(OpenExecutablePath)
        ConfigFilePath = OpenExecutablePath & ".config"

        If Not File.Exists(ConfigFilePath) Then
            Return False
        Else

            Try

                ' A missing key makes Settings(...) return Nothing, so reading .Value throws and
                ' the Catch returns False.
                BuildVersion = config.AppSettings.Settings("HyDrawBuildVersion").Value
                Copyright = config.AppSettings.Settings("Copyright").Value
                ProductVersion = config.AppSettings.Settings("ProductVersion").Value

            Catch ex As System.Exception
                Return False
            End Try
            Return True
        End If
    End Function
    ''' <summary>
    ''' Returns a new bitmap resized by screen DPI / 96, or Nothing if any step throws, since the
    ''' function then ends without a Return.
    ''' </summary>
    Public Function ScaleImage(image As System.Drawing.Image) As System.Drawing.Image


        Try


            Dim graphics As Graphics
            Dim deviceDpi As Single
            ' A throwaway form provides a Graphics object for reading the horizontal DPI, and both
            ' are disposed at once.
            With New Windows.Forms.Form
                graphics = .CreateGraphics
                deviceDpi = graphics.DpiX
                graphics.Dispose()
                .Dispose()
            End With
            ' Example: 144 DPI gives ratio 1.5, so a 32x32 image becomes 48x48; 96 DPI gives ratio
            ' 1 and an unchanged size.
            Dim ratio = deviceDpi / 96.0F
            Dim newSize = ScaleSize(image.Size, ratio)

            Dim bitmap As New Bitmap(newSize.Width, newSize.Height)
            Using g As Graphics = System.Drawing.Graphics.FromImage(bitmap)
                Dim mode As Drawing2D.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                ' At ratio 2 or more nearest-neighbour is used, so small icons keep hard pixel
                ' edges instead of blurring.
                If (ratio >= 2) Then mode = Drawing2D.InterpolationMode.NearestNeighbor
                g.InterpolationMode = mode
                g.DrawImage(image, New Rectangle(Point.Empty, newSize))
            End Using

            Return bitmap

        Catch ex As System.Exception

        End Try

    End Function

    ''' <summary>
    ''' Returns an icon at the DPI-scaled size made by the Icon(icon, width, height) constructor,
    ''' which picks the closest image stored in the source icon; on any exception it returns
    ''' Nothing.
    ''' </summary>
    Public Function ScaleIcon(image As System.Drawing.Icon) As System.Drawing.Icon


        Try


            Dim graphics As Graphics
            Dim deviceDpi As Single
            With New Windows.Forms.Form
                graphics = .CreateGraphics
                deviceDpi = graphics.DpiX
                graphics.Dispose()
                .Dispose()
            End With
            Dim ratio = deviceDpi / 96.0F
            Dim newSize = ScaleSize(image.Size, ratio)

            Dim icon_scaled As New Icon(image, newSize.Width, newSize.Height)

            Using bmp As Bitmap = icon_scaled.ToBitmap, g As Graphics = System.Drawing.Graphics.FromImage(bmp)
                Dim mode As Drawing2D.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                If (ratio >= 2) Then mode = Drawing2D.InterpolationMode.NearestNeighbor
                g.InterpolationMode = mode
                g.DrawIcon(icon_scaled, New Rectangle(Point.Empty, newSize))
            End Using

            Return icon_scaled

        Catch ex As System.Exception

        End Try

    End Function

    ''' <summary>
    ''' CInt rounds to nearest with ties to even: 22 * 1.25 = 27.5 gives 28, while 18 * 1.25 = 22.5
    ''' gives 22.
    ''' </summary>
    Private Function ScaleSize(size As Size, scale As Single) As Size
        Return New Size(CInt(size.Width * scale), CInt(size.Height * scale))
    End Function
    Public Sub log(str As String)
    End Sub

    ''' <summary>
    ''' Counts the values in the nested block Xrecord of the active document through
    ''' ReadDocumentXData, returning 0 when the record is absent.
    ''' </summary>
    Public Function GetNestedBlockListCount(ByVal oActiveDocument As Autodesk.AutoCAD.ApplicationServices.Document) As Integer

        Dim myRes As ResultBuffer = PublicModule.ReadDocumentXData(NestedBlockXRecordName)
        If Not myRes Is Nothing Then
            Dim RbArray As TypedValue() = myRes.AsArray()
            Return RbArray.Count
        End If
        Return 0

    End Function

    ''' <summary>
    ''' Scales every model space entity about the origin by SymbolRefScale and can zoom to the
    ''' combined extents; it acts only when the drawing settings report metric units.
    ''' </summary>
    Public Sub ScaleAllEntites(ByVal odoc As Document, ByVal SymbolRefScale As Double, ByVal zoom As Boolean)

        Dim Sett As HyDrawCAD2021_Utility.Settings = HyDrawCAD2021_Utility.CUtility.ReadData(odoc)


        If (Sett.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric) Then
            Dim FirstTime As Boolean = True
            '------------Getting Size to Zoom in After being Imported
            Dim minBoundryExt(1) As Double
            Dim maxBoundryExt(1) As Double


            ' Scaling about (0,0,0) also moves entities away from the origin: with scale 2, a
            ' point at (5,3) goes to (10,6).
            Dim sMatrixref As Matrix3d = Matrix3d.Scaling(SymbolRefScale, New Point3d(0, 0, 0))
            Dim asDocoLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock
            asDocoLock = odoc.LockDocument
            Dim asdb As Autodesk.AutoCAD.DatabaseServices.Transaction = odoc.Database.TransactionManager.StartTransaction
            Try
                Dim BlkTbl As BlockTable
                BlkTbl = asdb.GetObject(odoc.Database.BlockTableId, OpenMode.ForRead)
                Dim BlkTblRcrd As BlockTableRecord
                BlkTblRcrd = asdb.GetObject(BlkTbl.Item(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                Dim blkEnum As BlockTableRecordEnumerator = BlkTblRcrd.GetEnumerator
                Do While blkEnum.MoveNext

                    ' Each entity is opened for write just long enough to transform it, then
                    ' downgraded after its extents are read.
                    Dim blkEntity As Entity = asdb.GetObject(blkEnum.Current, OpenMode.ForWrite)
                    blkEntity.TransformBy(sMatrixref)
                    ' Extents are taken after the transform, so the zoom fits the scaled geometry.
                    GetBoundingBox(blkEntity, asdb, FirstTime, minBoundryExt, maxBoundryExt)
                    blkEntity.DowngradeOpen()

                Loop

                ' The commit covers all entities together; an exception on any entity aborts the
                ' whole transaction, so no entity stays scaled.
                asdb.Commit()
                If (zoom = True) Then
                    ' If no entity contributed extents, both arrays stay at zero and the zoom
                    ' frames a 1.1 by 1.1 box around the origin.
                    ZoomWin(odoc, minBoundryExt, maxBoundryExt)
                End If

            Catch ex As System.Exception
                asdb.Abort()
            Finally
                asdb.Dispose()
                asDocoLock.Dispose()
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Sets the current view to the given 2D extents widened by a fixed margin on every side.
    ''' </summary>
    Private Sub ZoomWin(ByVal odoc As Document, ByVal minBoundryExt() As Double, ByVal maxBoundryExt() As Double)

        Dim curDoc As Document = odoc
        Dim ed As Editor = curDoc.Editor

        ' Example: extents (0,0)-(10,5) give corners (-0.55,-0.55) and (10.55,5.55), a centre of
        ' (5,2.5), width 11.1 and height 6.1.
        Const margin As Double = 0.55
        Dim pt1 As New Point2d(minBoundryExt(0) - margin, minBoundryExt(1) - margin)
        Dim pt2 As New Point2d(maxBoundryExt(0) + margin, maxBoundryExt(1) + margin)
        Dim acView As New ViewTableRecord

        acView.CenterPoint = pt1 + ((pt2 - pt1) / 2.0)
        acView.Height = pt2.Y - pt1.Y
        acView.Width = pt2.X - pt1.X

        ed.SetCurrentView(acView)
    End Sub
    ''' <summary>
    ''' Widens the running min/max arrays with one entity's geometric extents; FirstTime is shared
    ''' by reference across calls so only the first visible entity seeds the arrays.
    ''' </summary>
    Private Sub GetBoundingBox(ByVal blkEntity As Entity, ByVal acTrans As Transaction, ByRef FirstTime As Boolean, ByRef minBoundryExt() As Double, ByRef maxBoundryExt() As Double)

        Try
            Dim BlkEntityBoundry As Extents3d


            ' Invisible entities are skipped, and entities whose extents throw are ignored by the
            ' empty Catch.
            If (blkEntity.Visible = True) Then

                'Get Entity Extents (needs AcMgd.dll, AcDbMgd.dll, AcCoreMgd.dll)
                BlkEntityBoundry = blkEntity.GeometricExtents

                If (FirstTime = True) Then
                    minBoundryExt(0) = BlkEntityBoundry.MinPoint.X
                    minBoundryExt(1) = BlkEntityBoundry.MinPoint.Y
                    maxBoundryExt(0) = BlkEntityBoundry.MaxPoint.X
                    maxBoundryExt(1) = BlkEntityBoundry.MaxPoint.Y

                    FirstTime = False

                Else

                    If (BlkEntityBoundry.MinPoint.X <= minBoundryExt(0)) Then
                        minBoundryExt(0) = BlkEntityBoundry.MinPoint.X
                    End If
                    If (BlkEntityBoundry.MinPoint.Y <= minBoundryExt(1)) Then
                        minBoundryExt(1) = BlkEntityBoundry.MinPoint.Y
                    End If

                    If (BlkEntityBoundry.MaxPoint.X >= maxBoundryExt(0)) Then
                        maxBoundryExt(0) = BlkEntityBoundry.MaxPoint.X
                    End If
                    If (BlkEntityBoundry.MaxPoint.Y >= maxBoundryExt(1)) Then
                        maxBoundryExt(1) = BlkEntityBoundry.MaxPoint.Y
                    End If

                End If

            End If

        Catch ex As System.Exception

        End Try


    End Sub

    ''' <summary>
    ''' Returns the X scale factor of a block reference, or 1.0 when the id does not open as a
    ''' BlockReference or any other step fails.
    ''' </summary>
    Public Function GetSymbolScale(ByVal oDoc As Document, ByVal blkrefid As Autodesk.AutoCAD.DatabaseServices.ObjectId) As Double

        Dim Scale As Double = 1.0

        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = oDoc.TransactionManager.StartTransaction()

            Try

                Dim insref As Autodesk.AutoCAD.DatabaseServices.BlockReference

                insref = acTrans.GetObject(blkrefid, OpenMode.ForRead)
                Scale = insref.ScaleFactors.X

                acTrans.Commit()

            Catch ex As System.Exception
                ' If there is an error, abort the transaction
                acTrans.Abort()

            End Try

        End Using
        Return Scale

    End Function
    ''' <summary>
    ''' Maintains the nested block list. When adding, it keeps the first recorded name and appends
    ''' the name from AcAeUtilities.GetBlockName when that name differs. When removing outside the
    ''' block editor, it keeps only the first name. It returns that first name only in the removal
    ''' case with exactly two entries; otherwise it returns an empty string.
    ''' </summary>
    Public Function UpdateNestedBlockListXData(ByVal oActiveDocument As Autodesk.AutoCAD.ApplicationServices.Document, ByVal AddRecord As Boolean) As String

        Dim blockName As String = ""
        Dim XRecordName As String
        XRecordName = NestedBlockXRecordName
        Dim rb As ResultBuffer
        rb = PublicModule.ReadDocumentXData(NestedBlockXRecordName)

        ' A missing record is treated as an empty list, so the add branch below starts it with the
        ' current name.
        If ((rb Is Nothing)) Then
            rb = New ResultBuffer()
        End If

        ' The list is copied to an array first because the later branches may replace rb with a
        ' new buffer.
        Dim RbArray As TypedValue() = rb.AsArray()

        Dim currentCommand As String = Autodesk.AutoCAD.Internal.AcAeUtilities.GetBlockName()
        If (AddRecord = True) Then
            If RbArray.Count = 0 Then
                rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, currentCommand))
            ElseIf (RbArray.Count = 1) Then
                If RbArray(0).Value <> currentCommand Then
                    rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, currentCommand))
                End If
            Else

                ' With two or more entries the list is rebuilt from the first entry: ["A","B"]
                ' with current "C" becomes ["A","C"], and with current "A" becomes ["A"].
                rb = New ResultBuffer()
                rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, RbArray(0).Value))
                If RbArray(0).Value <> currentCommand Then

                    rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, currentCommand))
                End If

            End If
        Else

            'Edit Case
            If Not Autodesk.AutoCAD.Internal.AcAeUtilities.IsInBlockEditor Then
                ' Outside the block editor the list shrinks to its first entry when it had exactly
                ' two, and is emptied in every other case; inside the block editor rb is written
                ' back unchanged.
                rb = New ResultBuffer()
                If (RbArray.Count = 2) Then
                    rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, RbArray(0).Value))
                    blockName = CStr(RbArray(0).Value)
                End If

            End If

        End If


        Dim acTrans As Transaction
        acTrans = oActiveDocument.TransactionManager.StartTransaction
        'Lock the document for proper Undo
        Dim lockDoc As DocumentLock = oActiveDocument.LockDocument

        Try

            Dim NODict As DBObject = acTrans.GetObject(oActiveDocument.Database.NamedObjectsDictionaryId, OpenMode.ForRead)
            Dim XDictObjId As ObjectId = NODict.ExtensionDictionary

            ' The named objects dictionary gets an extension dictionary on first use, upgraded
            ' only for the moment needed to create it.
            If XDictObjId.IsNull Then
                NODict.UpgradeOpen()

                NODict.CreateExtensionDictionary()
                NODict.DowngradeOpen()

            End If

            ' ExtensionDictionary is read again because the id captured above is still null when
            ' the dictionary was just created.
            Dim XDict As DBDictionary = CType(acTrans.GetObject(NODict.ExtensionDictionary, OpenMode.ForRead), DBDictionary)
            Dim xrecord As Xrecord

            'Test XDict.Contains if used for Add XRecord to avoid Abort Existing XRecord value

            If XDict.Contains(XRecordName) = True Then

                'Need to modify the XRecord
                Dim ObjId As ObjectId
                ObjId = XDict.GetAt(XRecordName)
                ' An existing record's data is replaced in place, keeping its object id.
                xrecord = acTrans.GetObject(ObjId, OpenMode.ForRead)
                xrecord.UpgradeOpen()
                xrecord.Data = rb
                xrecord.DowngradeOpen()
                xrecord.Dispose()

            Else

                ' A new Xrecord must be added to the dictionary and then registered with the
                ' transaction before commit.
                xrecord = New Xrecord
                xrecord.Data = rb
                XDict.UpgradeOpen()
                XDict.SetAt(XRecordName, xrecord)
                XDict.DowngradeOpen()
                acTrans.AddNewlyCreatedDBObject(xrecord, True)
                xrecord.Dispose()

            End If

            acTrans.Commit()

        Catch ex As System.Exception
            ' If there is an error, abort the transaction
            acTrans.Abort()

        Finally
            acTrans.Dispose()
            lockDoc.Dispose()
        End Try

        Return blockName

    End Function
    ''' <summary>
    ''' Rewrites the edit-state record with its current values for positions 0 to 6 and the given
    ''' EditorType at position 7. It returns without writing when the record is absent or its
    ''' library type is empty, so it can only update an existing record.
    ''' </summary>
    Public Sub UpdateEditTypeInXData(ByVal oActiveDocument As Autodesk.AutoCAD.ApplicationServices.Document, ByVal EditType As PublicModule.EditorType)

        Dim designnote As String = String.Empty
        Dim filepath As String = ""
        Dim angle As String = ""
        Dim editmode As PublicModule.EditMode
        Dim gridSpacing As String = ""
        Dim XRecordName As String
        Dim IsSearchedSymbol As String
        Dim oLTS As Double = 0.0
        Dim UnitSpc As String = ""
        XRecordName = EditXRecordName
        ' The library type comes back as the return value (position 3), and the ByRef angle
        ' argument receives position 4.
        IsSearchedSymbol = GetEditModeAndFilePath(editmode, filepath, gridSpacing, angle, oLTS, UnitSpc)
        If (IsSearchedSymbol.Equals("")) Then
            Exit Sub
        End If

        Dim rb As ResultBuffer = Nothing
        rb = Nothing

        Dim acTrans As Transaction
        acTrans = oActiveDocument.TransactionManager.StartTransaction

        'Lock the document for proper Undo
        Dim lockDoc As DocumentLock = oActiveDocument.LockDocument
        Try

            Dim NODict As DBObject = acTrans.GetObject(oActiveDocument.Database.NamedObjectsDictionaryId, OpenMode.ForRead)
            Dim XDictObjId As ObjectId = NODict.ExtensionDictionary

            If XDictObjId.IsNull Then
                NODict.UpgradeOpen()

                NODict.CreateExtensionDictionary()
                NODict.DowngradeOpen()

            End If

            Dim XDict As DBDictionary = CType(acTrans.GetObject(NODict.ExtensionDictionary, OpenMode.ForRead), DBDictionary)

            Dim xrecord As Xrecord
            'Create a Xrecord to store the edit data in the Dictionary
            rb = New ResultBuffer()
            ' The DXF type codes used at each position must stay as they are, because readers rely
            ' only on position and on the stored value's own type.
            rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, filepath))
            rb.Add(New TypedValue(DxfCode.ExtendedDataInteger32, editmode))
            rb.Add(New TypedValue(DxfCode.ExtendedDataControlString, gridSpacing))
            rb.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, IsSearchedSymbol))
            rb.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, angle))
            rb.Add(New TypedValue(DxfCode.ExtendedDataReal, oLTS))
            rb.Add(New TypedValue(DxfCode.ExtendedDataControlString, UnitSpc))
            rb.Add(New TypedValue(DxfCode.ExtendedDataInteger32, EditType))


            'Test XDict.Contains if used for Add XRecord to avoid Abort Existing XRecord value

            If XDict.Contains(XRecordName) = True Then
                'Need to modify the XRecord
                Dim ObjId As ObjectId
                ' Reuses the existing record so the eight values replace the old contents under
                ' the same key.
                ObjId = XDict.GetAt(XRecordName)
                xrecord = acTrans.GetObject(ObjId, OpenMode.ForRead)
                xrecord.UpgradeOpen()
                xrecord.Data = rb
                xrecord.DowngradeOpen()
                xrecord.Dispose()

            Else
                xrecord = New Xrecord
                xrecord.Data = rb
                XDict.UpgradeOpen()
                XDict.SetAt(XRecordName, xrecord)
                XDict.DowngradeOpen()
                acTrans.AddNewlyCreatedDBObject(xrecord, True)
                xrecord.Dispose()

            End If
            acTrans.Commit()
        Catch ex As System.Exception
            ' If there is an error, abort the transaction
            acTrans.Abort()

        Finally
            acTrans.Dispose()
            lockDoc.Dispose()
        End Try


    End Sub
    ''' <summary>
    ''' Erases every DBPoint in model space. Before erasing a point that carries XData for the
    ''' InsertionPoint application, it restores the drawing's PDMODE and PDSIZE from that XData.
    ''' </summary>
    Public Sub RemoveInsertionPoint(ByVal EditingDocument As Document)

        Try
            Dim acDocLock As DocumentLock = EditingDocument.LockDocument
            Dim acTrans As Transaction = EditingDocument.Database.TransactionManager.StartTransaction
            Try


                Dim BlkTbl As BlockTable
                BlkTbl = acTrans.GetObject(EditingDocument.Database.BlockTableId, OpenMode.ForRead)
                Dim BlkTblRcrd As BlockTableRecord
                BlkTblRcrd = acTrans.GetObject(BlkTbl.Item(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                Dim BlkTblEnumrtr As BlockTableRecordEnumerator
                BlkTblEnumrtr = BlkTblRcrd.GetEnumerator
                Dim acEnt As Entity

                While BlkTblEnumrtr.MoveNext

                    acEnt = acTrans.GetObject(BlkTblEnumrtr.Current, OpenMode.ForRead)

                    ' Points are erased whether or not they carry InsertionPoint XData; only the
                    ' PDMODE and PDSIZE restore depends on it.
                    If TypeOf (acEnt) Is DBPoint Then

                        Dim ep As DBPoint = acEnt


                        'Restore Pdmode and Pdsize
                        Dim oRetRes As ResultBuffer
                        ' The first value of an application's XData is its registered application
                        ' name, so the saved PDMODE and PDSIZE sit at positions 1 and 2.
                        oRetRes = acEnt.GetXDataForApplication("InsertionPoint")
                        If (Not oRetRes Is Nothing) Then
                            Dim rb As TypedValue()
                            rb = oRetRes.AsArray

                            Try
                                ' A malformed XData list is ignored here; the point is still
                                ' erased below.
                                EditingDocument.Database.Pdmode = rb(1).Value
                                EditingDocument.Database.Pdsize = CDbl(rb(2).Value)
                            Catch ex As System.Exception

                            End Try

                        End If

                        ' The point was opened for read during enumeration and must be upgraded
                        ' before Erase.
                        ep.UpgradeOpen()
                        ep.Erase()

                    End If

                End While

                acTrans.Commit()


            Catch ex As System.Exception
                ' If there is an error, abort the transaction
                acTrans.Abort()

            Finally
                acTrans.Dispose()
                acDocLock.Dispose()
            End Try


        Catch ex As System.Exception
            ' Failures outside the transaction, such as a failed document lock, end the method
            ' with no change.
            Exit Sub
        End Try


    End Sub
    ''' <summary>
    ''' Copies positions 0 to 6 of the edit record into the ByRef arguments and returns position 3,
    ''' the library type, or an empty string when the record is absent or position 3 cannot be read.
    ''' Arguments assigned before a failing read keep the new values; the rest keep the caller's
    ''' values.
    ''' </summary>
    Public Function GetEditModeAndFilePath(ByRef editmode As PublicModule.EditMode, ByRef dwgFilePath As String, ByRef GridSpacing As String, ByRef IsSearchedSymbol As String, ByRef LTS As Double, ByRef UnitSpace As String) As String

        Dim IsSearchedSymbolType As String = ""
        Dim rb As ResultBuffer
        rb = PublicModule.ReadDocumentXData(EditXRecordName)
        Try
            If Not rb Is Nothing Then

                dwgFilePath = rb.AsArray()(0).Value
                editmode = rb.AsArray()(1).Value
                GridSpacing = rb.AsArray()(2).Value
                IsSearchedSymbolType = rb.AsArray()(3).Value
                ' The parameter named IsSearchedSymbol receives position 4, which
                ' UpdateEditTypeInXData writes as the angle.
                IsSearchedSymbol = rb.AsArray()(4).Value
                LTS = rb.AsArray()(5).Value
                UnitSpace = rb.AsArray()(6).Value
            End If
        Catch ex As System.Exception

        End Try

        Return IsSearchedSymbolType
    End Function

    ''' <summary>
    ''' Erases the edit-state Xrecord and removes its key from the extension dictionary. If the
    ''' dictionary or the record is missing, the lookup throws, the transaction aborts and nothing
    ''' changes.
    ''' </summary>
    Public Sub DeleteExtensionData(ByVal oActiveDocument As Autodesk.AutoCAD.ApplicationServices.Document)

        Dim XRecordName As String
        XRecordName = EditXRecordName

        Dim rb As ResultBuffer = Nothing
        Dim acTrans As OpenCloseTransaction
        acTrans = oActiveDocument.TransactionManager.StartOpenCloseTransaction

        'Lock the document for proper Undo
        Dim lockDoc As DocumentLock = oActiveDocument.LockDocument
        Try

            Dim NODict As DBObject = acTrans.GetObject(oActiveDocument.Database.NamedObjectsDictionaryId, OpenMode.ForRead)
            Dim XDict As DBDictionary = acTrans.GetObject(NODict.ExtensionDictionary, OpenMode.ForRead)
            rb = New ResultBuffer


            'Need to modify the XRecord

            Dim ObjId As ObjectId
            ' GetAt throws when the key is absent, which routes the method into the abort path.
            ObjId = XDict.GetAt(XRecordName)
            Dim xrec As Xrecord = acTrans.GetObject(ObjId, OpenMode.ForRead)
            xrec.UpgradeOpen()
            xrec.Erase()
            xrec.Dispose()
            ' After erasing the record, its entry is also removed from the dictionary so the key
            ' no longer resolves.
            XDict.UpgradeOpen()
            XDict.Remove(ObjId)
            XDict.DowngradeOpen()

            acTrans.Commit()

        Catch ex As System.Exception
            ' If there is an error, abort the transaction
            acTrans.Abort()

        Finally
            acTrans.Dispose()
            lockDoc.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Reads grid spacing (2), library type (3), linetype scale (5) and snap unit spacing (6) from
    ''' the edit record; arguments keep their values when the record is absent, and reading stops at
    ''' the first failure.
    ''' </summary>
    Public Sub GetOriginalDrawingUnits(ByRef LibraryType As String, ByRef GridSpacing As String, ByRef LTS As Double, ByRef UnitSpacing As String)
        Dim rb As ResultBuffer
        rb = PublicModule.ReadDocumentXData(EditXRecordName)
        Try
            If Not rb Is Nothing Then
                GridSpacing = rb.AsArray()(2).Value
                LibraryType = rb.AsArray()(3).Value.ToString
                LTS = rb.AsArray()(5).Value
                UnitSpacing = rb.AsArray()(6).Value
            End If
        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Puts back the grid, snap and linetype scale saved in the edit record; it does nothing when
    ''' either spacing string is empty.
    ''' </summary>
    Public Sub SetgridSpacingAndLTSToDefault(ByVal oDoc As Document)

        Dim gridSpacing As String = ""
        Dim LTS As Double = 0.0
        Dim UnitSpacing As String = ""
        Dim LibraryType As String = ""
        GetOriginalDrawingUnits(LibraryType, gridSpacing, LTS, UnitSpacing)
        If gridSpacing = "" OrElse UnitSpacing = "" Then
            Exit Sub
        End If

        ' The spacing strings are converted to Double when passed, so they must hold numbers for
        ' the call to proceed.
        SetgridSpacingAndLTS(oDoc, gridSpacing, LTS, UnitSpacing, LibraryType, True)

    End Sub
    ''' <summary>
    ''' Turns snap, grid and grid display on, and for library types other than SUBSYSTEM sets
    ''' GRIDUNIT, SNAPUNIT and the drawing's linetype scale. When ToDefault is False the values are
    ''' converted for metric drawings; when it is True they are applied as given.
    ''' </summary>
    Public Sub SetgridSpacingAndLTS(ByVal oDoc As Document, ByVal gridspc As Double, ByVal LTS As Double, ByVal UnitSpc As Double, ByVal LibraryType As String, ByVal ToDefault As Boolean)
        Dim oLoc = oDoc.LockDocument
        Try


            Dim grid As New Point2d(gridspc, gridspc)
            Dim UnitPoint As New Point2d(UnitSpc, UnitSpc)

            ' These settings are written through Application.SetSystemVariable, while the linetype
            ' scale is written to oDoc.Database.
            Application.SetSystemVariable("SNAPMODE", 1)
            Application.SetSystemVariable("GRIDMODE", 1)
            Application.SetSystemVariable("GRIDDISPLAY", 1)


            If LibraryType.ToUpperInvariant <> "SUBSYSTEM" Then


                If (ToDefault = False) Then


                    Dim Sett As HyDrawCAD2021_Utility.Settings = HyDrawCAD2021_Utility.CUtility.ReadData(oDoc)
                    ' In this branch the linetype scale comes from GetLTS, based on the drawing's
                    ' current scale and DASHED linetype.
                    LTS = GetLTS(oDoc)
                    If (Sett.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric) Then
                        ' Metric drawings divide by 25.4 mm per inch: a grid spacing of 5 becomes
                        ' about 0.19685.
                        grid = New Point2d(grid.X / 25.4, grid.Y / 25.4)
                        UnitPoint = New Point2d(UnitPoint.X / 25.4, UnitPoint.Y / 25.4)
                        ' Only scales above 0.5 are divided, so a scale of 0.5 or less is kept as
                        ' it is.
                        If (LTS > 0.5) Then
                            LTS = LTS / 25.4
                        End If
                    End If
                    Application.SetSystemVariable("GRIDUNIT", grid)
                    Application.SetSystemVariable("SNAPUNIT", UnitPoint)
                    oDoc.Database.Ltscale = LTS


                Else

                    Application.SetSystemVariable("GRIDUNIT", grid)
                    Application.SetSystemVariable("SNAPUNIT", UnitPoint)
                    ' When restoring defaults, the scale is only assigned if it differs from the
                    ' current value.
                    If oDoc.Database.Ltscale <> LTS Then
                        oDoc.Database.Ltscale = LTS
                    End If

                End If
            End If

        Catch ex As System.Exception
            ' Any failure leaves the settings written so far in place; the Finally still releases
            ' the document lock.
            Exit Sub
        Finally
            oLoc.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Derives a linetype scale from the current LTSCALE and the first dash length of the DASHED
    ''' linetype, capped at 4. Without a DASHED linetype the current scale is returned, also capped
    ''' at 4.
    ''' </summary>
    Private Function GetLTS(ByVal acDoc As Document) As Double
        Dim OrigLTS As Double
        OrigLTS = acDoc.Database.Ltscale


        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
            Try
                Dim acLinTbl As LinetypeTable
                acLinTbl = acTrans.GetObject(acDoc.Database.LinetypeTableId, OpenMode.ForRead)

                For Each acObjIdLin As ObjectId In acLinTbl
                    Dim acLinTblRec As LinetypeTableRecord
                    acLinTblRec = acTrans.GetObject(acObjIdLin, OpenMode.ForRead)
                    ' The linetype name match ignores case.
                    If (acLinTblRec.Name.ToUpperInvariant = "DASHED") Then
                        Dim dashlength As Double = acLinTblRec.DashLengthAt(0)
                        ' Example: LTSCALE 1 and a first dash of 0.5 give 1 * 2 / 0.5 = 4; a dash
                        ' of 0.25 gives 8, which the cap below cuts to 4. A zero dash length gives
                        ' positive infinity, which is also capped to 4.
                        OrigLTS = OrigLTS * 2.0 / dashlength
                        Exit For
                    End If
                Next

                acTrans.Commit()
            Catch ex As System.Exception
                acTrans.Abort()
            End Try
        End Using

        ' The cap keeps the returned scale no higher than 4.0.
        If (OrigLTS > 4.0) Then
            Return 4.0
        End If
        Return OrigLTS
    End Function
End Module
