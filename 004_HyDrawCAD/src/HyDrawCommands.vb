' Registers the add-in's AutoCAD commands and routes each one to a feature class in another
' library, so many commands just create that object, call one entry method and drop the reference.
' The commands share two pieces of state. The acdoc field is set by a command to the active
' document before the highlight, XData and selection helpers at the bottom use it.
' VariablesNFunctions.ImpliedSelectedObjIDs holds a captured pickfirst selection that the edit,
' find and filter methods read and then clear. Symbol commands follow one pattern: gather ids
' through the common selection function, act on them when some were found, otherwise fall back to
' a prompt or an argument-free call. Two Shared methods patch the main customization file to add a
' table context-menu item and a block double-click action that runs HyDrawEditDialog.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Data.OleDb
Imports RenneRo
Imports Microsoft.Win32
Imports System.IO
Imports HyDrawCAD_AutoCADAddin
Imports HyDrawCAD_JumpingReferance
Imports ValnoNex
Imports HyDrawCAD_SymbolEditor
Imports HyDrawCAD_UpdateDrawing
Imports Autodesk.AutoCAD.Runtime
Imports ZalbeVan

''' <summary>
''' AutoCAD creates an instance of this class per document for its non-Shared command methods, so
''' acdoc and the other instance fields belong to the document the command started in.
''' </summary>
Public Class HyDrawCommands

    ''' <summary>
    ''' Document the commands and helpers act on. Commands assign it before calling AddXData,
    ''' AddXDataApp, Highlight or UnHighlight, which use it without checking. getActiveSelection and
    ''' getActiveSelectionForInsertSymPort fill it only when it is still Nothing, so they may reuse
    ''' a document set by an earlier command. The value stays until another command overwrites it.
    ''' </summary>
    Dim acdoc As Document
    ''' <summary>
    ''' Caption for the subscription command's message boxes; HyDrawMsgCaption titles the purge,
    ''' manual, web-page and transaction-error messages.
    ''' </summary>
    Const FPtMsgCaption As String = "CydeVik.com Data Service"
    Const HyDrawMsgCaption As String = "HyDraw CAD 2021"

    ' Make an instance of LicenseCheck
    ' Declared, not made: nothing uses it, and under Mono (no OleDb) making one stops the program.
    Dim oConn As OleDbConnection
    Dim oLicense As New RenneRen.CLicenseCheck

#Region "Custom Commands..."
    ''' <summary>
    ''' These commands are registered with AutoCAD by their CommandMethod names but have empty
    ''' bodies, so typing them completes without effect.
    ''' </summary>
    <CommandMethod("FPTGetStock")> Public Sub FPTGetStock()
    End Sub

    <CommandMethod("CC4")> Public Sub CustomCommand4()
    End Sub

    <CommandMethod("CC5")> Public Sub CustomCommand5()
    End Sub

    <CommandMethod("FPTCC1")> Public Sub FPTCustomCommand1()
    End Sub

    <CommandMethod("FPTCC2")> Public Sub FPTCustomCommand2()
    End Sub

    <CommandMethod("FPTCC3")> Public Sub FPTCustomCommand3()
    End Sub
#End Region


#Region "UpdateFromERP Setting"
    ''' <summary>
    ''' Opens the settings dialog on its UpdateFromExcel page. The OK branch is empty, so unlike
    ''' ConfigERP, which opens the same page, this command does not rebuild the ribbon afterwards.
    ''' </summary>
    <CommandMethod("UpdateFromExcelSetting")> Public Sub ERPSetting()
        Dim sOptions As New HyDrawCAD_Settings.CSettings
        Dim DialogResult As System.Windows.Forms.DialogResult
        ' show Options
        DialogResult = sOptions.showOptions(1, "UpdateFromExcel")
        If DialogResult = DialogResult.OK Then
        End If

        sOptions = Nothing
    End Sub
#End Region

#Region "UpdateFromERP"
    ''' <summary>
    ''' The whole refresh is handed to RefreshERPproperties; this command does no selection or
    ''' document work of its own.
    ''' </summary>
    <CommandMethod("UpdateFromExcel")> Public Sub ERPInterface()
        Dim oERPInterface As New HyDrawCAD_ERPInterface.clsERPInterface()
        oERPInterface.RefreshERPproperties()
        oERPInterface = Nothing
    End Sub
#End Region

#Region "InsertOrificeDisk"
    <CommandMethod("HyDrawInsertOrificeDisc", CommandFlags.UsePickSet)>
    Public Sub InsertOrificeDisc()
        ' UsePickSet lets a preselection made before the command survive into it; acdoc is stored
        ' here, but the insertion itself is left to InsertOrificeDisk.
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim InsertDisc As New HyDrawCAD_InsertOrificeGauge.InsertOrificeDisk
        InsertDisc.InsertOrificeDisk()
        InsertDisc = Nothing
    End Sub
#End Region


#Region "Design Notes and Jumping References "
    ''' <summary>
    ''' Entry point for the block double-click action registered below. It opens the first id in
    ''' VariablesNFunctions.ImpliedSelectedObjIDs and routes it: block names containing
    ''' HyDrawDesignNotes go to the design-note editor, valid jumping references to the
    ''' jumping-reference editor, and anything else to AutoCAD's attribute editor.
    ''' </summary>
    <CommandMethod("HyDrawEditDialog")> Public Sub HyDrawEditDialog()
        Dim Symbol As BlockReference = Nothing
        Dim trans As Transaction = Nothing
        acdoc = Application.DocumentManager.MdiActiveDocument
        ' The ProtectedAutoWrite lock is needed because the entity is opened ForWrite; the Using
        ' block releases the lock even when the code inside throws.
        Using doclock As DocumentLock = acdoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Try
                trans = acdoc.Database.TransactionManager.StartTransaction
                ' With no captured selection the indexer throws, and an entity that is not a block
                ' reference fails the implicit narrowing into the BlockReference variable. In both
                ' cases Symbol is still Nothing, so the filtered Catch below aborts the
                ' transaction and the command ends without a message.
                Symbol = TryCast(trans.GetObject(VariablesNFunctions.ImpliedSelectedObjIDs(0), OpenMode.ForWrite), Entity)
                If Not (Symbol Is Nothing) Then
                    Dim JumpingReferance As New HyDrawCAD_JumpingReferance.ClsJumpingReferance
                    ' The jumping-reference test runs for each opened block, design notes
                    ' included, but its result is consulted only in the second branch.
                    Dim JumpingRefPort As Boolean = JumpingReferance.CheckValidJumpingReference(Symbol.ObjectId)

                    If Symbol.Name.Contains("HyDrawDesignNotes") Then
                        Dim DesignNote As New ValnoNex.DesignNote
                        DesignNote.OpenAndEditDesignNote(Symbol)
                        DesignNote = Nothing
                    ElseIf JumpingRefPort = True Then
                        JumpingReferance.ClsEditJumpingReferance(Symbol.ObjectId)
                    Else
                        ' Re-selecting the id as the pickfirst set makes the queued _EATTEDIT act
                        ' on this block. SendStringToExecute runs after this command ends, so the
                        ' transaction below still commits first; the trailing space ends the
                        ' command name like Enter, and the underscore requests the English command
                        ' name.
                        Dim AttEdit(0) As ObjectId
                        AttEdit(0) = VariablesNFunctions.ImpliedSelectedObjIDs(0)
                        Application.DocumentManager.MdiActiveDocument.Editor.SetImpliedSelection(AttEdit)
                        Application.DocumentManager.MdiActiveDocument.SendStringToExecute("_EATTEDIT ", True, False, False)
                    End If
                    ' Clearing happens only when a block was opened, so after an aborted or
                    ' skipped attempt the ids stay in VariablesNFunctions.ImpliedSelectedObjIDs
                    ' for the next command.
                    Symbol.Dispose()
                    VariablesNFunctions.ImpliedSelectedObjIDs = Nothing
                End If
                trans.Commit()
            Catch When Symbol Is Nothing
                trans.Abort()

            Finally
                trans.Dispose()
                trans = Nothing
            End Try
        End Using
    End Sub

    <CommandMethod("HyDrawInsertJumpingReference", CommandFlags.UsePickSet)> Public Sub InsertJumpingReferance()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim JumpingReferance As New HyDrawCAD_JumpingReferance.ClsJumpingReferance
        JumpingReferance.ClsInsertJumpingReferance()
        JumpingReferance = Nothing
    End Sub

    ''' <summary>
    ''' Edits the jumping reference held in the shared pickfirst selection. When nothing was
    ''' captured, ClsEditJumpingReferance receives a null id instead.
    ''' </summary>
    <CommandMethod("HyDrawEditJumpingReference", CommandFlags.UsePickSet)> Public Sub EditJumpingReferance()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim JumpingReferance As New HyDrawCAD_JumpingReferance.ClsJumpingReferance
        Dim Name As ObjectId
        'If edit command is typed in command line then symbol name will be blank
        Name = New ObjectId(0)
        If Not (VariablesNFunctions.ImpliedSelectedObjIDs Is Nothing) Then
            Dim ValidJumpingReference As Boolean
            ' Exactly one id is required. A single id that is not a valid jumping reference is
            ' dropped with no message. A non-null array holding zero ids, or two or more, shows
            ' SelectionCouldnotBeMoreThanOne; for example, three preselected symbols give that
            ' message and no edit.
            If VariablesNFunctions.ImpliedSelectedObjIDs.Count = 1 Then
                ValidJumpingReference = JumpingReferance.CheckValidJumpingReference(VariablesNFunctions.ImpliedSelectedObjIDs(0))
                If ValidJumpingReference = True Then
                    JumpingReferance.ClsEditJumpingReferance(VariablesNFunctions.ImpliedSelectedObjIDs(0))
                End If
            Else
                Dim MsgCaption As String
                Dim MyResManager As New RenneRo.ResManager()
                MsgCaption = MyResManager.GetString("HyDrawJumpingReference")
                MsgBox(MyResManager.GetString("SelectionCouldnotBeMoreThanOne"), MsgBoxStyle.OkOnly, MsgCaption)
                MyResManager = Nothing
            End If
        Else
            JumpingReferance.ClsEditJumpingReferance(Name)
        End If
        JumpingReferance = Nothing
        ' The captured selection is cleared on each normal return, so the next command starts
        ' without it.
        VariablesNFunctions.ImpliedSelectedObjIDs = Nothing
    End Sub
#End Region

