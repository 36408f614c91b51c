' Attaches free-text design notes to selected block symbols in AutoCAD, lets a note be reopened
' for editing, and wires a block double-click to the note command in the current CUIX menu file.
' The HyDrawDesignNotes command reads the first selected symbol's note and passes it to the
' editor. It saves the result to every selected symbol, draws it through HelperClass, and then
' tags each block definition's ITEM# attribute definition with xdata holding the reference's
' handle. OpenAndEditDesignNote goes the other way: it follows a handle stored as XML in a block's
' xdata to the symbol whose note it edits. The constructor hooks the editor's idle event so that a
' single pickfirst selection is recorded in ImpliedSelection, which OpenAndEditDesignNote clears
' when it finishes.
Imports System.Drawing
Imports System.Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Customization
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD2021_Utility.CUtility
Imports RenneRo
Imports System.Xml.Linq
Imports System.Linq
Imports HyDrawCAD_InsertSymbol

Public Class DesignNote

    Const SymbolPortBlockName = "PORT"
    Const SymbolPortNameTag = "PORT_NAME"
    Dim oResManager As ResManager
    ''' <summary>
    ''' Reassigned to the active document in New, in each command and on every idle event, so it
    ''' follows whichever document was active most recently.
    ''' </summary>
    Private WithEvents oDocument As Document
    Private Shared _dblClickRegistered As Boolean = False

    <CommandMethod("HyDrawDesignNotes")>
    Public Sub CreateDesignNote()
        oDocument = Application.DocumentManager.MdiActiveDocument
        Dim res As PromptSelectionResult = oDocument.Editor.GetSelection()
        If res.Status <> PromptStatus.OK Then Exit Sub
        Dim SymbolIDColl As New ObjectIdCollection(res.Value.GetObjectIds)
        Dim mySvc As New SymbolProperty(oDocument)
        ' The note of the first symbol is offered for editing and saved to every selected symbol.
        Dim DesignNote As String = mySvc.ReadDesignNote(GetEntityFromHandle(SymbolIDColl(0)))
        ' Screen coordinates of the cursor, shifted 5 pixels down, handed to the note editor.
        Dim NotePoint As New Point(System.Windows.Forms.Control.MousePosition.X, System.Windows.Forms.Control.MousePosition.Y + 5)
        Dim Note As New EditDesignNote
        Note.EditNote(DesignNote, oDocument, NotePoint)
        ' A note that is Nothing or only whitespace at this point ends the command before any
        ' symbol is changed.
        If DesignNote Is Nothing OrElse DesignNote.Trim = String.Empty Then Exit Sub
        For Each SymbolID As ObjectId In SymbolIDColl
            mySvc.SaveDesignNote(SymbolID, DesignNote)
        Next
        ' Drawing runs only after every save and uses one transaction for all symbols, committed
        ' once at the end.
        Using acTrans As Transaction = oDocument.Database.TransactionManager.StartTransaction()
            For Each SymbolID As ObjectId In SymbolIDColl
                HelperClass.DrawDesignNote(acTrans, acTrans.GetObject(SymbolID, OpenMode.ForWrite))
            Next
            acTrans.Commit()
        End Using
        ' Marks each symbol's block definition through the overload below, which uses a separate
        ' transaction per symbol.
        CreateDesignNote(SymbolIDColl)
    End Sub

    ''' <summary>
    ''' Marks each symbol through CreateDesignNoteSymbol, one call per id.
    ''' </summary>
    Public Sub CreateDesignNote(ByVal SymbolIDColl As ObjectIdCollection)
        Dim acUtil As New HyDrawCAD2021_Utility.CUtility
        Dim Setting As HyDrawCAD2021_Utility.Settings = ReadData(oDocument)
        Dim Dock As String = "LEFT"
        Dim Tag As String = String.Empty

        For Each SymbolID As ObjectId In SymbolIDColl
            CreateDesignNoteSymbol(SymbolID)
        Next
    End Sub

    Public Sub OpenAndEditDesignNote(ByVal ent As BlockReference)
        Dim Note As EditDesignNote
        Dim mySvc As New SymbolProperty(oDocument)

        Dim NotePoint As New Point(System.Windows.Forms.Control.MousePosition.X, System.Windows.Forms.Control.MousePosition.Y + 5)
        Dim Symbol As Entity
        Dim Id As ObjectId
        Dim Handle As Handle
        ' Only xdata registered under HyDrawDesignNotes is read; a block without it goes straight
        ' to the cleanup below.
        Dim XData As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = ent.GetXDataForApplication("HyDrawDesignNotes")

        If Not XData Is Nothing Then
            Dim Trans As Transaction
            Dim xml As XDocument
            Dim Text As String
            Dim SymbolID As String
            Symbol = Nothing
            For Each result As TypedValue In XData
                Try
                    ' A binary chunk is decoded as UTF-8 XML. Its SymbolID element holds the
                    ' symbol's handle as the decimal text written by CreateDesignNoteSymbol: for
                    ' example, "255" becomes Handle 255 and is then resolved to an ObjectId in
                    ' this database.
                    If result.TypeCode = DxfCode.ExtendedDataBinaryChunk Then
                        Text = ByteArrayToStr(result.Value)
                        xml = XDocument.Parse(Text)
                        SymbolID = xml.Descendants("SymbolID")(0).Value
                        Handle = New Handle(CLng(SymbolID))
                        Id = oDocument.Database.GetObjectId(False, Handle, 0)
                        Trans = oDocument.Database.TransactionManager.StartTransaction()
                        Try
                            ' If opening fails, the transaction is aborted and Symbol keeps the
                            ' value it had before.
                            Symbol = CType(Trans.GetObject(Id, OpenMode.ForRead), Entity)
                            Trans.Commit()
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                            Trans.Abort()
                        Finally
                            Trans.Dispose()
                        End Try

                        Dim DesignNote As String = mySvc.ReadDesignNote(Symbol)
                        If Not DesignNote.Trim Is String.Empty Then
                            Note = New EditDesignNote
                            Note.EditNote(DesignNote, oDocument, NotePoint)
                            mySvc.SaveDesignNote(Symbol.ObjectId, DesignNote)
                            Note = Nothing
                        End If
                        mySvc = Nothing
                        ' Leaves the loop after the first binary chunk that is handled without
                        ' error, so at most one note is edited per call.
                        Exit For
                    End If
                Catch ex As System.Exception

                End Try
            Next
        End If

        mySvc = Nothing

        ' Disposes the block reference that was passed in and clears the id recorded by
        ' onEnteringQuiescentState.
        ent.Dispose()
        ImpliedSelection.ImpliedSelectedObjIDs = Nothing
    End Sub

    ''' <summary>
    ''' Rewrites the existing double-click action named Block in the main CUIX file, whose name is
    ''' MENUNAME plus .cuix.
    ''' </summary>
    <CommandMethod("ChangeMacroCUI")>
    Public Shared Sub ChangeMacroCUI()
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = acDoc.Editor

        Dim cuiFile As String = DirectCast(Application.GetSystemVariable("MENUNAME"), String)
        cuiFile = cuiFile & ".cuix"
        Dim cs As CustomizationSection = New CustomizationSection(cuiFile)

        Dim double_click_action As DoubleClickAction = Nothing
        For Each act As DoubleClickAction In cs.MenuGroup.DoubleClickActions
            If act.Name.Equals("Block") Then
                double_click_action = act
                Exit For
            End If
        Next

        If Not double_click_action Is Nothing Then
            ' The DIESEL macro chooses at run time: when BLOCKEDITLOCK is above 0 it runs
            ' PROPERTIES, otherwise OpenDesignnote. The ^C^C prefix cancels any command in
            ' progress first.
            double_click_action.DoubleClickCmd.MenuMacroReference.Macro.Command = "$M=$(if,$(and,$(>,$(getvar,blockeditlock),0)),^C^C_properties,^C^C_OpenDesignnote)"

            If cs.IsModified = True Then
                cs.Save()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Decodes bytes as UTF-8; OpenAndEditDesignNote uses it to turn xdata binary chunks into XML
    ''' text.
    ''' </summary>
    Public Shared Function ByteArrayToStr(ByVal dBytes() As Byte) As String
        Dim enc As New UTF8Encoding
        Return enc.GetString(dBytes)
    End Function

    ''' <summary>
    ''' Takes an ObjectId rather than a handle. It returns the entity opened for read in a committed
    ''' transaction, or Nothing when AutoCAD throws while opening it.
    ''' </summary>
    Private Function GetEntityFromHandle(ByVal SymbolID As ObjectId) As Entity
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try
                Dim ent As Entity = acTrans.GetObject(SymbolID, OpenMode.ForRead)

                acTrans.Commit()
                Return ent
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
            End Try
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' Stores the reference's handle on the ITEM# attribute definition of its block definition;
    ''' blocks without that attribute definition are left untouched. Because the attribute
    ''' definition belongs to the shared block definition, marking several references of the same
    ''' block keeps only the last reference's handle.
    ''' </summary>
    Private Sub CreateDesignNoteSymbol(ByVal PortBlockObjID As ObjectId)
        Dim TagName As String = "ITEM#"
        Dim acCurDb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim curEd As Editor = Application.DocumentManager.MdiActiveDocument.Editor

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try
                Dim AcBlkRef As BlockReference = acTrans.GetObject(PortBlockObjID, OpenMode.ForRead)
                ' The block definition is opened for write, while AtrbDefinitionExist returns the
                ' attribute definition opened for read, which is upgraded before it is written.
                Dim blkDef As BlockTableRecord = acTrans.GetObject(AcBlkRef.BlockTableRecord,
                                                                     OpenMode.ForWrite)


                Dim atrbDef As AttributeDefinition = Nothing
                Dim XDataBuffer As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
                ''''''''''''''''''
                ''' write xdata
                ''''''''''''''''''

                If AtrbDefinitionExist(atrbDef, TagName, blkDef, acTrans) Then
                    Dim rat As Autodesk.AutoCAD.DatabaseServices.RegAppTable
                    rat =
                            Application.DocumentManager.MdiActiveDocument.Database.
                                RegAppTableId.GetObject(OpenMode.ForWrite)
                    ' Xdata can only be attached under a registered application name, so the name
                    ' is added to the RegAppTable the first time it is needed in a drawing.
                    If rat.Has("HyDrawDesignNotesIcons") = False Then
                        Dim ratc As New Autodesk.AutoCAD.DatabaseServices.RegAppTableRecord
                        ratc.Name = "HyDrawDesignNotesIcons"
                        rat.Add(ratc)
                        acTrans.AddNewlyCreatedDBObject(ratc, True)
                    End If
                    XDataBuffer.Add(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "HyDrawDesignNotesIcons"))
                    ' The handle is written as a decimal string; for example, handle value 255
                    ' becomes "255", which OpenAndEditDesignNote parses back with CLng.
                    XDataBuffer.Add(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), AcBlkRef.Handle.Value.ToString()))
                    atrbDef.UpgradeOpen()
                    ' Assigning XData replaces any earlier HyDrawDesignNotesIcons xdata on the
                    ' attribute definition.
                    atrbDef.XData = XDataBuffer
                End If

                ' Reached only when no step threw. Otherwise the empty Catch skips it, and
                ' disposing the uncommitted transaction rolls back this symbol's changes.
                acTrans.Commit()
            Catch
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Creates a block-reference double-click action that runs OpenDesignnote, after first removing
    ''' earlier copies so that rerunning the command does not stack duplicates.
    ''' </summary>
    <CommandMethod("RegisterDCA")>
    Public Shared Sub RegisterDoubleClickActionMethod()
        Dim cuiFile As String = Application.GetSystemVariable("MENUNAME") + ".cuix"
        Dim cs As New CustomizationSection(cuiFile)
        Dim i As Integer = 0
        Try
            ' Walks backwards so that Remove(i) only shifts items that have already been visited.
            For i = cs.MenuGroup.DoubleClickActions.Count - 1 To 0 Step -1
                If cs.MenuGroup.DoubleClickActions.Item(i).Name.Equals("DesignNoteClick") Or
                    cs.MenuGroup.DoubleClickActions.Item(i).Name.Equals("DesignNoteClick1") Then
                    cs.MenuGroup.DoubleClickActions.Remove(i)
                End If
            Next
        Catch
        End Try

        i = 0
        Dim mg As MacroGroup = Nothing
        Try
            ' Removes any macro group whose name matches one of these three strings exactly, again
            ' walking backwards for safe removal.
            For i = cs.MenuGroup.MacroGroups.Count - 1 To 0 Step -1
                If cs.MenuGroup.MacroGroups.Item(i).Name.Equals("DesignNoteGroup") Or
                    cs.MenuGroup.MacroGroups.Item(i).Name.Equals("DesignNoteGroup1") Or
                    cs.MenuGroup.MacroGroups.Item(i).Name.Equals("DesignNoteGrroup1") Then
                    cs.MenuGroup.MacroGroups.Remove(i)
                End If
            Next
        Catch
        End Try
        ' mg is never assigned, so this block always runs.
        If mg Is Nothing Then
            Dim act As New DoubleClickAction(cs.MenuGroup, "DesignNoteClick1", -1)
            act.Description = "Design Note Customization"
            act.ElementID = "EID_OpenDesignnote1"
            ' BLOCKREF limits the action to block references.
            act.DxfName = "BLOCKREF"
            Dim btn As New DoubleClickCmd(act)

            Dim UserGroup As New MacroGroup("DesignNoteGroup1", cs.MenuGroup)
            Dim mymm As MenuMacro = UserGroup.CreateMenuMacro("Design note",
                                                            "^C^C_OpenDesignnote ",
                                                            "ID_OpenDesignnote")
            ' Links the double-click command to the new macro by the macro's element id.
            btn.MacroID = mymm.ElementID
            act.DoubleClickCmd = btn
            If cs.IsModified Then
                cs.Save()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scans every object in the block definition for an attribute definition whose tag matches
    ''' TagName ignoring case, so "item#" matches "ITEM#". On a match atrbDef holds it opened for
    ''' read; otherwise atrbDef is set to Nothing and False is returned.
    ''' </summary>
    Public Function AtrbDefinitionExist(ByRef atrbDef As AttributeDefinition, ByVal TagName As String, ByVal blkDef As BlockTableRecord, ByVal acTrans As Transaction) As Boolean
        For Each objID As ObjectId In blkDef
            Dim dbObj As DBObject = acTrans.GetObject(objID,
                                                        OpenMode.ForRead)
            If TypeOf dbObj Is AttributeDefinition Then
                atrbDef = dbObj
                If atrbDef.Tag.ToUpperInvariant = TagName.ToUpperInvariant Then
                    Return True
                End If
            End If
        Next
        atrbDef = Nothing
        Return False
    End Function

    ''' <summary>
    ''' Subscribes to the editor's EnteringQuiescentState so that onEnteringQuiescentState runs
    ''' whenever the editor goes idle. With no active document no handler is added, and AutoCAD
    ''' runtime exceptions are swallowed.
    ''' </summary>
    Public Sub New()
        oDocument = Application.DocumentManager.MdiActiveDocument
        Try
            oResManager = New ResManager
            If Not Application.DocumentManager.MdiActiveDocument Is Nothing Then
                oDocument = Application.DocumentManager.MdiActiveDocument
                AddHandler oDocument.Editor.EnteringQuiescentState, AddressOf onEnteringQuiescentState
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Records the pickfirst selection only when exactly one object is selected; zero or several
    ''' objects leave the stored id unchanged. Any error is ignored.
    ''' </summary>
    Private Sub onEnteringQuiescentState(ByVal sender As Object, ByVal e As EventArgs)
        Try
            oDocument = Application.DocumentManager.MdiActiveDocument
            Dim res As PromptSelectionResult = oDocument.Editor.SelectImplied

            If res.Status = PromptStatus.OK Then
                Dim sset As SelectionSet = res.Value
                Try
                    If sset.Count = 1 Then
                        ImpliedSelection.ImpliedSelectedObjIDs = sset(0).ObjectId
                    End If
                Catch
                End Try
            End If
        Catch
        End Try
    End Sub

End Class
