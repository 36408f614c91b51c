' Rewrites the flip-and-rotate state kept in a symbol block's XData, and mirrors a symbol's
' attribute text about a base point. It also provides helpers for the CCommand class:
' centre-of-extents realignment, point-to-line distance, UCS/WCS conversion, byte extraction from
' a packed colour value, and snapping a width to a standard LineWeight. UpdateFlipXData works
' inside the caller's transaction, which must already have the block reference open, because it
' registers the application name and writes XData through that transaction. IsPortNameVisible
' instead starts and ends its own transaction on the active document's database.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_InsertSymbol

Partial Public Class CCommand

#Region "JIS Symbol"

    '20141201, Rewrite, from old version 20121012.
    Private Shared Sub UpdateFlipXData(ByRef blkRef As BlockReference, _
                                       ByVal oTrans As Transaction, _
                                       ByVal IsFHorizontal As Boolean, _
                                       ByVal IsFvertical As Boolean, _
                                       ByVal IsRotation As Boolean)
        ' Reads the block's existing "FlipAndRotate" XData and works out the new horizontal,
        ' vertical and rotation flags and a rotation count for the requested operation. It then
        ' replaces that application's XData as a whole. The three flags are stored as
        ' ExtendedDataReal values that are told apart only by order, so H, V and R must keep that
        ' sequence for the read loop below to decode them.
        Dim adoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acTrans As Transaction = oTrans
        Dim IsHflip As Boolean
        Dim IsVflip As Boolean
        Dim IsRflip As Boolean
        Dim RotCount As Integer
        Dim IsFlip_rotCount As Boolean = False
        RotCount = 0

        Dim rb As ResultBuffer = blkRef.GetXDataForApplication("FlipAndRotate")
        ' The rotation count is kept only when the block also carries XData for StackXData;
        ' without it, every count written below is 0.
        Dim rb_RotAndFlip As ResultBuffer = blkRef.GetXDataForApplication(StackXData) '20170418, add DrawPoint Command
        If Not IsNothing(rb_RotAndFlip) Then
            IsFlip_rotCount = True
        End If

        If Not IsNothing(rb) Then
            Dim SearchIdx As Integer = 0
            ' Reals are read by position: the first three become H, V and R, and any later reals
            ' are ignored. An Integer16 entry sets RotCount wherever it sits, and if there are
            ' several, the last one wins.
            For Each tV As TypedValue In rb
                If tV.TypeCode = DxfCode.ExtendedDataReal Then
                    If SearchIdx = 0 Then
                        IsHflip = tV.Value
                    ElseIf SearchIdx = 1 Then
                        IsVflip = tV.Value
                    ElseIf SearchIdx = 2 Then
                        IsRflip = tV.Value
                    End If
                    SearchIdx += 1
                End If
                If tV.TypeCode = DxfCode.ExtendedDataInteger16 Then RotCount = tV.Value

            Next

            If Not IsFlip_rotCount Then RotCount = 0
            rb = Nothing
            ' The buffer is rebuilt from scratch, so the registered name must go in first; the
            ' registration step below reads element 0 as the application name.
            rb = New ResultBuffer
            rb.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "FlipAndRotate"))
            ' Horizontal flip: a block already flipped horizontally is written as unflipped only
            ' when V and R are both false, and otherwise H is written as true. For example, stored
            ' H=True, V=False, R=False gives H=False, while stored H=True, V=True keeps H=True. V,
            ' R and the count are copied as they were.
            If IsFHorizontal Then
                If IsHflip Then
                    If IsVflip Or IsRflip Then
                        rb.Add(New TypedValue(DxfCode.ExtendedDataReal, True))
                    Else
                        rb.Add(New TypedValue(DxfCode.ExtendedDataReal, False))
                    End If
                Else
                    rb.Add(New TypedValue(DxfCode.ExtendedDataReal, True))
                End If
                rb.Add(New TypedValue(DxfCode.ExtendedDataReal, IsVflip))
                rb.Add(New TypedValue(DxfCode.ExtendedDataReal, IsRflip))
                rb.Add(New TypedValue(DxfCode.ExtendedDataInteger16, RotCount))
            End If

            ' This is the vertical mirror of the same rule: V becomes false only when stored V is
            ' true and H and R are both false; otherwise V is written as true.
            If IsFvertical Then
                rb.Add(New TypedValue(DxfCode.ExtendedDataReal, IsHflip))
                If IsVflip Then
                    If IsHflip Or IsRflip Then
                        rb.Add(New TypedValue(DxfCode.ExtendedDataReal, True))
                    Else
                        rb.Add(New TypedValue(DxfCode.ExtendedDataReal, False))
                    End If
                Else
                    rb.Add(New TypedValue(DxfCode.ExtendedDataReal, True))
                End If
                rb.Add(New TypedValue(DxfCode.ExtendedDataReal, IsRflip))
                rb.Add(New TypedValue(DxfCode.ExtendedDataInteger16, RotCount))
            End If

            ' Rotation: R is written false only when R was true and neither H nor V was set. When
            ' stack XData exists, each rotation raises the count by one, so a stored count of 2
            ' becomes 3.
            If IsRotation Then
                rb.Add(New TypedValue(DxfCode.ExtendedDataReal, IsHflip))
                rb.Add(New TypedValue(DxfCode.ExtendedDataReal, IsVflip))

                If IsRflip Then
                    If IsHflip Or IsVflip Then
                        rb.Add(New TypedValue(DxfCode.ExtendedDataReal, True))
                        If IsFlip_rotCount Then
                            rb.Add(New TypedValue(DxfCode.ExtendedDataInteger16, RotCount + 1))
                        Else
                            rb.Add(New TypedValue(DxfCode.ExtendedDataInteger16, 0))
                        End If
                    Else
                        rb.Add(New TypedValue(DxfCode.ExtendedDataReal, False))
                        If IsFlip_rotCount Then
                            rb.Add(New TypedValue(DxfCode.ExtendedDataInteger16, RotCount + 1))
                        Else
                            rb.Add(New TypedValue(DxfCode.ExtendedDataInteger16, 0))
                        End If
                    End If
                Else
                    rb.Add(New TypedValue(DxfCode.ExtendedDataReal, True))
                    If IsFlip_rotCount Then
                        rb.Add(New TypedValue(DxfCode.ExtendedDataInteger16, RotCount + 1))
                    Else
                        rb.Add(New TypedValue(DxfCode.ExtendedDataInteger16, 0))
                    End If
                End If
            End If

        Else
            ' With no earlier XData, the requested flags are stored as given, and the count starts
            ' at 1 for a rotation only when the stack XData exists.
            rb = New ResultBuffer
            rb.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "FlipAndRotate"))
            rb.Add(New TypedValue(DxfCode.ExtendedDataReal, IsFHorizontal))
            rb.Add(New TypedValue(DxfCode.ExtendedDataReal, IsFvertical))
            rb.Add(New TypedValue(DxfCode.ExtendedDataReal, IsRotation))
            If IsRotation Then
                RotCount = 1
            Else
                RotCount = 0
            End If
            If Not IsFlip_rotCount Then RotCount = 0
            rb.Add(New TypedValue(DxfCode.ExtendedDataInteger16, RotCount))
        End If

        ' XData can only be attached under a registered application name, so the name is added to
        ' the RegAppTable when missing. The table is opened through the top transaction of the
        ' active document's database.
        Dim rId As ObjectId = adoc.Database.RegAppTableId
        Dim rTable As RegAppTable = rId.GetObject(OpenMode.ForWrite)
        If rTable.Has(rb.AsArray()(0).Value) = False Then
            Dim rec As New RegAppTableRecord
            rec.Name = rb.AsArray()(0).Value
            rTable.Add(rec)
            acTrans.AddNewlyCreatedDBObject(rec, True)
        End If
        ' The block is raised to write only for as long as it takes to replace its XData, then
        ' downgraded back to read.
        blkRef.UpgradeOpen()
        blkRef.XData = rb

        blkRef.DowngradeOpen()
    End Sub

    '2013.06.03, Solenoid用的特別做法. 因為計算出來的位置是錯的, 先保留, 往後再拿掉.
    '注意到每個Symbol大小有所不同
    Private Function RelocateSolenoidIDS(ByVal acTrans As Transaction, ByVal BasePoint As Point3d, ByVal FlipHorizontal As Boolean, ByVal oAttCol As AttributeCollection, ByVal InsideDict As Dictionary(Of String, Boolean)) As Point3d
        ' Mirrors each qualifying attribute's text about BasePoint: across the line X=BasePoint.X
        ' when FlipHorizontal is set, otherwise across the line Y=BasePoint.Y. Every attribute tag
        ' must be a key in InsideDict, because the Dictionary indexer throws on a missing key, and
        ' only tags mapped to True are moved.
        Dim TextLocation As Point3d

        For Each AttId As ObjectId In oAttCol
            If AttId.IsErased Then Continue For

            Dim AttRef As AttributeReference = acTrans.GetObject(AttId, OpenMode.ForWrite)
            If Not InsideDict(AttRef.Tag) Then Continue For
            '20141217, 顯示位置解決
            If AttRef.Tag.ToUpperInvariant = "ITEM#" Then Continue For

            If AttRef.TextString = "" Then Continue For

            ' Set its new location using displacement.

            If AttRef.IsMTextAttribute Then
                ' MText attributes are refreshed and realigned first, so that GeometricExtents
                ' below reflects the current text.
                AttRef.UpdateMTextAttribute()
                AttRef.AdjustAlignment(acDoc.Database)
            End If

            '2013.04.16, Fixed text position error when mirror symbol and tag numbers.
            Dim TextExt As Extents3d = AttRef.GeometricExtents
            Dim TextMax As Point3d = TextExt.MaxPoint
            Dim TextMin As Point3d = TextExt.MinPoint
            ' The text centre is the middle of its extents with Z forced to 0, so the move happens
            ' in the XY plane only.
            TextLocation = New Point3d(TextMin.X + (TextMax.X - TextMin.X) / 2, TextMin.Y + (TextMax.Y - TextMin.Y) / 2, 0)

            Dim dIDS_XDistance As Double
            Dim dIDS_YDistance As Double
            Dim VerifyIDS_Tag_Vector As Matrix3d
            Dim TargetPnt As Point3d
            ' Worked case with BasePoint.X=10: a text centre at X=4 lies 6 to the left and moves
            ' to X=16, while a centre at X=13 lies 3 to the right and moves to X=7. The distance
            ' is taken from the absolute value of each coordinate, so this example assumes both X
            ' values are positive.
            If FlipHorizontal Then
                If TextLocation.X < BasePoint.X Then
                    dIDS_XDistance = Math.Abs(Math.Abs(BasePoint.X) - Math.Abs(TextLocation.X))    'symbol to Origin.x distance
                    TargetPnt = New Point3d(BasePoint.X + dIDS_XDistance, TextLocation.Y, 0)
                    VerifyIDS_Tag_Vector = Matrix3d.Displacement(TextLocation.GetVectorTo(TargetPnt))
                Else
                    dIDS_XDistance = Math.Abs(Math.Abs(TextLocation.X) - Math.Abs(BasePoint.X))    'symbol to Origin.x distance
                    TargetPnt = New Point3d(BasePoint.X - dIDS_XDistance, TextLocation.Y, 0)
                    VerifyIDS_Tag_Vector = Matrix3d.Displacement(TextLocation.GetVectorTo(TargetPnt))
                End If
            Else
                ' Without a horizontal flip, a centre above BasePoint.Y moves the same distance
                ' below it, and a centre at or below it moves the same distance above.
                If TextLocation.Y > BasePoint.Y Then
                    dIDS_YDistance = Math.Abs(Math.Abs(BasePoint.Y) - Math.Abs(TextLocation.Y))    'symbol to Origin.y distance
                    TargetPnt = New Point3d(TextLocation.X, BasePoint.Y - dIDS_YDistance, 0)
                    VerifyIDS_Tag_Vector = Matrix3d.Displacement(TextLocation.GetVectorTo(TargetPnt))
                Else
                    dIDS_YDistance = Math.Abs(Math.Abs(BasePoint.Y) - Math.Abs(TextLocation.Y))    'symbol to Origin.y distance
                    TargetPnt = New Point3d(TextLocation.X, BasePoint.Y + dIDS_YDistance, 0)
                    VerifyIDS_Tag_Vector = Matrix3d.Displacement(TextLocation.GetVectorTo(TargetPnt))
                End If
            End If
            ' Only a displacement is applied, so the text's rotation, height and alignment stay as
            ' they were.
            AttRef.TransformBy(VerifyIDS_Tag_Vector)
        Next

    End Function

    'If IDS FlipHorizontal and FlipVertical then need to reset the symbol location (when ReSetBasePoint be used)
    '20150729, Solve VLV symbol flip error
    Private Shared Function GetLocationAfterReset(ByVal LocationPoint As Point3d, _
                                                  ByVal ExtentsBefore As Extents3d, _
                                                  ByVal ExtentsAfter As Extents3d) As Point3d
        ' Shifts LocationPoint by the vector that carries the centre of ExtentsAfter back to the
        ' centre of ExtentsBefore, so a symbol whose extents moved during a flip returns to where
        ' its box stood. For example, a before centre of (5,5) and an after centre of (8,5) move
        ' LocationPoint (10,0) to (7,0). Both centres use Z=0, so any Z difference between the
        ' extents is not corrected.
        Dim MinPt As Point3d = ExtentsBefore.MinPoint
        Dim MaxPt As Point3d = ExtentsBefore.MaxPoint
        Dim ExtentsPtBefore As Point3d = New Point3d(MinPt.X + (MaxPt.X - MinPt.X) / 2, MinPt.Y + (MaxPt.Y - MinPt.Y) / 2, 0)
        MinPt = ExtentsAfter.MinPoint
        MaxPt = ExtentsAfter.MaxPoint
        Dim ExtentsPtAfter As Point3d = New Point3d(MinPt.X + (MaxPt.X - MinPt.X) / 2, MinPt.Y + (MaxPt.Y - MinPt.Y) / 2, 0)

        Return LocationPoint.TransformBy(Matrix3d.Displacement(ExtentsPtAfter.GetVectorTo(ExtentsPtBefore)))
    End Function