#Region "Register Custom Menu"
    ''' <summary>
    ''' Adds an Update PartList item to the table object's right-click menu in the main
    ''' customization file. It reuses or creates the UpdatePartList macro group, finds the pop menu
    ''' aliased OBJECT_ACAD_TABLE or creates one, and inserts the item only when no item of that
    ''' name exists. It is Shared and takes no document, so it can run before any command has set
    ''' acdoc.
    ''' </summary>
    Public Shared Sub RegisterContextMenu()

        ' MENUNAME holds the loaded main customization file without its extension, so appending
        ' .cuix gives the file that CustomizationSection opens and later saves.
        Dim sTableMenuMacroText As String = Application.GetSystemVariable("MENUNAME") + ".cuix"
        Dim oCuix2 As New Autodesk.AutoCAD.Customization.CustomizationSection(sTableMenuMacroText)
        Dim oMenuGroup As Autodesk.AutoCAD.Customization.MenuGroup = oCuix2.MenuGroup
        Dim sMacroGroupName As String = "UpdatePartList"
        Dim tableMenuMacroGroup As Autodesk.AutoCAD.Customization.MacroGroup

        If oCuix2.MenuGroup.MacroGroups.Contains(sMacroGroupName) = True Then
            tableMenuMacroGroup = oCuix2.MenuGroup.FindMacroGroup(sMacroGroupName)
        Else
            tableMenuMacroGroup = New Autodesk.AutoCAD.Customization.MacroGroup(sMacroGroupName, oMenuGroup)
        End If

        Dim oMenuItem1Macro As Autodesk.AutoCAD.Customization.MenuMacro
        ' The macro runs UpdatePartList, and its trailing space acts as Enter. A macro is created
        ' and added to the group on every call, before the check for an existing menu item, but
        ' the file is saved only when that item is added.
        oMenuItem1Macro = tableMenuMacroGroup.CreateMenuMacro("Update PartList", "UpdatePartList ", "", "Update the part list table", CType(2, Autodesk.AutoCAD.Customization.MacroType), "CreatePartList", "CreatePartList")
        tableMenuMacroGroup.AddMacro(oMenuItem1Macro)

        Dim AddToTableMenu As Autodesk.AutoCAD.Customization.PopMenu = Nothing
        ' OBJECT_ACAD_TABLE is the alias AutoCAD looks for to use a pop menu as the context menu
        ' of table objects, so the first pop menu carrying it is reused.
        For Each oPopMenu As Autodesk.AutoCAD.Customization.PopMenu In oMenuGroup.PopMenus
            If oPopMenu.Aliases.Contains("OBJECT_ACAD_TABLE") Then
                AddToTableMenu = oPopMenu
                Exit For
            End If
        Next
        If AddToTableMenu Is Nothing Then
            Dim oAliases As New Specialized.StringCollection
            oAliases.Add("POP599")
            oAliases.Add("OBJECT_ACAD_TABLE")
            ' When no table context menu exists, one is built with the POP599 and
            ' OBJECT_ACAD_TABLE aliases so that AutoCAD attaches it to tables.
            AddToTableMenu = New Autodesk.AutoCAD.Customization.PopMenu("Table Object Menu", oAliases, "", oMenuGroup)
        End If

        Dim blnFound As Boolean = False

        ' The item list is scanned to the end by display name, and a match anywhere prevents a
        ' second Update PartList item.
        For Each oPopMenuItem1 As Autodesk.AutoCAD.Customization.PopMenuItem In AddToTableMenu.PopMenuItems
            If oPopMenuItem1.Name = "Update PartList" Then
                blnFound = True
            End If
        Next

        If blnFound = False Then
            ' Passing the current item count as the index places the new item at the end of the
            ' menu.
            Dim oPopMenuItem1 As New Autodesk.AutoCAD.Customization.PopMenuItem(oMenuItem1Macro, "Update PartList", AddToTableMenu, AddToTableMenu.PopMenuItems.Count)
            AddToTableMenu.PopMenuItems.Add(oPopMenuItem1)
            ' Save and ReloadAllMenus run together, so the new item appears in the running session
            ' without a restart.
            oCuix2.Save(True)
            Application.ReloadAllMenus()
        End If
    End Sub

#End Region

#Region "Register Menu for editing symbol"
    ''' <summary>
    ''' Replaces the block double-click behaviour in the main customization file. Earlier actions
    ''' and macro groups with the listed names are removed, then an action for BLOCKREF objects is
    ''' added that runs HyDrawEditDialog. The file is saved only when the section reports a change,
    ''' and menus are not reloaded here.
    ''' </summary>
    Public Shared Sub RegisterDoubleClickActionMethodForJumpingReference()
        Dim sMenuMacroText As String = Application.GetSystemVariable("MENUNAME") + ".cuix"
        Dim oCuix1 As New Autodesk.AutoCAD.Customization.CustomizationSection(sMenuMacroText)
        Dim index As Integer = 0

        Dim doubleClickAction As Autodesk.AutoCAD.Customization.DoubleClickAction = Nothing

        'Remove doubleclick action if any HyDrawCAD customization found
        Try
            ' The loop counts down so that removing an entry does not shift the indexes still to
            ' be visited; with four actions, removing index 2 leaves indexes 1 and 0 where they
            ' were. Exceptions from the collection are swallowed, and the method carries on with
            ' the macro groups.
            For index = oCuix1.MenuGroup.DoubleClickActions.Count - 1 To 0 Step -1
                If oCuix1.MenuGroup.DoubleClickActions(index).Name.Equals("EditFormClick") Or oCuix1.MenuGroup.DoubleClickActions(index).Name.Equals("DesignNoteClick1") Then
                    oCuix1.MenuGroup.DoubleClickActions.Remove(index)
                End If
            Next
        Catch

        End Try

        index = 0
        Dim menuGroup As Autodesk.AutoCAD.Customization.MacroGroup = Nothing
        Try
            For index = oCuix1.MenuGroup.MacroGroups.Count - 1 To 0 Step -1
                If oCuix1.MenuGroup.MacroGroups(index).Name.Equals("EditFormGroup") _
                    Or oCuix1.MenuGroup.MacroGroups(index).Name.Equals("EditFormGroup1") _
                    Or oCuix1.MenuGroup.MacroGroups(index).Name.Equals("EditFormGroup1") _
                Then
                    oCuix1.MenuGroup.MacroGroups.Remove(index)
                End If
            Next
        Catch
        End Try

        ' menuGroup is never assigned after its Nothing initializer, so this block runs on each
        ' call.
        If menuGroup Is Nothing Then
            ' DxfName BLOCKREF ties the new action to block references, so double-clicking a block
            ' reference triggers the macro linked below.
            doubleClickAction = New Autodesk.AutoCAD.Customization.DoubleClickAction(oCuix1.MenuGroup, "EditFormClick1", -1)
            doubleClickAction.Description = "Edit Form Customization"
            doubleClickAction.ElementID = "EID_HyDrawEditDialog1"
            doubleClickAction.DxfName = "BLOCKREF"

            Dim doubleClickCommand As New Autodesk.AutoCAD.Customization.DoubleClickCmd(doubleClickAction)

            Dim oEditFormMacroGroup As New Autodesk.AutoCAD.Customization.MacroGroup("EditFormGroup1", oCuix1.MenuGroup)
            ' ^C^C cancels a running command twice before _HyDrawEditDialog starts, and the
            ' trailing space submits it. That command then reads the block from the shared
            ' captured selection.
            Dim myEditFormMacro As Autodesk.AutoCAD.Customization.MenuMacro = oEditFormMacroGroup.CreateMenuMacro("Edit Form", "^C^C_HyDrawEditDialog ", "ID_HyDrawEditDialog")

            ' The double-click command points at the macro through the macro's element id, and the
            ' action holds the command; both links are needed for a double-click to reach the
            ' macro.
            doubleClickCommand.MacroID = myEditFormMacro.ElementID
            doubleClickAction.DoubleClickCmd = doubleClickCommand

            If oCuix1.IsModified Then
                oCuix1.Save()
            End If
        End If
    End Sub
#End Region


#Region "Find Jumping Refference"
    <CommandMethod("HyDrawFindMatchingReference", CommandFlags.UsePickSet)> Public Sub FindJumpingReferance()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim Name As ObjectId
        'If JumpRef command is typed in command line then symbol name will be blank
        Name = New ObjectId(0)
        If Not (VariablesNFunctions.ImpliedSelectedObjIDs Is Nothing) Then
            If VariablesNFunctions.ImpliedSelectedObjIDs.Count = 1 Then
                Dim JumpingReferance As New HyDrawCAD_JumpingReferance.ClsJumpingReferance
                JumpingReferance.ClsFindJumpingReferance(VariablesNFunctions.ImpliedSelectedObjIDs(0))
                JumpingReferance = Nothing
            Else
                Dim MsgCaption As String
                Dim MyResManager As New RenneRo.ResManager()
                MsgCaption = MyResManager.GetString("HyDrawJumpingReference")
                MsgBox(MyResManager.GetString("SelectionCouldnotBeMoreThanOne"), MsgBoxStyle.OkOnly, MsgCaption)
                MyResManager = Nothing
            End If
        Else
            Dim JumpingReferance As New HyDrawCAD_JumpingReferance.ClsJumpingReferance
            JumpingReferance.ClsFindJumpingReferance(Name)
            JumpingReferance = Nothing
        End If
        VariablesNFunctions.ImpliedSelectedObjIDs = Nothing
    End Sub
#End Region


#Region "HyDraw Schematics Check"
    <CommandMethod("HyDrawSchematicCheck")> Public Sub SchematicCheck()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim oSchematicCheck As New WelveRex.ClsSchematicsCheck
        oSchematicCheck.ClsHyDrawSchematicsCheck()
        oSchematicCheck = Nothing
    End Sub
#End Region


#Region "HyDraw Update Drawing"
    ''' <summary>
    ''' UpdateDrawingPorts changes the drawing, then GetSymbolCollection reports the touched
    ''' symbols. Only a non-empty collection is passed to UpdateActiveHyDrawSystem, so a run that
    ''' changed nothing skips that step.
    ''' </summary>
    <CommandMethod("HyDrawUpdateDrawing")> Public Sub UpdateDrawing()
        Dim ClsUPDrawing As New HyDrawCAD_UpdateDrawing.ClsUpdateDrawing
        ClsUPDrawing.UpdateDrawingPorts()
        Dim UpdatedSymbol As ObjectIdCollection = ClsUPDrawing.GetSymbolCollection()
        ClsUPDrawing = Nothing
        If Not UpdatedSymbol Is Nothing Then
            If UpdatedSymbol.Count > 0 Then
                HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(UpdatedSymbol, False)
            End If
        End If

    End Sub
#End Region

