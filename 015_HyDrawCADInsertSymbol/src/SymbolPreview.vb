' Previews a block definition under the cursor while the user picks an insertion point, letting
' the user turn the symbol a quarter turn left or right or mirror it horizontally or vertically
' before placing it. DoGetPoint must be called with the definition's ObjectId. It runs Editor.Drag
' on this jig. Sampler turns the cursor point and any Rotate or Flip keyword into shared position,
' angle and flip fields, and WorldDraw builds a temporary scaled BlockReference from those fields,
' applies them and draws it. The flip and rotate helpers open the block definition in their own
' transactions and change nested port, pump and subsystem references and their text orientation.
' After a successful pick, the caller reads InSertionPoint, GetAngle and the flip properties.
Imports System.Text
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports RenneRo
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class SymbolPreview
    Inherits DrawJig
    Dim SymbolName As String
    ''' <summary>
    ''' Uniform scale applied to the preview reference in WorldDraw and used by the Transformation
    ''' matrix; DoGetPoint also writes it to USERR1.
    ''' </summary>
    Dim SymbolScale As Double = 1.0
    ''' <summary>
    ''' Last point stored by Sampler; WorldDraw places the preview here and the caller reads it back
    ''' through InSertionPoint.
    ''' </summary>
    Dim InsertPoint As Point3d
    ''' <summary>
    ''' Block definition to preview; DoGetPoint must set it before dragging, because WorldDraw
    ''' builds its reference from it.
    ''' </summary>
    Dim blkTableObjID As ObjectId = ObjectId.Null
    Dim oResManager As ResManager
    ''' <summary>
    ''' When True, Sampler offers no Rotate or Flip keywords and ignores keyword results, so the
    ''' symbol keeps its orientation.
    ''' </summary>
    Dim IsPort As Boolean = False
    ''' <summary>
    ''' Radians: +π/2 for Left, −π/2 for Right, and 0 when the follow-up answer matched neither
    ''' keyword.
    ''' </summary>
    Dim RotationAngle As Double = 0
    Dim FlipVertical As Boolean = False
    Dim FlipHorz As Boolean = False
    ''' <summary>
    ''' Set by Sampler when Left or Right is picked. WorldDraw rotates only when one of these is
    ''' True, and nothing here resets them, so the rotation applies to every later frame.
    ''' </summary>
    Dim RotateLeft As Boolean = False
    Dim RotateRight As Boolean = False
    ''' <summary>
    ''' Scaling base for Transformation, fixed once in the constructor.
    ''' </summary>
    Dim mBase As Point3d
    ''' <summary>
    ''' Once a rotate or flip is chosen, Sampler stops offering the keywords, except to orifices, so
    ''' each insertion gets at most one such change.
    ''' </summary>
    Dim FlipOrRotateDone As Boolean = False
    ''' <summary>
    ''' Orifice symbols get no insertion-point message and only the Flip keyword.
    ''' </summary>
    Dim IsOrifice As Boolean = False
    ''' <summary>
    ''' Exploded subsystems get no keywords at all.
    ''' </summary>
    Dim IsExplodedSubSys As Boolean = False
    ''' <summary>
    ''' Switches WorldDraw and flipSymbol to subsystem handling, which changes attributes and text
    ''' instead of handling nested pump and port references.
    ''' </summary>
    Dim IsSubSys As Boolean = False
    ''' <summary>
    ''' Lets FlipPumpSymbol swap the pump direction only once per jig. WorldDraw reaches it on every
    ''' redraw, so swapping each frame would toggle the value back and forth.
    ''' </summary>
    Dim IsPumpSymRotated As Boolean = False
    ''' <summary>
    ''' Lets RotateSubsystem rotate Polyline2d outlines only on its first call for this jig.
    ''' </summary>
    Dim SubSysBallonRotated As Boolean = False
    ''' <summary>
    ''' When True, cancelling the drag asks for confirmation before giving up.
    ''' </summary>
    Dim IsInsertAfterBuild As Boolean = False
    ''' <summary>
    ''' Accepts any value that VB's CBool can convert, such as a nonzero number or the string
    ''' "True"; a value it cannot convert throws.
    ''' </summary>
    Public WriteOnly Property IsPortSymnol() As Object
        Set(ByVal value As Object)
            IsPort = CBool(value)
        End Set
    End Property
    Public ReadOnly Property InSertionPoint() As Point3d
        Get
            Return InsertPoint
        End Get
    End Property
    ''' <summary>
    ''' Radians, as computed in Sampler.
    ''' </summary>
    Public ReadOnly Property GetAngle() As Double
        Get
            Return RotationAngle
        End Get
    End Property
    Public ReadOnly Property GetFlipVertical() As Boolean
        Get
            Return FlipVertical
        End Get
    End Property
    ''' <summary>
    ''' Returns the flag as a Double by VB conversion: True gives -1 and False gives 0, so a caller
    ''' must test for nonzero rather than for 1.
    ''' </summary>
    Public ReadOnly Property GetFlipHorrizontal() As Double
        Get
            Return CDbl(FlipHorz)
        End Get
    End Property
    ''' <summary>
    ''' Read from the active document's editor on every access, so it follows UCS changes.
    ''' </summary>
    Public ReadOnly Property UCS() As Matrix3d
        Get
            Return acApp.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem
        End Get
    End Property
    ''' <summary>
    ''' Uniform scale by SymbolScale about mBase, which is the UCS origin in world coordinates.
    ''' </summary>
    Public ReadOnly Property Transformation() As Matrix3d
        Get
            Return Matrix3d.Scaling(SymbolScale, mBase)
        End Get
    End Property

    ''' <summary>
    ''' Only records settings; the block definition arrives later through DoGetPoint. mBase is
    ''' computed while InsertPoint still holds its default (0,0,0), so it is the UCS origin
    ''' transformed to world coordinates.
    ''' </summary>
    Public Sub New(ByVal BlockName As String, ByVal previewScale As Double, Optional IsOrificeSymbol As Boolean = False, Optional ByVal Isexploded As Boolean = False, Optional ByVal IsSubSystem As Boolean = False, Optional ByVal InsertAfterBuild As Boolean = False)
        SymbolName = BlockName
        SymbolScale = previewScale
        oResManager = New ResManager
        mBase = InsertPoint.TransformBy(UCS)
        IsOrifice = IsOrificeSymbol
        IsExplodedSubSys = Isexploded
        IsSubSys = IsSubSystem
        IsInsertAfterBuild = InsertAfterBuild
    End Sub

    ''' <summary>
    ''' Runs the jig for the given definition and returns True only when a point is accepted. If
    ''' Drag comes back with a Rotate or Flip keyword, the inner loop drags again with the new
    ''' orientation until a point is picked (True) or Enter is pressed (False). Cancel and every
    ''' other outcome end with False, and any exception is swallowed and also gives False.
    ''' </summary>
    Public Function DoGetPoint(ByVal ObjID As ObjectId) As Boolean
        Try
            Dim defaultValue As Integer = 0
            blkTableObjID = ObjID
            ' Stores the preview scale in the drawing's USERR1 system variable, through the
            ' database that owns the definition.
            blkTableObjID.Database.Userr1 = SymbolScale
            Dim ed As Editor = acApp.DocumentManager.MdiActiveDocument.Editor
            Dim pr As PromptResult = Nothing

            Do
                pr = ed.Drag(Me)
                ' Only InsertAfterBuild runs confirm a cancel. Choosing Cancel in the box resumes
                ' dragging with a fresh Drag call whose result replaces the cancelled one.
                If IsInsertAfterBuild Then
                    If pr.Status = PromptStatus.Cancel Then
                        defaultValue = MessageBox.Show("Are you sure you want to cancel the command?" + ControlChars.NewLine + ControlChars.NewLine +
                                                      "Click OK to continue cancellation of the command." + ControlChars.NewLine + "Click Cancel to continue the command.",
                                                      "Build Symbol", MessageBoxButtons.OKCancel,
                                                      MessageBoxIcon.Exclamation)
                        ' Cancel in the box means keep going; OK leaves pr cancelled, and that
                        ' path ends in returning False.
                        If defaultValue = DialogResult.Cancel Then
                            pr = ed.Drag(Me)
                        End If
                    End If
                End If
                If pr.Status = PromptStatus.OK Then
                    Return True
                Else
                    ' An empty response (Enter) leaves the loop and returns False, the same result
                    ' as a cancel.
                    If pr.Status = PromptStatus.None Then Exit Do
                End If
                ' Keeps dragging while the last result names either keyword, compared
                ' case-insensitively against the strings from oResManager.
                While pr.StringResult.ToUpperInvariant = oResManager.GetString("Rotate").ToUpperInvariant Or pr.StringResult.ToUpperInvariant = oResManager.GetString("Flip").ToUpperInvariant
                    pr = Nothing
                    pr = ed.Drag(Me)
                    If pr.Status = PromptStatus.OK Then
                        Return True
                    ElseIf pr.Status = PromptStatus.None Then
                        Exit While
                    End If
                End While
            Loop While pr.Status = PromptStatus.OK
        Catch
        End Try
        Return False
    End Function
    Public Function GetStringFromUser() As String
        Dim ed As Editor = acApp.DocumentManager.MdiActiveDocument.Editor
        Dim resultAngle As PromptDoubleResult = ed.GetDouble(New PromptDoubleOptions("" + vbLf + "Enter Angle: "))
        If resultAngle.Status <> PromptStatus.OK Then Return String.Empty

        Return CStr(resultAngle.Value)
    End Function

    ''' <summary>
    ''' Called repeatedly during Drag. It builds the point prompt, asks a follow-up Left/Right or
    ''' Horizontal/Vertical question when a keyword is chosen and sets the orientation fields, then
    ''' records the cursor point. It returns NoChange when the point equals the stored one, whatever
    ''' the status, or when an exception occurs. Otherwise it stores the point and returns OK for an
    ''' accepted point and Cancel for any other status.
    ''' </summary>
    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus
        Dim Angle As Double
        Dim pointOpts As New JigPromptPointOptions()
        ' Accept3dCoordinates takes typed 3D points; NullResponseAccepted lets Enter end the
        ' prompt with status None, which DoGetPoint treats as a stop.
        pointOpts.UserInputControls = UserInputControls.Accept3dCoordinates Or UserInputControls.NullResponseAccepted
        If Not IsOrifice Then
            pointOpts.Message = oResManager.GetString("SpecifyInsertionPoint")
            If Not IsExplodedSubSys Then
                ' Keywords appear only until one change is made, and never for ports or exploded
                ' subsystems; Rotate is the default keyword.
                If Not FlipOrRotateDone Then
                    If Not IsPort Then
                        pointOpts.Keywords.Add(oResManager.GetString("Rotate"))
                        pointOpts.Keywords.Add(oResManager.GetString("Flip"))
                        pointOpts.Keywords.Default = oResManager.GetString("Rotate")
                    End If
                End If
            End If
        Else
            ' Orifices always get Flip, even after a flip, and get no insertion-point message.
            pointOpts.Keywords.Add(oResManager.GetString("Flip"))
        End If
        Try
            Dim pointRes As PromptPointResult
            pointRes = prompts.AcquirePoint(pointOpts)
            ' Keyword results are ignored for ports, so their orientation fields never change.
            If Not IsPort Then
                If pointRes.Status = PromptStatus.Keyword Then
                    ' The follow-up prompt is a separate GetKeywords call on the editor made while
                    ' the jig is running. Left gives 90 degrees and Right gives −90.
                    If pointRes.StringResult.Trim.ToUpperInvariant = oResManager.GetString("Rotate").ToUpperInvariant Then
                        Dim ed As Editor = acApp.DocumentManager.MdiActiveDocument.Editor
                        Dim pko As New PromptKeywordOptions("")
                        pko.Keywords.Add(oResManager.GetString("Left"))
                        pko.Keywords.Add(oResManager.GetString("Right"))
                        pko.Keywords.Default = oResManager.GetString("Left")
                        Dim pkr As PromptResult = ed.GetKeywords(pko)
                        If pkr.StringResult.ToUpperInvariant = oResManager.GetString("Left").ToUpperInvariant Then
                            Angle = CDbl(90)
                            RotateLeft = True
                            FlipOrRotateDone = True
                        End If
                        If pkr.StringResult.ToUpperInvariant = oResManager.GetString("Right").ToUpperInvariant Then
                            Angle = CDbl(-90)
                            RotateRight = True
                            FlipOrRotateDone = True
                        End If
                        ' Degrees to radians: 90 becomes π/2 ≈ 1.5708. If the answer matched
                        ' neither keyword, Angle keeps its default 0, so RotationAngle becomes 0.
                        RotationAngle = (Math.PI / CDbl(180)) * Angle
                    End If
                    ' Vertical or Horizontal sets one flip flag; WorldDraw then mirrors about a
                    ' horizontal or a vertical line through the symbol's extents.
                    If pointRes.StringResult.ToUpperInvariant = oResManager.GetString("Flip").ToUpperInvariant Then
                        Dim ed As Editor = acApp.DocumentManager.MdiActiveDocument.Editor
                        Dim pko As New PromptKeywordOptions("")
                        pko.Keywords.Add(oResManager.GetString("Horizontal"))
                        pko.Keywords.Add(oResManager.GetString("Vertical"))
                        pko.Keywords.Default = oResManager.GetString("Horizontal")
                        Dim pkr As PromptResult = ed.GetKeywords(pko)
                        If pkr.StringResult.ToUpperInvariant = oResManager.GetString("Vertical").ToUpperInvariant Then
                            FlipVertical = True
                            FlipOrRotateDone = True
                        End If
                        If pkr.StringResult.ToUpperInvariant = oResManager.GetString("Horizontal").ToUpperInvariant Then
                            FlipHorz = True
                            FlipOrRotateDone = True
                        End If
                    End If
                End If
            End If
            ' Every status reaches this point, so the point value is read for keyword and Enter
            ' results too.
            Dim curPt As Point3d = pointRes.Value
            ' An unmoved cursor returns NoChange before the status is checked, which spares a
            ' redraw.
            If curPt = InsertPoint Then
                Return SamplerStatus.NoChange
            Else
                InsertPoint = curPt
            End If
            If pointRes.Status = PromptStatus.OK Then
                Return SamplerStatus.OK
            End If
        Catch
            Return SamplerStatus.NoChange
        End Try
        ' Reached for any status other than OK once the point has changed, for example a keyword
        ' or Enter.
        Return SamplerStatus.Cancel


    End Function


    ''' <summary>
    ''' Redraws the preview from a fresh in-memory BlockReference that is never added to the
    ''' database. The reference is scaled, its solenoid labels are hidden, it is rotated about its
    ''' insertion point and/or mirrored about its own centre, then drawn and disposed. The helpers
    ''' called here change the block definition in their own transactions, so those changes last
    ''' beyond the preview. An error aborts the transaction and skips drawing if it comes before
    ''' Draw; the method always returns True.
    ''' </summary>
    Protected Overrides Function WorldDraw(ByVal draw As WorldDraw) As Boolean
        ' Holds the frame's work in a transaction on MInsertSymbol.oDocument's database. It is
        ' committed after drawing, aborted on error and always disposed in Finally.
        Dim Trans As Transaction = MInsertSymbol.oDocument.Database.TransactionManager.StartTransaction()
        Try
            ' ScaleFactors uses one value for X, Y and Z, so SymbolScale 2 gives Scale3d(2,2,2).
            Dim blkRef As BlockReference = New BlockReference(InsertPoint, blkTableObjID) With {
                .ScaleFactors = New Scale3d(SymbolScale)
            }
            Dim MaxPointBeforeRotate As Point3d, MinPointBeforeRotate As Point3d
            MaxPointBeforeRotate = blkRef.GeometryExtentsBestFit().MaxPoint
            MinPointBeforeRotate = blkRef.GeometryExtentsBestFit().MinPoint
            ' Hides solenoid ID and function texts in the definition before anything is drawn.
            RemoveSolenoidFromPreview(blkRef)

            ' Rotates about the reference's own position around world Z, so the insertion point
            ' stays under the cursor. Non-subsystem symbols then get their nested PORT attribute
            ' angles set by RotateSymbol; subsystems get no further change here.
            If (RotateLeft Or RotateRight) Then
                Dim BaseLocationPoint = blkRef.Position
                blkRef.TransformBy(Matrix3d.Rotation(RotationAngle, New Vector3d(0, 0, 1), BaseLocationPoint))
                If IsSubSys = True Then

                Else
                    RotateSymbol(blkRef, RotationAngle)
                End If

            End If

            ' The mirror line passes through the centre of the extents after any rotation. For
            ' extents (0,0)-(10,4), a horizontal flip mirrors about x = 5, from (5,4) to (5,0),
            ' and a vertical flip mirrors about y = 2, from (0,2) to (10,2).
            If (FlipHorz Or FlipVertical) Then
                Dim mirrorMatrix As New Matrix3d()
                Dim insertionPoint = blkRef.Position
                Dim MaxPoint, MinPoint As Point3d
                MaxPoint = blkRef.GeometricExtents.MaxPoint : MinPoint = blkRef.GeometricExtents.MinPoint
                Dim BeginPointOfMirrorLine As Point3d, EndPointOfMirrorLine As Point3d
                If FlipHorz Then
                    BeginPointOfMirrorLine = New Point3d(MinPoint.X + (MaxPoint.X - MinPoint.X) / 2, MaxPoint.Y, 0)
                    EndPointOfMirrorLine = New Point3d(MinPoint.X + (MaxPoint.X - MinPoint.X) / 2, MinPoint.Y, 0)
                Else
                    BeginPointOfMirrorLine = New Point3d(MinPoint.X, MinPoint.Y + (MaxPoint.Y - MinPoint.Y) / 2, 0)
                    EndPointOfMirrorLine = New Point3d(MaxPoint.X, MinPoint.Y + (MaxPoint.Y - MinPoint.Y) / 2, 0)
                End If
                Dim mirrorLine As New Line3d(BeginPointOfMirrorLine, EndPointOfMirrorLine)

                blkRef.TransformBy(Matrix3d.Mirroring(mirrorLine))
                If IsSubSys = True Then
                    ' For subsystems, each entity of the definition is opened for write. Nested
                    ' references go through flipSymbol. Text that is neither blank nor "?" gets
                    ' the matching mirror flag, and then
                    ' MInsertSymbol.GetLocationAfterResetUsedINRotate receives its extents from
                    ' before and after the change.
                    Dim btr As BlockTableRecord = DirectCast(Trans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                    For Each objID As ObjectId In btr
                        Dim ent As Entity = DirectCast(Trans.GetObject(objID, OpenMode.ForWrite), Entity)
                        If TypeOf ent Is BlockReference Then
                            Dim blkRefObj As BlockReference = CType(ent, BlockReference)
                            flipSymbol(blkRefObj, FlipHorz)
                        ElseIf TypeOf ent Is DBText Then
                            Dim txt As DBText = DirectCast(ent, DBText)
                            If txt.TextString.Trim <> "" And txt.TextString.Trim <> "?" Then
                                Dim objExtents As Extents3d = txt.GeometricExtents()
                                If FlipHorz Then
                                    txt.IsMirroredInX = True
                                Else
                                    txt.IsMirroredInY = True
                                End If
                                MInsertSymbol.GetLocationAfterResetUsedINRotate(objExtents, txt.GeometricExtents, txt)
                            End If
                        End If
                    Next
                Else
                    flipSymbol(blkRef, FlipHorz)
                End If

                ' Mirroring about the extents centre moves the insertion point; setting it back
                ' keeps the preview anchored at the cursor.
                blkRef.Position = insertionPoint

            End If
            draw.Geometry.Draw(blkRef)
            blkRef.Dispose()
            Trans.Commit()
        Catch
            Trans.Abort()
        Finally
            Trans.Dispose()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Scans the DBText entities of the reference's definition and hides each one whose xdata has a
    ''' registered application name that contains SOLENOID and ID, or that contains FUNCTION. The
    ''' change is made on the definition itself and committed under a ProtectedAutoWrite document
    ''' lock. Any exception aborts the transaction, and the lock and the transaction are disposed
    ''' either way.
    ''' </summary>
    Public Sub RemoveSolenoidFromPreview(ByVal br As BlockReference)
        Dim doc As Document = acApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim trans As Transaction = db.TransactionManager.StartTransaction()
        Dim dlock As DocumentLock

        ' Lock the active document
        dlock = doc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        Try
            Dim btr As BlockTableRecord = DirectCast(trans.GetObject(br.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
            For Each id As ObjectId In btr

                Dim ent As Entity = DirectCast(trans.GetObject(id, OpenMode.ForRead), Entity)

                If TypeOf ent Is DBText Then

                    Dim txt As DBText = DirectCast(ent, DBText)
                    Dim rbuf As ResultBuffer = txt.XData

                    If rbuf IsNot Nothing Then
                        For Each tv As TypedValue In rbuf
                            If tv.TypeCode = DxfCode.ExtendedDataRegAppName Then
                                ' And binds tighter than Or, so this reads (SOLENOID and ID) or
                                ' FUNCTION: "SOLENOID1ID" and "VALVE_FUNCTION" match, but
                                ' "SOLENOID" alone does not.
                                If tv.Value.ToString.ToUpperInvariant.Contains("SOLENOID") And tv.Value.ToString.ToUpperInvariant.Contains("ID") Or tv.Value.ToString.ToUpperInvariant.Contains("FUNCTION") Then
                                    ' Only this text is upgraded to write, hidden and returned to
                                    ' read. Exit For then skips its remaining xdata once it is
                                    ' hidden.
                                    txt.UpgradeOpen()
                                    txt.Visible = False
                                    txt.DowngradeOpen()
                                    txt.Dispose()
                                    Exit For
                                End If
                            End If
                        Next
                    End If

                End If

            Next

            trans.Commit()

        Catch ex As Exception
            trans.Abort()
        Finally
            trans.Dispose()
            dlock.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' On dynamic references whose name starts with *U or RotationArrow, swaps a dynamic property
    ''' named Rotation between "LH (CCW)" and "RH (CW)". Other values and other entities are left
    ''' alone. IsPumpSymRotated blocks a second swap for the rest of this jig, because flipSymbol
    ''' reaches here on every redraw.
    ''' </summary>
    Private Sub FlipPumpSymbol(ByVal EntityObj As Entity, ByVal FlipHorizontal As Boolean)
        Dim Fliped As New Matrix3d
        If FlipHorizontal Then
            Fliped = Matrix3d.Mirroring(New Line3d(New Point3d(0.0, 0.0, 0.0), New Point3d(0.0, 1.0, 0.0)))
        Else
            Fliped = Matrix3d.Mirroring(New Line3d(New Point3d(0.0, 0.0, 0.0), New Point3d(1.0, 0.0, 0.0)))
        End If
        If TypeOf EntityObj Is BlockReference Then
            Dim oBlkRef As BlockReference = DirectCast(EntityObj, BlockReference)
            ' Anonymous instances of dynamic blocks have names that begin with *U.
            If oBlkRef.IsDynamicBlock And (oBlkRef.Name.StartsWith("*U") Or oBlkRef.Name.StartsWith("RotationArrow")) Then
                If Not IsPumpSymRotated Then
                    Dim OBlkRefPropCol As DynamicBlockReferencePropertyCollection = oBlkRef.DynamicBlockReferencePropertyCollection
                    For Each blkRefProp As DynamicBlockReferenceProperty In OBlkRefPropCol
                        If blkRefProp.PropertyName.Equals("Rotation") Then
                            If blkRefProp.Value = "LH (CCW)" Then
                                blkRefProp.Value = "RH (CW)"
                            ElseIf blkRefProp.Value = "RH (CW)" Then
                                blkRefProp.Value = "LH (CCW)"
                            End If
                        End If
                    Next
                    IsPumpSymRotated = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adjusts a mirrored symbol's contents under a document lock in its own transaction. For
    ''' ordinary symbols it walks the definition: nested PORT references get their non-empty
    ''' attributes mirrored and recentred, and nested references whose own name starts with *U get
    ''' every attribute mirrored. Every nested reference is also passed to FlipPumpSymbol. For
    ''' subsystems it mirrors the reference's own non-empty attributes instead. Any exception aborts
    ''' all of these changes.
    ''' </summary>
    Public Sub flipSymbol(ByVal blkRef As BlockReference, ByVal FlipHorizontal As Boolean)
        Dim doc As Document = acApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim trans As Transaction = db.TransactionManager.StartTransaction()
        Dim dlock As DocumentLock

        ' Lock the active document
        dlock = doc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        Try
            If Not IsSubSys Then
                Dim btr As BlockTableRecord = DirectCast(trans.GetObject(blkRef.BlockTableRecord, OpenMode.ForWrite), BlockTableRecord)
                For Each objID As ObjectId In btr
                    Dim ent As Entity = DirectCast(trans.GetObject(objID, OpenMode.ForWrite), Entity)
                    Dim IsPump As Boolean = False
                    If TypeOf ent Is BlockReference Then
                        Dim br As BlockReference = CType(ent, BlockReference)
                        Dim blockname As String = ""
                        If br.IsDynamicBlock Then
                            ' A dynamic reference's own name can be an anonymous *U name, so the
                            ' dynamic definition's name is read to recognise PORT.
                            Dim btrdym As BlockTableRecord = CType(trans.GetObject(br.DynamicBlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                            blockname = btrdym.Name
                        Else
                            blockname = br.Name
                        End If
                        If blockname.ToUpperInvariant = "PORT" Then ' Do Not flip port Tamplate

                            ' Non-empty attributes get the mirror flag, and GetLocationAfterReset
                            ' then shifts each one by the change in its extents centre, so the
                            ' text stays where it was before the flag changed.
                            Dim attcol As New Collection
                            Dim attCollection As AttributeCollection = br.AttributeCollection
                            For Each attid As ObjectId In attCollection
                                Dim atrRef As AttributeReference = CType(trans.GetObject(CType(attid, ObjectId), OpenMode.ForWrite), AttributeReference)
                                If atrRef.TextString.Trim() <> String.Empty Then
                                    Dim objExtents As Extents3d = atrRef.GeometricExtents()
                                    If FlipHorizontal Then
                                        atrRef.IsMirroredInX = True
                                    Else
                                        atrRef.IsMirroredInY = True
                                    End If
                                    atrRef.Position = GetLocationAfterReset(atrRef.Position, objExtents, atrRef.GeometricExtents)
                                End If
                            Next

                        End If
                        ' Tests the reference's own name, so anonymous dynamic instances qualify.
                        ' Their attributes are all mirrored, empty or not, and they are not
                        ' recentred.
                        If br.Name.ToUpperInvariant.StartsWith("*U") Then
                            IsPump = True
                            Dim attcol As New Collection
                            Dim attCollection As AttributeCollection = br.AttributeCollection
                            For Each attid As ObjectId In attCollection
                                Dim atrRef As AttributeReference = CType(trans.GetObject(CType(attid, ObjectId), OpenMode.ForWrite), AttributeReference)
                                If FlipHorizontal Then
                                    atrRef.IsMirroredInX = True
                                Else
                                    atrRef.IsMirroredInY = True
                                End If
                            Next

                        End If
                        ' Runs for every nested reference; FlipPumpSymbol filters by name and
                        ' dynamic state itself.
                        FlipPumpSymbol(br, FlipHorizontal)
                    ElseIf TypeOf ent Is MText Then

                        ' MTText Is Not flipping 
                    ElseIf TypeOf ent Is DBText Then

                    End If
                Next
            Else
                ' Subsystem path: only the outer reference's attributes change. Multiline
                ' attributes are refreshed and realigned after the mirror flag is set, before the
                ' repositioning helper receives their new extents.
                Dim attCollection As AttributeCollection = blkRef.AttributeCollection
                For Each attid As ObjectId In attCollection
                    Dim atrRef As AttributeReference = CType(trans.GetObject(CType(attid, ObjectId), OpenMode.ForWrite), AttributeReference)
                    If atrRef.TextString.Trim() <> String.Empty Then
                        Dim objExtents As Extents3d = atrRef.GeometricExtents()
                        If FlipHorizontal Then
                            atrRef.IsMirroredInX = True
                        Else
                            atrRef.IsMirroredInY = True
                        End If
                        If atrRef.IsMTextAttribute Then
                            atrRef.UpdateMTextAttribute()
                            atrRef.AdjustAlignment(doc.Database)
                        End If
                        MInsertSymbol.GetLocationAfterResetUsedINRotate(objExtents, atrRef.GeometricExtents, atrRef)
                    End If
                Next

            End If

            trans.Commit()
        Catch ex As Exception
            trans.Abort()
        Finally
            dlock.Dispose()
            trans.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Sets the rotation of every attribute on nested PORT references in the reference's definition
    ''' to minus the symbol angle, so that the outer reference's rotation cancels it; Left, for
    ''' example, sets them to −π/2. Other nested entities are not touched. It uses an open-close
    ''' transaction with no Catch, so a failure reaches the caller, which in WorldDraw aborts that
    ''' frame.
    ''' </summary>
    Public Sub RotateSymbol(ByVal blkRef As BlockReference, ByVal oRotationAngle As Double)
        Dim doc As Document = acApp.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim trans As OpenCloseTransaction = db.TransactionManager.StartOpenCloseTransaction()
        Try
            Dim MaxPoint, MinPoint As Point3d
            MaxPoint = blkRef.GeometryExtentsBestFit().MaxPoint
            MinPoint = blkRef.GeometryExtentsBestFit().MinPoint
            Dim BasePointOfRotation As New Point3d(MinPoint.X + (MaxPoint.X - MinPoint.X) / 2, MinPoint.Y + (MaxPoint.Y - MinPoint.Y) / 2, 0)
            Dim btr As BlockTableRecord = DirectCast(trans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
            Dim rotationMatrix = Matrix3d.Rotation(oRotationAngle, New Vector3d(0, 0, 1), New Point3d(0, 0, 0))

            For Each objID As ObjectId In btr
                Dim ent As Entity = DirectCast(trans.GetObject(objID, OpenMode.ForWrite), Entity)
                If TypeOf ent Is BlockReference Then
                    Dim blkRefObj As BlockReference = CType(ent, BlockReference)

                    Dim blockname As String = ""
                    If blkRefObj.IsDynamicBlock Then
                        Dim btrdym As BlockTableRecord = CType(trans.GetObject(blkRefObj.DynamicBlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                        blockname = btrdym.Name
                    Else
                        blockname = blkRefObj.Name
                    End If

                    If blockname.ToUpperInvariant = "PORT" Then ' Do Not rotate port Tamplate

                        Dim attCollection As AttributeCollection = blkRefObj.AttributeCollection
                        For Each attid As ObjectId In attCollection
                            Dim atrRef As AttributeReference = CType(trans.GetObject(CType(attid, ObjectId), OpenMode.ForWrite), AttributeReference)
                            If atrRef.TextString.Trim() <> String.Empty Then
                                atrRef.Rotation = -oRotationAngle
                            Else
                                atrRef.Rotation = -oRotationAngle
                            End If
                        Next

                    End If

                ElseIf TypeOf ent Is AttributeDefinition Then
                End If
            Next

            trans.Commit()
        Finally
            If (trans IsNot Nothing) Then
                CType(trans, IDisposable).Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Rotates the contents of a subsystem definition in place. If the definition has any direct
    ''' references, it is first copied through Wblock and Insert to a new definition, and the
    ''' reference is pointed at the copy so that the changes below apply to it. Nested references go
    ''' through RotateSymbol, non-empty MText and DBText get rotation −angle, and attribute
    ''' definitions get rotation 0. Polyline2d outlines are rotated about their own extents centre
    ''' only on the first call.
    ''' </summary>
    Public Sub RotateSubsystem(ByVal blkRef As BlockReference, ByVal oRotationAngle As Double)
        Dim doc As Document = acApp.DocumentManager.MdiActiveDocument

        Dim db As Database = doc.Database
        ' Start the transaction
        Dim trans As OpenCloseTransaction = db.TransactionManager.StartOpenCloseTransaction()
        Try
            Dim rotationMatrix = Matrix3d.Rotation(oRotationAngle, New Vector3d(0, 0, 1), New Point3d(0, 0, 0))
            Dim btr As BlockTableRecord = DirectCast(trans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
            ' GetBlockReferenceIds(True, False) returns direct references only; any count above
            ' zero triggers the copy.
            If (btr.GetBlockReferenceIds(True, False).Count > 0) Then
                ' Create a new block table record
                Dim oWblock As Database = MInsertSymbol.oDocument.Database.Wblock(btr.ObjectId)
                Dim newblkID As ObjectId = MInsertSymbol.oDocument.Database.Insert(String.Empty, oWblock, True)
                blkRef.BlockTableRecord = newblkID
                btr = DirectCast(trans.GetObject(newblkID, OpenMode.ForWrite), BlockTableRecord)
                ' A fresh GUID name keeps the copy from clashing with an existing definition name.
                btr.Name = Guid.NewGuid.ToString
                ' The temporary Wblock database is no longer needed once it has been inserted.
                oWblock.Dispose()
            End If
            For Each objID As ObjectId In btr
                Dim ent As Entity = DirectCast(trans.GetObject(objID, OpenMode.ForWrite), Entity)

                If TypeOf ent Is BlockReference Then
                    Dim blkRefObj As BlockReference = CType(ent, BlockReference)
                    RotateSymbol(blkRefObj, oRotationAngle)

                ElseIf TypeOf ent Is MText Then
                    Dim mtText = CType(ent, MText)
                    If mtText.Text.Trim <> String.Empty Then
                        Try
                            ' A failed MText rotation is ignored, so the remaining entities are
                            ' still processed.
                            mtText.Rotation = -oRotationAngle
                        Catch ex As Exception

                        End Try

                    End If
                ElseIf TypeOf ent Is AttributeDefinition Then
                    Dim attrDef = CType(ent, AttributeDefinition)
                    attrDef.Rotation = 0

                ElseIf TypeOf ent Is DBText Then
                    Dim txt As DBText = CType(ent, DBText)
                    If txt.TextString.Trim <> String.Empty Then
                        txt.Rotation = -oRotationAngle
                    End If

                ElseIf TypeOf ent Is Polyline2d Then
                    If Not SubSysBallonRotated Then
                        Dim objExtents As Extents3d = ent.GeometricExtents()

                        ' Rotates the outline about the centre of its own extents, so it turns in
                        ' place instead of about the definition origin.
                        rotationMatrix = Matrix3d.Rotation(oRotationAngle, New Vector3d(0, 0, 1), GetCenterPointOfBoundingBox(objExtents))
                        ent.TransformBy(rotationMatrix)
                    End If
                End If
            Next
            ' Set after the loop, so any later call leaves the polylines as they are.
            SubSysBallonRotated = True

            trans.Commit()
        Finally
            If (trans IsNot Nothing) Then
                CType(trans, IDisposable).Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Midpoint of the box in X and Y with Z set to 0: (2,4,5)-(6,10,7) gives (4,7,0).
    ''' </summary>
    Public Function GetCenterPointOfBoundingBox(ByVal gextents As Extents3d) As Point3d
        Dim MaxPoint, MinPoint, centerpoint As Point3d
        MinPoint = gextents.MinPoint
        MaxPoint = gextents.MaxPoint
        centerpoint = New Point3d(MinPoint.X + (MaxPoint.X - MinPoint.X) / 2, MinPoint.Y + (MaxPoint.Y - MinPoint.Y) / 2, 0)
        Return centerpoint
    End Function

    ''' <summary>
    ''' Rotates a symbol by changing its definition rather than the reference. If the definition has
    ''' more than one direct reference, it is copied to a definition named with a GUID and blkRef is
    ''' pointed at the copy, so other references keep the old one. Every entity is rotated about the
    ''' definition origin. Text and attributes then have the angle subtracted and are shifted by the
    ''' change in their extents centre. Finally, the reference's solenoid attributes are rotated
    ''' about the centre of its original extents.
    ''' </summary>
    Public Sub RotateSymbol_W(ByVal blkRef As BlockReference, ByVal RotationAngle As Double)
        Dim doc As Document = acApp.DocumentManager.MdiActiveDocument

        Dim db As Database = doc.Database
        ' Start the transaction
        Dim trans As Transaction = db.TransactionManager.StartTransaction()
        Try

            Dim btr As BlockTableRecord = DirectCast(trans.GetObject(blkRef.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)

            ' Check for the number of block references
            Dim MaxPoint, MinPoint As Point3d
            MaxPoint = blkRef.GeometryExtentsBestFit().MaxPoint
            MinPoint = blkRef.GeometryExtentsBestFit().MinPoint
            ' Centre of the reference's extents, measured before the definition changes; the
            ' solenoid attributes are later rotated about this point.
            Dim BasePointOfRotation As New Point3d(MinPoint.X + (MaxPoint.X - MinPoint.X) / 2, MinPoint.Y + (MaxPoint.Y - MinPoint.Y) / 2, 0)
            If btr.GetBlockReferenceIds(True,
                                    False).Count > 1 Then
                ' Create a new block table record
                Dim oWblock As Database =
                    db.Wblock(btr.ObjectId)
                Dim newblkID As ObjectId =
                    db.Insert(String.Empty, oWblock, True)
                blkRef.BlockTableRecord = newblkID
                btr = DirectCast(trans.GetObject(newblkID, OpenMode.ForWrite), BlockTableRecord)
                btr.Name = Guid.NewGuid.ToString
                oWblock.Dispose()
            End If
            btr.UpgradeOpen()
            Dim ibase As Double
            ibase = RotationAngle

            ' Rotates about (0,0,0) in definition space, which is the block's base point.
            Dim rotationMatrix = Matrix3d.Rotation(RotationAngle, New Vector3d(0, 0, 1), New Point3d(0, 0, 0))
            For Each objID As ObjectId In btr
                Dim ent As Entity = DirectCast(trans.GetObject(objID, OpenMode.ForWrite), Entity)

                ' Attribute references go to the Else branch, so those tagged ITEM# can be left
                ' unrotated.
                If (Not TypeOf ent Is AttributeReference) Then
                    ent.TransformBy(rotationMatrix)
                    If TypeOf ent Is BlockReference Then
                        Dim br As BlockReference = CType(ent, BlockReference)
                        Dim attcol As New Collection
                        Dim attCollection As AttributeCollection = br.AttributeCollection
                        For Each ID As ObjectId In attCollection
                            Dim atrRef As AttributeReference = CType(trans.GetObject(CType(ID, ObjectId), OpenMode.ForWrite), AttributeReference)
                            If atrRef.TextString.Trim() <> String.Empty Then
                                Dim objExtents As Extents3d = atrRef.GeometricExtents()
                                ' Subtracts the angle from each non-empty attribute, and
                                ' GetLocationAfterReset moves it by the change in its extents
                                ' centre.
                                atrRef.Rotation = atrRef.Rotation - RotationAngle
                                atrRef.Position = GetLocationAfterReset(atrRef.Position, objExtents, atrRef.GeometricExtents)
                            End If

                        Next
                    ElseIf TypeOf ent Is MText Then
                        Dim mtText As MText = CType(ent, MText)
                        If mtText.Text.Trim <> String.Empty Then
                            Try
                                Dim objExtents As Extents3d = mtText.GeometricExtents()
                                ' Same counter-rotation and recentring for MText. Errors are
                                ' skipped so that one failing text does not stop the loop.
                                mtText.Rotation = mtText.Rotation - RotationAngle
                                mtText.Location = GetLocationAfterReset(mtText.Location, objExtents, mtText.GeometricExtents)
                            Catch ex As Exception

                            End Try

                        End If

                    ElseIf TypeOf ent Is DBText Then
                        Dim txt As DBText = CType(ent, DBText)
                        If txt.TextString.Trim <> String.Empty Then
                            Try
                                Dim objExtents As Extents3d = txt.GeometricExtents()
                                txt.Rotation = txt.Rotation - RotationAngle
                                txt.Position = GetLocationAfterReset(txt.Position, objExtents, txt.GeometricExtents)
                            Catch ex As Exception

                            End Try
                        End If

                    End If
                Else
                    Dim att As AttributeReference = CType(ent, AttributeReference)
                    ' Tags equal to ITEM#, in any letter case, are neither moved nor rotated.
                    If att.Tag.ToUpperInvariant <> "ITEM#" Then
                        att.TransformBy(rotationMatrix)
                        If att.TextString.Trim <> String.Empty Then
                            Dim objExtents As Extents3d = att.GeometricExtents()
                            att.Rotation = att.Rotation - RotationAngle
                            att.Position = GetLocationAfterReset(att.Position, objExtents, att.GeometricExtents)
                        End If

                    End If
                End If
            Next

            ' The UCS Z axis is the rotation axis for the outer reference's solenoid attributes.
            Dim ucsMatrix As Matrix3d = doc.Editor.CurrentUserCoordinateSystem

            Dim coordSystem As CoordinateSystem3d = ucsMatrix.CoordinateSystem3d
            Dim attributeCollection2 As AttributeCollection = blkRef.AttributeCollection
            For Each ID As ObjectId In attributeCollection2
                Dim atrRef As AttributeReference = CType(trans.GetObject(CType(ID, ObjectId), OpenMode.ForWrite), AttributeReference)
                ' Tag matching here is exact and case-sensitive after trimming.
                If atrRef.Tag.Trim = "Solenoid1ID" Or atrRef.Tag.Trim = "Solenoid2ID" Or atrRef.Tag.Trim = "Solenoid1Function" Or atrRef.Tag.Trim = "Solenoid2Function" Then
                    If atrRef.TextString <> "" Then
                        Dim BeforeTransTextRotate As Double = atrRef.Rotation
                        atrRef.TransformBy(Matrix3d.Rotation(RotationAngle, coordSystem.Zaxis, BasePointOfRotation))
                        Dim objExtents As Extents3d = atrRef.GeometricExtents()
                        ' Restoring the earlier rotation means these attributes move around the
                        ' symbol centre but keep their reading angle.
                        atrRef.Rotation = BeforeTransTextRotate
                        atrRef.Position = GetLocationAfterReset(atrRef.Position, objExtents, atrRef.GeometricExtents)
                    End If
                End If
            Next

            blkRef.BlockTableRecord = btr.ObjectId
            btr.Dispose()
            MaxPoint = blkRef.GeometryExtentsBestFit().MaxPoint
            MinPoint = blkRef.GeometryExtentsBestFit().MinPoint

            Dim objExtents1 As Extents3d = blkRef.GeometricExtents()
            blkRef.Position = GetLocationAfterReset(blkRef.Position, objExtents1, blkRef.GeometricExtents)

            trans.Commit()
        Finally
            If (trans IsNot Nothing) Then
                CType(trans, IDisposable).Dispose()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Moves LocationPoint by the vector from the centre of the after-extents back to the centre of
    ''' the before-extents, so an object whose rotation or mirroring shifted its centre returns to
    ''' where it was. Example: before (0,0)-(4,2) has centre (2,1) and after (1,0)-(3,4) has centre
    ''' (2,2); the vector is (0,-1,0), so location (5,5,0) becomes (5,4,0). Both centres use Z = 0,
    ''' so the location's Z is unchanged.
    ''' </summary>
    Private Function GetLocationAfterReset(ByVal LocationPoint As Point3d, ByVal ExtentsBefore As Extents3d, ByVal ExtentsAfter As Extents3d) As Point3d
        Dim MaxPoint, MinPoint, CenterpointBeforeTransform, CenterPointAfterTransform As Point3d
        MinPoint = ExtentsBefore.MinPoint
        MaxPoint = ExtentsBefore.MaxPoint
        CenterpointBeforeTransform = New Point3d(MinPoint.X + (MaxPoint.X - MinPoint.X) / 2, MinPoint.Y + (MaxPoint.Y - MinPoint.Y) / 2, 0)
        MinPoint = ExtentsAfter.MinPoint
        MaxPoint = ExtentsAfter.MaxPoint
        CenterPointAfterTransform = New Point3d(MinPoint.X + (MaxPoint.X - MinPoint.X) / 2, MinPoint.Y + (MaxPoint.Y - MinPoint.Y) / 2, 0)
        GetLocationAfterReset = LocationPoint.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Displacement(CenterPointAfterTransform.GetVectorTo(CenterpointBeforeTransform)))
    End Function

End Class