#End Region

    Public Sub InsertBalloons(ByVal idArray() As ObjectId)
        ' One balloon is drawn for each id, and all of them use the balloon type currently set on
        ' oUtility.
        For Each ObjId As ObjectId In idArray
            oSymbolProperty.DrawBalloon(ObjId, oUtility.BalloonType)
        Next
    End Sub

    Public Function IsEnvelope(ByVal oEntity As Entity) As Boolean
        ' Simply delegates to oSymbolProperty.
        Return oSymbolProperty.IsEnvelope(oEntity)
    End Function

    '2017.07.08, fix IsPortNameVisible fuction, GetSymbolProperty() do not need TransactionManager.StartTransaction.
    Public Function IsPortNameVisible(ByVal SymbolObjID As ObjectId) As Boolean
        ' Searches the symbol's block definition for a nested block named SymbolPortBlockName and
        ' returns the opposite of the Invisible flag on its first SymbolPortNameTag attribute. The
        ' result stays True when no such block or attribute is found. It also stays True when an
        ' exception is caught, in which case the transaction is aborted.
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
        Dim IsVisible As Boolean = True

        Using (acTrans)
            Try
                Dim BlkRef As BlockReference = acTrans.GetObject(SymbolObjID, OpenMode.ForRead)
                Dim BlkRcd As BlockTableRecord = acTrans.GetObject(BlkRef.BlockTableRecord, OpenMode.ForRead)
                Dim strBlkRcdName As String = ""

                For Each objId As ObjectId In BlkRcd
                    Dim obj As DBObject = acTrans.GetObject(objId, OpenMode.ForRead)

                    If TypeOf (obj) Is BlockReference Then
                        Dim entBlk As BlockReference = obj
                        ' A dynamic block reference can point to an anonymous record, so its name
                        ' is taken from the dynamic definition record instead, letting it match
                        ' the plain port block name.
                        If entBlk.IsDynamicBlock Then
                            Dim DynaBlkRcd As BlockTableRecord = acTrans.GetObject(entBlk.DynamicBlockTableRecord, OpenMode.ForRead)
                            strBlkRcdName = DynaBlkRcd.Name
                        Else
                            strBlkRcdName = entBlk.Name
                        End If

                        ' Only the names read from the drawing are upper-cased, so
                        ' SymbolPortBlockName and SymbolPortNameTag must be upper-case for a match
                        ' to occur.
                        If strBlkRcdName.ToUpperInvariant() = SymbolPortBlockName Then
                            Dim nBlkAttribute As New Collection
                            Dim myAtts As AttributeCollection = entBlk.AttributeCollection

                            For Each idAtt As ObjectId In myAtts
                                Dim AttRef As AttributeReference = acTrans.GetObject(idAtt, OpenMode.ForRead)
                                If AttRef.Tag.ToUpperInvariant() = SymbolPortNameTag Then
                                    IsVisible = Not AttRef.Invisible
                                    ' GoTo leaves both loops at the first match and still commits,
                                    ' so any later port blocks are not checked.
                                    GoTo CommitTrans
                                End If
                            Next
                        End If
                    End If
                Next