#Region "PuregPricedata"
    ''' <summary>
    ''' After an OK/Cancel confirmation, clears the QuickManifoldsProperties Xrecord under the named
    ''' objects dictionary's extension dictionary, then the QMProperties XData on the symbol blocks.
    ''' Both steps share one outer transaction, so on an AutoCAD exception both are rolled back and
    ''' the error text is shown.
    ''' </summary>
    <CommandMethod("eFASTPurgeData")> Public Sub eFASTPurgePriceData()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim MyResManager As New RenneRo.ResManager()
        Try

            ' sAppName is the Xrecord key in the extension dictionary; strApplicationName is the
            ' registered application of the symbol XData. QMPurgeData uses the same two names.
            Dim sAppName As String = "QuickManifoldsProperties"
            Dim strApplicationName As String = "QMProperties"

            ' MsgBoxResult.Ok comes back only for the OK button, so Cancel or closing the box
            ' skips the purge without a message.
            If MsgBox(MyResManager.GetString("EfastmanifoldsDataWillBePermanentlyDeleted") & Environment.NewLine _
                                                    & MyResManager.GetString("ClickOKToContinue") & Environment.NewLine, Microsoft.VisualBasic.MsgBoxStyle.OkCancel + Microsoft.VisualBasic.MsgBoxStyle.Critical, MyResManager.GetString("PurgeEfastmanifoldsData")) = Microsoft.VisualBasic.MsgBoxResult.Ok Then
                Using oTransaction As Transaction = acdoc.Database.TransactionManager.StartTransaction
                    Try
                        'first we will delete all the data from the dictionary.
                        Dim UsedDictionary As DBObject
                        ' ObjectId.GetObject opens through the top transaction, so it has to run
                        ' inside the Using block.
                        UsedDictionary = acdoc.Database.NamedObjectsDictionaryId.GetObject(OpenMode.ForWrite)
                        ' ExtensionDictionary gives the null id when the dictionary has none, and
                        ' the IsNull test below checks for that before opening it.
                        Dim XrecId As ObjectId = UsedDictionary.ExtensionDictionary
                        ' The named objects dictionary may have no extension dictionary, or one
                        ' without the key. In that case only the symbol XData is cleared.
                        If XrecId.IsNull = False AndAlso CType(XrecId.GetObject(OpenMode.ForRead), DBDictionary).Contains(sAppName) Then
                            Dim oDictionary As DBDictionary
                            oDictionary = UsedDictionary.ExtensionDictionary.GetObject(OpenMode.ForWrite)
                            Dim objid As ObjectId
                            objid = oDictionary.GetAt(sAppName)
                            Dim xrec As Xrecord = objid.GetObject(OpenMode.ForWrite)
                            Dim buff As ResultBuffer = xrec.Data
                            If buff IsNot Nothing Then
                                ' Replacing the Xrecord's data with an empty ResultBuffer keeps
                                ' the record and its key but drops the stored values.
                                xrec.Data = New ResultBuffer()
                            End If
                        End If
                        'Now delete all the data from the existing symbols in the catalog.
                        Dim oIdCollection As ObjectIdCollection
                        oIdCollection = HyDrawCAD_CommonFunction.CCommand.SelectAllSymbols(acdoc, True, True, True, True)
                        ' Exit Sub here leaves the Using block without Commit, so disposing the
                        ' transaction rolls back the Xrecord change above and no success message
                        ' is shown.
                        If oIdCollection Is Nothing Then
                            Exit Sub
                        End If
                        If oIdCollection.Count > 0 Then
                            For Each oId As ObjectId In oIdCollection
                                Dim oEnt_X As Entity
                                Dim oEntId As ObjectId
                                oEntId = oId
                                oEnt_X = oTransaction.GetObject(oEntId, OpenMode.ForRead)
                                ' The entity is opened for read and upgraded only when it actually
                                ' carries QMProperties XData, so symbols without it are not
                                ' modified.
                                If TypeOf oEnt_X Is BlockReference Then
                                    Dim rbEnts As ResultBuffer
                                    rbEnts = oEnt_X.GetXDataForApplication(strApplicationName)
                                    If rbEnts IsNot Nothing Then
                                        oEnt_X.UpgradeOpen()
                                        rbEnts = New ResultBuffer()
                                        ' A buffer holding just the application name, written as
                                        ' XData, removes that application's entries from the
                                        ' entity and leaves other applications' entries alone.
                                        ' AddXData writes it in its own nested transaction, which
                                        ' becomes permanent only when the outer transaction
                                        ' commits.
                                        rbEnts.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, strApplicationName))
                                        AddXData(oEntId, rbEnts)
                                        rbEnts = Nothing
                                    End If
                                End If
                            Next
                        End If

                        oTransaction.Commit()
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        oTransaction.Abort()
                        MsgBox(ex.Message, MsgBoxStyle.Critical, HyDrawMsgCaption)
                        Exit Sub
                    End Try
                End Using
                ' Reached only after a commit, because the error path and the empty-collection
                ' path both leave the method first.
                MsgBox(MyResManager.GetString("EfastmanifoldsDataDeletedSuccessfully"), MsgBoxStyle.Information, HyDrawMsgCaption)

            End If
        Catch
        Finally
            MyResManager = Nothing
        End Try
    End Sub
#End Region

#Region "Convert to Hydrawcad"
    <CommandMethod("ConvertToHydraw", CommandFlags.UsePickSet)> Public Sub ConvertToHydraw()
        ' The converter runs only while a document is open; with none, the command returns without
        ' a message.
        If Not Application.DocumentManager.MdiActiveDocument Is Nothing Then
            Dim oConvertToHydraw As New HyDrawCAD_ConvertToHydraw.ClsConvertToHydraw
            If oConvertToHydraw Is Nothing Then Exit Sub
            oConvertToHydraw.ConvertToHydraw()
            oConvertToHydraw = Nothing
        End If
    End Sub
#End Region


#Region "User Manual "
    ''' <summary>
    ''' GetUserManualFromConfigurationFile's Boolean result is ignored. When the config file is
    ''' missing it returns False with psHelpLink still empty, Process.Start then throws for the
    ''' empty file name, and the Catch shows FollowingErrorInUserManual with the exception text.
    ''' </summary>
    <CommandMethod("UserManual")> Public Sub HyDrawUserManual()
        Dim MyResManager As New RenneRo.ResManager()
        Try
            Dim psHelpLink As String = String.Empty
            Call GetUserManualFromConfigurationFile(psHelpLink)
            Process.Start(psHelpLink)
        Catch e As System.Exception
            MsgBox(MyResManager.GetString("FollowingErrorInUserManual") & Environment.NewLine & e.Message, MsgBoxStyle.OkOnly, HyDrawMsgCaption)
        Finally
            MyResManager = Nothing
        End Try
    End Sub
#End Region

#Region "License Information"
    <CommandMethod("LicenseInfo")> Public Sub ShowLicenseInformation()
        ' The form comes from FLicenseDetails.GetInstance rather than New, and setting the local
        ' to Nothing afterwards does not close it.
        Dim LicenseDetails As FLicenseDetails = FLicenseDetails.GetInstance
        LicenseDetails.Show()
        LicenseDetails = Nothing

    End Sub
#End Region

#Region "Contact Us"
    <CommandMethod("FPTContact")> Public Sub FPTContactInfo()
        Dim MyResManager As New RenneRo.ResManager()
        Try
            ' Process.Start hands the address to the system's default handler. Only AutoCAD
            ' runtime exceptions are caught, so a failure of Process.Start itself, which raises
            ' other exception types, propagates out of the command.
            Process.Start("http://www.hydraulic-data.example/Contact-Us.htm")

        Catch e As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(MyResManager.GetString("FollowingErrorInWebPage") & Environment.NewLine & e.Message, MsgBoxStyle.OkOnly, HyDrawMsgCaption)
        Finally
            MyResManager = Nothing
        End Try
    End Sub
#End Region

#Region "Data Source Settings"
    ''' <summary>
    ''' Reads the license serial number and passes it, with bAllowSymbolUpdation fixed at False, to
    ''' the manufacturer settings dialog. After OK the library explorer is refreshed, but only if
    ''' its palette set has been created. The local oLicense hides the class field of the same name.
    ''' </summary>
    <CommandMethod("FPTDataSetting")> Public Sub FPTDataAcessSettings()
        Dim bAllowSymbolUpdation As Boolean = False
        Dim oLicense As New RenneRen.CLicenseCheck
        Dim sSerialNumber As String = oLicense.LicenseSerialNumber(False)
        oLicense = Nothing
        Try
            Dim oManifoldNames As New HyDrawCAD_DataInterface.ManufacturerNames(sSerialNumber, bAllowSymbolUpdation)
            Dim oDialogResult As Windows.Forms.DialogResult = oManifoldNames.ShowSettingsOption()
            If oDialogResult = Windows.Forms.DialogResult.OK Then
                If HyDrawCAD_LibraryExplorer.VESTCommands.LibraryExplorerPaletteSet IsNot Nothing Then
                    HyDrawCAD_LibraryExplorer.VESTCommands.UpdateLibraryExplorer(False)
                End If
            End If
            oManifoldNames = Nothing
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
#End Region

#Region "Component Data"
    <CommandMethod("FPTCompData")> Public Sub FPTViewCompoentData()
        Dim MyResManager As New RenneRo.ResManager()
        Try
            ' As in FPTContact, only AutoCAD runtime exceptions from Process.Start are turned into
            ' the FollowingErrorInWebPage message.
            Process.Start("http://www.hydraulic-data.example/ComponentData.htm")

        Catch e As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(MyResManager.GetString("FollowingErrorInWebPage") & Environment.NewLine & e.Message, MsgBoxStyle.OkOnly, HyDrawMsgCaption)
        Finally
            MyResManager = Nothing
        End Try
    End Sub
#End Region

#Region "Subscription"
    ''' <summary>
    ''' Validates the license serial number with the online data service and branches on the
    ''' results. A valid user gets no message. A successful authentication without validity shows
    ''' the subscription dates dialog. Otherwise a not-subscribed or expired message is shown,
    ''' chosen by bSubscribed.
    ''' </summary>
    <CommandMethod("FTPSubsInfo")> Public Sub FPTSubscriptionInfo()
        Dim MyResManager As New RenneRo.ResManager()
        Try
            ' Make an instance of LicenseCheck
            Dim bSubscribed As Boolean = False
            Dim oLicense As New RenneRen.CLicenseCheck
            Dim sSerialNumber As String = oLicense.LicenseSerialNumber(False)
            oLicense = Nothing

            Dim oDataService As New HyDrawCAD_DataInterface.HyDrawComponentDataService()
            Dim bValidUser As Boolean = False
            Dim dtSubsStartDate As DateTime
            Dim dtSubsEndDate As DateTime

            ' bAuthanticationSuccessful is the call's return value, while bValidUser, the two
            ' dates and bSubscribed are read afterwards as values filled by the same call.
            Dim bAuthanticationSuccessful As Boolean = oDataService.ValidateVESTOnlineDataUser(sSerialNumber, bValidUser, dtSubsStartDate, dtSubsEndDate, bSubscribed)
            oDataService = Nothing
            If bValidUser Then
            ElseIf bAuthanticationSuccessful Then

                Dim oUtility As New HyDrawCAD2021_Utility.CUtility

                Dim oSubscriptionDetails As New HyDrawCAD_DataInterface.SubscriptionDetails(dtSubsStartDate, dtSubsEndDate, sSerialNumber, oUtility.ProductVersion)
                ' ShowModalDialog displays the dialog through AutoCAD, so the application window
                ' stays disabled until the dialog closes.
                Application.ShowModalDialog(oSubscriptionDetails)
                oSubscriptionDetails = Nothing

                oUtility = Nothing
            Else
                ' bSubscribed False gives NotSubscribed and True gives SubscriptionExpired, so one
                ' of the two messages appears in this branch.
                If Not bSubscribed Then
                    MsgBox(MyResManager.GetString("NotSubscribed"), MsgBoxStyle.OkOnly, FPtMsgCaption)
                ElseIf bSubscribed Then
                    MsgBox(MyResManager.GetString("SubscriptionExpired"), MsgBoxStyle.OkOnly, FPtMsgCaption)
                End If
            End If
        Catch e As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(MyResManager.GetString("FollowingErrorInAuthantication") & Environment.NewLine & e.Message, MsgBoxStyle.OkOnly, FPtMsgCaption)
        Finally
            MyResManager = Nothing
        End Try
    End Sub
#End Region

#Region "Terms and conditions"
    <CommandMethod("FPTTerms")> Public Sub FPTTermsNConditions()
        Dim MyResManager As New RenneRo.ResManager()
        Try
            Process.Start("http://www.hydraulic-data.example/Terms-and-Conditions-Disclaimer.htm")

        Catch e As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(MyResManager.GetString("FollowingErrorInWebPage") & Environment.NewLine & e.Message, MsgBoxStyle.OkOnly, HyDrawMsgCaption)
        Finally
            MyResManager = Nothing
        End Try
    End Sub
#End Region

#Region "Create Stack"
    <CommandMethod("CreateStack", CommandFlags.UsePickSet)> Public Sub CreateStack()
        ' Stacking is delegated without a selection argument; UsePickSet keeps a preselection
        ' available while StackSymbols runs.
        Dim oAutoStack As New HyDrawCAD_AutoStack.AutoStack
        oAutoStack.StackSymbols()
        oAutoStack = Nothing
    End Sub
#End Region

