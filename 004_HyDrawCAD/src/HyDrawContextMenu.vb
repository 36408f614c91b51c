' Builds and registers AutoCAD object context-menu extensions so that right-clicking a block
' reference, a polyline or a table shows HyDraw actions, and removes them again. Each Attach
' method creates its ContextMenuExtension only when the matching field is Nothing. It fills the
' extension with MenuItems whose captions come from oResManager and whose icons come from GetImage
' or from painted line icons, wires the Click handlers, and registers the extension for one
' RXClass. Each DeAttach method unregisters its extension, unhooks Click handlers and resets the
' field so the next Attach rebuilds it. Most click handlers queue a command string on the active
' document. The jumping-reference, unstack and connection-type handlers instead read the pickfirst
' selection, partly through GetSelected and ImpliedSelectedObjIDs, and call other HyDraw classes
' directly.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows

''' <summary>
''' One instance owns up to six registered extensions. A field that is Nothing means that extension
''' is not registered at the moment, and the Attach and DeAttach methods test exactly that to decide
''' whether to act.
''' </summary>
Public Class HyDrawContextMenu
    ''' <summary>
    ''' Extension registered on the BlockReference class that holds the rotate, flip, move, delete
    ''' and edit items.
    ''' </summary>
    Private oContextMenuBLk As ContextMenuExtension
    Private oContextMenuConn As ContextMenuExtension
    ''' <summary>
    ''' Also registered on the BlockReference class, so when it and oContextMenuBLk are both
    ''' attached, a block reference shows the items of both.
    ''' </summary>
    Private oContextMenuJumpingReference As ContextMenuExtension
    ''' <summary>
    ''' Registered on the Polyline class, the same class as oContextMenuConn.
    ''' </summary>
    Private oContextMenuInsertJumpingReference As ContextMenuExtension
    ''' <summary>
    ''' Registered on the Table class for the parts-list update item.
    ''' </summary>
    Private oContextMenuAutoPartList As ContextMenuExtension
    ''' <summary>
    ''' A third extension on the BlockReference class, holding only the unstack item.
    ''' </summary>
    Private oContextMenuStack As ContextMenuExtension
    ''' <summary>
    ''' Holds the StartPoint argument of the most recent AttachInsertJRContextMenu call, even when
    ''' that call found the menu already built.
    ''' </summary>
    Private ConnStartPoint As Boolean
    ''' <summary>
    ''' The MenuItem fields keep the exact instances that received AddHandler, because RemoveHandler
    ''' in the DeAttach methods must target those same objects.
    ''' </summary>
    Private RLeft As MenuItem
    Private RRight As MenuItem
    Private oMove As MenuItem
    Private oDelete As MenuItem
    Private oEdit As MenuItem
    Private FVert As MenuItem
    Private FHorz As MenuItem
    Private oStretch As MenuItem
    Private oMatch As MenuItem
    Private oJoin As MenuItem
    Private oConvHyd As MenuItem
    ''' <summary>
    ''' Reassigned for each connection type in AttachConnContextMenu's loop, so after the loop it
    ''' refers only to the last item built.
    ''' </summary>
    Private oConn As MenuItem
    Private EditJumpRef As MenuItem
    Private FindJumpRef As MenuItem
    ''' <summary>
    ''' Assigned by both AttachConnContextMenu and AttachInsertJRContextMenu, so it holds the item
    ''' from whichever of the two built its menu last.
    ''' </summary>
    Private InsertJumpRef As MenuItem
    Private UpdatePartList As MenuItem
    Private UnStackMenu As MenuItem
    ''' <summary>
    ''' Supplies every menu caption by resource key through GetString. Some Attach methods recreate
    ''' it only when it is Nothing, others on every call.
    ''' </summary>
    Private oResManager As New RenneRo.ResManager
    ''' <summary>
    ''' Captured when the instance is created. Every method that uses it reads MdiActiveDocument
    ''' again first, because the active drawing can change between construction and a click.
    ''' </summary>
    Private acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
    ''' <summary>
    ''' Unregisters the block menu and unhooks its seven item handlers. No Try surrounds it, so an
    ''' exception from AutoCAD reaches the caller.
    ''' </summary>
    Public Sub DeAttachBlkContextMenu()
        If Not oContextMenuBLk Is Nothing Then
            ' Must pass the same RXClass and the same extension instance that AttachBlkContextMenu
            ' registered, or AutoCAD has nothing to remove.
            Autodesk.AutoCAD.ApplicationServices.Application.RemoveObjectContextMenuExtension(RXObject.GetClass(GetType(Autodesk.AutoCAD.DatabaseServices.BlockReference)), oContextMenuBLk)
            RemoveHandler RLeft.Click, AddressOf RotateLeft
            RemoveHandler RRight.Click, AddressOf RotateRight
            RemoveHandler FVert.Click, AddressOf FlipVertical
            RemoveHandler FHorz.Click, AddressOf FlipHorizontal
            RemoveHandler oDelete.Click, AddressOf Delete
            RemoveHandler oEdit.Click, AddressOf Edit
            RemoveHandler oMove.Click, AddressOf Move
            ' Resetting the field is what lets a later AttachBlkContextMenu pass its Is Nothing
            ' test and build a fresh menu.
            oContextMenuBLk = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as DeAttachBlkContextMenu for the edit and find jumping-reference items, also
    ''' without a Try.
    ''' </summary>
    Public Sub DeAttachJumpingReferenceContextMenu()
        If Not oContextMenuJumpingReference Is Nothing Then
            Autodesk.AutoCAD.ApplicationServices.Application.RemoveObjectContextMenuExtension(RXObject.GetClass(GetType(Autodesk.AutoCAD.DatabaseServices.BlockReference)), oContextMenuJumpingReference)
            RemoveHandler EditJumpRef.Click, AddressOf EditClickEvent
            RemoveHandler FindJumpRef.Click, AddressOf ClickFindEvent
            oContextMenuJumpingReference = Nothing
        End If
    End Sub
    Public Sub DeAttachInsertJRContextMenu()
        ' Any exception during removal is swallowed, so this method never fails toward its caller.
        Try
            If Not oContextMenuInsertJumpingReference Is Nothing Then
                ' The insert menu was registered on Polyline, so it is removed from that class.
                Autodesk.AutoCAD.ApplicationServices.Application.RemoveObjectContextMenuExtension(RXObject.GetClass(GetType(Autodesk.AutoCAD.DatabaseServices.Polyline)), oContextMenuInsertJumpingReference)
                RemoveHandler InsertJumpRef.Click, AddressOf InsertJumpingReferenceContextMenuClick
                oContextMenuInsertJumpingReference = Nothing
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Unhooks only the Stretch, Match, Merge and one connection-type handler. The InsertJumpRef
    ''' item built by AttachConnContextMenu is not unhooked here.
    ''' </summary>
    Public Sub DeAttachConnContextMenu()
        If Not oContextMenuConn Is Nothing Then
            Autodesk.AutoCAD.ApplicationServices.Application.RemoveObjectContextMenuExtension(RXObject.GetClass(GetType(Autodesk.AutoCAD.DatabaseServices.Polyline)), oContextMenuConn)
            RemoveHandler oStretch.Click, AddressOf StretchConn
            RemoveHandler oMatch.Click, AddressOf MatchConn
            RemoveHandler oJoin.Click, AddressOf JoinConn
            RemoveHandler oConn.Click, AddressOf ConnLine
            oContextMenuConn = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Builds the block-reference menu once. Items appear in the order they are added: rotate left,
    ''' rotate right, flip vertical, flip horizontal, move, delete, edit.
    ''' </summary>
    Public Sub AttachBlkContextMenu()
        Dim bm As Bitmap
        Dim ic As Icon
        Try
            ' Nothing is rebuilt while the field is set, so a second call without a DeAttach in
            ' between has no effect.
            If oContextMenuBLk Is Nothing Then
                oContextMenuBLk = New ContextMenuExtension
                RLeft = New MenuItem(oResManager.GetString("RotateLeft"))
                ' ScaleIcon sizes the resource icon for the menu. GetImage falls back to the
                ' product icon when a key is not matched, so a misspelled key shows the wrong
                ' picture rather than failing.
                RLeft.Icon = ScaleIcon(GetImage("FlipLeftOnly16"))
                AddHandler RLeft.Click, AddressOf RotateLeft
                oContextMenuBLk.MenuItems.Add(RLeft)
                RRight = New MenuItem(oResManager.GetString("RotateRight"))
                RRight.Icon = ScaleIcon(GetImage("FlipRightOnly16"))
                AddHandler RRight.Click, AddressOf RotateRight
                oContextMenuBLk.MenuItems.Add(RRight)
                FVert = New MenuItem(oResManager.GetString("FlipVertical"))
                FVert.Icon = ScaleIcon(GetImage("FlipVertical"))
                AddHandler FVert.Click, AddressOf FlipVertical
                oContextMenuBLk.MenuItems.Add(FVert)
                FHorz = New MenuItem(oResManager.GetString("FlipHorizontal"))
                FHorz.Icon = ScaleIcon(GetImage("FlipHorizontal"))
                AddHandler FHorz.Click, AddressOf FlipHorizontal
                oContextMenuBLk.MenuItems.Add(FHorz)
                oMove = New MenuItem(oResManager.GetString("Move"))
                oMove.Icon = ScaleIcon(GetImage("RelocateSymbol_16"))
                AddHandler oMove.Click, AddressOf Move
                oContextMenuBLk.MenuItems.Add(oMove)
                oDelete = New MenuItem(oResManager.GetString("Delete"))
                oDelete.Icon = ScaleIcon(GetImage("DeleteSymbol_Only16"))
                AddHandler oDelete.Click, AddressOf Delete
                oContextMenuBLk.MenuItems.Add(oDelete)
                oEdit = New MenuItem(oResManager.GetString("Edit"))
                oEdit.Icon = ScaleIcon(GetImage("EditinPlace"))
                AddHandler oEdit.Click, AddressOf Edit
                oContextMenuBLk.MenuItems.Add(oEdit)

                ' Registration comes last, after every item and handler is in place, so AutoCAD
                ' never sees a half-filled menu.
                Autodesk.AutoCAD.ApplicationServices.Application.AddObjectContextMenuExtension(RXObject.GetClass(GetType(Autodesk.AutoCAD.DatabaseServices.BlockReference)), oContextMenuBLk)
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime exceptions are caught and shown. Any other exception type
            ' propagates to the caller.
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Puts an update-parts-list item on the right-click menu of tables. Every exception is
    ''' swallowed silently.
    ''' </summary>
    Public Sub AttachAutoUpdatePartListContextMenu()
        Try
            ' Guards against a cleared resource manager before GetString is called.
            If oResManager Is Nothing Then
                oResManager = New RenneRo.ResManager
            End If
            If oContextMenuAutoPartList Is Nothing Then
                oContextMenuAutoPartList = New ContextMenuExtension
                UpdatePartList = New MenuItem(oResManager.GetString("UpdatePartsList"))
                UpdatePartList.Icon = ScaleIcon(GetImage("CreatePartList"))
                AddHandler UpdatePartList.Click, AddressOf AutoUpdatePartList
                oContextMenuAutoPartList.MenuItems.Add(UpdatePartList)

                ' Registered on the Table class, so the item is offered for any selected table.
                Autodesk.AutoCAD.ApplicationServices.Application.AddObjectContextMenuExtension(RXObject.GetClass(GetType(Autodesk.AutoCAD.DatabaseServices.Table)), oContextMenuAutoPartList)
            End If
        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the single-item unstack menu once and registers it for block references. Exceptions
    ''' are swallowed.
    ''' </summary>
    Public Sub AttachStackContextMenu()
        Try
            If oResManager Is Nothing Then
                oResManager = New RenneRo.ResManager
            End If
            If oContextMenuStack Is Nothing Then
                oContextMenuStack = New ContextMenuExtension
                UnStackMenu = New MenuItem(oResManager.GetString("Unstack"))
                UnStackMenu.Icon = ScaleIcon(GetImage("UnStackSymbols_16"))
                AddHandler UnStackMenu.Click, AddressOf Unstack
                oContextMenuStack.MenuItems.Add(UnStackMenu)

                ' Shares the BlockReference class with the block and jumping-reference extensions.
                Autodesk.AutoCAD.ApplicationServices.Application.AddObjectContextMenuExtension(RXObject.GetClass(GetType(Autodesk.AutoCAD.DatabaseServices.BlockReference)), oContextMenuStack)
            End If

        Catch ex As System.Exception

        End Try
    End Sub


    ''' <summary>
    ''' Removes the unstack menu and its handler. Any exception is swallowed.
    ''' </summary>
    Public Sub DeAttachStackContextMenu()
        Try
            If Not oContextMenuStack Is Nothing Then
                Autodesk.AutoCAD.ApplicationServices.Application.RemoveObjectContextMenuExtension(RXObject.GetClass(GetType(Autodesk.AutoCAD.DatabaseServices.BlockReference)), oContextMenuStack)
                RemoveHandler UnStackMenu.Click, AddressOf Unstack

                oContextMenuStack = Nothing
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Removes the Table-class parts-list menu and its handler. Any exception is swallowed.
    ''' </summary>
    Public Sub DeAttachAutoUpdatePartListContextMenu()
        Try
            If Not oContextMenuAutoPartList Is Nothing Then
                Autodesk.AutoCAD.ApplicationServices.Application.RemoveObjectContextMenuExtension(RXObject.GetClass(GetType(Autodesk.AutoCAD.DatabaseServices.Table)), oContextMenuAutoPartList)
                RemoveHandler UpdatePartList.Click, AddressOf AutoUpdatePartList
                oContextMenuAutoPartList = Nothing
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Replaces oResManager on every call, even when the menu already exists and nothing else
    ''' happens.
    ''' </summary>
    Public Sub AttachJumpingReferenceContextMenu()
        Try
            oResManager = New RenneRo.ResManager
            If oContextMenuJumpingReference Is Nothing Then
                oContextMenuJumpingReference = New ContextMenuExtension

                EditJumpRef = New MenuItem(oResManager.GetString("EditJumpingReference"))
                EditJumpRef.Icon = ScaleIcon(GetImage("EditJumpingReference_16"))
                AddHandler EditJumpRef.Click, AddressOf EditClickEvent
                oContextMenuJumpingReference.MenuItems.Add(EditJumpRef)
                FindJumpRef = New MenuItem(oResManager.GetString("FindJumpingReference"))
                FindJumpRef.Icon = ScaleIcon(GetImage("FindJumpingReference_16"))
                AddHandler FindJumpRef.Click, AddressOf ClickFindEvent
                oContextMenuJumpingReference.MenuItems.Add(FindJumpRef)

                Autodesk.AutoCAD.ApplicationServices.Application.AddObjectContextMenuExtension(RXObject.GetClass(GetType(Autodesk.AutoCAD.DatabaseServices.BlockReference)), oContextMenuJumpingReference)
            End If
        Catch ex As System.Exception
        End Try
    End Sub
    ''' <summary>
    ''' The StartPoint argument is stored before the Is Nothing test, so it is updated even when the
    ''' menu is already registered.
    ''' </summary>
    Public Sub AttachInsertJRContextMenu(ByVal StartPoint As Boolean)
        Try
            ConnStartPoint = StartPoint
            oResManager = New RenneRo.ResManager
            If oContextMenuInsertJumpingReference Is Nothing Then
                oContextMenuInsertJumpingReference = New ContextMenuExtension
                InsertJumpRef = New MenuItem(oResManager.GetString("InsertJumpingReferenceContextMenu"))
                InsertJumpRef.Icon = ScaleIcon(GetImage("Insert_Jumping_Reference_16"))
                AddHandler InsertJumpRef.Click, AddressOf InsertJumpingReferenceContextMenuClick
                oContextMenuInsertJumpingReference.MenuItems.Add(InsertJumpRef)
                ' Registered on the Polyline class, so it sits beside the connection menu when
                ' both are attached.
                Autodesk.AutoCAD.ApplicationServices.Application.AddObjectContextMenuExtension(RXObject.GetClass(GetType(Autodesk.AutoCAD.DatabaseServices.Polyline)), oContextMenuInsertJumpingReference)
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Finds the partner of the one selected jumping-reference block. It reads that block's
    ''' reference tag from its XData and passes it to FindMatchingForJumpingReferance.
    ''' </summary>
    Private Sub ClickFindEvent(ByVal o As Object, ByVal e As EventArgs)
        Dim objId As ObjectId
        Dim MsgHeading As String
        Dim JumpingReferancetag As String = String.Empty
        Dim pmptResult As Autodesk.AutoCAD.EditorInput.PromptSelectionResult
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        MsgHeading = oResManager.GetString("HyDrawJumpingReferenceFind")
        ' SelectImplied returns the pickfirst set, meaning the objects that were selected when the
        ' context menu was opened.
        pmptResult = acDoc.Editor.SelectImplied
        ' When the status is not OK, objId keeps its default null value, and the test further down
        ' skips all work without any message.
        If pmptResult.Status = PromptStatus.OK Then
            Dim SS As SelectionSet = pmptResult.Value
            Try
                If SS IsNot Nothing Then
                    ' Exactly one object is accepted. Two or more selected objects show a message
                    ' and end the handler.
                    If SS.Count = 1 Then
                        objId = SS(0).ObjectId
                    Else
                        MsgBox(oResManager.GetString("SelectionCouldnotBeMoreThanOne"), MsgBoxStyle.OkOnly, MsgHeading)
                        Exit Sub
                    End If
                End If
            Catch
            End Try
        End If

        ' A null id means no usable single selection was found, so no transaction is started.
        If objId.IsNull = False Then
            Dim SourceTr As Transaction = acDoc.TransactionManager.StartTransaction
            Try
                Dim SourceBL As BlockReference = SourceTr.GetObject(objId, OpenMode.ForRead)
                ' When the block has no XData for this application, GetXDataForApplication returns
                ' Nothing. The For Each below then throws, and the transaction is aborted without
                ' a message.
                Dim Xdata As ResultBuffer = SourceBL.GetXDataForApplication("JumpingReference")
                Dim count As Integer = 0
                ' In the buffer from GetXDataForApplication, the first TypedValue is the
                ' registered application name. The second is therefore the first stored value,
                ' which is taken as the tag.
                For Each TV As TypedValue In Xdata
                    count = count + 1
                    If count = 2 Then
                        JumpingReferancetag = TV.Value
                        Exit For
                    End If
                Next
                Dim objFind As New HyDrawCAD_JumpingReferance.ClsJumpingReferance
                ' The empty string and the two False flags are passed as they stand. A False
                ' result means no matching pair exists, which the user is told.
                If objFind.FindMatchingForJumpingReferance(SourceTr, objId, "", JumpingReferancetag, False, False) = False Then
                    MsgBox(oResManager.GetString("MatchingPairIsnotAvailable"), MsgBoxStyle.OkOnly, MsgHeading)
                End If
                objFind = Nothing
                ' The work is committed inside the transaction. Any exception, including an object
                ' that is not a BlockReference, goes to the Catch, which aborts without a message.
                SourceTr.Commit()
            Catch
                SourceTr.Abort()
            Finally
                SourceTr.Dispose()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Acts on ImpliedSelectedObjIDs as it stands. This handler does not call GetSelected first, so
    ''' it relies on whatever selection was stored there last.
    ''' </summary>
    Public Sub InsertJumpingReferenceContextMenuClick(ByVal o As Object, ByVal e As EventArgs)
        ' Runs only when exactly one id is stored. Otherwise the click does nothing.
        If ImpliedSelectedObjIDs.Count = 1 Then
            Dim objJump As New HyDrawCAD_JumpingReferance.ClsJumpingReferance
            ' Passes the stored id with False as the second argument.
            objJump.CheckFreeEndPoint(ImpliedSelectedObjIDs(0), False)
            objJump = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Checks for a single selected block and then hands it to EditJumpingReference. The selection
    ''' checks are the same as in ClickFindEvent.
    ''' </summary>
    Private Sub EditClickEvent(ByVal o As Object, ByVal e As EventArgs)
        Dim MsgHeading As String
        Dim JumpingReferancetag As String = String.Empty
        Dim pmptResult As Autodesk.AutoCAD.EditorInput.PromptSelectionResult
        Dim objId As ObjectId
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        MsgHeading = oResManager.GetString("EditJumpingReferenceDetails")
        pmptResult = acDoc.Editor.SelectImplied
        If pmptResult.Status = PromptStatus.OK Then
            Dim SS As SelectionSet = pmptResult.Value
            Try
                If SS IsNot Nothing Then
                    If SS.Count = 1 Then
                        objId = SS(0).ObjectId
                    Else
                        MsgBox(oResManager.GetString("SelectionCouldnotBeMoreThanOne"), MsgBoxStyle.OkOnly, MsgHeading)
                        Exit Sub
                    End If
                End If
            Catch
            End Try
        End If
        If objId.IsNull = False Then
            Dim SourceTr As Transaction = acDoc.TransactionManager.StartTransaction
            Try
                ' The selected object is opened as a BlockReference. Any other entity type throws
                ' and ends in Abort without a message.
                Dim SourceBL As BlockReference = SourceTr.GetObject(objId, OpenMode.ForRead)
                Dim Xdata As ResultBuffer = SourceBL.GetXDataForApplication("JumpingReference")
                Dim count As Integer = 0
                For Each TV As TypedValue In Xdata
                    count = count + 1
                    If count = 2 Then
                        JumpingReferancetag = TV.Value
                        Exit For
                    End If
                Next
                Dim objEdit As New HyDrawCAD_JumpingReferance.ClsJumpingReferance
                ' EditJumpingReference runs while SourceTr is still open, and the commit follows
                ' only after it returns.
                objEdit.EditJumpingReference(objId)
                objEdit = Nothing
                SourceTr.Commit()
            Catch
                SourceTr.Abort()
            Finally
                SourceTr.Dispose()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds the polyline menu: Stretch, Match, Merge, Insert Jumping Reference, and a Connection
    ''' submenu with one item per configured connection type.
    ''' </summary>
    Public Sub AttachConnContextMenu()
        Try
            Dim mi As MenuItem
            If oContextMenuConn Is Nothing Then
                ' The field is set before the items are built. An exception further down is shown
                ' and resets the field, so a later call builds the menu again. A missing icon file
                ' on disk is one source of such an exception.
                oContextMenuConn = New ContextMenuExtension
                oStretch = New MenuItem(oResManager.GetString("Stretch"))
                oStretch.Icon = ScaleIcon(GetImage("StretchConn_Only16"))
                AddHandler oStretch.Click, AddressOf StretchConn
                oContextMenuConn.MenuItems.Add(oStretch)
                oMatch = New MenuItem(oResManager.GetString("Match"))
                oMatch.Icon = ScaleIcon(GetImage("MatchConProp_16"))
                AddHandler oMatch.Click, AddressOf MatchConn
                oContextMenuConn.MenuItems.Add(oMatch)
                oJoin = New MenuItem(oResManager.GetString("Merge"))
                oJoin.Icon = ScaleIcon(GetImage("Join"))
                AddHandler oJoin.Click, AddressOf JoinConn
                oContextMenuConn.MenuItems.Add(oJoin)
                'Insert Jump reference
                InsertJumpRef = New MenuItem(oResManager.GetString("InsertJumpingReferenceContextMenu"))
                InsertJumpRef.Icon = ScaleIcon(GetImage("Insert_Jumping_Reference_16"))
                AddHandler InsertJumpRef.Click, AddressOf InsertJumpingReferenceContextMenuClick
                oContextMenuConn.MenuItems.Add(InsertJumpRef)

                ' Parent item for the connection types. It has no handler of its own, and its
                ' children carry the clicks.
                mi = New MenuItem(oResManager.GetString("Connection"))
                Dim configconn As HyDrawCAD2021_Utility.ConnectionConfig
                Dim ConnLines As HyDrawCAD2021_Utility.ConnectionConfig.Connections
                configconn = New HyDrawCAD2021_Utility.ConnectionConfig
                ' Read from the connection configuration each time the menu is built, so changes
                ' to the configuration appear the next time it is rebuilt.
                ConnLines = configconn.ConnectionLines
                Dim Line_Color As String
                Dim IsDashLine As Boolean

                ' An empty ConnectionTypes list still adds an empty "Connection" submenu. A
                ' Nothing ConnLines throws and lands in the catch below.
                For Count = 0 To ConnLines.ConnectionTypes.Count - 1
                    ' The caption is the type's display name. ConnLine later passes this same text
                    ' to ChangeConLine, so the caption also serves as the value applied to the
                    ' connection.
                    oConn = New MenuItem(ConnLines.ConnectionTypes(Count).ConnectionTypeName)
                    IsDashLine = False
                    ' The Integer OLE colour from GetLineColor is stored as a String, and
                    ' GetLineIcon converts it back. For example, 255 becomes "255" and is then
                    ' drawn as red.
                    Line_Color = GetLineColor(ConnLines.ConnectionTypes(Count).InternalName, IsDashLine)
                    ' GetLineColor sets IsDashLine through ByRef. It is reset to False just above
                    ' so that one type's value cannot carry over to the next.
                    If IsDashLine = True Then
                        oConn.Icon = ScaleIcon(GetLineDASHIcon(Line_Color))
                    Else
                        oConn.Icon = ScaleIcon(GetLineIcon(Line_Color))
                    End If

                    ' Every connection-type item shares the same handler. The handler tells them
                    ' apart only by their Text.
                    AddHandler oConn.Click, AddressOf ConnLine
                    mi.MenuItems.Add(oConn)
                Next
                ConnLines = Nothing
                ' The submenu is added after the loop, so it always appears below the four fixed
                ' items.
                oContextMenuConn.MenuItems.Add(mi)

                Autodesk.AutoCAD.ApplicationServices.Application.AddObjectContextMenuExtension(RXObject.GetClass(GetType(Autodesk.AutoCAD.DatabaseServices.Polyline)), oContextMenuConn)
            End If
        Catch ex As System.Exception
            oContextMenuConn = Nothing
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the display name configured for an internal line name. It returns the input
    ''' unchanged when there is no configuration or when the lookup throws.
    ''' </summary>
    Private Function GetUpdateLineCaption(ByVal LineName As String) As String
        Try
            Dim configconn As HyDrawCAD2021_Utility.ConnectionConfig
            Dim ConnLines As HyDrawCAD2021_Utility.ConnectionConfig.Connections
            configconn = New HyDrawCAD2021_Utility.ConnectionConfig
            ConnLines = configconn.ConnectionLines
            If ConnLines Is Nothing Then
                Return LineName
            Else
                Return ConnLines.ConnectionType(LineName).ConnectionTypeName.ToString
            End If
        Catch ex As System.Exception
            Return LineName
        End Try

    End Function
    ''' <summary>
    ''' Maps a key to an embedded icon resource through one long If chain. Keys ending in _16 or 16
    ''' mostly pick small images, and others pick larger ones.
    ''' </summary>
    Public Function GetImage(ByVal imageName As String) As Icon
        ' "HyDraw", "HyDraw_LI" and any unmatched key all return the same HyDrawCAD2017_32 icon.
        If imageName = "HyDraw" Then
            Return Global.HyDrawCAD.My.Resources.Resources.HyDrawCAD2017_32
        ElseIf imageName = "HyDraw_LI" Then
            Return Global.HyDrawCAD.My.Resources.Resources.HyDrawCAD2017_32
        ElseIf imageName = "Refresh" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Refresh_Properties_16_n_i32)
        ElseIf imageName = "ShowHideProp" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Show_Hide_Properties_16_n_i32)
        ElseIf imageName = "ShowHideProp32" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Show_Hide_Properties_32_n_i32)
        ElseIf imageName = "StackSymbols" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Stack_32_n_i32)
        ElseIf imageName = "StackSymbols_16" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Stack_16_n_i32)
        ElseIf imageName = "UnStackSymbols_16" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.unstack_symbols_16)
        ElseIf imageName = "Insert" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Insert_From_Library_32_n_i32)
        ElseIf imageName = "Insert_16" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Insert_From_Library_16_n_i32)
        ElseIf imageName = "RequestQuotes" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Request_Manifold_Quote_32_n_i32)
        ElseIf imageName = "Insert_PartList" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Insert_From_Part_List_16_n_i32)
        ElseIf imageName = "Settings" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Options_32_n_i32)
        ElseIf imageName = "Envelop" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Insert__Envelope_32_n_i32)
        ElseIf imageName = "FlipRight" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Rotate_Clockwise_16_n_i32)
        ElseIf imageName = "FlipLeft" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Rotate_Counter_Clockwise_16_n_i32)
        ElseIf imageName = "FlipHorizontal" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Flip_Horizontal_16_n_i32)
        ElseIf imageName = "FlipVertical" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Flip_Vertical_16_n_i32)
        ElseIf imageName = "AlignPorts" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Align_Symbol_Ports_16_n_i32)
        ElseIf imageName = "AlignSymbols" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Align_Symbols_Left_16_n_i32)
        ElseIf imageName = "AlignSystemPortName" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Align_External_Port_Names_16_n_i32)
        ElseIf imageName = "InsertTerminator" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Insert_Terminator_16_n_i32)
        ElseIf imageName = "InsertConnctionPoint" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Insert_a_Connection_Point_16_n_i32)
        ElseIf imageName = "EditProperty" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Edit_Properties_32_n_i32)
        ElseIf imageName = "EditProperty_16" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Edit_Properties_16_n_i32)
        ElseIf imageName = "EditPortName" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Edit_Symbol_Port_16_n_i32)
        ElseIf imageName = "ShowHidePortName" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Show_Hide_Port_Name_16_n_i32)
        ElseIf imageName = "PurgePrice" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Purge_Price_Data_16_n_i32)
        ElseIf imageName = "CopyProp" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Copy_Properties_16_n_i32)
        ElseIf imageName = "InsertBalloon" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Recreate_Balloon_16_n_i32)
        ElseIf imageName = "InsertBalloonNo" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Reassign_Item_ID_16_n_i32)
        ElseIf imageName = "MDTools" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Export_to_MDTools_32_n_i32)
        ElseIf imageName = "ChangeText" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Change_Text_Height_32_n_i32)
        ElseIf imageName = "CostEstimation" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.estimatemanifoldcost)
        ElseIf imageName = "CollatelinkedDocs_32" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Collate_Document_32_n_i32)
        ElseIf imageName = "CollateCAD" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Collate_CAD_Files_32_n_i32)
        ElseIf imageName = "CreatePartList" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Parts_List_16_n_i32)
        ElseIf imageName = "CreatePartList32" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Parts_List_32_n_i32)
        ElseIf imageName = "CreatePortList" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Port_List_32_n_i32)
        ElseIf imageName = "CreateNetList" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Net_List_16_n_i32)
        ElseIf imageName = "EditinPlace" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Edit_Symbol_16_n_i32)
        ElseIf imageName = "Help" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Help)
        ElseIf imageName = "ChekPointerTools" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Check_Image)
        ElseIf imageName = "RelocateSymbol" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Move_Symbol_32_n_i32)
        ElseIf imageName = "RelocateSymbol_16" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Move_Symbol16)
        ElseIf imageName = "FlipRightOnly16" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Rotate_Clockwise_Only16)
        ElseIf imageName = "FlipLeftOnly16" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Rotate_Counter_Clockwise_Only16)
        ElseIf imageName = "PurgeProperty" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Purge_Properties_16_n_i32)
        ElseIf imageName = "RotateText" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Rotate_Text_32_n_i32)
        ElseIf imageName = "CADText" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Text)
        ElseIf imageName = "QMHome" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Go_to_16_n_i32)
        ElseIf imageName = "QMConnectionSettings" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Internet_Settings_32_n_i32)
        ElseIf imageName = "PurgeQmData" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Purge_Data_16_n_i32)
        ElseIf imageName = "SubmitToQM" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Submit_Circuit_32_n_i32)
        ElseIf imageName = "SubmitToQM_16" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Submit_Circuit_16_n_i32)
        ElseIf imageName = "QMCheckDesign" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Check_Design_Status_16_n_i32)
        ElseIf imageName = "StretchConn" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Stretch_Connection_32_n_i32)
        ElseIf imageName = "StretchConn_16" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Stretch_Connection_16)
        ElseIf imageName = "StretchConn_Only16" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Stretch_Connection_Only16)
        ElseIf imageName = "AutoConnect" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Auto_Connect_32_n_i32)
        ElseIf imageName = "DeleteSymbol" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Delete_Symbol_16_n_i32)
        ElseIf imageName = "DeleteSymbol_16" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.DeleteSymbol)
        ElseIf imageName = "DeleteSymbol_Only16" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.DeleteSymbol_Only16)
        ElseIf imageName = "MatchConProp" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Match_Connection_Properties_32_n_i32)
        ElseIf imageName = "MatchConProp_16" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Match_Connection_Properties_16)
        ElseIf imageName = "DataAcessSettings" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Data_Access_Settings_32_n_i32)
        ElseIf imageName = "FPTSubscriptionInfo" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Subscription_Information_16_n_i32)
        ElseIf imageName = "DataLibrary" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Component_Data_Available_16_n_i32)
        ElseIf imageName = "TermsOfUsage" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Terms_of_Usage_16_n_i32)
        ElseIf imageName = "ContactInfo" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Contact_Info_16_n_i32)
        ElseIf imageName = "CheckStatus" Then
            ' Returns the same image as "QMCheckDesign".
            Return (Global.HyDrawCAD.My.Resources.Resources.Check_Design_Status_16_n_i32)
        ElseIf imageName = "SolenoidList" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Create_Solenoid_Actuation_Chart_16_n_i32)
        ElseIf imageName = "SolenoidInfo" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Edit_Solenoid_Info_32_n_i32)
        ElseIf imageName = "UpdateProp" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Update_Property_List_16_n_i32)
        ElseIf imageName = "Help_2D" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.AutoCAD_Help_16_n_i32)
        ElseIf imageName = "Help_CD" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.HyDraw_User_Manual_16_n_i32)
        ElseIf imageName = "AddNewDispProp" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Add_New_Properties_32_n_i32)
        ElseIf imageName = "UnitConveter" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Unit_Converter)
        ElseIf imageName = "Join" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Merge_Connection_Line_16_n_i32)
        ElseIf imageName = "FindJumpingReference_16" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Find_Jumping_Reference_16)
        ElseIf imageName = "EditJumpingReference_16" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Edit_Jumping_Reference_16)
        ElseIf imageName = "Insert_Jumping_Reference_16" Then
            Return (Global.HyDrawCAD.My.Resources.Resources.Insert_Jumping_Reference_16)
        Else
            ' Fallback for any key not listed above. The caller receives the product icon and no
            ' error.
            Return (Global.HyDrawCAD.My.Resources.Resources.HyDrawCAD2017_32)
        End If

    End Function

    ''' <summary>
    ''' Resolves a connection type's line colour to an OLE colour number, and through IsDashLine
    ''' whether the type's pattern is anything other than Continuous. Layer lookups are used when
    ''' the configuration says ByLayer.
    ''' </summary>
    Private Function GetLineColor(ByVal LineName As String, ByRef IsDashLine As Boolean) As Integer
        ' 255 is the fallback. As an OLE colour, whose low byte is red, it is drawn as pure red.
        Dim ColorNumber As Integer = 255
        Dim Line_Color As String
        Dim PatternType As String
        Dim configconn As HyDrawCAD2021_Utility.ConnectionConfig
        Dim ConnLines As HyDrawCAD2021_Utility.ConnectionConfig.Connections
        Try
            IsDashLine = False
            configconn = New HyDrawCAD2021_Utility.ConnectionConfig
            ConnLines = configconn.ConnectionLines
            If ConnLines Is Nothing Then
                ' With no configuration, Line_Color becomes "-1" and PatternType stays Nothing.
                ' The PatternType test below then throws, so the method returns 255 with
                ' IsDashLine False.
                Line_Color = -1
            Else
                Line_Color = ConnLines.ConnectionType(LineName).ConnectionLineColor
                PatternType = ConnLines.ConnectionType(LineName).LinePattern
            End If
            ' The comparison ignores case, so "ByLayer" and "BYLAYER" both go to the layer table.
            If Line_Color.ToUpperInvariant = "BYLAYER" Then
                ' GetColorByLayer points the acDoc field at the active document before reading
                ' its layer table.
                Line_Color = GetColorByLayer(ConnLines.ConnectionType(LineName).Layer)
            End If
            If PatternType.ToUpperInvariant = "BYLAYER" Then
                ' GetLinePatternByLayer returns the linetype name of the named layer, or
                ' "Continuous" when no layer matches.
                PatternType = GetLinePatternByLayer(ConnLines.ConnectionType(LineName).Layer)
            End If
            ' On a non-numeric string, TryParse sets ColorNumber to 0, so a colour such as "RED"
            ' ends up drawn black rather than at the 255 fallback.
            Integer.TryParse(Line_Color, ColorNumber)
            ' Only a Continuous pattern, in any case, counts as solid. Every other linetype name
            ' gives the dashed icon.
            If PatternType.ToUpperInvariant = "CONTINUOUS" Then
            Else
                IsDashLine = True
            End If
        Catch ex As System.Exception
        End Try
        Return ColorNumber
    End Function

    ''' <summary>
    ''' Looks up a layer by name, ignoring case, and returns its colour as an OLE number. It also
    ''' points the acDoc field at the active document.
    ''' </summary>
    Private Function GetColorByLayer(ByVal LayerName As String) As Integer
        Dim Layerclr As New System.Drawing.Color
        Dim oTrans As Transaction
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        oTrans = acDoc.Database.TransactionManager.StartTransaction
        Try
            Dim LayerTbl As LayerTable
            Dim LayerTblRcd As LayerTableRecord
            LayerTbl = oTrans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)
            For Each lay As ObjectId In LayerTbl
                LayerTblRcd = oTrans.GetObject(lay, OpenMode.ForRead)
                ' The first layer whose upper-cased name matches is used, and the loop stops
                ' there.
                If LayerTblRcd.Name.ToUpperInvariant = LayerName.ToUpperInvariant Then
                    Layerclr = LayerTblRcd.Color.ColorValue
                    Exit For
                End If
            Next
            oTrans.Commit()
        Catch
            oTrans.Abort()
        Finally
            oTrans.Dispose()
        End Try

        ' When no layer matched or the lookup threw, Layerclr is still the empty Color, which
        ' converts to 0 and is drawn black.
        Return System.Drawing.ColorTranslator.ToOle(Layerclr)
    End Function
    ''' <summary>
    ''' Paints the same band as GetLineIcon onto Line-Dash.ico, but returns the Bitmap itself
    ''' instead of an Icon. It takes an Integer OLE colour.
    ''' </summary>
    Private Function GetButtonImageforDASH(ByVal ColorNumber As Integer) As Bitmap
        Dim FromImage As Image
        Dim objUtility As New HyDrawCAD2021_Utility.CUtility
        Dim bounds As New Rectangle()
        FromImage = Nothing
        Dim SymbolManager As String = My.Application.Info.DirectoryPath
        Dim IconPath As String = IO.Path.Combine(SymbolManager, "Line-Dash.ico")
        FromImage = System.Drawing.Image.FromFile(IconPath)
        FromImage.HorizontalResolution.Equals(256)
        FromImage.VerticalResolution.Equals(256)
        Dim bmp As New Bitmap(FromImage)
        Dim solidBrush As New SolidBrush(System.Drawing.ColorTranslator.FromOle(ColorNumber))
        Dim fileGraphics As Graphics = Graphics.FromImage(bmp)
        fileGraphics.FillRectangle(solidBrush, -1, 10, 18, 8)
        fileGraphics.Save()
        Return bmp
    End Function
    ''' <summary>
    ''' Same as GetButtonImageforDASH but starts from Line.ico.
    ''' </summary>
    Private Function GetButtonImage(ByVal ColorNumber As Integer) As Bitmap
        Dim FromImage As Image
        Dim objUtility As New HyDrawCAD2021_Utility.CUtility
        Dim bounds As New Rectangle()
        FromImage = Nothing
        Dim SymbolManager As String = My.Application.Info.DirectoryPath
        Dim IconPath As String = IO.Path.Combine(SymbolManager, "Line.ico")
        FromImage = System.Drawing.Image.FromFile(IconPath)
        FromImage.HorizontalResolution.Equals(256)
        FromImage.VerticalResolution.Equals(256)
        Dim bmp As New Bitmap(FromImage)
        Dim solidBrush As New SolidBrush(System.Drawing.ColorTranslator.FromOle(ColorNumber))
        Dim fileGraphics As Graphics = Graphics.FromImage(bmp)
        fileGraphics.FillRectangle(solidBrush, -1, 10, 18, 8)
        fileGraphics.Save()
        Return bmp
    End Function
    ''' <summary>
    ''' Returns "Continuous" when the layer is not found or the lookup fails, and an empty string
    ''' when no document is active. It also points acDoc at the active document.
    ''' </summary>
    Private Function GetLinePatternByLayer(ByVal LayerName As String) As String
        Dim layerClr As New System.Drawing.Color
        layerClr = Color.Red
        Dim LinePattern As String
        ' With no active document there is no layer table to read, so an empty string is returned.
        ' GetLineColor's Continuous test then treats that as a dashed pattern.
        If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument Is Nothing Then
            Return String.Empty
        End If
        ' Default for a layer name that matches no layer or a lookup that throws.
        LinePattern = "Continuous"
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim oTran As Transaction
        oTran = acDoc.Database.TransactionManager.StartTransaction
        Try
            Dim LayerTbl As LayerTable
            Dim LayerTblRcd As LayerTableRecord
            LayerTbl = oTran.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)
            For Each lay As ObjectId In LayerTbl
                LayerTblRcd = oTran.GetObject(lay, OpenMode.ForRead)
                If LayerTblRcd.Name.ToUpperInvariant = LayerName.ToUpperInvariant Then
                    ' The layer stores only the linetype's ObjectId, so the LinetypeTableRecord is
                    ' opened to read its name.
                    Dim LinePatternRecord As LinetypeTableRecord = oTran.GetObject(LayerTblRcd.LinetypeObjectId, OpenMode.ForRead)
                    LinePattern = LinePatternRecord.Name
                    Exit For
                End If
            Next
            oTran.Commit()
        Catch
            oTran.Abort()
        Finally
            oTran.Dispose()
        End Try
        Return LinePattern
    End Function
    ''' <summary>
    ''' Loads Line.ico from the add-in's folder on each call; a missing file throws into
    ''' AttachConnContextMenu's catch. The rectangle spans x -1 to 17 and y 10 to 18, so on a
    ''' 16-pixel icon the bottom six rows are painted edge to edge in the line colour.
    ''' </summary>
    Private Function GetLineIcon(ByVal ColorNumber As String) As Icon
        Dim FromImage As Image
        FromImage = Nothing
        Dim SymbolManager As String = My.Application.Info.DirectoryPath
        Dim IconPath As String = IO.Path.Combine(SymbolManager, "Line.ico")
        FromImage = System.Drawing.Image.FromFile(IconPath)
        FromImage.HorizontalResolution.Equals(256)
        FromImage.VerticalResolution.Equals(256)
        Dim bmp As New Bitmap(FromImage)
        ' ColorNumber is a String here and is converted to Integer for FromOle. Strings made from
        ' GetLineColor's result are always numeric.
        Dim solidBrush As New SolidBrush(System.Drawing.ColorTranslator.FromOle(ColorNumber))
        Dim fileGraphics As Graphics = Graphics.FromImage(bmp)
        fileGraphics.FillRectangle(solidBrush, -1, 10, 18, 8)
        fileGraphics.Save()
        ' GetHicon creates an unmanaged icon handle that the Bitmap does not free.
        Dim hIcon As IntPtr = bmp.GetHicon()
        ' Icon.FromHandle does not own the handle, so Clone makes an Icon that owns its own copy
        ' before the handle is destroyed.
        Dim GetLine As Icon = CType(System.Drawing.Icon.FromHandle(hIcon).Clone(), Icon)
        ' Releases the handle from GetHicon once the clone exists. Without this call, every
        ' rebuilt menu would leave icon handles behind.
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then DestroyIcon(hIcon)
        fileGraphics.Dispose()
        solidBrush.Dispose()
        bmp.Dispose()
        FromImage.Dispose()
        Return GetLine
    End Function
    ''' <summary>
    ''' Frees an icon handle that GetHicon made. It is Windows' own call, so it runs on Windows alone.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean
    ''' <summary>
    ''' Same steps as GetLineIcon, but starts from Line-Dash.ico, so dashed connection types get a
    ''' dashed sample in their colour.
    ''' </summary>
    Private Function GetLineDASHIcon(ByVal ColorNumber As String) As Icon
        Dim FromImage As Image
        FromImage = Nothing
        Dim SymbolManager As String = My.Application.Info.DirectoryPath
        Dim IconPath As String = IO.Path.Combine(SymbolManager, "Line-Dash.ico")
        FromImage = System.Drawing.Image.FromFile(IconPath)
        FromImage.HorizontalResolution.Equals(256)
        FromImage.VerticalResolution.Equals(256)
        Dim bmp As New Bitmap(FromImage)
        Dim solidBrush As New SolidBrush(System.Drawing.ColorTranslator.FromOle(ColorNumber))
        Dim fileGraphics As Graphics = Graphics.FromImage(bmp)
        fileGraphics.FillRectangle(solidBrush, -1, 10, 18, 8)
        fileGraphics.Save()
        ' The handle is cloned and then destroyed, just as in GetLineIcon.
        Dim hIcon As IntPtr = bmp.GetHicon()
        Dim GetDashLine As Icon = CType(System.Drawing.Icon.FromHandle(hIcon).Clone(), Icon)
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then DestroyIcon(hIcon)
        fileGraphics.Dispose()
        solidBrush.Dispose()
        bmp.Dispose()
        FromImage.Dispose()
        Return GetDashLine
    End Function
    ''' <summary>
    ''' Like the other command handlers, this one only queues a command name on the active document.
    ''' The trailing space acts as Enter so the command runs.
    ''' </summary>
    Public Sub RotateRight(ByVal sender As Object, ByVal e As EventArgs)
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' The arguments activate the document, do not wrap up an inactive one, and echo the
        ' command on the command line.
        acDoc.SendStringToExecute("RotateRight ", True, False, True)
    End Sub

    ''' <summary>
    ''' Queues RotateLeft the same way as RotateRight.
    ''' </summary>
    Public Sub RotateLeft(ByVal sender As Object, ByVal e As EventArgs)
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("RotateLeft ", True, False, True)
    End Sub
    Public Sub FlipVertical(ByVal sender As Object, ByVal e As EventArgs)
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("FlipVertical ", True, False, True)
    End Sub
    Public Sub FlipHorizontal(ByVal sender As Object, ByVal e As EventArgs)
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("FlipHorizontal ", True, False, True)
    End Sub
    ''' <summary>
    ''' The menu item is captioned Delete, but the queued command is DeleteSymbol.
    ''' </summary>
    Public Sub Delete(ByVal sender As Object, ByVal e As EventArgs)
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("DeleteSymbol ", True, False, True)
    End Sub
    Public Sub Edit(ByVal sender As Object, ByVal e As EventArgs)
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("EditSymbol ", True, False, True)
    End Sub
    ''' <summary>
    ''' The menu item is captioned Move, but the queued command is MoveSymbol.
    ''' </summary>
    Public Sub Move(ByVal sender As Object, ByVal e As EventArgs)
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("MoveSymbol ", True, False, True)
    End Sub
    Public Sub StretchConn(ByVal sender As Object, ByVal e As EventArgs)
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' The queued name is StretchCon, which differs from this handler's name.
        acDoc.SendStringToExecute("StretchCon ", True, False, True)
    End Sub
    Public Sub MatchConn(ByVal sender As Object, ByVal e As EventArgs)
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("MatchConProp ", True, False, True)
    End Sub
    Public Sub JoinConn(ByVal sender As Object, ByVal e As EventArgs)
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' The Merge menu item queues MergeConnections.
        acDoc.SendStringToExecute("MergeConnections ", True, False, True)
    End Sub
    ''' <summary>
    ''' Queues ConvertToHydraw in the same way. None of the Attach methods here hook it to a menu
    ''' item.
    ''' </summary>
    Public Sub ConvToHydraw(ByVal sender As Object, ByVal e As EventArgs)
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("ConvertToHydraw ", True, False, True)
    End Sub
    ''' <summary>
    ''' sender is the clicked connection-type MenuItem. Its Text is read late-bound and is the
    ''' ConnectionTypeName set in AttachConnContextMenu.
    ''' </summary>
    Public Sub ConnLine(ByVal sender As Object, ByVal e As EventArgs)
        ChangeConLine(sender.Text)
    End Sub
    Public Sub AutoUpdatePartList(ByVal sender As Object, ByVal e As EventArgs)
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' Reached from the Table-class menu. It queues UpdatePartList.
        acDoc.SendStringToExecute("UpdatePartList ", True, False, True)
    End Sub

    ''' <summary>
    ''' Refreshes the stored selection and then unstacks only the first selected object.
    ''' </summary>
    Public Sub Unstack(ByVal sender As Object, ByVal e As EventArgs)

        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' If SelectImplied fails, ImpliedSelectedObjIDs keeps its previous contents, so the index
        ' below reads an older selection.
        GetSelected()
        Dim objUnstack As New HyDrawCAD_AutoStack.AutoStack()
        ' Only index 0 is used, so with several objects selected the rest are ignored.
        objUnstack.UnStack(ImpliedSelectedObjIDs(0))
        objUnstack = Nothing

    End Sub

    ''' <summary>
    ''' Copies the ids of the pickfirst set into ImpliedSelectedObjIDs. Every exception is
    ''' swallowed, so a failure leaves the previous ids in place.
    ''' </summary>
    Private Sub GetSelected()
        Try
            Dim pmptResult As Autodesk.AutoCAD.EditorInput.PromptSelectionResult
            Dim objid As ObjectId()
            pmptResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectImplied

            ' Ids are stored only on an OK status. Cancelled or empty pickfirst results leave the
            ' stored array unchanged.
            If pmptResult.Status = PromptStatus.OK Then
                ImpliedSelectedObjIDs = pmptResult.Value.GetObjectIds
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SetImpliedSelection(objid)
            End If


        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Applies the connection type named oConType to each connection that getActiveSelection
    ''' returns, then updates the HyDraw system each one belongs to.
    ''' </summary>
    Public Sub ChangeConLine(ByVal oConType As String)
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim objds As ObjectId
        Dim objCommand As New HyDrawCommands
        ' Refreshes ImpliedSelectedObjIDs before the selection is gathered.
        GetSelected()
        ' The two flags are passed as they stand. The returned collection decides which objects
        ' are changed, and an empty collection changes none.
        Dim Icntr As ObjectIdCollection = objCommand.getActiveSelection(False, True)
        Dim icnt As ObjectId
        ' One ConnectionProperties instance, bound to the current document, serves every object in
        ' the loop.
        Dim ConPro As New HyDrawCAD_Connections.ConnectionProperties(acDoc)
        For Each icnt In Icntr
            objds = icnt
            ' The type is updated first, and the system update that follows reads the result for
            ' the same object.
            ConPro.UpadateConnectionType(objds, oConType)
            HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(objds)
        Next
        ' Character code 3 is the Ctrl+C cancel character. Queuing it cancels whatever command is
        ' active once the updates are done.
        acDoc.SendStringToExecute(ChrW(3), True, False, False)
        ConPro = Nothing
        objCommand = Nothing
    End Sub

End Class
