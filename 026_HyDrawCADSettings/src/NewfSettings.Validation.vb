' Checks the values typed into the settings form's child controls before they are accepted. Each
' function covers one area: library data paths, the MDTools path, drawing template names,
' connection display sizes, internet/proxy settings, and the part list start column and row. Each
' one stops at the first problem it finds, shows a localized message from resManager, moves focus
' to the offending box and returns False; otherwise it returns True. Checks run in a fixed order,
' so earlier checks guard later conversions such as CDbl and CInt. Nothing is saved here; the
' functions only read control text and flags on CommonFunc.oUtility.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices

Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_DataInterface
Imports System.IO

Partial Public Class NewfSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validates the three library locations. The branch depends on
    ''' CommonFunc.oUtility.UseSQLLibrary and, when that is off, on whether the local or the
    ''' corporate radio button is chosen. Blank checks come before existence checks, so an empty box
    ''' always gets the "blank" message rather than a "does not exist" one. Values are trimmed
    ''' first, so a box holding only spaces counts as blank.
    ''' </summary>
    Private Function ValidateData() As Boolean
        ' In SQL mode only the folders are checked, not the .mdb files. The component data path
        ' only has to be non-empty here; its folder is not tested for existence.
        Dim bSQLSelected As Boolean = CommonFunc.oUtility.UseSQLLibrary
        If bSQLSelected Then

            ' Every failure in this function shows the message, selects a tab on TabHyDrawOption,
            ' selects the "LibraryPath" tree node, and focuses the box at fault. The user lands on
            ' the field that needs fixing.
            If DataPathCtl1.TextCompDataPath.Text.Trim = String.Empty Then
                MsgBox(resManager.GetString("ComponentDataPathIsBlank"), MsgBoxStyle.OkOnly, msgCaption)
                Me.TabHyDrawOption.SelectedIndex = 0
                TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("LibraryPath")
                DataPathCtl1.TextCompDataPath.Focus()
                Return False
            ElseIf DataPathCtl1.TextLibraryDataPath.Text.Trim = String.Empty Then
                MsgBox(resManager.GetString("SymbolLibraryPathIsEmpty"), MsgBoxStyle.OkOnly, msgCaption)
                Me.TabHyDrawOption.SelectedIndex = 0
                TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("LibraryPath")
                DataPathCtl1.TextLibraryDataPath.Focus()
                Return False
            ElseIf DataPathCtl1.TextStackDataPath.Text.Trim = String.Empty Then
                MsgBox(resManager.GetString("SubSystemsPathIsEmpty"), MsgBoxStyle.OkOnly, msgCaption)
                Me.TabHyDrawOption.SelectedIndex = 0
                TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("LibraryPath")
                DataPathCtl1.TextStackDataPath.Focus()
                Return False
            ElseIf Directory.Exists(DataPathCtl1.TextLibraryDataPath.Text.Trim) = False Then
                MsgBox(resManager.GetString("LibraryDataFolderDoesNotExist"), MsgBoxStyle.OkOnly, msgCaption)
                Me.TabHyDrawOption.SelectedIndex = 0
                TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("LibraryPath")
                DataPathCtl1.TextLibraryDataPath.Focus()
                Return False
            ElseIf Directory.Exists(DataPathCtl1.TextStackDataPath.Text.Trim) = False Then
                MsgBox(resManager.GetString("SubSystemsFolderDoesNotExist"), MsgBoxStyle.OkOnly, msgCaption)
                Me.TabHyDrawOption.SelectedIndex = 0
                TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("LibraryPath")
                DataPathCtl1.TextStackDataPath.Focus()
                Return False

            ElseIf Directory.Exists(DataPathCtl1.TextLibraryDataPath.Text.Trim & "\Miscellaneous Symbols") = False Then
                MsgBox(resManager.GetString("InvalidSymbolLibraryFolderHyDrawSymbolsFolderDoesNotExist"), MsgBoxStyle.OkOnly, msgCaption)
                Me.TabHyDrawOption.SelectedIndex = 1
                TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("LibraryPath")
                DataPathCtl1.TextLibraryDataPath.Focus()
                Return False

            End If

        Else
            ' Local mode checks the component, symbol and subsystem boxes in three passes: all
            ' non-empty, then all existing folders, then the expected content inside each folder.
            If DataPathCtl1.RBtnLocalLibrary.Checked = True Then
                If DataPathCtl1.TextCompDataPath.Text.Trim = String.Empty Then
                    MsgBox(resManager.GetString("ComponentDataPathIsBlank"), MsgBoxStyle.OkOnly, msgCaption)
                    Me.TabHyDrawOption.SelectedIndex = 0
                    TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("LibraryPath")
                    DataPathCtl1.TextCompDataPath.Focus()
                    Return False
                ElseIf DataPathCtl1.TextLibraryDataPath.Text.Trim = String.Empty Then
                    MsgBox(resManager.GetString("SymbolLibraryPathIsEmpty"), MsgBoxStyle.OkOnly, msgCaption)
                    Me.TabHyDrawOption.SelectedIndex = 0
                    TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("LibraryPath")
                    DataPathCtl1.TextLibraryDataPath.Focus()
                    Return False
                ElseIf DataPathCtl1.TextStackDataPath.Text.Trim = String.Empty Then
                    MsgBox(resManager.GetString("SubSystemsPathIsEmpty"), MsgBoxStyle.OkOnly, msgCaption)
                    Me.TabHyDrawOption.SelectedIndex = 0
                    TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("LibraryPath")
                    DataPathCtl1.TextStackDataPath.Focus()
                    Return False

                ElseIf Directory.Exists(DataPathCtl1.TextCompDataPath.Text.Trim) = False Then
                    MsgBox(resManager.GetString("DataFolderDoesNotExist"), MsgBoxStyle.OkOnly, msgCaption)
                    Me.TabHyDrawOption.SelectedIndex = 0
                    TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("LibraryPath")
                    DataPathCtl1.TextCompDataPath.Focus()
                    Return False

                ElseIf Directory.Exists(DataPathCtl1.TextLibraryDataPath.Text.Trim) = False Then
                    MsgBox(resManager.GetString("LibraryDataFolderDoesNotExist"), MsgBoxStyle.OkOnly, msgCaption)
                    Me.TabHyDrawOption.SelectedIndex = 0
                    TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("LibraryPath")
                    DataPathCtl1.TextLibraryDataPath.Focus()
                    Return False
                ElseIf Directory.Exists(DataPathCtl1.TextStackDataPath.Text.Trim) = False Then
                    MsgBox(resManager.GetString("SubSystemsFolderDoesNotExist"), MsgBoxStyle.OkOnly, msgCaption)
                    Me.TabHyDrawOption.SelectedIndex = 0
                    TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("LibraryPath")
                    DataPathCtl1.TextStackDataPath.Focus()
                    Return False
                ElseIf File.Exists(DataPathCtl1.TextCompDataPath.Text.Trim & "\HyDrawData.mdb") = False Then
                    MsgBox(resManager.GetString("InvalidDataLibraryFolderDataFileDoesNotExist"), MsgBoxStyle.OkOnly, msgCaption)
                    DataPathCtl1.TextCompDataPath.Focus()
                    Return False
                ElseIf Directory.Exists(DataPathCtl1.TextLibraryDataPath.Text.Trim & "\Miscellaneous Symbols") = False Then
                    MsgBox(resManager.GetString("InvalidSymbolLibraryFolderHyDrawSymbolsFolderDoesNotExist"), MsgBoxStyle.OkOnly, msgCaption)
                    Me.TabHyDrawOption.SelectedIndex = 1
                    TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("LibraryPath")
                    DataPathCtl1.TextLibraryDataPath.Focus()
                    Return False
                ElseIf File.Exists(DataPathCtl1.TextStackDataPath.Text.Trim & "\MenuData\SubsystemData.mdb") = False Then
                    MsgBox(resManager.GetString("InvalidSubSystemsFolderSubSystemDataDoesNotExist"), MsgBoxStyle.OkOnly, msgCaption)
                    DataPathCtl1.TextStackDataPath.Focus()
                    Return False
                End If
            Else
                ' This is corp
                If DataPathCtl1.TextCorporateDataPath.Text.Trim = String.Empty Then
                    MsgBox(resManager.GetString("ComponentDataPathIsBlank"), MsgBoxStyle.OkOnly, msgCaption)
                    Me.TabHyDrawOption.SelectedIndex = 0
                    TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("LibraryPath")
                    DataPathCtl1.TextCorporateDataPath.Focus()
                    Return False
                ElseIf DataPathCtl1.TextCorporateSymLibPath.Text.Trim = String.Empty Then
                    MsgBox(resManager.GetString("SymbolLibraryPathIsEmpty"), MsgBoxStyle.OkOnly, msgCaption)
                    Me.TabHyDrawOption.SelectedIndex = 0
                    TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("LibraryPath")
                    DataPathCtl1.TextCorporateSymLibPath.Focus()
                    Return False
                ElseIf DataPathCtl1.TextCorporateSubSysPath.Text.Trim = String.Empty Then
                    MsgBox(resManager.GetString("SubSystemsPathIsEmpty"), MsgBoxStyle.OkOnly, msgCaption)
                    Me.TabHyDrawOption.SelectedIndex = 0
                    TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("LibraryPath")
                    DataPathCtl1.TextCorporateSubSysPath.Focus()
                    Return False
                ElseIf Directory.Exists(DataPathCtl1.TextCorporateDataPath.Text.Trim) = False Then
                    MsgBox(resManager.GetString("DataFolderDoesNotExist"), MsgBoxStyle.OkOnly, msgCaption)
                    Me.TabHyDrawOption.SelectedIndex = 0
                    TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("LibraryPath")
                    DataPathCtl1.TextCorporateDataPath.Focus()
                    Return False

                ElseIf Directory.Exists(DataPathCtl1.TextCorporateSymLibPath.Text.Trim) = False Then
                    MsgBox(resManager.GetString("LibraryDataFolderDoesNotExist"), MsgBoxStyle.OkOnly, msgCaption)
                    Me.TabHyDrawOption.SelectedIndex = 0
                    TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("LibraryPath")
                    DataPathCtl1.TextCorporateSymLibPath.Focus()
                    Return False
                ElseIf Directory.Exists(DataPathCtl1.TextCorporateSubSysPath.Text.Trim) = False Then
                    MsgBox(resManager.GetString("SubSystemsFolderDoesNotExist"), MsgBoxStyle.OkOnly, msgCaption)
                    Me.TabHyDrawOption.SelectedIndex = 0
                    TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("LibraryPath")
                    DataPathCtl1.TextCorporateSubSysPath.Focus()
                    Return False
                ElseIf File.Exists(DataPathCtl1.TextCorporateDataPath.Text.Trim & "\HyDrawData.mdb") = False Then
                    MsgBox(resManager.GetString("InvalidDataLibraryFolderDataFileDoesNotExist"), MsgBoxStyle.OkOnly, msgCaption)
                    DataPathCtl1.TextCorporateDataPath.Focus()
                    Return False
                ElseIf Directory.Exists(DataPathCtl1.TextCorporateSymLibPath.Text.Trim & "\Miscellaneous Symbols") = False Then
                    MsgBox(resManager.GetString("InvalidSymbolLibraryFolderHyDrawSymbolsFolderDoesNotExist"), MsgBoxStyle.OkOnly, msgCaption)
                    Me.TabHyDrawOption.SelectedIndex = 1
                    TreeAppSetting.SelectedNode = TreeAppSetting.Nodes("LibraryPath")
                    DataPathCtl1.TextCorporateSymLibPath.Focus()
                    Return False
                ElseIf File.Exists(DataPathCtl1.TextCorporateSubSysPath.Text.Trim & "\MenuData\SubsystemData.mdb") = False Then
                    MsgBox(resManager.GetString("InvalidSubSystemsFolderSubSystemDataDoesNotExist"), MsgBoxStyle.OkOnly, msgCaption)
                    DataPathCtl1.TextCorporateSubSysPath.Focus()
                    Return False
                End If
            End If
        End If

        ' Reached only when no branch above returned False.
        Return True
    End Function

    ''' <summary>
    ''' Checks the MDTools library path only when the MDTools SQL library is not in use. A blank
    ''' path is accepted. A non-blank path must name an existing folder. This message uses the
    ''' form's own Text as its caption instead of msgCaption.
    ''' </summary>
    Private Function ValidateMDToolsData() As Boolean
        If CommonFunc.oUtility.UseMDToolsSQLLibrary = False Then
            If Not MdToolsLibraryCtl1.TextMDToolPath.Text.Trim = String.Empty Then
                If Directory.Exists(MdToolsLibraryCtl1.TextMDToolPath.Text.Trim) = False Then
                    MsgBox(resManager.GetString("MdtoolsLibraryPathDoesNotExist"), MsgBoxStyle.OkOnly, Me.Text)
                    MdToolsLibraryCtl1.TextMDToolPath.Focus()
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Rejects a title block name equal to the border name, ignoring case. For example, "Title" and
    ''' "TITLE" are both lowered to "title" and match. Two blank names also count as equal and are
    ''' rejected. No focus is set on failure.
    ''' </summary>
    Private Function ValidateDrawingTemplate() As Boolean
        If DrawingTemplateCtl1.TxtTitleName.Text.ToLowerInvariant = DrawingTemplateCtl1.TxtBoderName.Text.ToLowerInvariant Then
            MsgBox(resManager.GetString("TitleBlockNameAndBorderNameCannotBeSame"), MsgBoxStyle.OkOnly, msgCaption)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Validates the connection display sizes in two passes. First, all three boxes must be
    ''' numeric. Only then does CDbl run on them, so the conversions below never see non-numeric
    ''' text.
    ''' </summary>
    Private Function ValidateConnData() As Boolean
        If Not IsNumeric(Me.ConnectionDocCtl1.TxtJumperSize.Text.Trim) Then
            MsgBox(resManager.GetString("JumperSizeShouldBeNumeric"), MsgBoxStyle.OkOnly, msgCaption)
            Me.ConnectionDocCtl1.TxtJumperSize.Focus()
            Return False
        ElseIf Not IsNumeric(Me.ConnectionDocCtl1.TxtDotSize.Text.Trim) Then
            MsgBox(resManager.GetString("DotSizeShouldBeNumeric"), MsgBoxStyle.OkOnly, msgCaption)
            Me.ConnectionDocCtl1.TxtDotSize.Focus()
            Return False
        ElseIf Not IsNumeric(Me.ConnectionDocCtl1.TxtMinLength.Text.Trim) Then
            MsgBox(resManager.GetString("MinimumConnectionLenghtToInsertDualDisplayTextShouldBeNumeric"), MsgBoxStyle.OkOnly, msgCaption)
            Me.ConnectionDocCtl1.TxtMinLength.Focus()
            Return False
        ElseIf CDbl(Me.ConnectionDocCtl1.TxtMinLength.Text.Trim) <= 0 Then
            MsgBox(resManager.GetString("MinimumConnectionLenghtToInsertDualDisplayTextShouldBeGreaterThanZero"), MsgBoxStyle.OkOnly, msgCaption)
            Me.ConnectionDocCtl1.TxtMinLength.Focus()
            Return False
        ElseIf CDbl(Me.ConnectionDocCtl1.TxtJumperSize.Text.Trim) <= 0 Then
            MsgBox(resManager.GetString("JumperSizeShouldNotBeZero"), MsgBoxStyle.OkOnly, msgCaption)
            Me.ConnectionDocCtl1.TxtJumperSize.Focus()
            Return False
        ElseIf CDbl(Me.ConnectionDocCtl1.TxtDotSize.Text.Trim) <= 0 Then
            MsgBox(resManager.GetString("DotSizeShouldNotBeZero"), MsgBoxStyle.OkOnly, msgCaption)
            Me.ConnectionDocCtl1.TxtDotSize.Focus()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Validates the internet settings. A proxy requires both host and port. Outside proxy mode,
    ''' host and port are optional, but if either is filled, the other must be too. Authentication
    ''' requires a user name and a password.
    ''' </summary>
    Private Function validateConnSettinsData() As Boolean

        ' With proxy selected, both boxes must be non-empty. The port's numeric check happens in
        ' the blocks below, which run whether or not proxy is selected.
        If InternetSettingCtl1.RadProxy.Checked = True Then
            If InternetSettingCtl1.TxtHost.Text.Trim = "" Then
                MsgBox(resManager.GetString("EnterHost"), MsgBoxStyle.OkOnly, msgCaption)
                InternetSettingCtl1.TxtHost.Focus()
                Return False
            ElseIf InternetSettingCtl1.TxtPort.Text.Trim = "" Then
                MsgBox(resManager.GetString("EnterHost"), MsgBoxStyle.OkOnly, msgCaption)
                InternetSettingCtl1.TxtPort.Focus()
                Return False
            End If
        End If
        ' Applies even when proxy is not selected, so a leftover host value still forces a numeric
        ' port. For example, host "srv" with port "80a" fails IsNumeric and is rejected.
        If InternetSettingCtl1.TxtHost.Text.Trim <> "" Then
            If InternetSettingCtl1.TxtPort.Text.Trim = "" Then
                MsgBox(resManager.GetString("EnterHost"), MsgBoxStyle.OkOnly, msgCaption)
                InternetSettingCtl1.TxtPort.Focus()
                Return False
            ElseIf Not IsNumeric(InternetSettingCtl1.TxtPort.Text.Trim) Then
                MsgBox(resManager.GetString("PortShouldBeNumericValue"), MsgBoxStyle.OkOnly, msgCaption)
                InternetSettingCtl1.TxtPort.Focus()
                Return False
            End If
        End If
        ' Mirrors the block above from the port side, so a port without a host is rejected. The
        ' two blocks together make host and port an all-or-nothing pair.
        If InternetSettingCtl1.TxtPort.Text.Trim <> "" Then
            If InternetSettingCtl1.TxtHost.Text.Trim = "" Then
                MsgBox(resManager.GetString("EnterHost"), MsgBoxStyle.OkOnly, msgCaption)
                InternetSettingCtl1.TxtHost.Focus()
                Return False
            ElseIf Not IsNumeric(InternetSettingCtl1.TxtPort.Text.Trim) Then
                MsgBox(resManager.GetString("PortShouldBeNumericValue"), MsgBoxStyle.OkOnly, msgCaption)
                InternetSettingCtl1.TxtPort.Focus()
                Return False
            End If
        End If
        ' With authentication on, the first block demands a non-blank user name and then a
        ' non-blank password. The second block checks the same pair starting from the password
        ' side. Only trimmed text is tested, so space-only entries count as empty.
        If InternetSettingCtl1.ChkAuth.Checked = True Then
            If InternetSettingCtl1.TxtUserName.Text.Trim <> "" Then
                If InternetSettingCtl1.TxtPwd.Text.Trim = "" Then
                    MsgBox(resManager.GetString("EnterPassword"), MsgBoxStyle.OkOnly, msgCaption)
                    InternetSettingCtl1.TxtPwd.Focus()
                    Return False
                End If
            Else
                MsgBox(resManager.GetString("EnterUsername"), MsgBoxStyle.OkOnly, msgCaption)
                InternetSettingCtl1.TxtUserName.Focus()
                Return False
            End If
            If InternetSettingCtl1.TxtPwd.Text.Trim <> "" Then
                If InternetSettingCtl1.TxtUserName.Text.Trim = "" Then
                    MsgBox(resManager.GetString("EnterUsername"), MsgBoxStyle.OkOnly, msgCaption)
                    InternetSettingCtl1.TxtUserName.Focus()
                    Return False
                End If
            Else
                MsgBox(resManager.GetString("EnterPassword"), MsgBoxStyle.OkOnly, msgCaption)
                InternetSettingCtl1.TxtPwd.Focus()
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns True only when the whole string is one or more ASCII letters, because the pattern is
    ''' anchored at both ends. "AB" matches, while "A1", "" and "Ä" do not. The function has no
    ''' declared return type, so its result comes back as an Object holding a Boolean.
    ''' </summary>
    Private Function IsAlphabetic(ByVal str As String)
        Dim oRegex As New System.Text.RegularExpressions.Regex("^[a-zA-Z]+$")
        IsAlphabetic = oRegex.IsMatch(str)
    End Function

    ''' <summary>
    ''' Accepts a part list start column given either as a positive whole number or as letters. A
    ''' blank box is allowed. Numeric input is tested for decimals and range; anything non-numeric
    ''' must be purely alphabetic.
    ''' </summary>
    Private Function ValidateColumnNumberInListsData() As Boolean
        If ListsCtl1.PartListStartColTxt.Text <> "" Then
            If IsNumeric(ListsCtl1.PartListStartColTxt.Text) = True Then
                ' Rejects any text containing "." or ",", even when it is numeric. For example,
                ' "3.0" passes IsNumeric but is refused here. Or evaluates both Contains calls,
                ' which is harmless here because neither can throw.
                If (ListsCtl1.PartListStartColTxt.Text.Contains(".")) Or (ListsCtl1.PartListStartColTxt.Text.Contains(",")) Then
                    MsgBox(resManager.GetString("ColumnNumberCanNotBeADecimalValue"), MsgBoxStyle.OkOnly, msgCaption)
                    ListsCtl1.PartListStartColTxt.Focus()
                    Return False
                End If
                ' The magnitude test runs first, and OrElse short-circuits, so CInt only sees
                ' values within Integer range. For example, "3000000000" gives 3E9 > 2147483647
                ' and fails before CInt could overflow. "-5" passes the magnitude test and then
                ' fails because CInt gives -5 <= 0.
                If Math.Abs(CDbl(ListsCtl1.PartListStartColTxt.Text)) > Integer.MaxValue OrElse CInt(ListsCtl1.PartListStartColTxt.Text) <= 0 Then
                    MsgBox(resManager.GetString("ColumnNumberCanOnlyBeGreaterThanZero"), MsgBoxStyle.OkOnly, msgCaption)
                    ListsCtl1.PartListStartColTxt.Focus()
                    Return False
                End If
            ElseIf IsAlphabetic(ListsCtl1.PartListStartColTxt.Text) = False Then
                MsgBox(resManager.GetString("ColumnNumberCanEitherBeNumericOrAlphabetic"), MsgBoxStyle.OkOnly, msgCaption)
                ListsCtl1.PartListStartColTxt.Focus()
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Validates the part list start row, which must be numeric, blank being allowed. Unlike the
    ''' column check, letters are rejected outright. The text is not trimmed, and it is passed as-is
    ''' to IsNumeric, CDbl and CInt.
    ''' </summary>
    Private Function ValidateRowNumberInListsData() As Boolean
        If ListsCtl1.PartListStartRowTxt.Text <> "" Then
            If Not IsNumeric(ListsCtl1.PartListStartRowTxt.Text) Then
                MsgBox(resManager.GetString("RowNumberCanOnlyBeNumeric"), MsgBoxStyle.OkOnly, msgCaption)
                ListsCtl1.PartListStartRowTxt.Focus()
                Return False
            End If
            ' Decimal separators are refused after the numeric test, so "2.5" gets the decimal
            ' message rather than the numeric one.
            If (ListsCtl1.PartListStartRowTxt.Text.Contains(".")) Or (ListsCtl1.PartListStartRowTxt.Text.Contains(",")) Then
                MsgBox(resManager.GetString("RowNumberCanNotBeADecimalValue"), MsgBoxStyle.OkOnly, msgCaption)
                ListsCtl1.PartListStartRowTxt.Focus()
                Return False
            End If
            ' Same overflow guard as the column check: the CDbl magnitude test short-circuits
            ' ahead of CInt. For example, "7" passes, while "0" and "-1" are rejected as not
            ' greater than zero.
            If Math.Abs(CDbl(ListsCtl1.PartListStartRowTxt.Text)) > Integer.MaxValue OrElse CInt(ListsCtl1.PartListStartRowTxt.Text) <= 0 Then
                MsgBox(resManager.GetString("RowNumberCanOnlyBeGreaterThanZero"), MsgBoxStyle.OkOnly, msgCaption)
                ListsCtl1.PartListStartRowTxt.Focus()
                Return False
            End If
        End If

        Return True
    End Function
End Class