#Region "Draw Manifold"
    ''' <summary>
    ''' Draws an envelope through DrawSmartEnvelope with ORTHOMODE forced off, then restores the
    ''' user's setting. The Envelope command below performs the same steps.
    ''' </summary>
    <CommandMethod("Manifold")> Public Sub DrawGenericEnvelope()
        ' copied code from InsertGenericEnvelope Command as box can be placed anywhere and connection ports can be checked
        ' w.r.t. each other but if box is placed on top of a symbol then connection ports can be checked and properties
        ' cannot be refreshed as they are linked to box which encloses the symbol

        Dim MyHyDrawCADCommonFunctions As New HyDrawCAD_CommonFunction.CCommand
        ' read system variable
        Dim iORTHOMODE As Integer = CInt(Application.GetSystemVariable("ORTHOMODE"))
        ' if current mode is ON then unset it
        If iORTHOMODE = 1 Then
            ' Orthogonal mode is switched off only when it reads 1, while the saved value is
            ' written back below in both cases. There is no Finally, so the restore runs only when
            ' DrawSmartEnvelope returns normally.
            Application.SetSystemVariable("ORTHOMODE", 0)
        End If
        ' call command
        MyHyDrawCADCommonFunctions.DrawSmartEnvelope()
        MyHyDrawCADCommonFunctions = Nothing
        ' restore to original mode
        Application.SetSystemVariable("ORTHOMODE", iORTHOMODE)
    End Sub
#End Region

#Region "Draw Envelope"
    ''' <summary>
    ''' Same sequence as Manifold: ORTHOMODE is saved, cleared when it is 1, DrawSmartEnvelope runs,
    ''' and the saved value is written back.
    ''' </summary>
    <CommandMethod("Envelope")> Public Sub DrawEnvelope()

        Dim MyHyDrawCADCommonFunctions As New HyDrawCAD_CommonFunction.CCommand
        ' read system variable
        Dim iORTHOMODE As Integer = CInt(Application.GetSystemVariable("ORTHOMODE"))
        ' if current mode is ON then unset it
        If iORTHOMODE = 1 Then
            Application.SetSystemVariable("ORTHOMODE", 0)
        End If
        ' call command
        MyHyDrawCADCommonFunctions.DrawSmartEnvelope()
        MyHyDrawCADCommonFunctions = Nothing
        ' restore to original mode
        Application.SetSystemVariable("ORTHOMODE", iORTHOMODE)
    End Sub
#End Region

#Region "Export to MDTools"
    <CommandMethod("ExportToMDTools")> Public Sub ExportToMDTools()
        Dim oExportToMDTools As New HyDrawCAD_ExportToMDTools.ClsExportToMDTools
        oExportToMDTools.LoadExportTOMDTools()
        oExportToMDTools = Nothing
    End Sub
#End Region

#Region "Settings"
    ''' <summary>
    ''' Opens the settings dialog with 0 as the first argument and no page name. OK rebuilds the
    ''' ribbon through RefreshRibbonMenu; Cancel leaves the ribbon as it is.
    ''' </summary>
    <CommandMethod("HyDrawOptions")> Public Sub ShowOptions()
        Dim sOptions As New HyDrawCAD_Settings.CSettings
        Dim DialogResult As System.Windows.Forms.DialogResult
        ' show Options
        DialogResult = sOptions.showOptions(0, "")
        If DialogResult = DialogResult.OK Then
            Dim ribbonMenu As New clsRibbonMenu
            ribbonMenu.RefreshRibbonMenu()
            ribbonMenu = Nothing
        End If

        sOptions = Nothing
    End Sub

    ''' <summary>
    ''' The Config commands differ only in the arguments given to showOptions, here the Connections
    ''' page. Each one rebuilds the ribbon after OK.
    ''' </summary>
    <CommandMethod("ConfigCon")> Public Sub ConfigureConnectionLine()
        Dim sOptions As New HyDrawCAD_Settings.CSettings
        Dim DialogResult As System.Windows.Forms.DialogResult
        ' show Options
        DialogResult = sOptions.showOptions(1, "Connections")
        If DialogResult = DialogResult.OK Then
            Dim ribbonMenu As New clsRibbonMenu
            ribbonMenu.RefreshRibbonMenu()
            ribbonMenu = Nothing
        End If

        sOptions = Nothing
    End Sub

    ''' <summary>
    ''' Not a command. It refreshes each of the three manage palettes that exists and skips those
    ''' whose mypalete is still Nothing, so calling it before any palette was opened does nothing.
    ''' </summary>
    Sub UpdateManageLibrary()

        If HyDrawCAD_ManageSymbols.VESTCommands.mypalete IsNot Nothing Then
            HyDrawCAD_ManageSymbols.VESTCommands.UpdateManageComponent()
        End If
        If HyDrawCAD_ManagePorts.VESTCommands.mypalete IsNot Nothing Then
            HyDrawCAD_ManagePorts.VESTCommands.UpdateManagePorts()
        End If
        If HyDrawCAD_ManageSubSystems.VESTCommands.mypalete IsNot Nothing Then
            HyDrawCAD_ManageSubSystems.VESTCommands.UpdateManageSubSystem()
        End If

    End Sub

    <CommandMethod("ConfigTitle")> Public Sub ConfigureTitle()
        Dim sOptions As New HyDrawCAD_Settings.CSettings
        Dim DialogResult As System.Windows.Forms.DialogResult
        ' show Options
        DialogResult = sOptions.showOptions(1, "DrawingTemplate")
        If DialogResult = DialogResult.OK Then
            Dim ribbonMenu As New clsRibbonMenu
            ribbonMenu.RefreshRibbonMenu()
            ribbonMenu = Nothing
        End If

        sOptions = Nothing
    End Sub

    <CommandMethod("ConfigERP")> Public Sub ConfigureERP()
        Dim sOptions As New HyDrawCAD_Settings.CSettings
        Dim DialogResult As System.Windows.Forms.DialogResult
        ' show Options
        DialogResult = sOptions.showOptions(1, "UpdateFromExcel")
        If DialogResult = DialogResult.OK Then
            Dim ribbonMenu As New clsRibbonMenu
            ribbonMenu.RefreshRibbonMenu()
            ribbonMenu = Nothing
        End If

        sOptions = Nothing
    End Sub

    <CommandMethod("ConfigShowHide")> Public Sub ConfigureShowHide()
        Dim sOptions As New HyDrawCAD_Settings.CSettings
        Dim DialogResult As System.Windows.Forms.DialogResult
        ' show Options
        DialogResult = sOptions.showOptions(1, "PropertyDisplay")
        If DialogResult = DialogResult.OK Then
            Dim ribbonMenu As New clsRibbonMenu
            ribbonMenu.RefreshRibbonMenu()
            ribbonMenu = Nothing
        End If

        sOptions = Nothing
    End Sub

    ''' <summary>
    ''' Unlike the other Config commands, this passes 0 as the first argument, as HyDrawOptions
    ''' does, together with the ItemId page.
    ''' </summary>
    <CommandMethod("ConfigID")> Public Sub ConfigureID()
        Dim sOptions As New HyDrawCAD_Settings.CSettings
        Dim DialogResult As System.Windows.Forms.DialogResult
        ' show Options
        DialogResult = sOptions.showOptions(0, "ItemId")
        If DialogResult = DialogResult.OK Then
            Dim ribbonMenu As New clsRibbonMenu
            ribbonMenu.RefreshRibbonMenu()
            ribbonMenu = Nothing
        End If

        sOptions = Nothing
    End Sub

    <CommandMethod("ConfigLists")> Public Sub ConfigureLists()
        Dim sOptions As New HyDrawCAD_Settings.CSettings
        Dim DialogResult As System.Windows.Forms.DialogResult
        ' show Options
        DialogResult = sOptions.showOptions(1, "ListsANDCharts")
        If DialogResult = DialogResult.OK Then
            Dim ribbonMenu As New clsRibbonMenu
            ribbonMenu.RefreshRibbonMenu()
            ribbonMenu = Nothing
        End If

        sOptions = Nothing
    End Sub
#End Region

#Region "Insert Title Block"
    <CommandMethod("InsertTitleBlock")> Public Sub InsertTitleBlock()
        Dim oTitleBlock As New HyDrawCAD_TitleBlock.ClsHyDrawTitleBlock
        oTitleBlock.ClsInsertTitleBlock()
        oTitleBlock = Nothing
    End Sub
#End Region

#Region "Edit Template"
    <CommandMethod("EditTitleBlock")> Public Sub EditTitleBlock()
        Dim oTitleBlock As New HyDrawCAD_TitleBlock.ClsHyDrawTitleBlock
        oTitleBlock.ClsEditTitleBlock()
        oTitleBlock = Nothing
    End Sub
#End Region

#Region "Hydraw Units"
    <CommandMethod("HyDrawUnit")> Public Sub UnitConveter()
        Dim oUnits As New HyDraw_UnitConverter.HyDrawUnit
        oUnits.HyDrawUnit()
        oUnits = Nothing
    End Sub

#End Region

#Region "Purge Pricedata"
    <CommandMethod("PurgePrice")> Public Sub PurgePriceData()
        ' This price removal goes through RemovePriceInfo and is separate from the eFASTPurgeData
        ' and QMPurgeData logic in this class.
        Dim alterprice As New HyDrawCAD_RemovePrice.RemovePriceInfo
        alterprice.RemovePrice()
        alterprice = Nothing
    End Sub
#End Region

#Region "Collate"
    <CommandMethod("CollateCADFiles", CommandFlags.UsePickSet)> Public Sub CollateCADFiles()
        ' Both collate commands build the same CollateDocuments class and differ only in the
        ' method they call.
        Dim objCollate As New HyDrawCAD_Collate.CollateDocuments
        objCollate.CollateCADFiles()
        objCollate = Nothing
    End Sub

    <CommandMethod("CollateDocs", CommandFlags.UsePickSet)> Public Sub CollateDocuments()
        Dim objCollate As New HyDrawCAD_Collate.CollateDocuments
        objCollate.CollateDocuments()
        objCollate = Nothing
    End Sub
#End Region

#Region "Change TextHeight"
    <CommandMethod("ChangeTextHeight", CommandFlags.UsePickSet)> Public Sub ChangeTextHeight()
        Dim objChangeTextHeight As New HyDrawCAD_ChangeTextHeight.ChangeTextHeight
        objChangeTextHeight.ChangeSymbolTextHeight()
        objChangeTextHeight = Nothing
    End Sub
#End Region

#Region "Rotate Property Text"
    <CommandMethod("RotatePropText", CommandFlags.UsePickSet)> Public Sub RotatePropertyText()
        Dim RotateDisplayText As New HyDrawCAD_RotateDisplayText.clsRotateDisplayText
        RotateDisplayText.RotateDisplayText()
        RotateDisplayText = Nothing
    End Sub

#End Region

#Region "Show Hide Properties"
    <CommandMethod("ShowHideProps", CommandFlags.UsePickSet)> Public Sub ShowHideProperties()
        Dim ShowHideProp As New HyDrawCAD_ShowHideProperties.ShowProproperty
        ShowHideProp.ShowHidePropertyDialog()
        ShowHideProp = Nothing
    End Sub
#End Region

#Region "Add New Display Format"
    <CommandMethod("AddNewDispProps", CommandFlags.UsePickSet)> Public Sub AddNewDisplayFormat()
        Dim NewDisplayFormat As New HyDraw_AddNewDisplayFormat.ClsAddProperty
        NewDisplayFormat.AddNewDisplayFormat()
        NewDisplayFormat = Nothing
    End Sub

#End Region

