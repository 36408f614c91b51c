' Validates and saves the settings form: each tab's controls are checked, then copied into the
' shared oConfig and oUtility objects and persisted. Each Validate function stops at the first bad
' value, shows a localized message, selects the matching tab page and tree node where it does so,
' focuses the offending control and returns False. SaveSettings calls every tab's save routine in
' a fixed order and only then hands oConfig and the active document acDoc to CUtility.SaveData, so
' each save routine must have written its values before that final call. Most save routines
' swallow exceptions, so a failure keeps the values assigned before it and skips the rest of that
' routine without telling the user.
Imports HyDrawCAD2021_Utility.Settings
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Partial Public Class NewfSettings
    Inherits System.Windows.Forms.Form

#Region " function to check the Validity of data in controls "

    '''<summary>
    '''Function to check the validity of Lists 
    '''return false if any of the data is invalid
    '''</summary>
    '''<remarks></remarks>
    Private Function ValidateListsData() As Boolean
        ' Zero and negative sizes are both rejected. The checks run top to bottom and the first
        ' failure returns, so only one message is shown per attempt even if several sizes are
        ' wrong.
        If Convert.ToDouble(ListsCtl1.PartListTextSize.Value) <= 0 Then
            MsgBox(resManager.GetString("TextSizeShouldNotBeZero"), MsgBoxStyle.OkOnly, msgCaption)
            ListsCtl1.PartListTextSize.Focus()
            Return False
        End If
        ' The row and column checks run between the part list and port list size checks, and a
        ' False from either ends validation before the remaining text sizes are examined.
        If ValidateRowNumberInListsData() = False Then
            Return False
        End If
        If ValidateColumnNumberInListsData() = False Then
            Return False
        End If
        If Convert.ToDouble(ListsCtl1.PortListTextSize.Value) <= 0 Then
            MsgBox(resManager.GetString("TextSizeShouldNotBeZero"), MsgBoxStyle.OkOnly, msgCaption)
            ListsCtl1.PortListTextSize.Focus()
            Return False
        End If

        If Convert.ToDouble(ListsCtl1.HoseAssemblyListTextSize.Value) <= 0 Then
            MsgBox(resManager.GetString("TextSizeShouldNotBeZero"), MsgBoxStyle.OkOnly, msgCaption)
            ListsCtl1.HoseAssemblyListTextSize.Focus()
            Return False
        End If

        If Convert.ToDouble(ListsCtl1.NetListTextSize.Value) <= 0 Then
            MsgBox(resManager.GetString("TextSizeShouldNotBeZero"), MsgBoxStyle.OkOnly, msgCaption)
            ListsCtl1.NetListTextSize.Focus()
            Return False
        End If

        If Convert.ToDouble(ListsCtl1.ActuationListTextSize.Value) <= 0 Then
            MsgBox(resManager.GetString("TextSizeShouldNotBeZero"), MsgBoxStyle.OkOnly, msgCaption)
            ListsCtl1.ActuationListTextSize.Focus()
            Return False
        End If

        If Convert.ToDouble(ListsCtl1.DesignNoteTextSize.Value) <= 0 Then
            MsgBox(resManager.GetString("TextSizeShouldNotBeZero"), MsgBoxStyle.OkOnly, msgCaption)
            ListsCtl1.DesignNoteTextSize.Focus()
            Return False
        End If
        Return True
    End Function

    '''<summary>
    '''Function to check the validity of ERP Connections
    '''return false if any of the data is invalid
    '''</summary>
    '''<remarks></remarks>
    Private Function ValidateERPSettings() As Boolean
        ' Only the online ERP choice is checked here; a blank online path passes, and so does the
        ' local choice.
        If ErpSettingsCtl1.RadMyLocal.Checked Then
            If ErpSettingsCtl1.TxtLocalERPPath.Text.Trim <> "" Then
            End If
        Else
            If ErpSettingsCtl1.RadERP.Checked Then
                If ErpSettingsCtl1.TxtERPPath.Text.Trim <> "" Then
                    ' Exit Function leaves the Boolean result at its default, so an invalid URL
                    ' returns False after the ERP page is shown with the path box focused.
                    If Not ErpSettingsCtl1.CheckValidURL(ErpSettingsCtl1.TxtERPPath.Text.Trim) Then
                        MsgBox(resManager.GetString("EnterValidERPURLpath"), MsgBoxStyle.OkOnly, msgCaption)
                        TabHyDrawOption.SelectedIndex = 0
                        TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("UpdateFromExcel")
                        ErpSettingsCtl1.TxtERPPath.Focus()
                        Exit Function
                    End If
                End If
            End If
        End If
        Return True
    End Function

    '''<summary>
    '''Function to check whether atleast one of
    '''externalport is checked or not, return false otherwise
    '''</summary>
    '''<remarks></remarks>
    Private Function ValidateExternalPortSettings() As Boolean
        ' Returns True as soon as any one of the six shape boxes is checked; only when all six are
        ' clear does it warn and return False. Unlike the other checks, this message uses the
        ' form's own title as its caption.
        If ExtrnalPortCtl1.chkCircle.Checked Then
            Return True
        ElseIf ExtrnalPortCtl1.chkOval.Checked Then
            Return True
        ElseIf ExtrnalPortCtl1.ChkRectangle.Checked Then
            Return True
        ElseIf ExtrnalPortCtl1.ChkSquare.Checked Then
            Return True
        ElseIf ExtrnalPortCtl1.ChkDline.Checked Then
            Return True
        ElseIf ExtrnalPortCtl1.ChkCustom.Checked Then
            Return True
        Else
            MsgBox(resManager.GetString("NoExternalPortIsSelected"), MsgBoxStyle.OkOnly, Me.Text)
            TabHyDrawOption.SelectedIndex = 0
            TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("ExternalPort")
            Return False
        End If
    End Function
    '''<summary>
    '''Function to check whether any of
    '''Itemid is empty or not, return false otherwise
    '''</summary>
    '''<remarks></remarks>
    Private Function ValidateItemIDTabSettings() As Boolean
        ' The compared text is not trimmed, so an ID made only of spaces passes. The component ID
        ' is checked before the hose ID, so when both are empty only the component message
        ' appears.
        If ItemIDCtl1.TxtCompItemID.Text = String.Empty Then
            MsgBox(resManager.GetString("PleaseEnterTheStartingItemID"), MsgBoxStyle.OkOnly, Me.Text)
            TabHyDrawOption.SelectedIndex = 1
            TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("ItemId")
            ItemIDCtl1.TxtCompItemID.Focus()
            Return False
        ElseIf ItemIDCtl1.TxtHoseID.Text = String.Empty Then
            MsgBox(resManager.GetString("PleaseEnterTheStartingHoseID"), MsgBoxStyle.OkOnly, Me.Text)
            TabHyDrawOption.SelectedIndex = 1
            TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("ItemId")
            ItemIDCtl1.TxtHoseID.Focus()
            Return False
        End If
        Return True
    End Function