CommitTrans:
                acTrans.Commit()
            Catch ex As Exception
                acTrans.Abort()
            End Try
        End Using

        Return IsVisible
    End Function

    Public Function GetAccessIndex(ByVal AccessoryID As String) As Integer
        ' The index is the text from character 11 onward, with a trailing "Balloon" (7 characters)
        ' removed, and it is then implicitly converted to Integer. For example, a 20-character ID
        ' ending in "Balloon" yields the 2 characters at positions 11 and 12. An ID too short for
        ' these cuts, or whose remaining text is not numeric, throws.
        If AccessoryID.EndsWith("Balloon") Then
            Return AccessoryID.Substring(11, AccessoryID.Length - 7 - 11)
        Else
            Return AccessoryID.Substring(11, AccessoryID.Length - 11)
        End If
    End Function

    'Get RGB by AutoColor.
    'Num(1=Red,2=Green,3=Blue).
    'ex: GetRGB(513, 1)=1, ex: GetRGB(513, 2)=2, ex: GetRGB(513, 3)=0
    '20130730, Fixed color error.
    Private Function GetRGB(ByRef RGBVal As Integer, ByRef Num As Short) As Integer
        ' Integer division by 256^(Num-1) shifts the chosen byte to the bottom and And 255 keeps
        ' it, so Num=1 reads the lowest byte and Num=3 the third. Num must be 1 to 3. Values of
        ' 16777216 and above are brought into range by subtracting 16777216 and trying again.
        If (Num > 0) And (Num < 4) And (RGBVal > -1) And (RGBVal < 16777216) Then
            Return ((RGBVal \ CLng(256 ^ (Num - 1))) And 255)
        ElseIf RGBVal < 0 Then
            ' A negative value is an OLE system colour, such as a stored envelope colour saved from
            ' the settings button's default background; its RGB is taken as that button shows it.
            Return GetRGB(System.Drawing.ColorTranslator.ToWin32(System.Drawing.ColorTranslator.FromOle(RGBVal)), Num)
        Else
            Return GetRGB((RGBVal - 16777216), Num)
        End If
    End Function

    Public Shared Function DistanceFromPointToLine(ByVal PX As Double, ByVal PY As Double, ByVal LSPX As Double, ByVal LSPY As Double, ByVal LEPX As Double, ByVal LEPY As Double) As Double
        ' A is the cross product of the line direction and the vector from the point to the line
        ' start, which equals twice the triangle's area; dividing by the base length B gives the
        ' triangle's height. For example, point (0,1) and line (0,0)-(2,0) give A=-2 and B=2, so
        ' the distance is 1. This is the distance to the infinite line through both points, not
        ' clamped to the segment. Identical end points give 0/0, which is NaN for Double.
        Dim A As Double = (LEPX - LSPX) * (LSPY - PY) - (LSPX - PX) * (LEPY - LSPY)  '計算三角型面積
        Dim B As Double = Math.Sqrt((LEPX - LSPX) * (LEPX - LSPX) + (LEPY - LSPY) * (LEPY - LSPY))  '計算三角形的地邊=線段長度
        Return Math.Abs(A / B)  '計算點到線的垂直距離
    End Function