#Region "ShowSolenoidInformation"
    ''' <summary>
    ''' Selects symbols and honours a preselection. With ids, the first one is highlighted while its
    ''' solenoid information is shown and unhighlighted afterwards; later ids are ignored. An empty
    ''' result shows the information without a symbol, and Nothing ends the command silently.
    ''' </summary>
    <CommandMethod("SolenoidInfo", CommandFlags.UsePickSet)> Public Sub ShowSolenoidInformation()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim hyCommon As New HyDrawCAD_CommonFunction.CCommand(acdoc)
        Dim oIdCollection As ObjectIdCollection
        Dim res As New RenneRo.ResManager()
        oIdCollection = HyDrawCAD_CommonFunction.CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(acdoc, False, True, False, False, False, res.GetString("SelectSymbols"))

        Dim bValves As Boolean = False
        Dim bSolenoids As Boolean = False

        If Not oIdCollection Is Nothing Then
            If oIdCollection.Count > 0 Then
                ' Highlight and UnHighlight rely on acdoc set at the start of this command, and
                ' the highlight stays on while ShowSolenoidInfo runs.
                Highlight(oIdCollection.Item(0))
                Dim SolenoidInfo As New HyDrawCAD_SolenoidInfo.SolenoidInfo
                SolenoidInfo.ShowSolenoidInfo(oIdCollection.Item(0))
                SolenoidInfo = Nothing
                UnHighlight(oIdCollection.Item(0))
            Else
                Dim SolenoidInfo As New HyDrawCAD_SolenoidInfo.SolenoidInfo
                SolenoidInfo.ShowSolenoidInfo()
                SolenoidInfo = Nothing
            End If
        End If
        res = Nothing
    End Sub
#End Region


#Region "ShowSolenoidList"
    <CommandMethod("SolenoidList")> Public Sub ShowSolenoidList()
        Dim showlist As New BrasaNo.ActuationChart
        showlist.SolenoidActuationChart()
        showlist = Nothing
    End Sub
#End Region


#Region "Copy Properties"
    <CommandMethod("CopyProps", CommandFlags.UsePickSet)> Public Sub CopyProperties()
        Dim objCopyProp As New HyDrawCAD_CopyProperties.ClsCopyProperty
        objCopyProp.CopyProperties()
        objCopyProp = Nothing
    End Sub
#End Region


#Region "Refresh Properties"
    <CommandMethod("RefreshProps", CommandFlags.UsePickSet)> Public Sub RefreshProperties()
        Dim refreshprop As New HyDrawCAD_RefreshProperties.clsRefreshProperties
        refreshprop.RefreshProperties()
        refreshprop = Nothing
    End Sub
    ''' <summary>
    ''' RefreshProps, UpdateProps and PurgeProps share clsRefreshProperties and differ only in the
    ''' method they call.
    ''' </summary>
    <CommandMethod("UpdateProps", CommandFlags.UsePickSet)> Public Sub UpdateProperties()
        Dim obj As New HyDrawCAD_RefreshProperties.clsRefreshProperties
        obj.UpdateProperties()
        obj = Nothing
    End Sub
    <CommandMethod("PurgeProps", CommandFlags.UsePickSet)> Public Sub PurgeProperties()
        Dim pr As New HyDrawCAD_RefreshProperties.clsRefreshProperties
        pr.HyDrawPurgeProperties()
        pr = Nothing
    End Sub
#End Region

#Region "Edit Symbol Port Name"
    ''' <summary>
    ''' Edits the port names of one symbol. A single selected symbol is highlighted, the screen is
    ''' redrawn, and the edit runs on it; a jumping reference is refused with InvalidSelection. Zero
    ''' or several ids call EditPortName without an argument, so two selected symbols lead to the
    ''' argument-free version.
    ''' </summary>
    <CommandMethod("EditPortName", CommandFlags.UsePickSet)> Public Sub EditPortName()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim editSP As New HyDrawCAD_EditSymbolPortName.EditSymbolPort
        Dim oIdCollection As ObjectIdCollection
        Dim res As New RenneRo.ResManager()
        oIdCollection = HyDrawCAD_CommonFunction.CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(acdoc, False, True, False, False, False, res.GetString("SelectSymbols"))
        If Not oIdCollection Is Nothing Then
            If oIdCollection.Count = 1 Then
                If editSP.IsValidJumpingReference(oIdCollection(0)) = False Then
                    Highlight(oIdCollection(0))
                    ' UpdateScreen forces a redraw so the highlight is visible before EditPortName
                    ' starts.
                    acdoc.Editor.UpdateScreen()
                    editSP.EditPortName(oIdCollection(0))
                    UnHighlight(oIdCollection(0))
                Else
                    acdoc.Editor.WriteMessage(res.GetString("InvalidSelection") & vbCrLf)
                    editSP = Nothing
                    Exit Sub
                End If
            Else
                editSP.EditPortName()
            End If
        End If

        editSP = Nothing
        res = Nothing
    End Sub
#End Region


#Region "Align Symbol Ports"
    <CommandMethod("AlignSymPorts")> Public Sub AlignSymbolPorts()
        Dim alignsymport As New HyDrawCAD_AlignSymbols.AlignSymbols
        alignsymport.AlignSymbolPorts()
        alignsymport = Nothing
    End Sub

    <CommandMethod("AlignExtPortNames", CommandFlags.UsePickSet)> Public Sub AlignSystemPortNames()
        Dim SystemPort As New HyDrawCAD_AlignSymbols.AlignSymbols
        SystemPort.AlignSystemPortNames()
        SystemPort = Nothing
    End Sub

    <CommandMethod("AlignSymbols", CommandFlags.UsePickSet)> Public Sub AlignSymbols()
        Dim SystemPort As New HyDrawCAD_AlignSymbols.AlignSymbols
        SystemPort.AlignSymbol()
        SystemPort = Nothing
    End Sub

#End Region


#Region "Assign Item ID"
    <CommandMethod("AssignItemID", CommandFlags.UsePickSet)> Public Sub ReAssignItemID()
        ' AssignItemID and UpdateBalloon both build GallaNo.AutoRename and call different methods
        ' on it.
        Dim AssignItemID As New GallaNo.AutoRename
        AssignItemID.ReAssignItemID()
        AssignItemID = Nothing
    End Sub
#End Region

#Region "Assign Hose ID"
    <CommandMethod("AssignHoseID", CommandFlags.UsePickSet)> Public Sub ReAssignHoseID()
        Dim AssignHoseID As New HyDrawCAD_ReAssignHoseID.AutoRename
        AssignHoseID.ReAssignHoseID()
        AssignHoseID = Nothing
    End Sub
#End Region

#Region "Show Hide Design Note "
    <CommandMethod("ShowHideDesignNotes")> Public Sub ShowHideDesignNotes()
        Dim ShowHideDesignNote As New ValnoNex.ClsDesignNote
        ShowHideDesignNote.ShowHideDesignNotes()
        ShowHideDesignNote = Nothing
    End Sub
#End Region

#Region "Update Balloon Number"
    <CommandMethod("UpdateBalloon", CommandFlags.UsePickSet)> Public Sub UpdateBalloon()
        Dim AssignItemID As New GallaNo.AutoRename
        AssignItemID.UpdateItemIDBalloon()
        AssignItemID = Nothing
    End Sub
#End Region

#Region "Insert PartList"
    <CommandMethod("InsertFromPartsList")> Public Sub InsertSymbolPartsList()
        acdoc = Application.DocumentManager.MdiActiveDocument
        ' InsertFromPartsList and PartsList both build TelvoVel.PartsList and differ only in the
        ' method called.
        Dim PartsList As New TelvoVel.PartsList
        PartsList.InsertFromPartList()
        PartsList = Nothing
    End Sub
#End Region

#Region "Part List"
    <CommandMethod("PartsList")> Public Sub CreatePartsList()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim PartsList As New TelvoVel.PartsList
        PartsList.CreatePartList()
        PartsList = Nothing
    End Sub
#End Region

#Region "Hoses List"
    <CommandMethod("HosesList")> Public Sub CreateHosesList()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim HosesList As New HyDrawCAD_HoseList.HoseList
        HosesList.CreateHoseList()
        HosesList = Nothing
    End Sub
#End Region


#Region "DesignNote List"
    <CommandMethod("DesignNoteList")> Public Sub CreateDesignNoteList()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim DesignNoteList As New PeldeZo.DesignNoteList
        DesignNoteList.DesignNoteList()
        DesignNoteList = Nothing
    End Sub
#End Region

#Region "External Ports List"
    <CommandMethod("PortsList")> Public Sub CreatePortsList()
        ' The list commands set acdoc and then leave both the selection and the output to their
        ' list class.
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim PortsList As New HyDrawCAD_PortList.PortList
        PortsList.CreatePortList()
        PortsList = Nothing
    End Sub
#End Region

#Region "Net List"
    <CommandMethod("NetList")> Public Sub CreateNetList()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim NetList As New SelsaRen.CNetList
        NetList.ShowNetList()
        NetList = Nothing
    End Sub
#End Region

#Region "Connector List"
    <CommandMethod("ConnectorList")> Public Sub CreateConnectorList()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim oConnectorList As New HyDrawCAD_ConnectorsList.ConnectorList
        oConnectorList.CreateConnectorList()
        oConnectorList = Nothing
    End Sub
#End Region


#Region "Show Hide Port Name"
    ''' <summary>
    ''' Shows or hides port names on symbols. The visibility of the first symbol's port names picks
    ''' the default keyword, and the answer sets bValves, which ShowHidePortName receives together
    ''' with the whole collection. When the first selection gives no ids, a second one is made with
    ''' SelectSymbolsPortConnectionLines and handled the same way.
    ''' </summary>
    <CommandMethod("ShowHidePortName", CommandFlags.UsePickSet)> Public Sub ShowHidePortName()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim hyCommon As New HyDrawCAD_CommonFunction.CCommand(acdoc)
        Dim res As New RenneRo.ResManager()

        Dim oIdCollection As ObjectIdCollection
        oIdCollection = HyDrawCAD_CommonFunction.CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(acdoc, True, True, False, False, False, res.GetString("SelectSymbols"))

        Dim bValves As Boolean = False
        Dim bPortVisible As Boolean = False
        If Not oIdCollection Is Nothing Then
            If oIdCollection.Count > 0 Then
                Highlight(oIdCollection.Item(0))
                bPortVisible = hyCommon.IsPortNameVisible(oIdCollection.Item(0))
                ' getPortNameShowHideoption returns True only when a keyword was accepted; on
                ' cancel nothing changes, but the symbol is still unhighlighted. Example: port
                ' names are visible, so Hide is the default; pressing Enter accepts Hide, bValves
                ' becomes False, and ShowHidePortName receives False.
                If getPortNameShowHideoption(bPortVisible, bValves) = True Then
                    hyCommon.ShowHidePortName(oIdCollection, bValves)
                End If

                UnHighlight(oIdCollection.Item(0))
                acdoc.Editor.UpdateScreen()
            Else
                ' Runs only when the first call returned an empty collection. A Nothing result
                ' from either call ends the command without changes.
                oIdCollection = HyDrawCAD_CommonFunction.CCommand.SelectSymbolsPortConnectionLines(acdoc, True, False, False, False, res.GetString("SelectSymbols"))

                If Not oIdCollection Is Nothing Then
                    If oIdCollection.Count > 0 Then
                        Highlight(oIdCollection.Item(0))
                        bPortVisible = hyCommon.IsPortNameVisible(oIdCollection.Item(0))
                        If getPortNameShowHideoption(bPortVisible, bValves) = True Then
                            hyCommon.ShowHidePortName(oIdCollection, bValves)
                        End If

                        UnHighlight(oIdCollection.Item(0))
                        acdoc.Editor.UpdateScreen()
                    End If
                End If
            End If
        End If
        res = Nothing
    End Sub
#End Region

#Region "Delete Symbol"
    <CommandMethod("DeleteSymbol", CommandFlags.UsePickSet)> Public Sub DeleteSymbol()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim oIdCollection As ObjectIdCollection
        Dim res As New RenneRo.ResManager()
        ' A non-empty selection is deleted directly. An empty one makes DeleteSymbol run without
        ' ids, and Nothing leaves the drawing unchanged.
        oIdCollection = HyDrawCAD_CommonFunction.CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(acdoc, True, True, True, False, False, res.GetString("SelectSymbols"))
        Dim hyCommon As HyDrawCAD_CommonFunction.CCommand
        hyCommon = New HyDrawCAD_CommonFunction.CCommand(acdoc)

        If Not oIdCollection Is Nothing Then
            If oIdCollection.Count > 0 Then
                hyCommon.DeleteSymbol(oIdCollection)
            Else
                hyCommon.DeleteSymbol()
            End If
        End If
        res = Nothing
        hyCommon = Nothing
    End Sub
#End Region

#Region "Move Symbol"
    <CommandMethod("MoveSymbol", CommandFlags.UsePickSet)> Public Sub MoveSymbol()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim oIdCollection As ObjectIdCollection
        Dim res As New RenneRo.ResManager()
        Dim hyCommon As HyDrawCAD_CommonFunction.CCommand
        hyCommon = New HyDrawCAD_CommonFunction.CCommand(acdoc)
        ' All five selection flags are True here. The whole collection is highlighted before the
        ' move and unhighlighted after it, even when it is empty.
        oIdCollection = HyDrawCAD_CommonFunction.CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(acdoc, True, True, True, True, True, res.GetString("SelectSymboltoMove"))

        If Not oIdCollection Is Nothing Then
            Highlight(oIdCollection)
            hyCommon.MoveSymbol(oIdCollection)
            UnHighlight(oIdCollection)
        End If

        hyCommon = Nothing
        res = Nothing
    End Sub
#End Region

#Region "Flip Vertical"
    <CommandMethod("FlipVertical", CommandFlags.UsePickSet)> Public Sub FlipVertical()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim res As New RenneRo.ResManager()
        Dim hyCommon As HyDrawCAD_CommonFunction.CCommand
        hyCommon = New HyDrawCAD_CommonFunction.CCommand(acdoc)
        Dim oIdCollection As ObjectIdCollection
        oIdCollection = HyDrawCAD_CommonFunction.CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(acdoc, True, True, False, False, False, res.GetString("SelectSymbols"))
        If Not oIdCollection Is Nothing Then
            ' A non-empty selection is mirrored at once. An empty one falls back to SelectSymbols,
            ' and mirroring runs only when that returns True. The Boolean passed to MirrorSymbols,
            ' False here and True in FlipHorizontal, is the only difference between the two
            ' commands.
            If oIdCollection.Count > 0 Then
                hyCommon.MirrorSymbols(oIdCollection, False)
            Else
                If HyDrawCAD_CommonFunction.CCommand.SelectSymbols(acdoc, oIdCollection, True) = True Then
                    hyCommon.MirrorSymbols(oIdCollection, False)
                End If
            End If
        End If
        res = Nothing
    End Sub
#End Region

#Region "Flipt Horizontal"
    <CommandMethod("FlipHorizontal", CommandFlags.UsePickSet)> Public Sub FlipHorizontal()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim hyCommon As HyDrawCAD_CommonFunction.CCommand
        hyCommon = New HyDrawCAD_CommonFunction.CCommand(acdoc)
        Dim oIdCollection As ObjectIdCollection
        Dim res As New RenneRo.ResManager()
        oIdCollection = HyDrawCAD_CommonFunction.CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(acdoc, True, True, False, False, False, res.GetString("SelectSymbols"))
        If Not oIdCollection Is Nothing Then
            If oIdCollection.Count > 0 Then
                hyCommon.MirrorSymbols(oIdCollection, True)
            Else
                If HyDrawCAD_CommonFunction.CCommand.SelectSymbols(acdoc, oIdCollection, True) = True Then
                    hyCommon.MirrorSymbols(oIdCollection, True)
                End If
            End If
        End If
        res = Nothing
    End Sub
#End Region

#Region "Insert Gauge Port"
    <CommandMethod("InsertGaugePort", CommandFlags.UsePickSet)> Public Sub InsertGaugePort()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim editSP As New HyDrawCAD_GaugePort.EditSymbolPort
        editSP.InsertGaugePort()
        editSP = Nothing
    End Sub
#End Region


#Region "Insert Port"
    ''' <summary>
    ''' Inserts a port on one symbol. A single selected id is used directly; with zero or several
    ''' ids the user picks one symbol through SelectASymbol. Either way a jumping reference is
    ''' refused with InvalidSelection, and the chosen symbol stays highlighted only while InsertPort
    ''' runs.
    ''' </summary>
    <CommandMethod("InsertSymPort", CommandFlags.UsePickSet)> Public Sub InsertPort()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim hyCommon As HyDrawCAD_CommonFunction.CCommand
        hyCommon = New HyDrawCAD_CommonFunction.CCommand(acdoc)
        Dim oIdCollection As ObjectIdCollection
        Dim res As New RenneRo.ResManager()
        oIdCollection = HyDrawCAD_CommonFunction.CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(acdoc, False, True, True, False, False, res.GetString("SelectSymbolToInsertPort"))
        Dim editSP As New HyDrawCAD_EditSymbolPortName.EditSymbolPort
        If Not oIdCollection Is Nothing Then
            If oIdCollection.Count = 1 Then
                If editSP.IsValidJumpingReference(oIdCollection(0)) = False Then
                    Highlight(oIdCollection(0))
                    hyCommon.InsertPort(oIdCollection(0))
                    UnHighlight(oIdCollection(0))
                Else
                    acdoc.Editor.WriteMessage(res.GetString("InvalidSelection") & vbCrLf)
                End If
            Else

                Dim SymbolID As ObjectId
                Dim DPOptions As PromptEntityOptions

                ' The prompt reuses the SelectSymbolToInsertPort text, and SymbolID holds the
                ' picked symbol only when SelectASymbol returns True.
                If HyDrawCAD_CommonFunction.CCommand.SelectASymbol(acdoc, SymbolID, res.GetString("SelectSymbolToInsertPort"), True, False) = True Then
                    If editSP.IsValidJumpingReference(SymbolID) = False Then
                        Highlight(SymbolID)
                        hyCommon.InsertPort(SymbolID)
                        UnHighlight(SymbolID)
                    Else
                        DPOptions = New PromptEntityOptions(vbCrLf)
                        acdoc.Editor.WriteMessage(res.GetString("InvalidSelection") & vbCrLf)
                    End If
                End If
            End If

        End If
        editSP = Nothing
        hyCommon = Nothing
        res = Nothing
    End Sub
#End Region

#Region "RotateLeft"
    <CommandMethod("RotateLeft", CommandFlags.UsePickSet)> Public Sub RotateLeft()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim res As New RenneRo.ResManager()
        Dim hyCommon As HyDrawCAD_CommonFunction.CCommand
        hyCommon = New HyDrawCAD_CommonFunction.CCommand(acdoc)
        Dim oIdCollection As ObjectIdCollection
        oIdCollection = HyDrawCAD_CommonFunction.CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(acdoc, True, True, False, False, False, res.GetString("SelectSymbols"))
        If Not oIdCollection Is Nothing Then
            If oIdCollection.Count > 0 Then
                ' The angle is 90 here and -90 in RotateRight. The fallback passes False to
                ' SelectSymbols where the flip commands pass True.
                hyCommon.RotateSymbols(oIdCollection, 90.0)
            Else
                If HyDrawCAD_CommonFunction.CCommand.SelectSymbols(acdoc, oIdCollection, False) = True Then
                    hyCommon.RotateSymbols(oIdCollection, 90.0)
                End If
            End If
        End If
        res = Nothing
    End Sub
#End Region

#Region "RoateRight"
    <CommandMethod("RotateRight", CommandFlags.UsePickSet)> Public Sub RotateRight()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim res As New RenneRo.ResManager()
        Dim hyCommon As HyDrawCAD_CommonFunction.CCommand
        hyCommon = New HyDrawCAD_CommonFunction.CCommand(acdoc)
        Dim oIdCollection As ObjectIdCollection
        oIdCollection = HyDrawCAD_CommonFunction.CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(acdoc, True, True, False, False, False, res.GetString("SelectSymbols"))
        If Not oIdCollection Is Nothing Then
            If oIdCollection.Count > 0 Then
                hyCommon.RotateSymbols(oIdCollection, -90.0)
            Else
                If HyDrawCAD_CommonFunction.CCommand.SelectSymbols(acdoc, oIdCollection, False) = True Then
                    hyCommon.RotateSymbols(oIdCollection, -90.0)
                End If
            End If
        End If
        res = Nothing
    End Sub
#End Region

#Region " Insert Capacitive Terminator"
    <CommandMethod("InsertTerminator")> Public Sub InsertTerminator()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim hyCommon As HyDrawCAD_CommonFunction.CCommand
        hyCommon = New HyDrawCAD_CommonFunction.CCommand(acdoc)
        hyCommon.InsertTermininator()
        hyCommon = Nothing
    End Sub
#End Region

#Region "Quick Manifolds"
    ''' <summary>
    ''' QMDesignStatus, QMSubmitDesign and QMHome are registered with empty bodies.
    ''' </summary>
    <CommandMethod("QMDesignStatus")> Public Sub QMCheckDesign()

    End Sub

    <CommandMethod("QMSubmitDesign")> Public Sub QMSubmitDesign()

    End Sub

    ''' <summary>
    ''' Same steps, names and transaction handling as eFASTPurgeData; only the confirmation, caption
    ''' and success strings differ.
    ''' </summary>
    <CommandMethod("QMPurgeData")> Public Sub QMPurgePriceData()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim MyResManager As New RenneRo.ResManager()

        Try

            Dim sAppName As String = "QuickManifoldsProperties"
            Dim strApplicationName As String = "QMProperties"


            If MsgBox(MyResManager.GetString("QuickManifoldsDataPurge") & Environment.NewLine _
                                                    & MyResManager.GetString("ClickOKToContinue") & Environment.NewLine, Microsoft.VisualBasic.MsgBoxStyle.OkCancel + Microsoft.VisualBasic.MsgBoxStyle.Critical,
                                                    MyResManager.GetString("MsgQMCaption")) = Microsoft.VisualBasic.MsgBoxResult.Ok Then
                Using oTransaction As Transaction = acdoc.Database.TransactionManager.StartTransaction
                    Try
                        'first we will delete all the data from the dictionary.
                        Dim UsedDictionary As DBObject
                        UsedDictionary = acdoc.Database.NamedObjectsDictionaryId.GetObject(OpenMode.ForWrite)
                        Dim XrecId As ObjectId = UsedDictionary.ExtensionDictionary
                        ' The Xrecord is cleared only when the extension dictionary exists and
                        ' holds the QuickManifoldsProperties key; otherwise only the symbol XData
                        ' is handled.
                        If XrecId.IsNull = False AndAlso CType(XrecId.GetObject(OpenMode.ForRead), DBDictionary).Contains(sAppName) Then
                            Dim oDictionary As DBDictionary
                            oDictionary = UsedDictionary.ExtensionDictionary.GetObject(OpenMode.ForWrite)
                            Dim objid As ObjectId
                            objid = oDictionary.GetAt(sAppName)
                            Dim xrec As Xrecord = objid.GetObject(OpenMode.ForWrite)
                            Dim buff As ResultBuffer = xrec.Data
                            If buff IsNot Nothing Then
                                xrec.Data = New ResultBuffer()
                            End If
                        End If
                        'Now delete all the data from the existing symbols in the catalog.
                        Dim oIdCollection As ObjectIdCollection
                        oIdCollection = HyDrawCAD_CommonFunction.CCommand.SelectAllSymbols(acdoc, True, True, True, True)
                        If oIdCollection Is Nothing Then
                            ' Leaving here rolls back the Xrecord change, because the transaction
                            ' is disposed without a commit.
                            Exit Sub
                        End If
                        If oIdCollection.Count > 0 Then
                            For Each oId As ObjectId In oIdCollection
                                Dim oEnt_X As Entity
                                Dim oEntId As ObjectId
                                oEntId = oId
                                oEnt_X = oTransaction.GetObject(oEntId, OpenMode.ForRead)
                                If TypeOf oEnt_X Is BlockReference Then
                                    Dim rbEnts As ResultBuffer
                                    rbEnts = oEnt_X.GetXDataForApplication(strApplicationName)
                                    If rbEnts IsNot Nothing Then
                                        oEnt_X.UpgradeOpen()
                                        rbEnts = New ResultBuffer()
                                        rbEnts.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, strApplicationName))
                                        AddXData(oEntId, rbEnts)
                                        rbEnts = Nothing
                                    End If
                                End If
                            Next
                        End If

                        oTransaction.Commit()
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        oTransaction.Abort()
                        MsgBox(ex.Message, MsgBoxStyle.Critical, HyDrawMsgCaption)
                        Exit Sub
                    End Try
                End Using
                MsgBox(MyResManager.GetString("QMDataPurgeSuccessfully"), MsgBoxStyle.Information, HyDrawMsgCaption)

            End If
        Catch
        Finally
            MyResManager = Nothing
        End Try
    End Sub

    <CommandMethod("InternetSettings")> Public Sub QMConnectioSettings()
        Dim sOptions As New HyDrawCAD_Settings.CSettings
        ' show Options
        sOptions.showOptions(1, "InternetSettings")
        sOptions = Nothing
    End Sub

    <CommandMethod("QMHome")> Public Sub QMGotoWebSite()

    End Sub