#End Region

#Region " Function to save the data in  controls "

    ''' <summary>
    ''' Each step copies one tab into oConfig or oUtility. The list control saves its own data
    ''' first, and SaveData runs last so it persists everything gathered above. Connection settings
    ''' are passed to CUtility separately rather than through oConfig.
    ''' </summary>
    Private Sub SaveSettings()
        ListsCtl1.SaveListsSettings()

        SaveMiscellaneousSettings()

        SaveTitleBlock()

        SaveUnits()

        SaveItemIDTabSettings()

        SaveConnectionLineData()

        SavePortsettings()

        SaveDataPath()

        SaveConnectionSettings()

        SaveERPSettings()

        SaveGaugePortSettings()

        SaveDisplaySettings()

        SaveBalloonTabSettings()

        SaveSearchCriteriaSettings()

        SaveMDToolPath()

        HyDrawCAD2021_Utility.CUtility.SaveData(oConfig, acDoc)
    End Sub

    Sub SaveMiscellaneousSettings()
        Try
            ' ToOle stores the button's background color as an OLE color integer rather than a
            ' Color object.
            oConfig.EnvelopeLineColor = System.Drawing.ColorTranslator.ToOle(MiscDocClt1.ButtEnvelopeColor.BackColor)
            oConfig.EnvelopeLineType = MiscDocClt1.ComEnvelopeLineType.Text
            oConfig.EnvelopeLineLayer = MiscDocClt1.ComEnvelopeLayer.Text

            ' Any non-numeric or blank scale falls back to 1 instead of failing the save.
            If IsNumeric(MiscDocClt1.TxtEnvelopeLineTypeScale.Text.Trim) = True Then
                oConfig.EnvelopeLineTypeScale = CDbl(MiscDocClt1.TxtEnvelopeLineTypeScale.Text.Trim)
            Else
                oConfig.EnvelopeLineTypeScale = 1
            End If

            ' The combo's selected position indexes LineWeightMetric, so the combo items and that
            ' table must stay in the same order.
            oConfig.EnvelopeLineWeight = CDbl(LineWeightMetric(MiscDocClt1.ComboEnvLweight.SelectedIndex))

            ' The stored flag is the inverse of the check box, while SetSymbolColor at the end of
            ' this method receives the check box value unchanged.
            oConfig.ChangeSymbolColor = Not MiscDocClt1.chkChangeSymbolColor.Checked

            'Misc App Tab Data
            oConfig.PropertyManagerLoadAtStartup = MiscAppCtl1.ChkPropertyLoadbehavior.Checked
            oConfig.ExplorerLoadAtStartup = MiscAppCtl1.ChkExplorerLoadbehavior.Checked
            oConfig.ISOElementLoadAtStartup = MiscAppCtl1.ChkISOElementLoad.Checked
            oConfig.UseCommandLine = MiscAppCtl1.ChkCommandLine.Checked

            If UnitsCtl1.RadImperial.Checked Then
                oConfig.ItemNoTextSizeIN = Convert.ToDouble(MiscDocClt1.NumericItemID.Text)
                oConfig.DisplayTextSizeIN = Convert.ToDouble(MiscDocClt1.NumericDisplayProp.Text)
                oConfig.SolenoidTextSizeIN = Convert.ToDouble(MiscDocClt1.NumericSolTextProp.Text)
            Else
                oConfig.ItemNoTextSizeMM = Convert.ToDouble(MiscDocClt1.NumericItemID.Text)
                oConfig.DisplayTextSizeMM = Convert.ToDouble(MiscDocClt1.NumericDisplayProp.Text)
                oConfig.SolenoidTextSizeMM = Convert.ToDouble(MiscDocClt1.NumericSolTextProp.Text)
            End If

            ' US naming stores 0 and any other choice stores 1. Each branch passes True for the
            ' text layer that matches the chosen style and False for the other layer.
            If MiscDocClt1.RadUs.Checked Then
                oConfig.SolinoidNamingStyle = 0
                ChangeSolinoidLayer("ISO_TEX_DES_EU", False)
                ChangeSolinoidLayer("ISO_TEX_DES_US", True)

            Else
                oConfig.SolinoidNamingStyle = 1
                ChangeSolinoidLayer("ISO_TEX_DES_EU", True)
                ChangeSolinoidLayer("ISO_TEX_DES_US", False)
            End If
            SetSymbolColor(MiscDocClt1.chkChangeSymbolColor.Checked)
        Catch ex As System.Exception

        End Try


    End Sub

    ''' <summary>
    ''' Applies the color choice to the drawing in acDoc through a new LayerSettings instance,
    ''' calling ChangeSymbolTOColor when IsColor is True and ChangeSymbolToNonColor otherwise.
    ''' </summary>
    Private Sub SetSymbolColor(ByVal IsColor As Boolean)
        Dim oLayerSetting As New HyDrawCAD2021_Utility.LayerSettings
        If IsColor Then
            oLayerSetting.ChangeSymbolTOColor(acDoc)
        Else
            oLayerSetting.ChangeSymbolToNonColor(acDoc)
        End If
    End Sub
    Private Sub SaveBalloonTabSettings()
        Try
            ' Each of the four balloon groups follows the same pattern. If no radio button in a
            ' group is checked, that balloon type keeps its previous value.
            If BallloonCtl1.CompBalloonCtrl.RbtnCircle.Checked Then
                oConfig.BalloonType = EnumBalloonType.kCircle
            ElseIf BallloonCtl1.CompBalloonCtrl.RbtnOval.Checked Then
                oConfig.BalloonType = EnumBalloonType.kOval
            ElseIf BallloonCtl1.CompBalloonCtrl.RbtnRectangle.Checked Then
                oConfig.BalloonType = EnumBalloonType.kRectangle
            ElseIf BallloonCtl1.CompBalloonCtrl.RbtnRoundedRectangle.Checked Then
                oConfig.BalloonType = EnumBalloonType.kRoundedRectangle
            ElseIf BallloonCtl1.CompBalloonCtrl.RbtnHexagon.Checked Then
                oConfig.BalloonType = EnumBalloonType.kHexagon
            ElseIf BallloonCtl1.CompBalloonCtrl.RbtnNone.Checked Then
                oConfig.BalloonType = EnumBalloonType.kNone
            End If

            If BallloonCtl1.SubSystemBalloonCtrl.RbtnCircle.Checked Then
                oConfig.SubSystemBalloonType = EnumBalloonType.kCircle
            ElseIf BallloonCtl1.SubSystemBalloonCtrl.RbtnOval.Checked Then
                oConfig.SubSystemBalloonType = EnumBalloonType.kOval
            ElseIf BallloonCtl1.SubSystemBalloonCtrl.RbtnRectangle.Checked Then
                oConfig.SubSystemBalloonType = EnumBalloonType.kRectangle
            ElseIf BallloonCtl1.SubSystemBalloonCtrl.RbtnRoundedRectangle.Checked Then
                oConfig.SubSystemBalloonType = EnumBalloonType.kRoundedRectangle
            ElseIf BallloonCtl1.SubSystemBalloonCtrl.RbtnHexagon.Checked Then
                oConfig.SubSystemBalloonType = EnumBalloonType.kHexagon
            ElseIf BallloonCtl1.SubSystemBalloonCtrl.RbtnNone.Checked Then
                oConfig.SubSystemBalloonType = EnumBalloonType.kNone
            End If

            If BallloonCtl1.AccessoryBalloonCtrl.RbtnCircle.Checked Then
                oConfig.AccessoryBalloonType = EnumBalloonType.kCircle
            ElseIf BallloonCtl1.AccessoryBalloonCtrl.RbtnOval.Checked Then
                oConfig.AccessoryBalloonType = EnumBalloonType.kOval
            ElseIf BallloonCtl1.AccessoryBalloonCtrl.RbtnRectangle.Checked Then
                oConfig.AccessoryBalloonType = EnumBalloonType.kRectangle
            ElseIf BallloonCtl1.AccessoryBalloonCtrl.RbtnRoundedRectangle.Checked Then
                oConfig.AccessoryBalloonType = EnumBalloonType.kRoundedRectangle
            ElseIf BallloonCtl1.AccessoryBalloonCtrl.RbtnHexagon.Checked Then
                oConfig.AccessoryBalloonType = EnumBalloonType.kHexagon
            ElseIf BallloonCtl1.AccessoryBalloonCtrl.RbtnNone.Checked Then
                oConfig.AccessoryBalloonType = EnumBalloonType.kNone
            End If

            If BallloonCtl1.HoseBalloonCtrl.RbtnCircle.Checked Then
                oConfig.HoseBalloonType = EnumBalloonType.kCircle
            ElseIf BallloonCtl1.HoseBalloonCtrl.RbtnOval.Checked Then
                oConfig.HoseBalloonType = EnumBalloonType.kOval
            ElseIf BallloonCtl1.HoseBalloonCtrl.RbtnRectangle.Checked Then
                oConfig.HoseBalloonType = EnumBalloonType.kRectangle
            ElseIf BallloonCtl1.HoseBalloonCtrl.RbtnRoundedRectangle.Checked Then
                oConfig.HoseBalloonType = EnumBalloonType.kRoundedRectangle
            ElseIf BallloonCtl1.HoseBalloonCtrl.RbtnHexagon.Checked Then
                oConfig.HoseBalloonType = EnumBalloonType.kHexagon
            ElseIf BallloonCtl1.HoseBalloonCtrl.RbtnNone.Checked Then
                oConfig.HoseBalloonType = EnumBalloonType.kNone
            End If
            ' Portballoon is stored as the inverse of the check box: checked saves False,
            ' unchecked saves True.
            If BallloonCtl1.ChkPortBalloons.Checked Then
                oConfig.Portballoon = False
            Else
                oConfig.Portballoon = True
            End If

        Catch ex As System.Exception

        End Try
    End Sub

    Private Sub SaveConnectionSettings()
        Try
            ' Every value is read from the internet settings control and trimmed, so leading and
            ' trailing spaces are removed even from the password.
            Dim Host As String = String.Empty
            Dim Auth As Boolean
            Dim Proxy As Boolean
            Dim PORT As String = String.Empty
            Dim UserName As String = String.Empty
            Dim Password As String = String.Empty
            If InternetSettingCtl1.ChkAuth.Checked Then
                Auth = True
            Else
                Auth = False
            End If


            If InternetSettingCtl1.RadProxy.Checked Then
                Proxy = True
            Else
                Proxy = False
            End If
            Host = InternetSettingCtl1.TxtHost.Text.Trim
            PORT = InternetSettingCtl1.TxtPort.Text.Trim
            UserName = InternetSettingCtl1.TxtUserName.Text.Trim
            Password = InternetSettingCtl1.TxtPwd.Text.Trim

            ' This local CUtility instance is separate from the oUtility that SaveERPSettings
            ' writes to. The proxy settings are handed straight to it and are not stored in
            ' oConfig.
            Dim oUtility As New HyDrawCAD2021_Utility.CUtility

            oUtility.SaveConnectionSettings(Auth, Proxy, Host, PORT, UserName, Password)
            oUtility = Nothing
        Catch ex As System.Exception
        End Try
    End Sub

    Private Sub SaveTitleBlock()
        Try
            ' A blank title or border name keeps the previous name, but the template path is
            ' always overwritten, even with an empty string.
            If DrawingTemplateCtl1.TxtTitleName.Text.Trim <> "" Then
                oConfig.TitleBlockName = DrawingTemplateCtl1.TxtTitleName.Text
            End If


            If DrawingTemplateCtl1.TxtBoderName.Text.Trim <> "" Then
                oConfig.TitleBoderName = DrawingTemplateCtl1.TxtBoderName.Text
            End If


            oConfig.TitleBlockPath = DrawingTemplateCtl1.TxtPath.Text


            ' The unit is read from oConfig.DrawingUnit rather than from the units radio button,
            ' so the grid string goes to whichever size field matches the stored unit at the time
            ' this runs.
            If oConfig.DrawingUnit = EnumUnitType.kImperial Then

                oConfig.TitleInchSize = DrawingTemplateCtl1.GetSttringFromDatagrid
            Else
                oConfig.TitleMMSize = DrawingTemplateCtl1.GetSttringFromDatagrid
            End If
        Catch ex As System.Exception
        End Try
    End Sub


    Private Sub SaveERPSettings()
        Try

            ' ERP settings go to oUtility, not oConfig. If neither source is selected the online
            ' flag is unchanged, and a blank path keeps the path saved before.
            If ErpSettingsCtl1.RadMyLocal.Checked Then
                oUtility.ERPIsOnline = False
                If ErpSettingsCtl1.TxtLocalERPPath.Text.Trim <> "" Then
                    oUtility.ERPPath = ErpSettingsCtl1.TxtLocalERPPath.Text
                End If
            Else
                If ErpSettingsCtl1.RadERP.Checked Then
                    oUtility.ERPIsOnline = True
                    If ErpSettingsCtl1.TxtERPPath.Text.Trim <> "" Then
                        oUtility.ERPOnlinePath = ErpSettingsCtl1.TxtERPPath.Text
                    End If

                End If
            End If

            ' If neither search option is selected, the search mode keeps its previous value.
            If ErpSettingsCtl1.RadModelCode.Checked Then
                oUtility.ERPSearchUsingModelCode = True
            Else
                If ErpSettingsCtl1.RadPartNo.Checked Then
                    oUtility.ERPSearchUsingModelCode = False
                End If
            End If
        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' This outer Try guards the name and shape assignments. An exception there skips any
    ''' assignments after it without a message.
    ''' </summary>
    Private Sub SaveGaugePortSettings()
        Try
            ' CDbl throws on non-numeric text. In that case a message is shown, the distances not
            ' yet assigned keep their earlier values, and the names below are still saved.
            Try
                If UnitsCtl1.RadImperial.Checked Then
                    oConfig.PortDistanceIN = CDbl(GaugePortCtl1.TxtDstfrmPort.Text)
                    oConfig.ConnectionDistanceIN = CDbl(GaugePortCtl1.TxtConnDist.Text)
                Else
                    oConfig.PortDistanceMM = CDbl(GaugePortCtl1.TxtDstfrmPort.Text)
                    oConfig.ConnectionDistanceMM = CDbl(GaugePortCtl1.TxtConnDist.Text)
                End If
            Catch exDist As System.Exception
                MsgBox(exDist.Message, MsgBoxStyle.OkOnly, msgCaption)
            End Try
            oConfig.GaugePortPrefix = GaugePortCtl1.TxtGaugePrefix.Text
            oConfig.GaugePortType = GaugePortCtl1.cmbGaugePortType.Text
            oConfig.GaugePortSize = GaugePortCtl1.cmbGaugePortSize.Text

            ' The shape name comes from each heading button's Tag, which can hold an image file
            ' name rather than a plain shape name.
            Dim OpenShape As String = CStr(GaugePortCtl1.OpenPortUserControl.BtnHeading.Tag)
            Dim CloseShape As String = CStr(GaugePortCtl1.ClosePortUserControl.BtnHeading.Tag)

            ' When the tag contains ".gif", only the file name without its extension is kept, so
            ' "Plug.gif" is saved as "Plug". The test is case-sensitive, so a tag ending in ".GIF"
            ' is stored unchanged.
            If OpenShape.Contains(".gif") Then OpenShape = IO.Path.GetFileNameWithoutExtension(OpenShape)
            If CloseShape.Contains(".gif") Then CloseShape = IO.Path.GetFileNameWithoutExtension(CloseShape)
            oConfig.GaugeOpenPortShapeName = OpenShape
            oConfig.GaugeClosePortShapeName = CloseShape
        Catch ex As System.Exception
        End Try
    End Sub
#End Region
End Class
