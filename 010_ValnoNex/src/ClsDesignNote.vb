' An AutoCAD extension entry point that creates a DesignNote when it loads and for every document
' created afterwards, and it also turns on global overruling. Two nested overrules are defined
' here. The drawable overrule hides or shows whatever it is attached to through one shared flag.
' The grip overrule removes polyline vertex grips. The Hide Show region toggles the visibility of
' model-space "HyDrawDesignNotes" block references that carry xdata under that same name, and it
' saves the resulting on/off state in the per-document settings that ZalviNex2021_Utility.CUtility
' reads and writes.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput

Public Class ClsDesignNote
    Implements Autodesk.AutoCAD.Runtime.IExtensionApplication
    Public Const ConXdataAppName As String = "JalnoVikDesignNotesIcons"
    Private oResManager As New RenneRo.ResManager
#Region "IExtensionApplication Members "
    ''' <summary>
    ''' Holds the most recently handled document; each DocumentCreated event overwrites it.
    ''' </summary>
    Private acDocument As Document
    Private myDesignNoteDrawOverrule As DesignNoteDrawOverrule
    Private myDesignNoteOverrule As DesignNoteGripOverrule

    ' Implements the interface IExtensionApplication and acts as a constructor
    Public Sub Initialize() Implements IExtensionApplication.Initialize
        ' Any exception from the event hookup or the active-document handling is swallowed, so
        ' Overruling stays off if a failure happens before it is set.
        Try
            Dim oDCs As Autodesk.AutoCAD.ApplicationServices.DocumentCollection =
                Core.Application.DocumentManager
            ' Documents opened or created after load reach OnDocumentCreated through this handler.
            AddHandler oDCs.DocumentCreated, New DocumentCollectionEventHandler(AddressOf OnDocumentCreated)

            ' A document that is already open when the extension loads raises no DocumentCreated
            ' event, so it is handled here directly.
            If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
                acDocument = Core.Application.DocumentManager.MdiActiveDocument

                ' PushDbmod saves the drawing's DBMOD value and PopDbmod restores it, so the pair
                ' leaves the modified flag as it was.
                acDocument.PushDbmod()
                acDocument.PopDbmod()
            End If
            ' This is the global switch; no overrule runs while it is False.
            Overrule.Overruling = True
        Catch
        End Try
        ' This check sits outside the Try, so an exception from the DesignNote constructor
        ' propagates out of Initialize.
        If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument IsNot Nothing Then
            Dim AttMngr As New DesignNote
        End If
    End Sub

    Private Sub OnDocumentCreated(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        If e.Document Is Nothing Then Exit Sub

        ' Same sequence as the load-time path, applied to the new document.
        acDocument = e.Document
        acDocument.PushDbmod()
        acDocument.PopDbmod()
        Dim AttMngr As New DesignNote
    End Sub

    Public Sub Terminate() Implements IExtensionApplication.Terminate
        Try
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Controls whether drawables are visible by editing only the invisible bit of the base
    ''' attribute flags, driven by the shared IsVisisble switch.
    ''' </summary>
    Friend Class DesignNoteDrawOverrule
        Inherits DrawableOverrule
        ''' <summary>
        ''' Shared by every instance and read on each SetAttributes call, so a change takes effect
        ''' the next time a drawable's attributes are evaluated.
        ''' </summary>
        Public Shared IsVisisble As Boolean = True
        Private PortOnHorzLine As Boolean = True
        Private Const mSize As Integer = 30
        Public ReadOnly TransparencyColor = New Autodesk.AutoCAD.Colors.Transparency(127)
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)
        End Sub

        Protected Shared mInstance As DesignNoteDrawOverrule

        ''' <summary>
        ''' Creates the instance on the first call and returns that same object on every later call.
        ''' </summary>
        Public Shared Function Instance() As DesignNoteDrawOverrule
            If (mInstance Is Nothing) Then
                mInstance = New DesignNoteDrawOverrule()
            End If
            Return mInstance
        End Function

        ''' <summary>
        ''' The base flags are kept and only DrawableIsInvisible is forced; for example, if the base
        ''' result has the invisible bit set and IsVisisble is True, the bit is cleared and the
        ''' drawable is shown.
        ''' </summary>
        Public Overrides Function SetAttributes(ByVal drawable As Drawable, ByVal traits As DrawableTraits) As Integer

            Dim NewSetting As Integer = MyBase.SetAttributes(drawable, traits)

            If Not IsVisisble Then
                NewSetting = NewSetting Or SetAttributesFlags.DrawableIsInvisible
            Else
                NewSetting = NewSetting And Not SetAttributesFlags.DrawableIsInvisible
            End If
            Return NewSetting
        End Function

        Public Overrides Function WorldDraw(ByVal drawable As Drawable, ByVal wd As WorldDraw) As Boolean

            ' Without an active document, or for anything other than an AttributeDefinition, the
            ' default drawing is used unchanged.
            If Core.Application.DocumentManager.MdiActiveDocument Is Nothing OrElse Not TypeOf drawable Is AttributeDefinition Then Return MyBase.WorldDraw(drawable, wd)

            Try
                ' If the first base call throws, it is tried once more, and a second exception
                ' propagates to the caller.
                Return MyBase.WorldDraw(drawable, wd)
            Catch
                Return MyBase.WorldDraw(drawable, wd)
            End Try
        End Function

        ''' <summary>
        ''' Requires an open transaction. The tag comparison ignores case, so "note" matches "NOTE".
        ''' atrbDef returns the first match, or Nothing when there is none, including for an empty
        ''' block. A Nothing TagName throws.
        ''' </summary>
        Public Function AtrbDefinitionExist(ByRef atrbDef As AttributeDefinition, ByVal TagName As String, ByVal blkDef As BlockTableRecord, ByVal acTrans As Transaction) As Boolean
            Dim objId As ObjectId
            Dim dbObj As DBObject
            For Each objId In blkDef

                dbObj = acTrans.GetObject(objId, OpenMode.ForRead)

                If TypeOf dbObj Is AttributeDefinition Then
                    atrbDef = DirectCast(dbObj, AttributeDefinition)
                    If atrbDef.Tag.ToUpperInvariant() = TagName.ToUpperInvariant() Then Return True
                End If
            Next
            atrbDef = Nothing
            Return False
        End Function

        Public Sub New()
        End Sub

    End Class

    ''' <summary>
    ''' A grip overrule whose members call the base behaviour first and then show a message box
    ''' naming the member; only AutoCAD runtime exceptions are caught.
    ''' </summary>
    Friend Class DesignNoteGripOverrule
        Inherits GripOverrule

        Dim ConnectedLineHandles As Collection
        Dim Tempoffset As Vector3d
        Dim TempLine As DatabaseServices.Polyline

        Public Overloads Overrides Sub GetGripPoints(ByVal entity As Entity, ByVal gripPoints As Point3dCollection, ByVal snapModes As IntegerCollection, ByVal geometryIds As IntegerCollection)
            Try
                MyBase.GetGripPoints(entity, gripPoints, snapModes, geometryIds)
                MsgBox("GetGripPoints")
            Catch es As Autodesk.AutoCAD.Runtime.Exception
            End Try
        End Sub

        Public Overrides Sub GetStretchPoints(ByVal entity As Entity, ByVal stretchPoints As Point3dCollection)
            Try
                MyBase.GetStretchPoints(entity, stretchPoints)
                MsgBox("GetStretchPoints")
            Catch es As Autodesk.AutoCAD.Runtime.Exception
            End Try
        End Sub

        Public Overrides Sub MoveGripPointsAt(ByVal entity As Entity, ByVal indices As IntegerCollection, ByVal offset As Vector3d)
            Try
                MyBase.MoveGripPointsAt(entity, indices, offset)
                MsgBox("MoveGripPointsAt")
            Catch es As Autodesk.AutoCAD.Runtime.Exception
            End Try
        End Sub

        Public Overrides Sub MoveStretchPointsAt(ByVal entity As Entity, ByVal indices As IntegerCollection, ByVal offset As Vector3d)
            Try
                MyBase.MoveStretchPointsAt(entity, indices, offset)
                MsgBox("MoveStretchPointsAt")
            Catch es As Autodesk.AutoCAD.Runtime.Exception
            End Try
        End Sub

        Public Overrides Sub OnGripStatusChanged(ByVal entity As Entity, ByVal status As GripStatus)
            Try
                MyBase.OnGripStatusChanged(entity, status)
                MsgBox("OnGripStatusChanged")
            Catch es As Autodesk.AutoCAD.Runtime.Exception
            End Try
        End Sub

        ''' <summary>
        ''' Removes the base grip that sits exactly on each vertex, at most one per vertex. For
        ''' example, three vertex grips plus two midpoint grips leave the two midpoint grips.
        ''' </summary>
        Public Overloads Overrides Sub GetGripPoints(ByVal entity As Entity, ByVal grips As GripDataCollection, ByVal curViewUnitSize As Double, ByVal gripSize As Integer, ByVal curViewDir As Vector3d, ByVal bitFlags As GetGripPointsFlags)
            Try
                MyBase.GetGripPoints(entity, grips, curViewUnitSize, gripSize, curViewDir, bitFlags)

                ' Implicit narrowing cast: an entity that is not a Polyline throws
                ' InvalidCastException, which the runtime-exception Catch does not handle.
                Dim LineBase As DatabaseServices.Polyline = entity
                For Intg As Integer = 0 To LineBase.NumberOfVertices - 1
                    For idx As Integer = 0 To grips.Count - 1
                        If grips(idx).GripPoint.IsEqualTo(LineBase.GetPoint3dAt(Intg)) Then
                            ' Exit For is required because the inner loop bound was evaluated
                            ' before the removal; continuing would index past the shrunken
                            ' collection.
                            grips.Remove(grips(idx))
                            Exit For
                        End If
                    Next
                Next
            Catch es As Autodesk.AutoCAD.Runtime.Exception
            End Try
        End Sub
        ''' <summary>
        ''' Keeps only the last offset and polyline in fields; each call overwrites them, and a
        ''' non-Polyline entity throws past the Catch.
        ''' </summary>
        Public Overloads Overrides Sub MoveGripPointsAt(ByVal entity As Entity, ByVal grips As GripDataCollection, ByVal offset As Vector3d, ByVal bitFlags As MoveGripPointsFlags)
            Try
                MyBase.MoveGripPointsAt(entity, grips, offset, bitFlags)
                MsgBox("OnGripStatusChanged")
                Tempoffset = offset
                TempLine = entity
            Catch es As Autodesk.AutoCAD.Runtime.Exception
            End Try

        End Sub

    End Class