#End Region


    ''' <summary>
    ''' Writes BufferIn as the XData of EntityID. The first TypedValue has to hold the application
    ''' name, since it is cast to String and registered through AddXDataApp before the write;
    ''' AutoCAD rejects XData whose application is missing from the RegAppTable. Each call takes its
    ''' own document lock and transaction, nested inside a caller's transaction when there is one,
    ''' and an AutoCAD exception aborts the write without reporting it.
    ''' </summary>
    Public Sub AddXData(ByVal EntityID As ObjectId, ByVal BufferIn As ResultBuffer)
        AddXDataApp(CType(BufferIn.AsArray(0).Value, String))
        Dim acdoclock As DocumentLock = acdoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim oTransaction As Transaction = acdoc.Database.TransactionManager.StartTransaction
        Try
            Dim oEnt_X As Entity
            oEnt_X = oTransaction.GetObject(EntityID, OpenMode.ForWrite)
            ' Assigning XData replaces the entries of the applications present in the buffer, so a
            ' buffer holding only the name clears that application's data.
            oEnt_X.XData = BufferIn
            oTransaction.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oTransaction.Abort()
        Finally
            oTransaction.Dispose()
            acdoclock.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Adds AppName to the RegAppTable when it is missing; a name already there leaves the table
    ''' untouched, so repeated calls add nothing.
    ''' </summary>
    Private Sub AddXDataApp(ByVal AppName As String)

        Dim acdoclock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = acdoc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim oTransaction As Transaction = Nothing
        oTransaction = acdoc.Database.TransactionManager.StartTransaction()

        Try
            Dim oReg_tbl As Autodesk.AutoCAD.DatabaseServices.RegAppTable
            oReg_tbl = CType(acdoc.Database.RegAppTableId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Autodesk.AutoCAD.DatabaseServices.RegAppTable)

            If oReg_tbl.Has(AppName) = False Then
                Dim oRegAppName As New Autodesk.AutoCAD.DatabaseServices.RegAppTableRecord()
                oRegAppName.Name = AppName
                oReg_tbl.Add(oRegAppName)
                ' The new record has to be added to both the table and the transaction, or it is
                ' not kept when the transaction commits.
                oTransaction.AddNewlyCreatedDBObject(oRegAppName, True)
            End If
            oTransaction.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oTransaction.Abort()
        Finally
            oTransaction.Dispose()
            acdoclock.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Filters the captured pickfirst selection for port insertion. Block references are kept
    ''' unless they are port symbols and includePorts is False, with no IsValidSymbol check.
    ''' Polylines are kept when they are connectors and includeCon is True, or when they are
    ''' envelopes. Unlike getActiveSelection, it leaves the captured selection and the editor's
    ''' pickfirst set in place.
    ''' </summary>
    Public Function getActiveSelectionForInsertSymPort(ByVal includePorts As Boolean, ByVal includeCon As Boolean) As ObjectIdCollection
        If acdoc Is Nothing Then
            acdoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        End If
        ' Assigning to the function name sets the value returned. The collection starts empty, so
        ' a caller gets an empty, non-Nothing result when no selection was captured.
        getActiveSelectionForInsertSymPort = New ObjectIdCollection
        Dim oTransaction As Transaction = acdoc.Database.TransactionManager.StartTransaction
        Try
            If Not VariablesNFunctions.ImpliedSelectedObjIDs Is Nothing Then

                ' SymbolProperty is built for acdoc and supplies the port, connector, envelope and
                ' validity tests used below.
                Dim oHyDrawSymbol As New HyDrawCAD_InsertSymbol.SymbolProperty(acdoc)
                Dim ent As Entity
                Dim objID As ObjectId
                Try
                    For Each selectedobjid In VariablesNFunctions.ImpliedSelectedObjIDs
                        objID = selectedobjid
                        ' Ids are opened for read only, because the filter tests do not change the
                        ' entities.
                        ent = oTransaction.GetObject(objID, OpenMode.ForRead)

                        If TypeOf ent Is BlockReference Then
                            If includePorts Or Not oHyDrawSymbol.IsPortSymbol(ent) Then
                                getActiveSelectionForInsertSymPort.Add(objID)
                            End If
                        ElseIf TypeOf ent Is Polyline Then

                            If includeCon Then
                                If oHyDrawSymbol.IsHyDrawConnector(ent) Then
                                    getActiveSelectionForInsertSymPort.Add(objID)
                                End If
                            End If
                            If oHyDrawSymbol.IsEnvelope(ent) Then
                                getActiveSelectionForInsertSymPort.Add(objID)
                            End If
                        End If
                    Next
                    oHyDrawSymbol = Nothing
                    oTransaction.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    oTransaction.Abort()
                Finally
                    oTransaction.Dispose()
                End Try
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oTransaction.Abort()
        Finally
            oTransaction.Dispose()
        End Try

        Return getActiveSelectionForInsertSymPort

    End Function

    ''' <summary>
    ''' Applies the same filter as getActiveSelectionForInsertSymPort, except that block references
    ''' must also pass IsValidSymbol. Afterwards it clears VariablesNFunctions.ImpliedSelectedObjIDs
    ''' and the editor's pickfirst set, so a captured selection is consumed once. Example: a
    ''' captured port symbol and a connector polyline, with includePorts False and includeCon True,
    ''' give a collection holding only the connector.
    ''' </summary>
    Public Function getActiveSelection(ByVal includePorts As Boolean, ByVal includeCon As Boolean) As ObjectIdCollection
        Dim noSelection As ObjectId() = Nothing
        If acdoc Is Nothing Then
            acdoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        End If
        getActiveSelection = New ObjectIdCollection
        Dim oTransaction As Transaction = acdoc.Database.TransactionManager.StartTransaction
        Try
            If Not VariablesNFunctions.ImpliedSelectedObjIDs Is Nothing Then

                Dim oHyDrawSymbol As New HyDrawCAD_InsertSymbol.SymbolProperty(acdoc)
                Dim ent As Entity
                Dim objID As ObjectId
                Try
                    For Each selectedobjid In VariablesNFunctions.ImpliedSelectedObjIDs
                        objID = selectedobjid
                        ent = oTransaction.GetObject(objID, OpenMode.ForRead)

                        If TypeOf ent Is BlockReference Then
                            If oHyDrawSymbol.IsValidSymbol(ent) Then
                                If includePorts Or Not oHyDrawSymbol.IsPortSymbol(ent) Then
                                    getActiveSelection.Add(objID)
                                End If
                            End If
                        ElseIf TypeOf ent Is Polyline Then

                            If includeCon Then
                                If oHyDrawSymbol.IsHyDrawConnector(ent) Then
                                    getActiveSelection.Add(objID)
                                End If
                            End If
                            If oHyDrawSymbol.IsEnvelope(ent) Then
                                getActiveSelection.Add(objID)
                            End If
                        End If
                    Next
                    oHyDrawSymbol = Nothing
                    oTransaction.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    oTransaction.Abort()
                Finally
                    oTransaction.Dispose()
                End Try
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oTransaction.Abort()
        Finally
            oTransaction.Dispose()
        End Try
        VariablesNFunctions.ImpliedSelectedObjIDs = Nothing

        ' noSelection stays Nothing and is handed to SetImpliedSelection as the new pickfirst set,
        ' after the shared list was cleared above.
        acdoc.Editor.SetImpliedSelection(noSelection)


    End Function

    ''' <summary>
    ''' Unhighlights each id in VariablesNFunctions.HighlightedobjIdCol and leaves that collection
    ''' unchanged. It uses acdoc as set by an earlier command and takes no document lock, unlike the
    ''' Highlight helpers below.
    ''' </summary>
    Public Sub UnHighlightedEntity()
        Dim oTransaction As Transaction = acdoc.Database.TransactionManager.StartTransaction
        Try
            If Not VariablesNFunctions.HighlightedobjIdCol Is Nothing Then
                Dim ent As Entity
                Dim objID As ObjectId
                For Each selectedobjid In VariablesNFunctions.HighlightedobjIdCol
                    objID = selectedobjid
                    ent = oTransaction.GetObject(objID, OpenMode.ForRead)
                    ent.Unhighlight()
                Next
            End If
            oTransaction.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oTransaction.Abort()
        Finally
            oTransaction.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Prompts for Show or Hide with localized keywords and returns True only when the prompt ends
    ''' with OK. The default is the opposite of the current state, so pressing Enter toggles it.
    ''' ShowHide becomes False for the Hide keyword and True for any other accepted keyword; on
    ''' cancel it keeps its incoming value.
    ''' </summary>
    Private Function getPortNameShowHideoption(ByVal PortVisible As Boolean, ByRef ShowHide As Boolean) As Boolean
        Dim MyResManager As New RenneRo.ResManager()
        Dim getKeyword As New PromptKeywordOptions(MyResManager.GetString("EnterOption"))

        getKeyword.Keywords.Add(MyResManager.GetString("PromptOptionShow"))
        getKeyword.Keywords.Add(MyResManager.GetString("PromptOptionHide"))

        If PortVisible = True Then
            getKeyword.Keywords.Default = MyResManager.GetString("PromptOptionHide")
        Else
            getKeyword.Keywords.Default = MyResManager.GetString("PromptOptionShow")
        End If
        Dim pKeyRes As PromptResult = Application.DocumentManager.MdiActiveDocument.Editor.GetKeywords(getKeyword)

        If pKeyRes.Status = PromptStatus.OK Then
            If pKeyRes.StringResult = MyResManager.GetString("PromptOptionHide") Then
                ShowHide = False
            Else
                ShowHide = True
            End If
            getPortNameShowHideoption = True
        Else
            getPortNameShowHideoption = False
        End If

    End Function

    ''' <summary>
    ''' The collection overloads lock the document and open each id for read, since highlighting
    ''' changes only the display. An AutoCAD exception on one id aborts the transaction and ends the
    ''' loop at that id.
    ''' </summary>
    Private Sub UnHighlight(ByVal SymbolIDs As ObjectIdCollection)
        Dim tx As DocumentLock = acdoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim oTransaction As Transaction = acdoc.Database.TransactionManager.StartTransaction
        Try
            Dim ent As Entity
            Dim objID As ObjectId
            For Each selectedobjid In SymbolIDs
                objID = selectedobjid
                ent = oTransaction.GetObject(objID, OpenMode.ForRead)
                ent.Unhighlight()
            Next
            oTransaction.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oTransaction.Abort()
        Finally
            oTransaction.Dispose()
            tx.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Counterpart of the collection UnHighlight above; MoveSymbol calls the pair around the move.
    ''' </summary>
    Private Sub Highlight(ByVal SymbolIDs As ObjectIdCollection)
        Dim tx As DocumentLock = acdoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim oTransaction As Transaction = acdoc.Database.TransactionManager.StartTransaction
        Try
            Dim ent As Entity
            Dim objID As ObjectId
            For Each selectedobjid In SymbolIDs
                objID = selectedobjid
                ent = oTransaction.GetObject(objID, OpenMode.ForRead)
                ent.Highlight()
            Next
            oTransaction.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oTransaction.Abort()
        Finally
            oTransaction.Dispose()
            tx.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Single-id overloads used by the solenoid, port-name and insert-port commands. Each call
    ''' takes its own lock and transaction, so the commands can call them outside any transaction of
    ''' their own.
    ''' </summary>
    Private Sub UnHighlight(ByVal SymbolID As ObjectId)
        Dim acdoclock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = acdoc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim oTransaction As Transaction = acdoc.Database.TransactionManager.StartTransaction
        Try
            Dim ent As Entity
            ent = oTransaction.GetObject(SymbolID, OpenMode.ForRead)
            ent.Unhighlight()
            oTransaction.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oTransaction.Abort()
        Finally
            oTransaction.Dispose()
            acdoclock.Dispose()
        End Try
    End Sub


    Private Sub Highlight(ByVal SymbolID As ObjectId)
        Dim acdoclock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = acdoc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim oTransaction As Transaction = acdoc.Database.TransactionManager.StartTransaction
        Try
            Dim ent As Entity
            ent = oTransaction.GetObject(SymbolID, OpenMode.ForRead)
            ent.Highlight()
            oTransaction.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oTransaction.Abort()
        Finally
            oTransaction.Dispose()
            acdoclock.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reads the UserManual app setting from the configuration file of the DataInterface library
    ''' next to this assembly. CodeBase is a file URI, so it is turned into a local path, and the
    ''' file name HyDrawCAD.dll is swapped for HyDrawCAD DataInterface.dll. When that path plus
    ''' .config does not exist, the method returns False and leaves HelpLink unchanged.
    ''' </summary>
    Private Function GetUserManualFromConfigurationFile(ByRef HelpLink As String) As Boolean
        Dim oConfig As System.Configuration.Configuration
        Dim sDllLocation As String
        Dim sPath As String = String.Empty
        sDllLocation = Reflection.Assembly.GetExecutingAssembly.CodeBase
        sDllLocation = New Uri(sDllLocation).LocalPath

        ' Replace is case-sensitive and matches the exact file name, so an assembly file named
        ' differently keeps its own path and its own config is read instead.
        sDllLocation = sDllLocation.Replace("HyDrawCAD.dll", "HyDrawCAD DataInterface.dll")

        ' OpenExeConfiguration takes the assembly path and appends .config itself, which is why
        ' sPath below is built the same way for the existence check.
        oConfig = System.Configuration.ConfigurationManager.OpenExeConfiguration(sDllLocation)

        sPath = sDllLocation + ".config"

        If Not File.Exists(sPath) Then
            Return False
        Else
            Try
                ' A missing UserManual key makes Item return Nothing. The resulting
                ' NullReferenceException is not an AutoCAD runtime exception, so it passes this
                ' Catch and reaches the caller, where HyDrawUserManual catches it as a
                ' System.Exception.
                HelpLink = oConfig.AppSettings.Settings.Item("UserManual").Value
            Catch e As Autodesk.AutoCAD.Runtime.Exception
                HelpLink = String.Empty
                Return False
            End Try

            Return True
        End If

    End Function

    ''' <summary>
    ''' HyDrawAlign is registered with an empty body.
    ''' </summary>
    <CommandMethod("HyDrawAlign")> Public Sub HyDrawAlign()
    End Sub

    <CommandMethod("HyDrawUnStack", CommandFlags.UsePickSet)> Public Sub Unstack()
        acdoc = Application.DocumentManager.MdiActiveDocument
        Dim hyCommon As HyDrawCAD_CommonFunction.CCommand
        Dim oIdCollection As ObjectIdCollection
        Dim res As New RenneRo.ResManager()
        hyCommon = New HyDrawCAD_CommonFunction.CCommand(acdoc)
        ' Unstacking works on the first id only, and further ids are ignored. An empty
        ' preselection falls back to SelectSymbols, and UnStack runs only when that returns True.
        oIdCollection = HyDrawCAD_CommonFunction.CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(acdoc, True, True, False, False, False, res.GetString("SelectSymbols"))
        If Not oIdCollection Is Nothing Then
            If oIdCollection.Count > 0 Then
                Dim oAutoStack As New HyDrawCAD_AutoStack.AutoStack
                oAutoStack.UnStack(oIdCollection(0))
                oAutoStack = Nothing
            Else
                If HyDrawCAD_CommonFunction.CCommand.SelectSymbols(acdoc, oIdCollection, True) = True Then
                    Dim oAutoStack As New HyDrawCAD_AutoStack.AutoStack
                    oAutoStack.UnStack(oIdCollection(0))
                    oAutoStack = Nothing
                End If
            End If
        End If
        res = Nothing
    End Sub


    'This command is no longer used.
    <CommandMethod("ManageComponents")> Public Sub ManageComponent()
    End Sub
    'This command is no longer used.
    <CommandMethod("ManagePorts")> Public Sub ManagePort()
    End Sub
    'This command is no longer used.
    <CommandMethod("ManageSubSystems")> Public Sub ManageSubSystem()
    End Sub