#Region "Coordinate Transform"
    ' UCS座標轉換成WCS座標
    ' Parameters:
    '   Point3D as UCS座標
    ' Return:
    '   Point3D as WCS座標
    Public Shared Function TransformPointUCStoWCS(ByVal UCSPnt As Point3d) As Point3d
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        ' CurrentUserCoordinateSystem maps UCS to WCS, so the point is transformed by it directly;
        ' both conversion functions read the active document's editor.
        Dim Matrix As Matrix3d = ed.CurrentUserCoordinateSystem

        Return UCSPnt.TransformBy(Matrix)
    End Function

    ' WCS座標轉換成UCS座標
    ' Parameters:
    '   Point3D as WCS座標
    ' Return:
    '   Point3D as UCS座標
    Public Shared Function TransformPointWCStoUCS(ByVal WCSPnt As Point3d) As Point3d
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        ' The inverse of the same matrix maps WCS back to UCS.
        Dim Matrix As Matrix3d = ed.CurrentUserCoordinateSystem.Inverse

        Return WCSPnt.TransformBy(Matrix)
    End Function
#End Region

    '20140407, Dimension table XData change to DimTableData, add LineWeight item.
    '根據當前值，回傳LineWeight是哪一個值
    Public Shared Function SelectLineWeight(ByVal Value As Double) As LineWeight
        ' Values below 0.05 give LineWeight000 here. Each later branch picks the standard weight at
        ' or below Value, so values between two standards round down; 0.27 gives LineWeight025.
        If Value.Equals(0) Or Value < 0.05 Then
            Return LineWeight.LineWeight000
        ElseIf Value.Equals(0.05) Or Value < 0.09 Then
            Return LineWeight.LineWeight005
        ElseIf Value.Equals(0.09) Or Value < 0.13 Then
            Return LineWeight.LineWeight009
        ElseIf Value.Equals(0.13) Or Value < 0.15 Then
            Return LineWeight.LineWeight013
        ElseIf Value.Equals(0.15) Or Value < 0.18 Then
            Return LineWeight.LineWeight015
        ElseIf Value.Equals(0.18) Or Value < 0.2 Then
            Return LineWeight.LineWeight018
        ElseIf Value.Equals(0.2) Or Value < 0.25 Then
            Return LineWeight.LineWeight020
        ElseIf Value.Equals(0.25) Or Value < 0.3 Then
            Return LineWeight.LineWeight025
        ElseIf Value.Equals(0.3) Or Value < 0.35 Then
            Return LineWeight.LineWeight030
        ElseIf Value.Equals(0.35) Or Value < 0.4 Then
            Return LineWeight.LineWeight035
        ElseIf Value.Equals(0.4) Or Value < 0.5 Then
            Return LineWeight.LineWeight040
        ElseIf Value.Equals(0.5) Or Value < 0.53 Then
            Return LineWeight.LineWeight050
        ElseIf Value.Equals(0.53) Or Value < 0.6 Then
            Return LineWeight.LineWeight053
        ElseIf Value.Equals(0.6) Or Value < 0.7 Then
            Return LineWeight.LineWeight060
        ElseIf Value.Equals(0.7) Or Value < 0.8 Then
            Return LineWeight.LineWeight070
        ElseIf Value.Equals(0.8) Or Value < 0.9 Then
            Return LineWeight.LineWeight080
        ElseIf Value.Equals(0.9) Or Value < 1.0 Then
            Return LineWeight.LineWeight090
        ElseIf Value.Equals(1.0) Or Value < 1.06 Then
            Return LineWeight.LineWeight100
        ElseIf Value.Equals(1.06) Or Value < 1.2 Then
            Return LineWeight.LineWeight106
        ElseIf Value.Equals(1.2) Or Value < 1.4 Then
            Return LineWeight.LineWeight120
        ElseIf Value.Equals(1.4) Or Value < 1.58 Then
            Return LineWeight.LineWeight140
        ElseIf Value.Equals(1.58) Or Value < 2.0 Then
            Return LineWeight.LineWeight158
        ElseIf Value.Equals(2.0) Or Value < 2.11 Then
            Return LineWeight.LineWeight200
        ElseIf Value.Equals(2.11) Or Value > 2.11 Then
            ' Every value above 2.11 takes the largest weight.
            Return LineWeight.LineWeight211
        End If
        ' This line is reached only when every comparison above fails, which for a Double happens
        ' with NaN.
        Return LineWeight.LineWeight000
    End Function

End Class