#End Region

#Region "Hide Show"
    ''' <summary>
    ''' Opens every model-space entity for write, including those on locked layers, and hides a
    ''' block reference only when its name contains "HyDrawDesignNotes" (case-sensitive) and it has
    ''' xdata for that application. Nothing is committed until the whole loop finishes; a runtime
    ''' exception aborts the transaction and is rethrown.
    ''' </summary>
    Public Sub HideDesignNote(ByVal acDoc As Document)
        Using TrAx As Transaction = acDoc.Database.TransactionManager.StartTransaction
            Using acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
                Try
                    Dim blkTbl As BlockTable = TrAx.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
                    Dim mdlSpc As BlockTableRecord = TrAx.GetObject(blkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                    For Each ObjID As ObjectId In mdlSpc
                        Dim Entity As Entity = TrAx.GetObject(ObjID, OpenMode.ForWrite, False, True)
                        If TypeOf Entity Is BlockReference Then
                            Dim BlkEnt As BlockReference = DirectCast(Entity, BlockReference)
                            If BlkEnt.Name.Contains("HyDrawDesignNotes") Then

                                ' A name match alone is not enough; the reference must also carry
                                ' the xdata.
                                Dim xd As ResultBuffer = BlkEnt.GetXDataForApplication("HyDrawDesignNotes")
                                If Not xd Is Nothing Then
                                    BlkEnt.Visible = False
                                End If

                            End If
                        End If
                        Entity.Dispose()
                    Next
                    TrAx.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    TrAx.Abort()
                    Throw
                End Try
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Applies the reverse of HideDesignNote and, in addition, looks one level inside the
    ''' definitions of other block references.
    ''' </summary>
    Public Sub ShowDesignNote(ByVal acDoc As Document)
        Using TrAx As Transaction = acDoc.Database.TransactionManager.StartTransaction
            Using acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
                Try
                    Dim blkTbl As BlockTable = TrAx.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
                    Dim mdlSpc As BlockTableRecord = TrAx.GetObject(blkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                    For Each ObjID As ObjectId In mdlSpc
                        Dim Entity As Entity = TrAx.GetObject(ObjID, OpenMode.ForWrite, False, True)
                        If TypeOf Entity Is BlockReference Then
                            Dim BlkEnt As BlockReference = DirectCast(Entity, BlockReference)
                            If BlkEnt.Name.Contains("HyDrawDesignNotes") Then
                                Dim xd As ResultBuffer = BlkEnt.GetXDataForApplication("HyDrawDesignNotes")
                                If Not xd Is Nothing Then
                                    BlkEnt.Visible = True
                                End If

                            Else
                                ' Only one level deep; making a nested reference visible changes
                                ' the block definition and therefore every insert of that block.
                                Dim blkDef As BlockTableRecord = TrAx.GetObject(BlkEnt.BlockTableRecord, OpenMode.ForRead)
                                For Each tObjId As ObjectId In blkDef
                                    Dim tEntity As Entity = TrAx.GetObject(tObjId, OpenMode.ForWrite, False, True)
                                    If TypeOf tEntity Is BlockReference Then
                                        Dim tBlkEnt As BlockReference = DirectCast(tEntity, BlockReference)
                                        If tBlkEnt.Name.Contains("HyDrawDesignNotes") Then
                                            Dim xd As ResultBuffer = tBlkEnt.GetXDataForApplication("HyDrawDesignNotes")
                                            If Not xd Is Nothing Then
                                                tBlkEnt.Visible = True
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                        Entity.Dispose()
                    Next
                    TrAx.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    TrAx.Abort()
                    Throw
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Flips the stored ShowDesignNote setting for the active document and applies the matching
    ''' hide or show.
    ''' </summary>
    Public Sub ShowHideDesignNotes()
        Dim CurDoc As Document = Core.Application.DocumentManager.MdiActiveDocument

        Dim CurSettings As ZalviNex2021_Utility.Settings = ZalviNex2021_Utility.CUtility.ReadData(CurDoc)

        If CurSettings.ShowDesignNote Then
            ' If hiding or showing throws, SaveData is never reached, so the stored flag still
            ' matches the drawing.
            HideDesignNote(CurDoc)
            CurSettings.ShowDesignNote = False
        Else
            ShowDesignNote(CurDoc)
            CurSettings.ShowDesignNote = True
        End If

        ' Persists the new state so the next call toggles in the other direction.
        ZalviNex2021_Utility.CUtility.SaveData(CurSettings, CurDoc)
        CurSettings = Nothing
    End Sub
#End Region


End Class
