' Two AutoCAD commands act on the symbols a user selects. Both first pass a license check, need an
' active document and take the selection through CCommand. The item-ID command keeps only symbols
' that are valid and included in the parts list, then passes them with the drawing settings to a
' modal form. The balloon command starts from the balloon types stored in the drawing settings and
' lets the user override them, either through keyword prompts or a dialog. ModifyBalloons then
' applies the chosen types in one locked transaction, calling ModifySingleSymbolsBalloons for each
' symbol and subsystem child. All user-facing text and keyword matching come from the shared
' oResManager field.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports RenneRo
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_CommonFunction

Public Class AutoRename
    ''' <summary>
    ''' Source of localized strings for prompts, keywords and messages. Each command replaces it
    ''' with a new instance before use, and the same instance is handed to the forms through their
    ''' shared SetResourceManager, so the keywords offered and the keywords compared come from one
    ''' source.
    ''' </summary>
    Dim oResManager As New ResManager


#Region "Auto Rename"
    ''' <summary>
    ''' Selection runs first, then the parts-list filter, and the form receives only the symbols
    ''' that pass. Item IDs are assigned inside the form, not in this method.
    ''' </summary>
    <CommandMethod("HyDrawAssignItemID")>
    Public Sub ReAssignItemID()
        oResManager = New ResManager
        Dim oHyDrawLic As New RenneRen.CLicenseCheck
        Dim ErrMess As String = String.Empty
        ' If the license check fails the command returns quietly. ErrMess is filled by the check
        ' but is not shown from here.
        If oHyDrawLic.CheckLicenseOnCommandRun(ErrMess) = False Then
            oHyDrawLic = Nothing
            Exit Sub
        End If
        oHyDrawLic = Nothing

        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        If acDoc Is Nothing Then
            Exit Sub
        End If

        Dim oHydrawSetting As Settings
        ' Settings are read once from the document and passed unchanged to the form, which
        ' receives the drawing's current configuration.
        oHydrawSetting = CUtility.ReadData(acDoc)
        Dim oSymbolProperty As SymbolProperty = New SymbolProperty(acDoc)


        Dim oSelSymbolObjIds As New ObjectIdCollection
        ' The boolean flags and the prompt are passed straight to the selection routine. A Nothing
        ' result ends the command with no message, while an empty collection shows the "no symbol
        ' selected" message below.
        oSelSymbolObjIds = CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(acDoc,
                                                                                        True,
                                                                                        True,
                                                                                        True,
                                                                                        False,
                                                                                        True,
                                                                                        oResManager.GetString("SelectSymbols"))
        If oSelSymbolObjIds Is Nothing Then
            Exit Sub
        End If
        If oSelSymbolObjIds.Count = 0 Then
            MsgBox(oResManager.GetString("NoSymbolSelectedOrSelectedItemsAreSetNotToIncludeInPartslist"), MsgBoxStyle.OkOnly, oResManager.GetString("ReassignItemID"))
            Exit Sub
        End If

        Dim oSelectedSymbols2BeProcessed As New ObjectIdCollection
        ' Only valid symbols that are included in the parts list are kept. For example, if 5
        ' objects are selected and 2 pass the check, the form receives 2 ids. If none pass, the
        ' same message as for an empty selection appears.
        For counter As Integer = 0 To oSelSymbolObjIds.Count - 1
            Dim oObjID As ObjectId = oSelSymbolObjIds.Item(counter)
            If FunctionsAndVariables.IsValidSymbolAndIncludedInPartsList(oSymbolProperty, oObjID, acDoc) = True Then
                oSelectedSymbols2BeProcessed.Add(oObjID)
            End If
        Next
        If oSelectedSymbols2BeProcessed.Count = 0 Then
            MsgBox(oResManager.GetString("NoSymbolSelectedOrSelectedItemsAreSetNotToIncludeInPartslist"), MsgBoxStyle.OkOnly, oResManager.GetString("ReassignItemID"))
            Exit Sub
        End If

        ' The resource manager is set on the form type before the form is built, so the form uses
        ' the same localized strings as this command.
        FGenerateItem.SetResourceManager(oResManager)
        Dim oGenItemFrm As New FGenerateItem(oSelectedSymbols2BeProcessed, oHydrawSetting)
        ' The dialog result is not checked. Whatever the form does with the ids happens while it
        ' is shown modally.
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(oGenItemFrm)
        oGenItemFrm = Nothing
    End Sub
#End Region

