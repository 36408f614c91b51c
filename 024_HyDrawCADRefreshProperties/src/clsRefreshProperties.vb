' Provides three AutoCAD commands that have the user pick drawing objects and then open a refresh,
' purge or update properties dialog for the selection. Each command takes the active document and
' gets a selection through CCommand. It stops on a null or empty selection, then reads the
' drawing's Settings. When Settings.UseCommandLine is on, the kinds of item to include are asked
' at the command line and passed to the dialog's constructor; otherwise the dialog gets only the
' selection. The refresh and purge paths first pass a license check, while the update path does
' not.
Imports System.Data
Imports System.Text

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application

Imports RenneRo
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_CommonFunction
Imports RenneRen

Public Class clsRefreshProperties
    ''' <summary>
    ''' Shared by every method in the class: it supplies the prompt and keyword text in
    ''' GetItemsIncluded, and each dialog receives it through SetResourceManager before the dialog
    ''' is constructed.
    ''' </summary>
    Dim oResManager As New ResManager
    ''' <summary>
    ''' Delegates to UpdatedProperties, which is also registered under its own command name, so both
    ''' command names run the same code.
    ''' </summary>
    <CommandMethod("UpdateProperties")> Public Sub UpdateProperties()
        UpdatedProperties()
    End Sub
    ''' <summary>
    ''' Delegates to PurgeProperties, which opens the purge dialog instead of the refresh dialog.
    ''' </summary>
    <CommandMethod("HyDrawPurgeProperties")> Public Sub HyDrawPurgeProperties()
        PurgeProperties()
    End Sub
    <CommandMethod("HyDrawRefreshProperties")>
    Public Sub RefreshProperties()
        ' Passes False, so the refresh dialog is always constructed with its purge argument off
        ' from this command.
        ExiCuteCommand(False)

    End Sub
    ''' <summary>
    ''' Runs the refresh flow: license check, selection, settings read, an optional command-line
    ''' choice of item kinds, then the modal frmRereshProperties dialog with the Purge value
    ''' forwarded to it.
    ''' </summary>
    Private Sub ExiCuteCommand(ByVal Purge As Boolean)
        Dim oLicenseCheck As New RenneRen.CLicenseCheck
        Dim sProductLveal As String = String.Empty
        ' A failed license check ends the command before any selection prompt appears.
        If False = oLicenseCheck.CheckLicenseOnCommandRun(sProductLveal) Then
            oLicenseCheck = Nothing
            Exit Sub
        End If

        oLicenseCheck = Nothing
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If Not doc Is Nothing Then
            Dim oResMgr As New RenneRo.ResManager
            Dim objIds As New ObjectIdCollection
            ' This selection call differs from the one in PurgeProperties only in its third
            ' argument, False here and True there.
            objIds = CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(doc, True, True, False, False, True, oResMgr.GetString("SelectSymbols"))

            ' A null result ends the command silently; an empty collection passes this test but is
            ' stopped by the Count check below.
            If objIds Is Nothing Then Exit Sub

            oResMgr = Nothing
            If objIds.Count > 0 Then
                Dim gsetting As Settings = CUtility.ReadData(doc)

                ' Starting values: only Components is on. The dialog is opened only if at least
                ' one of the four flags is True after GetItemsIncluded returns.
                Dim Components As Boolean = True
                Dim ExtPorts As Boolean = False
                Dim CompAccs As Boolean = False
                Dim ConLines As Boolean = False
                If gsetting.UseCommandLine Then
                    Dim bCmdAnswerExist As Boolean = CCommand.GetItemsIncluded(doc, Components, ExtPorts, CompAccs, ConLines)
                    ' When no command-line answer exists, such as after a cancel, no dialog is
                    ' shown.
                    If bCmdAnswerExist Then
                        If Components Or ExtPorts Or CompAccs Or ConLines Then
                            frmRereshProperties.SetResourceManager(oResManager)
                            Dim frm As New frmRereshProperties(Purge, objIds, Components, ExtPorts, CompAccs, ConLines)
                            acApp.ShowModalDialog(frm)
                            frm = Nothing
                        End If
                    End If
                Else
                    ' Outside command-line mode, the two-argument constructor is used, so the
                    ' dialog receives no include flags.
                    frmRereshProperties.SetResourceManager(oResManager)
                    Dim frmUpdate As New frmRereshProperties(Purge, objIds)
                    acApp.ShowModalDialog(frmUpdate)
                    frmUpdate = Nothing
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Follows the same steps as ExiCuteCommand but opens frmPurgeProperties, whose constructors
    ''' take no purge argument.
    ''' </summary>
    Private Sub PurgeProperties()
        Dim oLicenseCheck As New RenneRen.CLicenseCheck
        Dim sProductLveal As String = String.Empty
        If False = oLicenseCheck.CheckLicenseOnCommandRun(sProductLveal) Then
            oLicenseCheck = Nothing
            Exit Sub
        End If


        oLicenseCheck = Nothing
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If Not doc Is Nothing Then
            Dim oResMgr As New RenneRo.ResManager
            Dim objIds As New ObjectIdCollection
            ' The third selection argument is True here, unlike the refresh command.
            objIds = CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(doc, True, True, True, False, True, oResMgr.GetString("SelectSymbols"))
            If objIds Is Nothing Then Exit Sub
            oResMgr = Nothing
            If objIds.Count > 0 Then
                Dim gsetting As Settings = CUtility.ReadData(doc)

                Dim Components As Boolean = True
                Dim ExtPorts As Boolean = False
                Dim CompAccs As Boolean = False
                Dim ConLines As Boolean = False
                If gsetting.UseCommandLine Then
                    Dim bCmdAnswerExist As Boolean = CCommand.GetItemsIncluded(doc, Components, ExtPorts, CompAccs, ConLines)
                    If bCmdAnswerExist Then
                        If Components Or ExtPorts Or CompAccs Or ConLines Then
                            frmPurgeProperties.SetResourceManager(oResManager)
                            Dim frm As New frmPurgeProperties(objIds, Components, ExtPorts, CompAccs, ConLines)
                            acApp.ShowModalDialog(frm)
                            frm = Nothing
                        End If
                    End If
                Else
                    frmPurgeProperties.SetResourceManager(oResManager)
                    Dim frmPurge As New frmPurgeProperties(objIds)
                    acApp.ShowModalDialog(frmPurge)
                    frmPurge = Nothing
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Private, but registered as a command. It skips the license check and selects with every flag
    ''' True and an empty prompt string. It works with six include flags instead of four.
    ''' </summary>
    <CommandMethod("UpdatedProperties")> Private Sub UpdatedProperties()
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If Not doc Is Nothing Then
            Dim objIds As New ObjectIdCollection
            objIds = CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(doc, True, True, True, True, True, "")
            If objIds Is Nothing Then Exit Sub
            If objIds.Count > 0 Then
                Dim gsetting As Settings = CUtility.ReadData(doc)
                Dim IncludeComponents As Boolean = True
                Dim IncludeExternalPorts As Boolean = True
                Dim IncludeSubItems As Boolean = False
                Dim IncludeComponentAccessories As Boolean = False
                Dim IncludeConnections As Boolean = False
                Dim IncludeSystemAccessories As Boolean = False
                If gsetting.UseCommandLine Then

                    ' Calls this class's GetItemsIncluded, which fills six flags, rather than the
                    ' four-flag CCommand version.
                    Dim bCmdAnswerExist As Boolean = GetItemsIncluded(doc, IncludeComponents, IncludeExternalPorts, IncludeConnections, IncludeComponentAccessories, IncludeSystemAccessories, IncludeSubItems)
                    If bCmdAnswerExist Then
                        ' For example, choosing More Options and answering No to all six questions
                        ' returns True with every flag False, so no dialog opens.
                        If IncludeComponents Or IncludeComponentAccessories Or IncludeSystemAccessories Or IncludeExternalPorts Or IncludeConnections Or IncludeSubItems Then
                            frmUpdateProperties.SetResourceManager(oResManager)
                            Dim frmUpdate As New frmUpdateProperties(objIds, IncludeComponents, IncludeExternalPorts, IncludeConnections, IncludeComponentAccessories, IncludeSystemAccessories, IncludeSubItems)
                            acApp.ShowModalDialog(frmUpdate)
                            frmUpdate = Nothing
                        End If
                    End If
                Else
                    frmUpdateProperties.SetResourceManager(oResManager)
                    Dim frmUpdate As New frmUpdateProperties(objIds)
                    acApp.ShowModalDialog(frmUpdate)
                    frmUpdate = Nothing
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Asks one keyword prompt and sets the ByRef flags from the answer. It returns True when the
    ''' flags reflect an answer. It returns False when any prompt is cancelled or the answer matches
    ''' no branch, in which case control reaches the end and the default False comes back. Callers
    ''' read the flags only when it returns True.
    ''' </summary>
    Private Function GetItemsIncluded(ByVal acDoc As Document, ByRef IncludeComponents As Boolean, ByRef IncludeExternalPorts As Boolean, ByRef IncludeConnections As Boolean, ByRef IncludeComponentAccessories As Boolean, ByRef IncludeSystemAccessories As Boolean, ByRef IncludeSubItems As Boolean) As Boolean
        ' Every flag is cleared first, so the caller's starting values, such as IncludeExternalPorts =
        ' True, never survive. Only the chosen answer sets flags.
        IncludeComponentAccessories = False
        IncludeSystemAccessories = False
        IncludeComponents = False
        IncludeExternalPorts = False
        IncludeConnections = False
        IncludeSubItems = False
        ' External ports and connection lines use the three-argument Add with separate global,
        ' local and display names; the other keywords use one resource string for all three.
        Dim oPrKeyOp As New PromptKeywordOptions(oResManager.GetString("SpecifyItemsIncluded"))
        oPrKeyOp.Keywords.Add(oResManager.GetString("PromptoptionComponents"))
        oPrKeyOp.Keywords.Add(oResManager.GetString("PromptoptionExternalports_Global"), oResManager.GetString("PromptoptionExternalports_Global"), oResManager.GetString("PromptoptionExternalports_DispName"))
        oPrKeyOp.Keywords.Add(oResManager.GetString("PromptoptionconnectionLines_Global"), oResManager.GetString("PromptoptionconnectionLines_Global"), oResManager.GetString("PromptoptionconnectionLines_DispName"))
        oPrKeyOp.Keywords.Add(oResManager.GetString("PromptoptionAccessories"))
        oPrKeyOp.Keywords.Add(oResManager.GetString("IncludeChildItems"))
        oPrKeyOp.Keywords.Add(oResManager.GetString("PromptoptionIncludeAll"))
        oPrKeyOp.Keywords.Add(oResManager.GetString("PromptoptionMoreOptions"))
        ' With Include All as the default, pressing Enter at this prompt leads to the Include All
        ' branch.
        oPrKeyOp.Keywords.Default = oResManager.GetString("PromptoptionIncludeAll")
        Dim oResult As PromptResult = acDoc.Editor.GetKeywords(oPrKeyOp)
        If oResult.Status = PromptStatus.OK Then
            ' Matching tests whether the resource text contains the answer, not whether they are
            ' equal. Branch order therefore decides which option wins. Child Items has its own
            ' branch below, which sets only components and sub-items.
            If oResManager.GetString("PromptoptionIncludeAll").Contains(oResult.StringResult) Then
                ' Include All sets all six flags.
                IncludeComponents = True
                IncludeComponentAccessories = True
                IncludeSystemAccessories = True
                IncludeExternalPorts = True
                IncludeConnections = True
                IncludeSubItems = True
                Return True
            ElseIf oResManager.GetString("PromptoptionComponents").Contains(oResult.StringResult) Then
                IncludeComponents = True
                Return True
            ElseIf oResManager.GetString("PromptoptionExternalports_Global").Contains(oResult.StringResult) Then
                IncludeExternalPorts = True
                Return True
            ElseIf oResManager.GetString("PromptoptionconnectionLines_Global").Contains(oResult.StringResult) Then
                IncludeConnections = True
                Return True
            ElseIf oResManager.GetString("PromptoptionAccessories").Contains(oResult.StringResult) Then
                ' The Accessories branch clears Components and SubItems again, leaving only the
                ' two accessory flags on.
                IncludeComponents = False
                IncludeComponentAccessories = True
                IncludeSystemAccessories = True
                IncludeSubItems = False
                Return True
            ElseIf oResManager.GetString("IncludeChildItems").Contains(oResult.StringResult) Then
                IncludeComponents = True
                IncludeSubItems = True
                Return True
            ElseIf oResManager.GetString("PromptoptionMoreOptions").Contains(oResult.StringResult) Then
                ' More Options asks six yes/no questions in a fixed order. They use one options
                ' object whose Message alone changes, so the Yes and No keywords and the Yes
                ' default carry over to every question. Pressing Enter counts as Yes.
                Dim oPrKeyOpload As New PromptKeywordOptions("")
                oPrKeyOpload.Message = oResManager.GetString("PromptOptionIncludeComponents")
                oPrKeyOpload.Keywords.Add(oResManager.GetString("PromptDoptionYes"))
                oPrKeyOpload.Keywords.Add(oResManager.GetString("PromptDoptionNo"))
                oPrKeyOpload.Keywords.Default = oResManager.GetString("PromptDoptionYes")
                oResult = acDoc.Editor.GetKeywords(oPrKeyOpload)
                If oResult.Status = PromptStatus.OK Then
                    ' Unlike the first prompt, this is an exact equality test, so any answer other
                    ' than the Yes text leaves the flag False.
                    If oResult.StringResult = oResManager.GetString("PromptDoptionYes") Then
                        IncludeComponents = True
                    End If
                Else
                    ' Cancelling at any yes/no prompt returns False. Flags set by earlier answers
                    ' stay set in the caller's variables, but the callers ignore them on False.
                    Return False
                End If
                oPrKeyOpload.Message = oResManager.GetString("PromptDoptionIncludeExternalports")
                oResult = acDoc.Editor.GetKeywords(oPrKeyOpload)
                If oResult.Status = PromptStatus.OK Then
                    If oResult.StringResult = oResManager.GetString("PromptDoptionYes") Then
                        IncludeExternalPorts = True
                    End If
                Else
                    Return False
                End If
                oPrKeyOpload.Message = oResManager.GetString("PromptDoptionIncludeConnectionLines")
                oResult = acDoc.Editor.GetKeywords(oPrKeyOpload)
                If oResult.Status = PromptStatus.OK Then
                    If oResult.StringResult = oResManager.GetString("PromptDoptionYes") Then
                        IncludeConnections = True
                    End If
                Else
                    Return False
                End If
                oPrKeyOpload.Message = oResManager.GetString("PromptMIncludeComponentAccessories")
                oResult = acDoc.Editor.GetKeywords(oPrKeyOpload)
                If oResult.Status = PromptStatus.OK Then
                    If oResult.StringResult = oResManager.GetString("PromptDoptionYes") Then
                        IncludeComponentAccessories = True
                    End If
                Else
                    Return False
                End If
                oPrKeyOpload.Message = oResManager.GetString("PromptMIncludeSystemAccessories")
                oResult = acDoc.Editor.GetKeywords(oPrKeyOpload)
                If oResult.Status = PromptStatus.OK Then
                    If oResult.StringResult = oResManager.GetString("PromptDoptionYes") Then
                        IncludeSystemAccessories = True
                    End If
                Else
                    Return False
                End If
                oPrKeyOpload.Message = oResManager.GetString("IncludeChildItems")
                oResult = acDoc.Editor.GetKeywords(oPrKeyOpload)
                If oResult.Status = PromptStatus.OK Then
                    If oResult.StringResult = oResManager.GetString("PromptDoptionYes") Then
                        IncludeSubItems = True
                    End If
                Else
                    Return False
                End If
                ' Reached only after all six questions were answered; each flag is True only where
                ' Yes was given.
                Return True
            End If
        Else
            ' Cancelling the first prompt returns False with every flag still cleared.
            Return False
        End If
    End Function
End Class