#Region "ISOBuildingBlocks"
    ''' <summary>
    ''' Hides the property manager and export palettes before loading the building blocks. AutoCAD
    ''' exceptions from hiding are ignored so the load still runs, and LoadISOBuildingBlocks is
    ''' called on the class rather than on the new instance.
    ''' </summary>
    <CommandMethod("ISOBuildingBlocks")> Public Sub ISOBuildingBlocks()
        Dim VESTCommands As HyDrawCAD_ISOBuidingBlocks.VESTCommands
        Try
            GartaLix.HyDrawPropertyManager.PalleteHide()
            HyDrawCAD_ExportToMDTools.ClsExportToMDTools.PalleteHide()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
        VESTCommands = New HyDrawCAD_ISOBuidingBlocks.VESTCommands()
        HyDrawCAD_ISOBuidingBlocks.VESTCommands.LoadISOBuildingBlocks()
        VESTCommands = Nothing

    End Sub


#End Region


#Region "Add Display Format(Library Explorer) "
    ''' <summary>
    ''' Reads an edit mode and an id text from XData, then maps the text, compared without regard to
    ''' case, to ItemCheckedEnum for COMPONENT, PORT and SUBSYSTEM. Other text leaves oItemChecked
    ''' at its previous value. GetComponentType is called with oComponentType before both go to
    ''' LibraryAddDisplayFormat, and the returned mode is not used here.
    ''' </summary>
    <CommandMethod("HyDrawLibraryAddDisplayFormat")> Public Sub LibraryAddDisplayFomart()
        Dim mode As EditMode
        Dim messageIDNumber As String = ""
        mode = ReadEditModeFromXData(messageIDNumber)
        If messageIDNumber.ToUpperInvariant().Equals("COMPONENT") = True Then
            oItemChecked = ItemCheckedEnum.Component
        ElseIf messageIDNumber.ToUpperInvariant().Equals("PORT") = True Then
            oItemChecked = ItemCheckedEnum.ExternalPorts
        ElseIf messageIDNumber.ToUpperInvariant().Equals("SUBSYSTEM") = True Then
            oItemChecked = ItemCheckedEnum.SubSystems
        End If
        GetComponentType(oComponentType)
        Dim NewDisplayFormat As New HyDraw_AddNewDisplayFormat.ClsAddProperty
        NewDisplayFormat.LibraryAddDisplayFormat(oComponentType, oItemChecked)
        NewDisplayFormat = Nothing
    End Sub

#End Region

#Region "AddSolenoid (Library Explorer)"
    <CommandMethod("HyDrawLibraryAddSolenoidID")> Public Sub LibraryAddSolenoidID()
        Dim librarysolenoid As New HyDrawCAD_SolenoidInfo.SolenoidInfo
        librarysolenoid.LibrarySolenoid()
        librarysolenoid = Nothing
    End Sub
#End Region

#Region "InsertPortLibrary "
    <CommandMethod("HyDrawLibraryAddInsertPort")> Public Sub LibraryAddInsertPort()
        Dim hyCommon As New HyDrawCAD_CommonFunction.CCommand
        hyCommon.InsertPortInEdit()
        hyCommon = Nothing
    End Sub
#End Region

#Region "EditSymbolPortLibrary "
    <CommandMethod("HyDrawLibraryEditSymbolPort")> Public Sub LibraryEditSymbolPort()
        Dim EditSubSystem As ZalbeVan.CAddSymbol
        ' IsOpenForEditing with an empty name yields the flag that EditLibraryPort receives.
        Dim bValidEntityID As Boolean = IsOpenForEditing("")
        EditSubSystem = New ZalbeVan.CAddSymbol
        EditSubSystem.EditLibraryPort(bValidEntityID)
        EditSubSystem = Nothing
    End Sub
#End Region

#Region "Insertion Point "
    <CommandMethod("InsPoint")> Public Sub ChangeInsertionPoint()
        HyDrawCAD_CommonFunction.CCommand.ChangeInsertionPoint()
    End Sub
#End Region

#Region "Draw FluidLine/DashedFluidLine/UniversalLine "

    ''' <summary>
    ''' CommandFlags.Modal keeps these drawing commands from starting transparently inside another
    ''' command. The solid and dashed fluid line commands share DrawFluidLine and differ only in its
    ''' Boolean argument.
    ''' </summary>
    <CommandMethod("FluidLine", CommandFlags.Modal)> Public Sub DrawFluidLine()
        HyDrawCAD_CommonFunction.CCommand.DrawFluidLine(False)
    End Sub

    <CommandMethod("DashedFluidLine", CommandFlags.Modal)> Public Sub DrawDashedFluidLine()
        HyDrawCAD_CommonFunction.CCommand.DrawFluidLine(True)
    End Sub

    <CommandMethod("UniversalLine", CommandFlags.Modal)> Public Sub DrawUniversalLine()
        HyDrawCAD_CommonFunction.CCommand.DrawUniversalLine()
    End Sub

    <CommandMethod("EnvelopeLine", CommandFlags.Modal)> Public Sub DrawEnvelopeLine()
        HyDrawCAD_CommonFunction.CCommand.DrawEnvelopeLine()
    End Sub

    <CommandMethod("HyDrawText", CommandFlags.Modal)> Public Sub DrawText()
        HyDrawCAD_CommonFunction.CCommand.DrawText()
    End Sub
#End Region
End Class