#Region "Auto Update Balloon"
    ''' <summary>
    ''' Unlike the item-ID command, this one does not filter the selection against the parts list.
    ''' Every selected id goes to CheckSubsystemAvailable, ModifyBalloons and the objects-manager
    ''' update, and each called routine applies its own validity checks.
    ''' </summary>
    <CommandMethod("HyDrawUpdateBalloon")>
    Public Sub UpdateItemIDBalloon()
        oResManager = New ResManager
        Dim oHyDrawLic As New RenneRen.CLicenseCheck
        Dim ErrMess As String = String.Empty
        If oHyDrawLic.CheckLicenseOnCommandRun(ErrMess) = False Then
            oHyDrawLic = Nothing
            Exit Sub
        End If
        oHyDrawLic = Nothing

        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        If acDoc Is Nothing Then
            Exit Sub
        End If
        Dim oSelSymbolObjIds As New ObjectIdCollection
        oSelSymbolObjIds = CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(acDoc,
                                                                                        True,
                                                                                        True,
                                                                                        True,
                                                                                        False,
                                                                                        True,
                                                                                        oResManager.GetString("SelectSymbols"))
        If oSelSymbolObjIds Is Nothing Then
            Exit Sub
        End If
        Dim oSymbolProperty As SymbolProperty = New SymbolProperty(acDoc)
        oResManager = New ResManager
        ' An empty but non-Nothing selection skips all prompts and shows the "no valid symbol"
        ' message.
        If oSelSymbolObjIds.Count > 0 Then
            Dim Subsystem As Boolean
            ' Whether the selection holds at least one valid subsystem decides if the command-line
            ' path asks the subsystem and include-child questions. The dialog path reads the
            ' subsystem controls either way.
            Subsystem = CheckSubsystemAvailable(oSelSymbolObjIds, oSymbolProperty, acDoc)
            ' The kCircle starting values are overwritten at once from the stored settings. Any
            ' prompt the user cancels, or any dialog group with nothing checked, therefore keeps
            ' the stored type rather than circle.
            Dim BalloonStyle As Settings.EnumBalloonType = Settings.EnumBalloonType.kCircle
            Dim SubSystemBalloonStyle As Settings.EnumBalloonType = Settings.EnumBalloonType.kCircle
            Dim AccessoryBalloonStyle As Settings.EnumBalloonType = Settings.EnumBalloonType.kCircle
            Dim HoseBalloonStyle As Settings.EnumBalloonType = Settings.EnumBalloonType.kCircle
            Dim UseCurntBalloonType As Boolean = False
            Dim IncludeChild As Boolean = False
            Dim oHydrawSetting As Settings = CUtility.ReadData(acDoc)
            BalloonStyle = oHydrawSetting.BalloonType
            AccessoryBalloonStyle = oHydrawSetting.AccessoryBalloonType
            SubSystemBalloonStyle = oHydrawSetting.SubSystemBalloonType
            HoseBalloonStyle = oHydrawSetting.HoseBalloonType
            ' Only when this flag becomes True are balloons modified and the system updated.
            ' Cancelling the first prompt or the dialog leaves it False and the command does
            ' nothing.
            Dim Update As Boolean = False
            ' The UseCommandLine setting chooses keyword prompts; otherwise the UpdateBalloon
            ' dialog collects the same choices.
            If oHydrawSetting.UseCommandLine Then
                Dim oResult As PromptResult
                Dim oPrKeyword As PromptKeywordOptions
                oPrKeyword = New PromptKeywordOptions(oResManager.GetString("DoYouWantToUseCurrentBalloonType"))
                oPrKeyword.Keywords.Add(oResManager.GetString("Yes"))
                oPrKeyword.Keywords.Add(oResManager.GetString("No"))
                oPrKeyword.Keywords.Default = oResManager.GetString("Yes")
                oResult = acDoc.Editor.GetKeywords(oPrKeyword)
                ' Choices are compared with the localized strings used to build the keywords, so a
                ' prompt's keywords and its comparisons must use the same resource keys.
                If oResult.Status = PromptStatus.OK Then
                    If (oResult.StringResult = oResManager.GetString("Yes")) Then
                        ' Answering Yes skips every other prompt and goes straight to Update =
                        ' True. The style variables keep their stored values, but
                        ' ModifySingleSymbolsBalloons then calls the draw overloads that take no
                        ' style.
                        UseCurntBalloonType = True
                    Else
                        ' Main balloon type prompt, with circle as the default. The Ellipse
                        ' keyword maps to kOval.
                        oPrKeyword = New PromptKeywordOptions(oResManager.GetString("PromptoptionSpecifyBalloonType"))
                        oPrKeyword.Keywords.Add(oResManager.GetString("PromptoptionCircle"))
                        oPrKeyword.Keywords.Add(oResManager.GetString("PromptoptionEllipse"))
                        oPrKeyword.Keywords.Add(oResManager.GetString("PromptoptionREctangle"))
                        oPrKeyword.Keywords.Add(oResManager.GetString("PromptoptionROundedRectangle"))
                        oPrKeyword.Keywords.Add(oResManager.GetString("PromptoptionHexagon"))
                        oPrKeyword.Keywords.Add(oResManager.GetString("PromptoptionNone"))
                        oPrKeyword.Keywords.Default = oResManager.GetString("PromptoptionCircle")
                        oResult = acDoc.Editor.GetKeywords(oPrKeyword)
                        ' Cancelling this prompt exits the command through the Else branch below,
                        ' so no later prompt is asked and nothing is modified.
                        If oResult.Status = PromptStatus.OK Then
                            If oResult.StringResult = oResManager.GetString("PromptoptionCircle") Then
                                BalloonStyle = Settings.EnumBalloonType.kCircle
                            ElseIf oResult.StringResult = oResManager.GetString("PromptoptionEllipse") Then
                                BalloonStyle = Settings.EnumBalloonType.kOval
                            ElseIf oResult.StringResult = oResManager.GetString("PromptoptionREctangle") Then
                                BalloonStyle = Settings.EnumBalloonType.kRectangle
                            ElseIf oResult.StringResult = oResManager.GetString("PromptoptionROundedRectangle") Then
                                BalloonStyle = Settings.EnumBalloonType.kRoundedRectangle
                            ElseIf oResult.StringResult = oResManager.GetString("PromptoptionHexagon") Then
                                BalloonStyle = Settings.EnumBalloonType.kHexagon
                            ElseIf oResult.StringResult = oResManager.GetString("PromptoptionNone") Then
                                BalloonStyle = Settings.EnumBalloonType.kNone
                            End If

                            ' The subsystem questions appear only if CheckSubsystemAvailable found
                            ' a valid subsystem in the selection; otherwise SubSystemBalloonStyle
                            ' and IncludeChild keep their earlier values.
                            If Subsystem = True Then
                                oPrKeyword = New PromptKeywordOptions(oResManager.GetString("DoYouWantToUseDiffrentBalloonStyleForSubSystems"))
                                oPrKeyword.Keywords.Add(oResManager.GetString("Yes"))
                                oPrKeyword.Keywords.Add(oResManager.GetString("No"))
                                oPrKeyword.Keywords.Default = oResManager.GetString("Yes")
                                oResult = acDoc.Editor.GetKeywords(oPrKeyword)
                                If oResult.Status = PromptStatus.OK Then
                                    If oResult.StringResult = oResManager.GetString("Yes") Then
                                        ' This prompt has no default keyword, unlike the main type
                                        ' prompt. If it is cancelled, the subsystem type stays at
                                        ' the stored setting.
                                        oPrKeyword = New PromptKeywordOptions(oResManager.GetString("PromptOptionSpecifySubSystemBalloonType"))
                                        oPrKeyword.Keywords.Add(oResManager.GetString("PromptoptionCircle"))
                                        oPrKeyword.Keywords.Add(oResManager.GetString("PromptoptionEllipse"))
                                        oPrKeyword.Keywords.Add(oResManager.GetString("PromptoptionREctangle"))
                                        oPrKeyword.Keywords.Add(oResManager.GetString("PromptoptionROundedRectangle"))
                                        oPrKeyword.Keywords.Add(oResManager.GetString("PromptoptionHexagon"))
                                        oPrKeyword.Keywords.Add(oResManager.GetString("PromptoptionNone"))

                                        oResult = acDoc.Editor.GetKeywords(oPrKeyword)
                                        If oResult.Status = PromptStatus.OK Then
                                            If oResult.StringResult = oResManager.GetString("PromptoptionCircle") Then
                                                SubSystemBalloonStyle = Settings.EnumBalloonType.kCircle
                                            ElseIf oResult.StringResult = oResManager.GetString("PromptoptionEllipse") Then
                                                SubSystemBalloonStyle = Settings.EnumBalloonType.kOval
                                            ElseIf oResult.StringResult = oResManager.GetString("PromptoptionREctangle") Then
                                                SubSystemBalloonStyle = Settings.EnumBalloonType.kRectangle
                                            ElseIf oResult.StringResult = oResManager.GetString("PromptoptionROundedRectangle") Then
                                                SubSystemBalloonStyle = Settings.EnumBalloonType.kRoundedRectangle
                                            ElseIf oResult.StringResult = oResManager.GetString("PromptoptionHexagon") Then
                                                SubSystemBalloonStyle = Settings.EnumBalloonType.kHexagon
                                            ElseIf oResult.StringResult = oResManager.GetString("PromptoptionNone") Then
                                                SubSystemBalloonStyle = Settings.EnumBalloonType.kNone
                                            End If
                                        End If
                                    Else
                                        ' Answering No gives subsystems the main type just chosen.
                                        ' For example, main Hexagon with No here makes
                                        ' SubSystemBalloonStyle kHexagon as well.
                                        SubSystemBalloonStyle = BalloonStyle
                                    End If

                                    ' The include-child question is asked only after the
                                    ' different-style prompt returned OK. If that prompt is
                                    ' cancelled, IncludeChild stays False and ModifyBalloons will
                                    ' not walk subsystem children.
                                    oPrKeyword = New PromptKeywordOptions(oResManager.GetString("IncludeChildItems"))
                                    oPrKeyword.Keywords.Add(oResManager.GetString("Yes"))
                                    oPrKeyword.Keywords.Add(oResManager.GetString("No"))
                                    oPrKeyword.Keywords.Default = oResManager.GetString("Yes")
                                    oResult = acDoc.Editor.GetKeywords(oPrKeyword)
                                    If oResult.Status = PromptStatus.OK Then
                                        If oResult.StringResult = oResManager.GetString("Yes") Then
                                            IncludeChild = True
                                        Else
                                            IncludeChild = False
                                        End If
                                    End If
                                End If
                            End If

                        Else
                            Exit Sub
                        End If


                        ' The accessory type prompt follows the subsystem questions whether or not
                        ' they were asked. It has no default, and cancelling keeps the stored
                        ' accessory type.
                        oPrKeyword = New PromptKeywordOptions(oResManager.GetString("PromptOptionSpecifyAccessoryBalloonType"))
                        oPrKeyword.Keywords.Add(oResManager.GetString("PromptoptionCircle"))
                        oPrKeyword.Keywords.Add(oResManager.GetString("PromptoptionEllipse"))
                        oPrKeyword.Keywords.Add(oResManager.GetString("PromptoptionREctangle"))
                        oPrKeyword.Keywords.Add(oResManager.GetString("PromptoptionROundedRectangle"))
                        oPrKeyword.Keywords.Add(oResManager.GetString("PromptoptionHexagon"))
                        oPrKeyword.Keywords.Add(oResManager.GetString("PromptoptionNone"))

                        oResult = acDoc.Editor.GetKeywords(oPrKeyword)
                        If oResult.Status = PromptStatus.OK Then
                            If oResult.StringResult = oResManager.GetString("PromptoptionCircle") Then
                                AccessoryBalloonStyle = Settings.EnumBalloonType.kCircle
                            ElseIf oResult.StringResult = oResManager.GetString("PromptoptionEllipse") Then
                                AccessoryBalloonStyle = Settings.EnumBalloonType.kOval
                            ElseIf oResult.StringResult = oResManager.GetString("PromptoptionREctangle") Then
                                AccessoryBalloonStyle = Settings.EnumBalloonType.kRectangle
                            ElseIf oResult.StringResult = oResManager.GetString("PromptoptionROundedRectangle") Then
                                AccessoryBalloonStyle = Settings.EnumBalloonType.kRoundedRectangle
                            ElseIf oResult.StringResult = oResManager.GetString("PromptoptionHexagon") Then
                                AccessoryBalloonStyle = Settings.EnumBalloonType.kHexagon
                            ElseIf oResult.StringResult = oResManager.GetString("PromptoptionNone") Then
                                AccessoryBalloonStyle = Settings.EnumBalloonType.kNone
                            End If
                        End If

                        ' Answering No or cancelling here keeps the stored hose type, not the main
                        ' type.
                        oPrKeyword = New PromptKeywordOptions(oResManager.GetString("DoYouWantToUseDiffrentBalloonForHose"))
                        oPrKeyword.Keywords.Add(oResManager.GetString("Yes"))
                        oPrKeyword.Keywords.Add(oResManager.GetString("No"))
                        oPrKeyword.Keywords.Default = oResManager.GetString("Yes")
                        oResult = acDoc.Editor.GetKeywords(oPrKeyword)
                        If oResult.Status = PromptStatus.OK Then
                            If oResult.StringResult = oResManager.GetString("Yes") Then
                                oPrKeyword = New PromptKeywordOptions(oResManager.GetString("PromptOptionSpecifyHoseBalloonType"))
                                oPrKeyword.Keywords.Add(oResManager.GetString("PromptoptionCircle"))
                                oPrKeyword.Keywords.Add(oResManager.GetString("PromptoptionEllipse"))
                                oPrKeyword.Keywords.Add(oResManager.GetString("PromptoptionREctangle"))
                                oPrKeyword.Keywords.Add(oResManager.GetString("PromptoptionROundedRectangle"))
                                oPrKeyword.Keywords.Add(oResManager.GetString("PromptoptionHexagon"))
                                oPrKeyword.Keywords.Add(oResManager.GetString("PromptoptionNone"))

                                oResult = acDoc.Editor.GetKeywords(oPrKeyword)
                                If oResult.Status = PromptStatus.OK Then
                                    If oResult.StringResult = oResManager.GetString("PromptoptionCircle") Then
                                        HoseBalloonStyle = Settings.EnumBalloonType.kCircle
                                    ElseIf oResult.StringResult = oResManager.GetString("PromptoptionEllipse") Then
                                        HoseBalloonStyle = Settings.EnumBalloonType.kOval
                                    ElseIf oResult.StringResult = oResManager.GetString("PromptoptionREctangle") Then
                                        HoseBalloonStyle = Settings.EnumBalloonType.kRectangle
                                    ElseIf oResult.StringResult = oResManager.GetString("PromptoptionROundedRectangle") Then
                                        HoseBalloonStyle = Settings.EnumBalloonType.kRoundedRectangle
                                    ElseIf oResult.StringResult = oResManager.GetString("PromptoptionHexagon") Then
                                        HoseBalloonStyle = Settings.EnumBalloonType.kHexagon
                                    ElseIf oResult.StringResult = oResManager.GetString("PromptoptionNone") Then
                                        HoseBalloonStyle = Settings.EnumBalloonType.kNone
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' The update is enabled once the first prompt returns OK. Later cancellations
                    ' only leave individual types at their stored values; cancelling the main type
                    ' prompt is the exception, because it exits.
                    Update = True
                End If
            Else
                ' The resource manager is set before the dialog is built, so its text uses the
                ' same strings.
                UpdateBalloon.SetResourceManager(oResManager)
                Dim FUpdateBalloon As UpdateBalloon = New UpdateBalloon(oHydrawSetting)
                ' The user's choices are read only on DialogResult.OK. Any other result leaves
                ' Update False.
                If Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(FUpdateBalloon) = DialogResult.OK Then
                    ' Each radio group maps to one balloon type. If no button in a group is
                    ' checked, that type keeps its stored value.
                    If FUpdateBalloon.CompBalloonCtrl.RbtnCircle.Checked = True Then
                        BalloonStyle = Settings.EnumBalloonType.kCircle
                    ElseIf FUpdateBalloon.CompBalloonCtrl.RbtnOval.Checked = True Then
                        BalloonStyle = Settings.EnumBalloonType.kOval
                    ElseIf FUpdateBalloon.CompBalloonCtrl.RbtnRectangle.Checked = True Then
                        BalloonStyle = Settings.EnumBalloonType.kRectangle
                    ElseIf FUpdateBalloon.CompBalloonCtrl.RbtnRoundedRectangle.Checked = True Then
                        BalloonStyle = Settings.EnumBalloonType.kRoundedRectangle
                    ElseIf FUpdateBalloon.CompBalloonCtrl.RbtnHexagon.Checked = True Then
                        BalloonStyle = Settings.EnumBalloonType.kHexagon
                    ElseIf FUpdateBalloon.CompBalloonCtrl.RbtnNone.Checked = True Then
                        BalloonStyle = Settings.EnumBalloonType.kNone
                    End If

                    If FUpdateBalloon.SubSystemBalloonCtrl.RbtnCircle.Checked = True Then
                        SubSystemBalloonStyle = Settings.EnumBalloonType.kCircle
                    ElseIf FUpdateBalloon.SubSystemBalloonCtrl.RbtnOval.Checked = True Then
                        SubSystemBalloonStyle = Settings.EnumBalloonType.kOval
                    ElseIf FUpdateBalloon.SubSystemBalloonCtrl.RbtnRectangle.Checked = True Then
                        SubSystemBalloonStyle = Settings.EnumBalloonType.kRectangle
                    ElseIf FUpdateBalloon.SubSystemBalloonCtrl.RbtnRoundedRectangle.Checked = True Then
                        SubSystemBalloonStyle = Settings.EnumBalloonType.kRoundedRectangle
                    ElseIf FUpdateBalloon.SubSystemBalloonCtrl.RbtnHexagon.Checked = True Then
                        SubSystemBalloonStyle = Settings.EnumBalloonType.kHexagon
                    ElseIf FUpdateBalloon.SubSystemBalloonCtrl.RbtnNone.Checked = True Then
                        SubSystemBalloonStyle = Settings.EnumBalloonType.kNone
                    End If

                    If FUpdateBalloon.AccessoryBalloonCtrl.RbtnCircle.Checked = True Then
                        AccessoryBalloonStyle = Settings.EnumBalloonType.kCircle
                    ElseIf FUpdateBalloon.AccessoryBalloonCtrl.RbtnOval.Checked = True Then
                        AccessoryBalloonStyle = Settings.EnumBalloonType.kOval
                    ElseIf FUpdateBalloon.AccessoryBalloonCtrl.RbtnRectangle.Checked = True Then
                        AccessoryBalloonStyle = Settings.EnumBalloonType.kRectangle
                    ElseIf FUpdateBalloon.AccessoryBalloonCtrl.RbtnRoundedRectangle.Checked = True Then
                        AccessoryBalloonStyle = Settings.EnumBalloonType.kRoundedRectangle
                    ElseIf FUpdateBalloon.AccessoryBalloonCtrl.RbtnHexagon.Checked = True Then
                        AccessoryBalloonStyle = Settings.EnumBalloonType.kHexagon
                    ElseIf FUpdateBalloon.AccessoryBalloonCtrl.RbtnNone.Checked = True Then
                        AccessoryBalloonStyle = Settings.EnumBalloonType.kNone
                    End If

                    If FUpdateBalloon.HoseBalloonCtrl.RbtnCircle.Checked = True Then
                        HoseBalloonStyle = Settings.EnumBalloonType.kCircle
                    ElseIf FUpdateBalloon.HoseBalloonCtrl.RbtnOval.Checked = True Then
                        HoseBalloonStyle = Settings.EnumBalloonType.kOval
                    ElseIf FUpdateBalloon.HoseBalloonCtrl.RbtnRectangle.Checked = True Then
                        HoseBalloonStyle = Settings.EnumBalloonType.kRectangle
                    ElseIf FUpdateBalloon.HoseBalloonCtrl.RbtnRoundedRectangle.Checked = True Then
                        HoseBalloonStyle = Settings.EnumBalloonType.kRoundedRectangle
                    ElseIf FUpdateBalloon.HoseBalloonCtrl.RbtnHexagon.Checked = True Then
                        HoseBalloonStyle = Settings.EnumBalloonType.kHexagon
                    ElseIf FUpdateBalloon.HoseBalloonCtrl.RbtnNone.Checked = True Then
                        HoseBalloonStyle = Settings.EnumBalloonType.kNone
                    End If

                    ' In the dialog path, UseCurntBalloonType and IncludeChild come straight from
                    ' the checkboxes, independent of whether the selection contains a subsystem.
                    UseCurntBalloonType = FUpdateBalloon.ChkUseCurntBalloonType.Checked
                    IncludeChild = FUpdateBalloon.ChkIncludeChild.Checked
                    Update = True
                End If
                FUpdateBalloon = Nothing
            End If
            If Update = True Then
                ' Balloons are redrawn first. The objects manager then updates with the full,
                ' unfiltered selection.
                ModifyBalloons(acDoc, oSelSymbolObjIds, BalloonStyle, SubSystemBalloonStyle, AccessoryBalloonStyle, HoseBalloonStyle, UseCurntBalloonType, oSymbolProperty, IncludeChild)
                HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystemIgnorePartsList(oSelSymbolObjIds)
            End If
        Else
            MsgBox(oResManager.GetString("NoValidSymbolSelected"), MsgBoxStyle.OkOnly, oResManager.GetString("UpdateBalloon"))
        End If
    End Sub

    ''' <summary>
    ''' Writes the main, subsystem and accessory balloon types into the given settings object and
    ''' persists it to the document through CUtility.SaveData.
    ''' </summary>
    Private Sub SaveBalloonStyles(ByVal acDoc As Document,
                                  ByVal oHyDwSetting As Settings,
                                  ByVal BalloonType As Settings.EnumBalloonType,
                                  ByVal SubSystemBalloonType As Settings.EnumBalloonType,
                                  ByVal AccessoryBalloonType As Settings.EnumBalloonType)
        oHyDwSetting.BalloonType = BalloonType
        oHyDwSetting.SubSystemBalloonType = SubSystemBalloonType
        oHyDwSetting.AccessoryBalloonType = AccessoryBalloonType
        CUtility.SaveData(oHyDwSetting, acDoc)
    End Sub

    ''' <summary>
    ''' Returns True as soon as one selected entity is a valid subsystem. It returns False for an
    ''' empty collection, when no entity qualifies, or when an AutoCAD exception aborts the
    ''' read-only transaction.
    ''' </summary>
    Private Function CheckSubsystemAvailable(ByVal SymbolsID As ObjectIdCollection,
                                    ByVal oSymbolProperty As SymbolProperty,
                                    ByVal acDoc As Document) As Boolean
        Using Tr As Transaction = acDoc.Database.TransactionManager.StartTransaction
            Try
                For Each ObjId As ObjectId In SymbolsID
                    Dim oEntity As Entity = Tr.GetObject(ObjId, OpenMode.ForRead)
                    If oSymbolProperty.IsValidSubSystem(oEntity) = True Then
                        ' The transaction is committed before the early return. The Using block
                        ' then disposes it as the method exits.
                        Tr.Commit()
                        Return True
                    End If
                Next
                Tr.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                Tr.Abort()
            End Try
        End Using
        Return False
    End Function

    ''' <summary>
    ''' One transaction covers all selected symbols, so an AutoCAD exception anywhere discards every
    ''' balloon change from this run. A subsystem gets its own balloon in SubSystemBalloonStyle.
    ''' When UpdateChild is set, each block reference or polyline in its block definition is redrawn
    ''' with the hose or main type.
    ''' </summary>
    Private Sub ModifyBalloons(ByVal acDoc As Document,
                               ByVal SymbolObjIds As ObjectIdCollection,
                               ByVal BalloonStyle As Settings.EnumBalloonType,
                               ByVal SubSystemBalloonStyle As Settings.EnumBalloonType,
                               ByVal AccessoryBalloonStyle As Settings.EnumBalloonType,
                               ByVal HoseBalloonStyle As Settings.EnumBalloonType,
                               ByVal UseCurntBalloonType As Boolean,
                               ByVal SymbolProperty As SymbolProperty,
                               ByVal UpdateChild As Boolean)
        Using Tr As Transaction = acDoc.Database.TransactionManager.StartTransaction
            ' The document lock is taken inside the transaction's Using block and released before
            ' the transaction is disposed. The draw routines receive ObjectIds and modify the
            ' database under this lock.
            Using DocLock As DocumentLock = acDoc.LockDocument()
                Try
                    For Each ObjId As ObjectId In SymbolObjIds
                        Dim oEntity As Entity = Tr.GetObject(ObjId, OpenMode.ForRead)
                        ' The subsystem itself is drawn with IsSubsystem:=False, so it takes the
                        ' top-level DrawBalloon path, but with the subsystem type. Its children
                        ' below use IsSubsystem:=True.
                        If SymbolProperty.IsValidSubSystem(oEntity) = True Then
                            ModifySingleSymbolsBalloons(acDoc, oEntity, SubSystemBalloonStyle, AccessoryBalloonStyle, UseCurntBalloonType, SymbolProperty, IsSubsystem:=False)

                            If UpdateChild = True Then
                                ' This assumes a valid subsystem is a BlockReference, since its
                                ' block table record is opened next.
                                Dim oBlockRef As BlockReference = oEntity
                                Dim oBlockTable As BlockTableRecord = Tr.GetObject(oBlockRef.BlockTableRecord, OpenMode.ForRead)
                                ' The loop walks the entities of the block definition, not the
                                ' reference, so every child in the definition is visited. Block
                                ' references that are hoses get the hose type; other block
                                ' references and polylines get the main type; all other entity
                                ' types are skipped.
                                For Each BlckObjectId As ObjectId In oBlockTable
                                    Dim oSubEntityDB As DBObject = Tr.GetObject(BlckObjectId, OpenMode.ForRead)
                                    If TypeOf oSubEntityDB Is BlockReference Then
                                        Dim oBlockRefSub As BlockReference = oSubEntityDB
                                        If SymbolProperty.IsHose(oBlockRefSub) = True Then
                                            ModifySingleSymbolsBalloons(acDoc, oBlockRefSub, HoseBalloonStyle, AccessoryBalloonStyle, UseCurntBalloonType, SymbolProperty, IsSubsystem:=True)
                                        Else
                                            ModifySingleSymbolsBalloons(acDoc, oBlockRefSub, BalloonStyle, AccessoryBalloonStyle, UseCurntBalloonType, SymbolProperty, IsSubsystem:=True)
                                        End If
                                    ElseIf TypeOf oSubEntityDB Is Polyline Then
                                        ' Polylines are passed on without further checks here.
                                        ' ModifySingleSymbolsBalloons decides through
                                        ' IsValidSymbol and IsEnvelope whether anything is drawn.
                                        ModifySingleSymbolsBalloons(acDoc, oSubEntityDB, BalloonStyle, AccessoryBalloonStyle, UseCurntBalloonType, SymbolProperty, IsSubsystem:=True)
                                    End If
                                Next
                                oBlockTable.Dispose()
                                'Delete balloon
                                SymbolProperty.DeleteAllUnUsedBalloonsforSubSystem(oEntity)
                            End If
                        Else
                            ' A selected entity that is not a subsystem is checked for being a
                            ' hose. Hoses get the hose type and all others get the main type, in
                            ' both cases as top-level symbols.
                            If SymbolProperty.IsHose(oEntity) = True Then
                                ModifySingleSymbolsBalloons(acDoc, oEntity, HoseBalloonStyle, AccessoryBalloonStyle, UseCurntBalloonType, SymbolProperty, IsSubsystem:=False)
                            Else
                                ModifySingleSymbolsBalloons(acDoc, oEntity, BalloonStyle, AccessoryBalloonStyle, UseCurntBalloonType, SymbolProperty, IsSubsystem:=False)
                            End If
                        End If
                    Next
                    ' Unused balloons are removed after every symbol has been redrawn and before
                    ' commit, so the cleanup sees the final state. UpdateScreen and Regen then
                    ' show the committed result.
                    SymbolProperty.DeleteAllUnUsedBalloons()
                    Tr.Commit()
                    acDoc.Editor.UpdateScreen()
                    acDoc.Editor.Regen()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' Only AutoCAD runtime exceptions are caught here. They roll back all changes
                    ' from this run; other exception types propagate out of the command.
                    Tr.Abort()
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' IsSubsystem means the entity is a child inside a subsystem definition. Children use the
    ''' envelope or subsystem-child draw methods, and top-level symbols use DrawBalloon.
    ''' UseCurntBalloonType picks the overloads without a style. Accessory balloons are then drawn
    ''' for each accessory read from the symbol.
    ''' </summary>
    Private Sub ModifySingleSymbolsBalloons(ByVal acDoc As Document,
                                            ByVal oEntity As Entity,
                                            ByVal BalloonStyle As Settings.EnumBalloonType,
                                            ByVal AccessoryBalloonStyle As Settings.EnumBalloonType,
                                            ByVal UseCurntBalloonType As Boolean,
                                            ByVal SymbolProperty As SymbolProperty,
                                            ByVal IsSubsystem As Boolean)
        ' AutoCAD exceptions are swallowed here, so one failing symbol skips its remaining
        ' balloons without aborting ModifyBalloons' transaction for the others.
        Try
            ' Entities that are not valid symbols, such as plain polylines found among subsystem
            ' children, are left untouched.
            If SymbolProperty.IsValidSymbol(oEntity) = True Then
                If IsSubsystem = True Then
                    If SymbolProperty.IsEnvelope(oEntity) = True Then
                        If UseCurntBalloonType = True Then
                            SymbolProperty.DrawEnvelopeBalloonForChild(oEntity.ObjectId)
                        Else
                            SymbolProperty.DrawEnvelopeBalloonForChild(oEntity.ObjectId, BalloonStyle)
                        End If
                    Else
                        If UseCurntBalloonType = True Then
                            SymbolProperty.DrawBalloonForSubsystemChild(oEntity.ObjectId)
                        Else
                            SymbolProperty.DrawBalloonForSubsystemChild(oEntity.ObjectId, BalloonStyle)
                        End If
                    End If
                Else
                    If UseCurntBalloonType = True Then
                        ' IsSubsystem is always False in this branch, so DrawBalloon always
                        ' receives False from this method.
                        SymbolProperty.DrawBalloon(oEntity.ObjectId, IsSubsystem)
                    Else
                        SymbolProperty.DrawBalloon(oEntity.ObjectId, BalloonStyle, IsSubsystem)
                    End If
                End If
                Dim oAccessories As New HyDrawSystem.Accessories
                ' If this returns Nothing, the symbol gets no accessory balloons. Otherwise each
                ' accessory index becomes one balloon tag.
                oAccessories = FunctionsAndVariables.ReadSymbolAccessories(SymbolProperty, oEntity.ObjectId, acDoc)
                If oAccessories IsNot Nothing Then
                    ' The tag name is "AccessoryID" followed by the zero-based index. A symbol
                    ' with 3 accessories produces AccessoryID0, AccessoryID1 and AccessoryID2.
                    For i As Integer = 0 To oAccessories.Count - 1
                        If TypeOf oEntity Is BlockReference Then
                            ' For block references, one visibility check on the symbol covers all
                            ' its accessories. If it fails, no accessory balloon is drawn for that
                            ' symbol.
                            If SymbolProperty.IsAccessoryIDVisible(oEntity.ObjectId) = True Then
                                If IsSubsystem = True Then
                                    If UseCurntBalloonType = True Then
                                        SymbolProperty.DrawAccssryBalloonForSubsystemChild(oEntity.ObjectId, "AccessoryID" & i)
                                    Else
                                        SymbolProperty.DrawAccssryBalloonForSubsystemChild(oEntity.ObjectId, "AccessoryID" & i, AccessoryBalloonStyle)
                                    End If
                                Else
                                    ' The test here is written as UseCurntBalloonType = False, the
                                    ' reverse of the subsystem branch above. The mapping is the
                                    ' same: an explicit style when current types are not kept, and
                                    ' the overload with True as its second argument when they are.
                                    If UseCurntBalloonType = False Then
                                        SymbolProperty.DrawAccssryBalloon(oEntity.ObjectId, "AccessoryID" & i, AccessoryBalloonStyle, IsSubsystem)
                                    Else
                                        SymbolProperty.DrawAccssryBalloon(oEntity.ObjectId, True, "AccessoryID" & i, IsSubsystem)
                                    End If
                                End If
                            End If
                        ElseIf TypeOf oEntity Is Polyline And SymbolProperty.IsEnvelope(oEntity) = True Then
                            ' For envelope polylines, only the visibility of AccessoryID0 is
                            ' checked, and it governs every accessory index. If AccessoryID0 is
                            ' hidden, no accessory balloon is drawn for that envelope, even if it
                            ' has more accessories.
                            If SymbolProperty.IsEnvelopeAccessoryVisible(oEntity.ObjectId, "AccessoryID0") = True Then
                                If IsSubsystem = True Then
                                    If UseCurntBalloonType = False Then
                                        SymbolProperty.DrawEnvelopeAccssryBalloonForChild(oEntity.ObjectId, "AccessoryID" & i, AccessoryBalloonStyle)
                                    Else
                                        SymbolProperty.DrawEnvelopeAccssryBalloonForChild(oEntity.ObjectId, "AccessoryID" & i)
                                    End If
                                Else
                                    If UseCurntBalloonType = False Then
                                        SymbolProperty.DrawAccssryBalloon(oEntity.ObjectId, "AccessoryID" & i, AccessoryBalloonStyle, IsSubsystem)
                                    Else
                                        SymbolProperty.DrawAccssryBalloon(oEntity.ObjectId, True, "AccessoryID" & i, IsSubsystem)
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
#End Region

End Class
