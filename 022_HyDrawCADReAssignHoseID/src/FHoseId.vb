' Renumbers the item IDs of the hose symbols handed to the form and redraws their balloons in the
' active AutoCAD drawing. On Load the form reads the naming style, balloon type and start number
' from the Settings object. It then shows either the ISO panel (installation, medium, circuit) or
' the general start-number panel. The generate button validates the input and calls ReadHoses,
' which loads the symbols, orders them left to right and places identical ones side by side.
' AssignHoseID or AssignHoseIDAsPerComponent then computes and writes the IDs, after which the
' last ID is saved, the part list is refreshed and the settings are stored. The shared ResManager
' must be set through SetResourceManager before any instance is built, and GetInstance allows only
' one form at a time.
Imports Autodesk.AutoCAD.ApplicationServices
Imports RenneRo
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD_ObjectsManager.HyDrawObjectsManager
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_InsertSymbol.SymbolProperty
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD2021_Utility.Settings
Imports HyDrawSystem
Imports System.ComponentModel
''' <summary>
''' Both numbering methods share the 1-based arrays filled by ReadHoses. Slot 0 of each array is
''' never filled, and totalSymbol is both the hose count and the last valid index.
''' </summary>
Friend Class FHoseID
    Inherits System.Windows.Forms.Form

    Private BlockFound As Boolean
    ''' <summary>
    ''' One entry per hose symbol or per accessory on a hose. For accessories, SymbolObjID is the
    ''' host hose's ObjectId, which is how IsAccessoryPresent and AddPrefix find them. CompID and
    ''' Prefix are only filled on accessory entries, by AddPrefix.
    ''' </summary>
    Structure ModelInfo
        Dim ModelCode As String         'Model Code
        Dim SymbolObjID As ObjectId     'Symbol ObjectID
        Dim PinX As Double              'X Coordinate
        Dim PinY As Double              'Y Coordinate
        Dim CompID As String
        Dim Prefix As String
        Dim AccessoryID As String       'Accessory ID
        Dim ComponentType As String     'Component Type
        Dim ComponentTypeGroup As String
        Dim IsSubSystem As Boolean
    End Structure
    ''' <summary>
    ''' Hose symbols, indexed 1 to totalSymbol, ordered by ReadHoses so that the numbering loops
    ''' only need to compare each entry with its neighbour.
    ''' </summary>
    Private ArrComponents() As ModelInfo
    ''' <summary>
    ''' Accessories of the hoses, indexed 1 to CompAccryCount. Several entries share one SymbolObjID
    ''' when a hose carries more than one accessory.
    ''' </summary>
    Private ArrComponentAccessories() As ModelInfo
    ''' <summary>
    ''' Property names taken from the hose list. CheckIdenticalSymbol compares only these, and
    ''' treats every pair as different when this is Nothing.
    ''' </summary>
    Private oHoseListColumns As Collection
    ''' <summary>
    ''' Number of accessory entries read, which is also the last used index of
    ''' ArrComponentAccessories.
    ''' </summary>
    Private CompAccryCount As Short
    ''' <summary>
    ''' Number of hoses read, which is also the highest used index of ArrComponents; being a Short,
    ''' it cannot exceed 32767.
    ''' </summary>
    Private totalSymbol As Short
    ''' <summary>
    ''' Holds the hose being moved while ReadHoses shifts entries to group identical symbols.
    ''' </summary>
    Private tempArrayshape As ModelInfo
    ''' <summary>
    ''' ISO mode only: installation, circuit and medium are joined in front of the running number,
    ''' e.g. installation 2, medium H, circuit 5 and number 3 give 2-H5.3.
    ''' </summary>
    Private installationNumber As String
    Private circuitNumber As String
    Private MediumCode As String
    ''' <summary>
    ''' Text put between an item number and its accessory sub-ID, chosen from the ItemIDSeparator
    ''' setting: a dash, a dot or nothing.
    ''' </summary>
    Private ItemIdSeparator As String
    Private IsAccerySubIDNumeric As Boolean
    ''' <summary>
    ''' The single open form; set by GetInstance and cleared again in the Disposed handler.
    ''' </summary>
    Private Shared myInstance As FHoseID
    Private OnamingStyle As Settings.EnumNamingStyle        'Get the naming style from HydrawCAD Setting
    Private BalloonStyle As Settings.EnumBalloonType        'Get the Balloon style from HydrawCAD Setting
    ''' <summary>
    ''' Running counter kept as text. Increment keeps its width, so 009 becomes 010, while a plain +
    ''' 1 adds numerically and gives 10.
    ''' </summary>
    Private NumberStartAt As String
    ''' <summary>
    ''' The hoses selected by the caller; read by ReadHoses and passed to the part list update.
    ''' </summary>
    Private SymbolObjIds As ObjectIdCollection
    Private acDoc As Document
    Private oHyDwSetting As Settings
    Private oSymbolProperty As SymbolProperty
    Private ISOItemCodeIndexColl As Collection
    ''' <summary>
    ''' Shared by all instances and used in the constructor, so SetResourceManager must run first;
    ''' otherwise the constructor throws and GetInstance returns Nothing.
    ''' </summary>
    Shared resManager As ResManager
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub
    ''' <summary>
    ''' Keeps the selected symbol IDs and the settings object for Load and the numbering code, then
    ''' localises the control texts.
    ''' </summary>
    Public Sub New(ByVal SymbolsId As ObjectIdCollection, ByVal mvrHyDwSetting As HyDrawCAD2021_Utility.Settings)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        SymbolObjIds = SymbolsId
        oHyDwSetting = mvrHyDwSetting
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub
    ''' <summary>
    ''' Returns a new form only when none exists. A second call while one is alive, or a failing
    ''' constructor, gives Nothing, so callers must test the result.
    ''' </summary>
    Public Shared Function GetInstance(ByVal SymbolsId As ObjectIdCollection, ByVal mvrHyDwSetting As HyDrawCAD2021_Utility.Settings) As FHoseID
        If myInstance Is Nothing Then
            Try
                myInstance = New FHoseID(SymbolsId, mvrHyDwSetting)
                Return myInstance
            Catch ex As Exception
                Return Nothing
            End Try
        Else
            Return Nothing
        End If
    End Function
    Private Sub CommandCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Runs the whole renumbering: validate input, pick balloon style and separator, load the hose
    ''' list columns and medium code, read and order the hoses, assign IDs, then save state and
    ''' close. Any exception is swallowed without a message; if it happens after the buttons are
    ''' disabled, the form stays open with both buttons off.
    ''' </summary>
    Private Sub CommandGenerateItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandGenerateItem.Click
        Dim oHoseList As HyDrawCAD_HoseList.HoseList
        Dim CircuitNum As Int32
        Try
            ' Reset so that ISO mode, which never reads txtStartWith, starts from 0; the general
            ' branch overwrites it below.
            NumberStartAt = "0"

            ' ISO input applies only when the naming style is ISO and hose IDs follow the
            ' component rule. The circuit is required and the installation is optional.
            If OnamingStyle = Settings.EnumNamingStyle.kISOStyle And oHyDwSetting.HoseItemIDSameAsComponent Then
                If TxtCircuit.Text = String.Empty Then
                    MsgBox(resManager.GetString("EnterCircuitNumber"),, Me.Text)
                    Exit Sub
                Else
                    circuitNumber = TxtCircuit.Text
                End If
                ' A blank or whitespace-only installation becomes empty, so no installation part
                ' or dash is added to the ID.
                If TxtInstallation.Text.Trim = String.Empty Then
                    installationNumber = String.Empty
                Else
                    installationNumber = TxtInstallation.Text
                End If
                If Not installationNumber = String.Empty Then
                    installationNumber = installationNumber
                End If
            Else
                If txtStartWith.Text.Trim = "" Then
                    MsgBox(resManager.GetString("PleaseEnterTheStartingHoseID"),, Me.Text)
                    txtStartWith.Focus()
                    Exit Sub
                End If

                ' NumberStartAt is a String, so the parsed Int32 is written back as text: 007
                ' becomes 7. Non-numeric or too large input is rejected here.
                If Int32.TryParse(txtStartWith.Text, NumberStartAt) = False Then
                    MsgBox(resManager.GetString("EnterAValidNumber"),, Me.Text)
                    txtStartWith.SelectAll()
                    txtStartWith.Focus()
                    Exit Sub
                End If
            End If

            ' The buttons stay disabled while the drawing is updated. DoEvents in the numbering
            ' loops keeps the form painting, and this stops a second click from starting another
            ' run meanwhile.
            CommandCancel.Enabled = False
            CommandGenerateItem.Enabled = False

            ' If no radio button is checked, BalloonStyle keeps the value read from the settings
            ' in Load.
            If CompBalloonCtrl.RbtnCircle.Checked = True Then
                BalloonStyle = Settings.EnumBalloonType.kCircle
            ElseIf CompBalloonCtrl.RbtnOval.Checked = True Then
                BalloonStyle = Settings.EnumBalloonType.kOval
            ElseIf CompBalloonCtrl.RbtnRectangle.Checked = True Then
                BalloonStyle = Settings.EnumBalloonType.kRectangle
            ElseIf CompBalloonCtrl.RbtnRoundedRectangle.Checked = True Then
                BalloonStyle = Settings.EnumBalloonType.kRoundedRectangle
            ElseIf CompBalloonCtrl.RbtnHexagon.Checked = True Then
                BalloonStyle = Settings.EnumBalloonType.kHexagon
            ElseIf CompBalloonCtrl.RbtnNone.Checked = True Then
                BalloonStyle = Settings.EnumBalloonType.kNone
            End If

            If oHyDwSetting.ItemIDSeparator = Settings.EnumItemIDSeparator.kDash Then
                ItemIdSeparator = "-"
            ElseIf oHyDwSetting.ItemIDSeparator = Settings.EnumItemIDSeparator.kDot Then
                ItemIdSeparator = "."
            Else
                ItemIdSeparator = String.Empty
            End If

            ' The HoseList object is needed only for its column names, which decide which
            ' properties CheckIdenticalSymbol compares.
            oHoseList = New HyDrawCAD_HoseList.HoseList
            oHoseListColumns = oHoseList.GetHoseListColumns
            oHoseList = Nothing

            ' Read before the hoses so the ISO branch of the numbering has the medium letter.
            ' Outside ISO mode the combo is never filled, so this gives an empty string.
            MediumCode = GetMediumCode()

            lblStatus.Text = resManager.GetString("ReadingHoses")
            ' Must run before either numbering method, since both use ArrComponents,
            ' ArrComponentAccessories and totalSymbol filled here.
            Call ReadHoses()
            ' AssignHoseIDAsPerComponent follows the component naming options and accessory
            ' sub-IDs; AssignHoseID follows the hose grouping, count and separator settings.
            If oHyDwSetting.HoseItemIDSameAsComponent = True Then
                Call AssignHoseIDAsPerComponent()
            Else
                Call AssignHoseID()
            End If
            ISOItemCodeIndexColl = New Collection

            Call HyDrawCAD2021_Utility.CUtility.SaveLastHoseIDUsed(txtStartWith.Text.Trim, acDoc)
            ' Refreshes the part list table for the hoses just renumbered.
            HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdatePartListTableforActiveSystem(SymbolObjIds, True)
            CommandCancel.Enabled = True

            CommandGenerateItem.Enabled = True
            lblStatus.Text = String.Empty

            If OnamingStyle <> Settings.EnumNamingStyle.kISOStyle Or Not oHyDwSetting.HoseItemIDSameAsComponent Then
                Call HyDrawCAD2021_Utility.CUtility.SaveLastHoseIDUsed(txtStartWith.Text.Trim, acDoc)
            Else
                ' In ISO mode the circuit box is advanced: the text 5 plus 1 is added as numbers,
                ' so the box shows 6. A non-numeric circuit is left as it is.
                If Int32.TryParse(circuitNumber, CircuitNum) = True Then
                    TxtCircuit.Text = (CircuitNum.ToString + 1).ToString
                End If
                CommandCancel.Text = resManager.GetString("Close")
            End If

            ' The settings are written to the drawing before the reference is dropped; the form
            ' closes right after, so the field is not read again.
            Call HyDrawCAD2021_Utility.CUtility.SaveData(oHyDwSetting, acDoc)
            oHyDwSetting = Nothing

            Me.Close()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Clearing myInstance lets GetInstance build a new form once this one is gone.
    ''' </summary>
    Private Sub FGenerateItem_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Disposed
        My.Settings.Save()
        myInstance = Nothing
    End Sub

    Private Sub FGenerateItem_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) _
       Handles Me.FormClosed
        ' The document reference is released on close; a new instance sets it again in Load.
        acDoc = Nothing
    End Sub

    ''' <summary>
    ''' Pushes the loaded BalloonStyle into the balloon control so its radio buttons match the
    ''' settings. A value not listed leaves the control as it is.
    ''' </summary>
    Private Sub LoadControl()
        If BalloonStyle = Settings.EnumBalloonType.kCircle Then
            CompBalloonCtrl.StateChanged(Settings.EnumBalloonType.kCircle)
        ElseIf BalloonStyle = Settings.EnumBalloonType.kHexagon Then
            CompBalloonCtrl.StateChanged(Settings.EnumBalloonType.kHexagon)
        ElseIf BalloonStyle = Settings.EnumBalloonType.kNone Then
            CompBalloonCtrl.StateChanged(Settings.EnumBalloonType.kNone)
        ElseIf BalloonStyle = Settings.EnumBalloonType.kOval Then
            CompBalloonCtrl.StateChanged(Settings.EnumBalloonType.kOval)
        ElseIf BalloonStyle = Settings.EnumBalloonType.kRectangle Then
            CompBalloonCtrl.StateChanged(Settings.EnumBalloonType.kRectangle)
        ElseIf BalloonStyle = Settings.EnumBalloonType.kRoundedRectangle Then
            CompBalloonCtrl.StateChanged(Settings.EnumBalloonType.kRoundedRectangle)
        End If
    End Sub
    ''' <summary>
    ''' Scales a size meant for 96 DPI to the control's horizontal DPI, e.g. 180 at 144 DPI gives
    ''' 180 × 1.5 = 270. A Nothing control returns the value unchanged, and an exception returns 0,
    ''' the default of a Double function.
    ''' </summary>
    Public Shared Function ChangeDimValueAccordingToDPI(ByVal Value As Double, ByVal oControl As Windows.Forms.Control) As Double
        Try
            Dim ratio As Double
            If Not oControl Is Nothing Then
                Dim g As System.Drawing.Graphics = oControl.CreateGraphics()
                ratio = g.DpiX / 96.0F
                ChangeDimValueAccordingToDPI = Value * ratio
                g.Dispose()
            Else
                ChangeDimValueAccordingToDPI = Value
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Settings are read here rather than in the constructor because the active document and the
    ''' sized controls are needed. Order matters: LoadControl uses the BalloonStyle set just above.
    ''' </summary>
    Private Sub FGenerateItem_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        OnamingStyle = oHyDwSetting.NamingStyle
        BalloonStyle = oHyDwSetting.HoseBalloonType

        SplitContainer1.SplitterDistance = CInt(ChangeDimValueAccordingToDPI(180, Me))

        Call LoadControl()

        ' Shows exactly one input panel: the ISO circuit and installation fields with the medium
        ' list, or the general start-number field. The test matches the one in the generate
        ' handler.
        If OnamingStyle = Settings.EnumNamingStyle.kISOStyle And oHyDwSetting.HoseItemIDSameAsComponent Then
            SplitContainerItemIDOptions.Panel1Collapsed = False
            SplitContainerItemIDOptions.Panel2Collapsed = True

            PanelISO.Visible = True
            PanelGen.Visible = False

            Call FillMediumCodeCombo()
        Else
            SplitContainerItemIDOptions.Panel1Collapsed = True
            SplitContainerItemIDOptions.Panel2Collapsed = False

            PanelISO.Visible = False
            PanelGen.Visible = True
        End If

        ' Setting this text fires txtStartWith_TextChanged, so an invalid saved start value shows
        ' its message while the form loads.
        txtStartWith.Text = RemovePrefix(oHyDwSetting.HoseItemIDStartWith)

        ' When IDs are grouped by component code, the code itself leads the ID, so the typed
        ' prefix is cleared and locked.
        If oHyDwSetting.GroupByComponentCode = True Then
            txtPrefix.Text = String.Empty
            txtPrefix.Enabled = False
        Else
            txtPrefix.Text = oHyDwSetting.HoseItemIDPrefix
            txtPrefix.Enabled = True
        End If
        ' Must exist before any numbering call, since they all read symbol data through it.
        oSymbolProperty = New SymbolProperty(acDoc)


    End Sub
    ''' <summary>
    ''' Returns what follows the last letter of the stored start value, e.g. HS012 gives 012, 12
    ''' gives 12 and AB gives an empty string. Mid is 1-based and Substring 0-based, so the letter's
    ''' 1-based position is also the 0-based start of the remainder.
    ''' </summary>
    Private Function RemovePrefix(ByVal HoseIDStartWith As String) As String
        Dim I As Short, LastLetterIndex As Short = 0
        If HoseIDStartWith = String.Empty Then Return String.Empty

        For I = Len(HoseIDStartWith) To 1 Step -1
            If Char.IsLetter(CChar(Mid(HoseIDStartWith, I, 1))) Then
                LastLetterIndex = I
                Exit For
            End If
        Next

        If LastLetterIndex = 0 Then
            Return HoseIDStartWith
        Else
            Return HoseIDStartWith.Substring(LastLetterIndex)
        End If

    End Function
    ''' <summary>
    ''' Opens its own read transaction and calls two symbols identical when every property of the
    ''' first that is a hose list column also exists on the second with the same trimmed value.
    ''' Properties that only the second symbol has are not checked, so the test is one-sided.
    ''' Missing columns or any exception give False, and the Boolean is returned as Object.
    ''' </summary>
    Private Function CheckIdenticalSymbol(ByVal oSymbol1ObjID As ObjectId, ByVal oSymbol2ObjID As ObjectId) As Object
        Dim oAcTrans As Transaction
        Dim IdenticalSymbols As Boolean = True
        Dim oBlkRef1 As BlockReference, oBlkres2 As BlockReference
        oAcTrans = acDoc.Database.TransactionManager.StartTransaction()

        Try
            oBlkRef1 = oAcTrans.GetObject(oSymbol1ObjID, OpenMode.ForRead)
            Dim oModelProp As Properties = oSymbolProperty.ReadModelProperties(oBlkRef1)

            oBlkres2 = oAcTrans.GetObject(oSymbol2ObjID, OpenMode.ForRead)
            Dim oModelProp2 As Properties = oSymbolProperty.ReadModelProperties(oBlkres2)
            If oHoseListColumns IsNot Nothing Then
                For Each oModelProperty As PropertySpec In oModelProp
                    If oHoseListColumns.Contains(oModelProperty.InternalName) Then
                        If oModelProp2.PropertyExists(oModelProperty.InternalName) Then
                            If oModelProperty.Value.Trim <> oModelProp2(oModelProperty.InternalName).Value.Trim Then
                                IdenticalSymbols = False
                                Exit For
                            End If
                        Else
                            IdenticalSymbols = False
                            Exit For
                        End If
                    End If
                Next
            Else
                IdenticalSymbols = False
            End If
            oAcTrans.Commit()
        Catch ex As Exception
            IdenticalSymbols = False
            oAcTrans.Abort()
        Finally
            oAcTrans.Dispose()
        End Try
        Return IdenticalSymbols
    End Function
    Private Sub AssignHoseID()
        Dim ReferCount() As String
        Dim CheckIdenticalCount() As String
        Dim CompTypeArray() As String
        Dim I As Short
        ' ReDim Preserve on the unset arrays just allocates indices 0 to totalSymbol; index 0 is
        ' not used.
        ReDim Preserve ReferCount(totalSymbol), CheckIdenticalCount(totalSymbol), CompTypeArray(totalSymbol)
        Dim strItemID As String = ""
        If totalSymbol > 1 Then
            For I = 1 To totalSymbol - 1
                ' The first pass also seeds entry 1 from the start number before deciding entry 2.
                If I = 1 Then
                    ReferCount(I) = NumberStartAt
                    CheckIdenticalCount(I) = 0
                    If oHyDwSetting.GroupByComponentCode Then
                        CompTypeArray(I) = oSymbolProperty.GetPropertyStoredInXRecord(ArrComponents(I).SymbolObjID, "ComponentCode")
                    End If
                    If Not oHyDwSetting.HoseGroupIdenticalItems Then
                        ' String plus 1 adds numerically, so 7 becomes 8 with no zero padding;
                        ' later steps use Increment instead.
                        NumberStartAt = NumberStartAt + 1
                        ReferCount(I + 1) = NumberStartAt
                        CheckIdenticalCount(I + 1) = 0
                    Else
                        ' ISO mode ignores the start box here: entries 1 and 2 become 1 and 2.
                        If OnamingStyle = Settings.EnumNamingStyle.kISOStyle And oHyDwSetting.HoseItemIDSameAsComponent Then
                            NumberStartAt = 1
                            ReferCount(I) = NumberStartAt
                            NumberStartAt = Increment(NumberStartAt)
                            ReferCount(I + 1) = NumberStartAt
                            CheckIdenticalCount(I + 1) = 0
                        Else
                            ' Identical neighbours either share a number and get a running
                            ' sub-index, or, when grouping by component code, count on within the
                            ' same code.
                            If CheckIdenticalSymbol(ArrComponents(I).SymbolObjID, ArrComponents(I + 1).SymbolObjID) Then
                                If oHyDwSetting.GroupByComponentCode Then
                                    ' A matching non-blank component type, compared without case,
                                    ' continues the code group, e.g. number 4 followed by the same
                                    ' type gives 5 under the same code. A different or blank type
                                    ' reads a new code and restarts at the current NumberStartAt.
                                    If UCase(ArrComponents(I).ComponentType) = UCase(ArrComponents(I + 1).ComponentType) And ArrComponents(I).ComponentType.Trim <> "" And ArrComponents(I + 1).ComponentType.Trim <> "" Then
                                        CompTypeArray(I + 1) = CompTypeArray(I)
                                        ReferCount(I + 1) = ReferCount(I) + 1
                                        CheckIdenticalCount(I + 1) = 0
                                    Else
                                        CompTypeArray(I + 1) = oSymbolProperty.GetPropertyStoredInXRecord(ArrComponents(I + 1).SymbolObjID, "ComponentCode")
                                        ReferCount(I + 1) = NumberStartAt
                                        CheckIdenticalCount(I + 1) = 0
                                    End If
                                Else
                                    ' Marks the first hose of a run as 1 so the run counts 1, 2,
                                    ' 3; e.g. three identical hoses at number 5 end with counts 1,
                                    ' 2, 3 and all keep 5.
                                    If CheckIdenticalCount(I) = 0 Then
                                        CheckIdenticalCount(I) = CheckIdenticalCount(I) + 1
                                    End If
                                    ReferCount(I + 1) = ReferCount(I)
                                    CheckIdenticalCount(I + 1) = CheckIdenticalCount(I) + 1
                                End If
                            Else
                                ' A hose not identical to its neighbour takes the next number,
                                ' keeping the width, e.g. 09 becomes 10.
                                NumberStartAt = Increment(NumberStartAt)
                                ReferCount(I + 1) = NumberStartAt
                                CheckIdenticalCount(I + 1) = 0
                            End If
                        End If
                    End If
                Else

                    ' From the second pair on the same rules apply, except that a non-identical
                    ' neighbour under component-code grouping is still judged by component type,
                    ' as for identical ones.
                    If Not oHyDwSetting.HoseGroupIdenticalItems Then
                        NumberStartAt = Increment(NumberStartAt)
                        ReferCount(I + 1) = NumberStartAt
                        CheckIdenticalCount(I + 1) = 0
                    Else
                        If OnamingStyle = Settings.EnumNamingStyle.kISOStyle And oHyDwSetting.HoseItemIDSameAsComponent Then
                            NumberStartAt = Increment(NumberStartAt)
                            ReferCount(I + 1) = NumberStartAt
                            CheckIdenticalCount(I + 1) = 0
                        Else
                            If CheckIdenticalSymbol(ArrComponents(I).SymbolObjID, ArrComponents(I + 1).SymbolObjID) Then
                                If oHyDwSetting.GroupByComponentCode Then
                                    If UCase(ArrComponents(I).ComponentType) = UCase(ArrComponents(I + 1).ComponentType) And ArrComponents(I).ComponentType.Trim <> "" And ArrComponents(I + 1).ComponentType.Trim <> "" Then
                                        CompTypeArray(I + 1) = CompTypeArray(I)
                                        ReferCount(I + 1) = ReferCount(I) + 1
                                        CheckIdenticalCount(I + 1) = 0
                                    Else
                                        CompTypeArray(I + 1) = oSymbolProperty.GetPropertyStoredInXRecord(ArrComponents(I + 1).SymbolObjID, "ComponentCode")
                                        ReferCount(I + 1) = NumberStartAt
                                        CheckIdenticalCount(I + 1) = 0
                                    End If
                                Else
                                    If CheckIdenticalCount(I) = 0 Then
                                        CheckIdenticalCount(I) = CheckIdenticalCount(I) + 1
                                    End If
                                    ReferCount(I + 1) = ReferCount(I)
                                    CheckIdenticalCount(I + 1) = CheckIdenticalCount(I) + 1
                                End If
                            Else
                                If oHyDwSetting.GroupByComponentCode Then
                                    If UCase(ArrComponents(I).ComponentType) = UCase(ArrComponents(I + 1).ComponentType) And ArrComponents(I).ComponentType.Trim <> "" And ArrComponents(I + 1).ComponentType.Trim <> "" Then
                                        CompTypeArray(I + 1) = CompTypeArray(I)
                                        ReferCount(I + 1) = ReferCount(I) + 1
                                        CheckIdenticalCount(I + 1) = 0
                                    Else
                                        CompTypeArray(I + 1) = oSymbolProperty.GetPropertyStoredInXRecord(ArrComponents(I + 1).SymbolObjID, "ComponentCode")
                                        ReferCount(I + 1) = NumberStartAt
                                        CheckIdenticalCount(I + 1) = 0
                                    End If
                                Else
                                    NumberStartAt = Increment(NumberStartAt)
                                    ReferCount(I + 1) = NumberStartAt
                                    CheckIdenticalCount(I + 1) = 0
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        ElseIf totalSymbol = 1 Then
            If OnamingStyle = Settings.EnumNamingStyle.kISOStyle And oHyDwSetting.HoseItemIDSameAsComponent Then
                ReferCount(I + 1) = NumberStartAt + 1
                NumberStartAt = NumberStartAt + 1
            Else
                If oHyDwSetting.GroupByComponentCode = True Then CompTypeArray(I + 1) = oSymbolProperty.GetPropertyStoredInXRecord(ArrComponents(I + 1).SymbolObjID, "ComponentCode")
                ReferCount(I + 1) = NumberStartAt
            End If
            CheckIdenticalCount(I + 1) = 0
        Else
            Exit Sub
        End If

        ' Any exception ends the loop without a message, so hoses after the failing one keep their
        ' old IDs.
        Try
            Dim strChildItemID As String = String.Empty
            For I = 1 To totalSymbol
                Dim oSymbolID As ObjectId = ArrComponents(I).SymbolObjID
                ' Looks up the in-memory system item by the symbol's handle so it can be kept in
                ' step with the drawing; it is Nothing when the system holds no such item.
                Dim oItem As System.Object = HyDrawCAD_ObjectsManager.HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(oSymbolID.Handle.Value.ToString)

                strChildItemID = String.Empty
                ' ISO IDs ignore grouping: installation, a dash, the trimmed medium letter, the
                ' circuit, a dot and the number, e.g. 2-H5.3, or H5.3 without an installation.
                If OnamingStyle = Settings.EnumNamingStyle.kISOStyle And oHyDwSetting.HoseItemIDSameAsComponent Then
                    If installationNumber <> "" Then
                        strChildItemID += installationNumber + "-"
                    End If
                    If MediumCode.Trim <> "" Then
                        strChildItemID += MediumCode.Trim
                    End If
                    strChildItemID += circuitNumber + "." + ReferCount(I)
                Else
                    ' Inside a run of identical hoses, the sub-index is rendered by the hose count
                    ' and separator settings: a letter (5A), a dot (5.1) or a dash (5-1). A
                    ' numeric count or other settings leave the bare number, so every hose in the
                    ' run shows the same ID. The component code leads only when both grouping by
                    ' code and same-as-component are set.
                    If CheckIdenticalCount(I) <> 0 Then
                        If oHyDwSetting.HoseGroupIdenticalItems And oHyDwSetting.HoseItemIDCount = Settings.EnumItemIDCount.kAlphabetic Then
                            If oHyDwSetting.GroupByComponentCode And oHyDwSetting.HoseItemIDSameAsComponent = True Then
                                strChildItemID = CompTypeArray(I)
                            End If
                            strChildItemID += ReferCount(I) + GetSuffixChar(CInt(CheckIdenticalCount(I)))
                        ElseIf oHyDwSetting.HoseGroupIdenticalItems And oHyDwSetting.HoseItemIDSeparator = Settings.EnumItemIDSeparator.kDot Then
                            If oHyDwSetting.GroupByComponentCode And oHyDwSetting.HoseItemIDSameAsComponent = True Then
                                strChildItemID = CompTypeArray(I)
                            End If
                            strChildItemID += ReferCount(I) + "." + CheckIdenticalCount(I)
                        ElseIf oHyDwSetting.HoseGroupIdenticalItems And oHyDwSetting.HoseItemIDSeparator = Settings.EnumItemIDSeparator.kDash Then
                            If oHyDwSetting.GroupByComponentCode And oHyDwSetting.HoseItemIDSameAsComponent = True Then
                                strChildItemID = CompTypeArray(I)
                            End If
                            strChildItemID += ReferCount(I) + "-" + CheckIdenticalCount(I)
                        ElseIf oHyDwSetting.HoseGroupIdenticalItems And oHyDwSetting.HoseItemIDCount = Settings.EnumItemIDCount.kNumeric Then
                            If oHyDwSetting.GroupByComponentCode And oHyDwSetting.HoseItemIDSameAsComponent = True Then
                                strChildItemID = CompTypeArray(I)
                            End If
                            strChildItemID += ReferCount(I)
                        Else
                            If oHyDwSetting.GroupByComponentCode And oHyDwSetting.HoseItemIDSameAsComponent = True Then
                                strChildItemID = CompTypeArray(I)
                            End If
                            strChildItemID += ReferCount(I)
                        End If
                    Else
                        ' Outside a run, the component code is put before the number when grouping
                        ' by it.
                        If oHyDwSetting.GroupByComponentCode Then
                            strChildItemID = CompTypeArray(I)
                        End If
                        strChildItemID += ReferCount(I)
                    End If
                End If

                ' Stores the ID and number on this hose's accessory entries before the ID is
                ' written; the text ReferCount is converted to Integer for this call.
                Call AddPrefix(oSymbolID, strChildItemID, ReferCount(I))
                ' The typed prefix is put in front of the whole ID in every mode, including ISO.
                Call UpadateItemID(oSymbolID, txtPrefix.Text.Trim + Trim(strChildItemID), acDoc)

                If Not oItem Is Nothing Then
                    oItem.Symbol.ItemID.Value = txtPrefix.Text.Trim + Trim(strChildItemID)
                End If

                ' Unchecked redraws with the style chosen on the form; checked redraws with the
                ' balloon type the symbol already has.
                If ChkUseCurntBalloonType.Checked = False Then
                    Call oSymbolProperty.DrawBalloon(oSymbolID, BalloonStyle, False)
                Else
                    Call oSymbolProperty.DrawBalloon(oSymbolID, False)
                End If

                lblStatus.Text = resManager.GetString("UpdatingHoses") + "... " + CStr(I) + " " + resManager.GetString("Of") +
                    " " + CStr(totalSymbol)
                ' Lets the status label repaint during long runs; the disabled buttons keep the
                ' click handler from running again meanwhile.
                System.Windows.Forms.Application.DoEvents()
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds one and left-pads with zeros to the old length, e.g. 009 gives 010, and 99 gives 100
    ''' because padding never shortens. Convert.ToUInt32 throws on signs, blanks or non-digits.
    ''' </summary>
    Private Function Increment(ByVal Ovalue As String) As String
        Dim InValue As Long
        InValue = Convert.ToUInt32(Ovalue)
        InValue += 1
        Return InValue.ToString.PadLeft(Ovalue.Length, "0")
    End Function

    ''' <summary>
    ''' Uses the same three arrays and two-loop scheme as AssignHoseID, but the rules follow the
    ''' component naming style. Sequential style, or option 0 without grouping of identical items,
    ''' never compares symbols and only counts up or groups by component code. ISO restarts at 1.
    ''' Every other style groups identical neighbours under one number with a sub-index.
    ''' </summary>
    Private Sub AssignHoseIDAsPerComponent()
        Dim ReferCount() As String
        Dim CheckIdenticalCount() As String
        Dim CompTypeArray() As String
        Dim I As Short
        ReDim Preserve ReferCount(totalSymbol), CheckIdenticalCount(totalSymbol), CompTypeArray(totalSymbol)
        Dim strItemID As String = ""
        If totalSymbol > 1 Then
            For I = 1 To totalSymbol - 1
                If I = 1 Then
                    If oHyDwSetting.GroupByComponentCode = True Then CompTypeArray(I) = oSymbolProperty.GetPropertyStoredInXRecord(ArrComponents(I).SymbolObjID, "ComponentCode")
                    ReferCount(I) = NumberStartAt
                    CheckIdenticalCount(I) = 0
                    ' VB evaluates And before Or, so this reads as (option 0 and not grouping
                    ' identical items) or sequential style.
                    If OnamingStyle = Settings.EnumNamingStyle.kOption0 And Not oHyDwSetting.CompGroupIdenticalItems Or OnamingStyle = Settings.EnumNamingStyle.kOptionSequential Then
                        If oHyDwSetting.GroupByComponentCode Then
                            If UCase(ArrComponents(I).ComponentType) = UCase(ArrComponents(I + 1).ComponentType) And ArrComponents(I).ComponentType.Trim <> "" And ArrComponents(I + 1).ComponentType.Trim <> "" Then
                                CompTypeArray(I + 1) = CompTypeArray(I)
                                ReferCount(I + 1) = ReferCount(I) + 1
                                CheckIdenticalCount(I + 1) = 0
                            Else
                                CompTypeArray(I + 1) = oSymbolProperty.GetPropertyStoredInXRecord(ArrComponents(I + 1).SymbolObjID, "ComponentCode")
                                ReferCount(I + 1) = NumberStartAt
                                CheckIdenticalCount(I + 1) = 0
                            End If
                        Else
                            NumberStartAt = Increment(NumberStartAt)
                            ReferCount(I + 1) = NumberStartAt
                            CheckIdenticalCount(I + 1) = 0
                        End If
                    ElseIf OnamingStyle = Settings.EnumNamingStyle.kISOStyle And oHyDwSetting.HoseItemIDSameAsComponent Then
                        ' ISO numbering starts at 1 on every run: entries 1 and 2 become 1 and 2.
                        NumberStartAt = "1"
                        ReferCount(I) = NumberStartAt
                        NumberStartAt = Increment(NumberStartAt)
                        ReferCount(I + 1) = NumberStartAt
                        CheckIdenticalCount(I + 1) = 0
                    Else
                        ' Identical neighbours share the number. Unlike AssignHoseID, the
                        ' component type here only chooses the code and does not change the
                        ' number.
                        If CheckIdenticalSymbol(ArrComponents(I).SymbolObjID, ArrComponents(I + 1).SymbolObjID) Then
                            If oHyDwSetting.GroupByComponentCode = True Then
                                If UCase(ArrComponents(I).ComponentType) = UCase(ArrComponents(I + 1).ComponentType) And ArrComponents(I).ComponentType.Trim <> "" And ArrComponents(I + 1).ComponentType.Trim <> "" Then
                                    CompTypeArray(I + 1) = CompTypeArray(I)
                                Else
                                    CompTypeArray(I + 1) = oSymbolProperty.GetPropertyStoredInXRecord(ArrComponents(I + 1).SymbolObjID, "ComponentCode")
                                End If
                            End If
                            ' Entry 1 was set to 0 just above, so this makes it 1 and entry 2 gets
                            ' 2.
                            CheckIdenticalCount(I) = CheckIdenticalCount(I) + 1
                            ReferCount(I + 1) = ReferCount(I)
                            CheckIdenticalCount(I + 1) = CheckIdenticalCount(I) + 1
                        Else
                            NumberStartAt = Increment(NumberStartAt)
                            ReferCount(I + 1) = NumberStartAt
                            CheckIdenticalCount(I + 1) = 0
                        End If
                    End If
                Else
                    If OnamingStyle = Settings.EnumNamingStyle.kOption0 And Not oHyDwSetting.CompGroupIdenticalItems Or OnamingStyle = Settings.EnumNamingStyle.kOptionSequential Then
                        If oHyDwSetting.GroupByComponentCode Then
                            If UCase(ArrComponents(I).ComponentType) = UCase(ArrComponents(I + 1).ComponentType) And ArrComponents(I).ComponentType.Trim <> "" And ArrComponents(I + 1).ComponentType.Trim <> "" Then
                                CompTypeArray(I + 1) = CompTypeArray(I)
                                ReferCount(I + 1) = ReferCount(I) + 1
                                CheckIdenticalCount(I + 1) = 0
                            Else
                                CompTypeArray(I + 1) = oSymbolProperty.GetPropertyStoredInXRecord(ArrComponents(I + 1).SymbolObjID, "ComponentCode")
                                ReferCount(I + 1) = NumberStartAt
                                CheckIdenticalCount(I + 1) = 0
                            End If
                        Else
                            NumberStartAt = Increment(NumberStartAt)
                            ReferCount(I + 1) = NumberStartAt
                            CheckIdenticalCount(I + 1) = 0
                        End If
                    ElseIf OnamingStyle = Settings.EnumNamingStyle.kISOStyle And oHyDwSetting.HoseItemIDSameAsComponent Then
                        NumberStartAt = Increment(NumberStartAt)
                        ReferCount(I + 1) = NumberStartAt
                        CheckIdenticalCount(I + 1) = 0
                    Else
                        If CheckIdenticalSymbol(ArrComponents(I).SymbolObjID, ArrComponents(I + 1).SymbolObjID) Then
                            If oHyDwSetting.GroupByComponentCode = True Then
                                If UCase(ArrComponents(I).ComponentType) = UCase(ArrComponents(I + 1).ComponentType) And ArrComponents(I).ComponentType.Trim <> "" And ArrComponents(I + 1).ComponentType.Trim <> "" Then
                                    CompTypeArray(I + 1) = CompTypeArray(I)
                                Else
                                    CompTypeArray(I + 1) = oSymbolProperty.GetPropertyStoredInXRecord(ArrComponents(I + 1).SymbolObjID, "ComponentCode")
                                End If
                            End If
                            ' Only the first hose of a run is raised from 0 to 1; later ones
                            ' already carry their count.
                            If CheckIdenticalCount(I) = 0 Then CheckIdenticalCount(I) = CheckIdenticalCount(I) + 1
                            ReferCount(I + 1) = ReferCount(I)
                            CheckIdenticalCount(I + 1) = CheckIdenticalCount(I) + 1
                        Else
                            ' Non-identical neighbours still share the code group when their
                            ' non-blank component types match, continuing at ReferCount plus 1.
                            ' Otherwise a new code restarts at the current NumberStartAt.
                            If oHyDwSetting.GroupByComponentCode Then
                                If UCase(ArrComponents(I).ComponentType) = UCase(ArrComponents(I + 1).ComponentType) And ArrComponents(I).ComponentType.Trim <> "" And ArrComponents(I + 1).ComponentType.Trim <> "" Then
                                    CompTypeArray(I + 1) = CompTypeArray(I)
                                    ReferCount(I + 1) = ReferCount(I) + 1
                                    CheckIdenticalCount(I + 1) = 0
                                Else
                                    CompTypeArray(I + 1) = oSymbolProperty.GetPropertyStoredInXRecord(ArrComponents(I + 1).SymbolObjID, "ComponentCode")
                                    ReferCount(I + 1) = NumberStartAt
                                    CheckIdenticalCount(I + 1) = 0
                                End If
                            Else
                                NumberStartAt = Increment(NumberStartAt)
                                ReferCount(I + 1) = NumberStartAt
                                CheckIdenticalCount(I + 1) = 0
                            End If
                        End If
                    End If
                End If
            Next
        ElseIf totalSymbol = 1 Then
            If OnamingStyle = Settings.EnumNamingStyle.kISOStyle And oHyDwSetting.HoseItemIDSameAsComponent Then
                ReferCount(I + 1) = Increment(NumberStartAt)
                NumberStartAt = Increment(NumberStartAt)
            Else
                If oHyDwSetting.GroupByComponentCode = True Then CompTypeArray(I + 1) = oSymbolProperty.GetPropertyStoredInXRecord(ArrComponents(I + 1).SymbolObjID, "ComponentCode")
                ReferCount(I + 1) = NumberStartAt
            End If
            CheckIdenticalCount(I + 1) = 0
        Else
            Exit Sub
        End If

        Try
            Dim strChildItemID As String = String.Empty
            For I = 1 To totalSymbol
                Dim oSymbolID As ObjectId = ArrComponents(I).SymbolObjID
                Dim oItem As System.Object = HyDrawCAD_ObjectsManager.HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(oSymbolID.Handle.Value.ToString)

                ' Hoses with accessories can get an extra sub-ID when DisplayItemIDAsNo1 is on.
                Dim isSymbolAttachedAccessory As Boolean = IsAccessoryPresent(oSymbolID)

                strChildItemID = String.Empty
                If OnamingStyle = Settings.EnumNamingStyle.kISOStyle And oHyDwSetting.HoseItemIDSameAsComponent Then
                    If installationNumber <> "" Then
                        strChildItemID += installationNumber + "-"
                    End If
                    If MediumCode.Trim <> "" Then
                        strChildItemID += MediumCode.Trim
                    End If

                    ' For example, H5.3 becomes H5.3-1 with a dash separator when the hose carries
                    ' an accessory.
                    If oHyDwSetting.DisplayItemIDAsNo1 And isSymbolAttachedAccessory Then
                        Dim IncremnetValue As String = "1"
                        strChildItemID += circuitNumber + "." + ReferCount(I) + ItemIdSeparator + IncremnetValue
                    Else
                        strChildItemID += circuitNumber + "." + ReferCount(I)
                    End If
                Else
                    ' Inside a run, the naming style picks the sub-index form: option 1 uses a
                    ' letter (5A), option 2 a dot (5.1), option 3 a dash (5-1), option 0 the
                    ' component count and separator settings, and other styles the bare number.
                    ' The accessory sub-ID is the separator plus 1, or plus A when
                    ' IsAccerySubIDNumeric is False.
                    If CheckIdenticalCount(I) <> 0 Then
                        If OnamingStyle = Settings.EnumNamingStyle.kOption1 Then
                            If oHyDwSetting.GroupByComponentCode = True Then
                                strChildItemID = CompTypeArray(I)
                            End If
                            If oHyDwSetting.DisplayItemIDAsNo1 And IsAccessoryPresent(oSymbolID) Then
                                Dim IncremnetValue As String = "1"
                                If Not IsAccerySubIDNumeric Then
                                    IncremnetValue = GetSuffixChar(1)
                                End If
                                strChildItemID += ReferCount(I) + GetSuffixChar(CInt(CheckIdenticalCount(I))) + ItemIdSeparator + IncremnetValue
                            Else
                                strChildItemID += ReferCount(I) + GetSuffixChar(CInt(CheckIdenticalCount(I)))
                            End If
                        ElseIf OnamingStyle = Settings.EnumNamingStyle.kOption2 Then
                            If oHyDwSetting.GroupByComponentCode = True Then
                                strChildItemID = CompTypeArray(I)
                            End If
                            If oHyDwSetting.DisplayItemIDAsNo1 And IsAccessoryPresent(oSymbolID) Then
                                Dim IncremnetValue As String = "1"
                                If Not IsAccerySubIDNumeric Then
                                    IncremnetValue = GetSuffixChar(1)
                                End If
                                strChildItemID += ReferCount(I) + "." + CheckIdenticalCount(I) + ItemIdSeparator + IncremnetValue
                            Else
                                strChildItemID += ReferCount(I) + "." + CheckIdenticalCount(I)
                            End If
                        ElseIf OnamingStyle = Settings.EnumNamingStyle.kOption3 Then
                            If oHyDwSetting.GroupByComponentCode = True Then
                                strChildItemID = CompTypeArray(I)
                            End If
                            If oHyDwSetting.DisplayItemIDAsNo1 And IsAccessoryPresent(oSymbolID) Then
                                Dim IncremnetValue As String = "1"
                                If Not IsAccerySubIDNumeric Then
                                    IncremnetValue = GetSuffixChar(1)
                                End If
                                strChildItemID += ReferCount(I) + "-" + CheckIdenticalCount(I) + ItemIdSeparator + IncremnetValue
                            Else
                                strChildItemID += ReferCount(I) + "-" + CheckIdenticalCount(I)
                            End If
                        ElseIf OnamingStyle = Settings.EnumNamingStyle.kOption0 Then
                            If oHyDwSetting.CompGroupIdenticalItems And oHyDwSetting.ComponentItemIDCount = Settings.EnumItemIDCount.kAlphabetic Then
                                If oHyDwSetting.GroupByComponentCode = True Then
                                    strChildItemID = CompTypeArray(I)
                                End If
                                If oHyDwSetting.DisplayItemIDAsNo1 And isSymbolAttachedAccessory Then
                                    Dim IncremnetValue As String = "1"
                                    If Not IsAccerySubIDNumeric Then
                                        IncremnetValue = GetSuffixChar(1)
                                    End If
                                    strChildItemID += ReferCount(I) + GetSuffixChar(CInt(CheckIdenticalCount(I))) +
                                        ItemIdSeparator + IncremnetValue
                                Else
                                    strChildItemID += ReferCount(I) + GetSuffixChar(CInt(CheckIdenticalCount(I)))
                                End If
                            ElseIf oHyDwSetting.CompGroupIdenticalItems And oHyDwSetting.ComponentItemIDSeparator = Settings.EnumItemIDSeparator.kDot Then
                                If oHyDwSetting.GroupByComponentCode = True Then
                                    strChildItemID = CompTypeArray(I)
                                End If
                                If oHyDwSetting.DisplayItemIDAsNo1 And isSymbolAttachedAccessory Then
                                    Dim IncremnetValue As String = "1"
                                    If Not IsAccerySubIDNumeric Then
                                        IncremnetValue = GetSuffixChar(1)
                                    End If
                                    strChildItemID += ReferCount(I) + "." + CheckIdenticalCount(I) +
                                        ItemIdSeparator + IncremnetValue
                                Else
                                    strChildItemID += ReferCount(I) + "." + CheckIdenticalCount(I)
                                End If
                            ElseIf oHyDwSetting.CompGroupIdenticalItems And oHyDwSetting.ComponentItemIDSeparator = Settings.EnumItemIDSeparator.kDash Then
                                If oHyDwSetting.GroupByComponentCode = True Then
                                    strChildItemID = CompTypeArray(I)
                                End If
                                If oHyDwSetting.DisplayItemIDAsNo1 And isSymbolAttachedAccessory Then
                                    Dim IncremnetValue As String = "1"
                                    If Not IsAccerySubIDNumeric Then
                                        IncremnetValue = GetSuffixChar(1)
                                    End If
                                    strChildItemID += ReferCount(I) + "-" + CheckIdenticalCount(I) + ItemIdSeparator + IncremnetValue
                                Else
                                    strChildItemID += ReferCount(I) + "-" + CheckIdenticalCount(I)
                                End If
                            ElseIf oHyDwSetting.CompGroupIdenticalItems And oHyDwSetting.ComponentItemIDCount = Settings.EnumItemIDCount.kNumeric Then
                                ' Only this branch drops both the component code and the accessory
                                ' sub-ID.
                                strChildItemID = ReferCount(I)
                            Else
                                If oHyDwSetting.GroupByComponentCode = True Then
                                    strChildItemID = CompTypeArray(I)
                                End If
                                If oHyDwSetting.DisplayItemIDAsNo1 And isSymbolAttachedAccessory Then
                                    ' Here the accessory sub-ID is always .1, not the configured
                                    ' separator.
                                    strChildItemID += ReferCount(I) + ".1"
                                Else
                                    strChildItemID += ReferCount(I)
                                End If
                            End If
                        Else
                            ' Any other naming style keeps the bare number with no component code,
                            ' and uses .1 for a hose with accessories.
                            If oHyDwSetting.DisplayItemIDAsNo1 And isSymbolAttachedAccessory Then
                                strChildItemID = ReferCount(I) + ".1"
                            Else
                                strChildItemID = ReferCount(I)
                            End If
                        End If
                    Else
                        ' Outside a run, when DisplayItemIDAsNo1 is set, the sub-ID is added
                        ' whether or not the hose carries an accessory, e.g. 3-1 with a dash
                        ' separator.
                        If oHyDwSetting.GroupByComponentCode Then
                            strChildItemID = CompTypeArray(I)
                        End If
                        If oHyDwSetting.DisplayItemIDAsNo1 And isSymbolAttachedAccessory Then
                            Dim IncremnetValue As String = "1"
                            If Not IsAccerySubIDNumeric Then
                                IncremnetValue = GetSuffixChar(1)
                            End If
                            strChildItemID += ReferCount(I) + ItemIdSeparator + IncremnetValue
                        Else
                            If oHyDwSetting.DisplayItemIDAsNo1 Then
                                Dim IncremnetValue As String = "1"
                                If Not IsAccerySubIDNumeric Then
                                    IncremnetValue = GetSuffixChar(1)
                                End If
                                strChildItemID += ReferCount(I) + ItemIdSeparator + IncremnetValue
                            Else
                                strChildItemID += ReferCount(I)
                            End If
                        End If
                    End If
                End If

                ' Records the final child ID and number on the hose's accessory entries.
                Call AddPrefix(oSymbolID, strChildItemID, ReferCount(I))
                Dim strHoseItemID As String = ""
                ' Unlike AssignHoseID, ISO IDs here leave out the typed prefix.
                If oHyDwSetting.NamingStyle = Settings.EnumNamingStyle.kISOStyle And oHyDwSetting.HoseItemIDSameAsComponent Then
                    strHoseItemID = Trim(strChildItemID)
                Else
                    strHoseItemID = txtPrefix.Text.Trim + Trim(strChildItemID)
                End If

                UpadateItemID(oSymbolID, strHoseItemID, acDoc)

                If Not oItem Is Nothing Then
                    oItem.Symbol.ItemID.Value = strHoseItemID
                End If
                If ChkUseCurntBalloonType.Checked = False Then
                    Call oSymbolProperty.DrawBalloon(oSymbolID, BalloonStyle, False)
                    ' Keeps the balloon type name in the in-memory system matching the one just
                    ' drawn.
                    If Not oItem Is Nothing Then Call UpdateBalloonTypeInActiveSystem(oItem, BalloonStyle)
                Else
                    Call oSymbolProperty.DrawBalloon(oSymbolID, False)
                End If

                lblStatus.Text = resManager.GetString("UpdatingHoses") + "... " + CStr(I) + " " + resManager.GetString("Of") +
                    " " + CStr(totalSymbol)
                System.Windows.Forms.Application.DoEvents()
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Maps the enum to its localised name and writes it through late binding; a value not listed
    ''' leaves the localised None.
    ''' </summary>
    Private Sub UpdateBalloonTypeInActiveSystem(ByVal comp As Object, ByVal balloontype As Hydrawcad2021_Utility.Settings.EnumBalloonType)
        Dim strBalloonType As String = resManager.GetString("None")

        Select Case balloontype
            Case Settings.EnumBalloonType.kNone
                strBalloonType = resManager.GetString("None")
            Case Settings.EnumBalloonType.kCircle
                strBalloonType = resManager.GetString("Circle")
            Case Settings.EnumBalloonType.kOval
                strBalloonType = resManager.GetString("Oval")
            Case Settings.EnumBalloonType.kRectangle
                strBalloonType = resManager.GetString("Rectangle")
            Case Settings.EnumBalloonType.kRoundedRectangle
                strBalloonType = resManager.GetString("RoundedRectangle")
            Case Settings.EnumBalloonType.kHexagon
                strBalloonType = resManager.GetString("Hexagon")
        End Select

        comp.Symbol.BalloonType.Value = strBalloonType

    End Sub
    ''' <summary>
    ''' Takes the text before the first dash of the combo entry, e.g. "H - Hydraulics" gives "H "
    ''' with its trailing space, which the numbering code trims. Empty text gives an empty string.
    ''' This relies on the letter-dash-name layout from FillMediumCodeCombo.
    ''' </summary>
    Private Function GetMediumCode() As String
        Dim ISOCode As String
        ISOCode = CmbMediumCode.Text
        Dim StrArr As String() = ISOCode.Split(New Char() {"-"c})
        If StrArr(0) <> "" Then Return StrArr(0)
        Return String.Empty
    End Function
    ''' <summary>
    ''' Linear search of the accessory entries for one hosted on this symbol. Slot 0 holds a default
    ''' ObjectId and does not match a real symbol.
    ''' </summary>
    Private Function IsAccessoryPresent(ByVal SymbolId As ObjectId) As Boolean
        If Not ArrComponentAccessories Is Nothing Then
            For Index As Integer = 0 To ArrComponentAccessories.Length - 1
                If ArrComponentAccessories(Index).SymbolObjID = SymbolId Then Return True
            Next
        End If
        Return False
    End Function
    ''' <summary>
    ''' Writes the ID and number to every accessory entry of this hose, so a hose with two
    ''' accessories updates both. Prefix is stored as the text of the integer.
    ''' </summary>
    Private Sub AddPrefix(ByVal SymbolId As ObjectId, ByVal CompID As String, ByVal Prefix As Integer)
        If Not ArrComponentAccessories Is Nothing Then
            For Index As Integer = 0 To ArrComponentAccessories.Length - 1
                If ArrComponentAccessories(Index).SymbolObjID = SymbolId Then
                    ArrComponentAccessories(Index).CompID = CompID
                    ArrComponentAccessories(Index).Prefix = Prefix
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Turns 1 to 26 into A to Z via character code 64 plus the index. Higher values prepend A and
    ''' recurse, e.g. 27 gives AA, 28 AB and 53 AAA.
    ''' </summary>
    Private Function GetSuffixChar(ByVal Index As Integer) As String
        If Index <= 26 Then
            Return Chr(64 + Index).ToString
        Else
            Return "A" + Me.GetSuffixChar(Index - 26)
        End If
    End Function
    ''' <summary>
    ''' Returns the first character followed by the one after the last character, e.g. A1 gives A2,
    ''' A12 gives A3 and a single B gives BC.
    ''' </summary>
    Private Function GetNextString(ByVal Index As String) As String
        Dim StringLast() As Char
        StringLast = Index.ToCharArray
        Dim Temp As Integer = AscW(StringLast(StringLast.Length - 1))
        Return StringLast(0) + Chr(Temp + 1).ToString
    End Function
    ''' <summary>
    ''' Adds every valid symbol inside a sub-system block definition to the same arrays as
    ''' ReadHoses, flagged IsSubSystem. Each entity is assigned to a BlockReference variable, so the
    ''' definition is expected to hold only block references; any other entity type throws. The
    ''' transaction passed in is committed at the end, so this must be the last work done in it.
    ''' </summary>
    Private Sub ReadChildHoses(ByVal acTrans As Transaction, ByVal oSubSystem As BlockReference)
        Dim acBlkTblRec As BlockTableRecord
        acBlkTblRec = acTrans.GetObject(oSubSystem.BlockTableRecord, OpenMode.ForRead)
        Dim acEntBlkRef As BlockReference
        For Each ObjectID As ObjectId In acBlkTblRec
            acEntBlkRef = acTrans.GetObject(ObjectID, OpenMode.ForRead)
            If oSymbolProperty.IsValidSymbol(acEntBlkRef) Then
                totalSymbol += 1
                ' Growing by one keeps totalSymbol equal to the last index.
                ReDim Preserve ArrComponents(totalSymbol)
                ArrComponents(totalSymbol).ModelCode = oSymbolProperty.GetPropertyStoredInXRecord(acEntBlkRef, "ModelCode") ''Get the Model Code
                If ArrComponents(totalSymbol).ModelCode Is Nothing Then
                    ArrComponents(totalSymbol).ModelCode = String.Empty
                End If
                ArrComponents(totalSymbol).SymbolObjID = acEntBlkRef.ObjectId 'Get the ObjectId
                ArrComponents(totalSymbol).PinX = acEntBlkRef.Position.X    'Get the insertion point of xcoordinate
                ArrComponents(totalSymbol).PinY = acEntBlkRef.Position.Y    'Get the insertion point of ycoordinate
                ArrComponents(totalSymbol).ComponentType = oSymbolProperty.GetComponentType(acEntBlkRef)  'Get the ComponentType
                ArrComponents(totalSymbol).ComponentTypeGroup = "Hoses"
                ArrComponents(totalSymbol).IsSubSystem = True
                'Get the Accessory Data
                Dim oHydAccessories As Accessories = New Accessories
                oHydAccessories = oSymbolProperty.ReadAccessory(acEntBlkRef)
                ' One accessory entry per accessory, each pointing back to the hose's ObjectId and
                ' position.
                If oHydAccessories.Count > 0 Then
                    For index As Integer = 0 To oHydAccessories.Count - 1
                        CompAccryCount += 1
                        ReDim Preserve ArrComponentAccessories(CompAccryCount)
                        ArrComponentAccessories(CompAccryCount).ModelCode = oHydAccessories(index).ModelData("ModelCode").Value
                        ArrComponentAccessories(CompAccryCount).SymbolObjID = acEntBlkRef.ObjectId
                        ArrComponentAccessories(CompAccryCount).PinX = acEntBlkRef.Position.X
                        ArrComponentAccessories(CompAccryCount).PinY = acEntBlkRef.Position.Y
                        ArrComponentAccessories(CompAccryCount).AccessoryID = oHydAccessories(index).NameID
                        ArrComponentAccessories(CompAccryCount).ComponentType = oHydAccessories(index).ComponentType
                        ArrComponentAccessories(CompAccryCount).ComponentTypeGroup = oSymbolProperty.GetComponentTypeGroup(acEntBlkRef)
                        ArrComponentAccessories(CompAccryCount).IsSubSystem = True
                    Next
                End If

                oHydAccessories = Nothing

            End If
        Next

        Try
            acTrans.Commit()
        Catch ex As System.Exception
            acTrans.Abort()
        End Try
    End Sub
    ''' <summary>
    ''' Loads the selected symbols into ArrComponents and their accessories into
    ''' ArrComponentAccessories inside one read transaction. It then orders the hoses left to right
    ''' by insertion X and moves identical ones next to each other. An empty selection returns
    ''' before the counters are reset.
    ''' </summary>
    Private Sub ReadHoses()
        If SymbolObjIds.Count = 0 Then
            Exit Sub
        End If
        Dim acBlkRefs As BlockReference
        Dim acTrans As Transaction
        Dim totalSymbols As Short
        Dim X As Short
        Dim Count As Short
        Dim CompTypeArray(,) As ModelInfo
        Dim oHydAccessories As Accessories
        totalSymbol = 0
        CompAccryCount = 0
        acTrans = acDoc.Database.TransactionManager.StartTransaction()
        Try
            ' Each selected ID is read as a BlockReference. An exception aborts the transaction
            ' but keeps the entries read so far, which are still ordered below.
            For Each oSymbolId As ObjectId In SymbolObjIds
                acBlkRefs = acTrans.GetObject(oSymbolId, OpenMode.ForRead)

                totalSymbol += 1
                ReDim Preserve ArrComponents(totalSymbol)
                ArrComponents(totalSymbol).ModelCode = Me.oSymbolProperty.GetPropertyStoredInXRecord(acBlkRefs, "ModelCode") ''Get the Model Code
                If ArrComponents(totalSymbol).ModelCode Is Nothing Then
                    ArrComponents(totalSymbol).ModelCode = String.Empty
                End If
                ArrComponents(totalSymbol).SymbolObjID = acBlkRefs.ObjectId 'Get the ObjectId
                ArrComponents(totalSymbol).PinX = acBlkRefs.Position.X    'Get the insertion point of xcoordinate
                ArrComponents(totalSymbol).PinY = acBlkRefs.Position.Y    'Get the insertion point of ycoordinate
                ArrComponents(totalSymbol).ComponentType = oSymbolProperty.GetComponentType(acBlkRefs)  'Get the ComponentType
                ArrComponents(totalSymbol).ComponentTypeGroup = "Hoses"
                'Get the Accessory Data
                oHydAccessories = New Accessories
                oHydAccessories = oSymbolProperty.ReadAccessory(acBlkRefs)
                If oHydAccessories.Count > 0 Then
                    For index As Integer = 0 To oHydAccessories.Count - 1
                        CompAccryCount += 1
                        ReDim Preserve ArrComponentAccessories(CompAccryCount)
                        ArrComponentAccessories(CompAccryCount).ModelCode = oHydAccessories(index).ModelData("ModelCode").Value
                        ArrComponentAccessories(CompAccryCount).SymbolObjID = acBlkRefs.ObjectId
                        ArrComponentAccessories(CompAccryCount).PinX = acBlkRefs.Position.X
                        ArrComponentAccessories(CompAccryCount).PinY = acBlkRefs.Position.Y
                        ArrComponentAccessories(CompAccryCount).AccessoryID = oHydAccessories(index).NameID
                        ArrComponentAccessories(CompAccryCount).ComponentType = oHydAccessories(index).ComponentType
                        ArrComponentAccessories(CompAccryCount).ComponentTypeGroup = oSymbolProperty.GetComponentTypeGroup(acBlkRefs)
                    Next
                End If

                oHydAccessories = Nothing
            Next
            acTrans.Commit()
        Catch ex As System.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try

        totalSymbols = totalSymbol
        Count = 0
        X = 0
        ReDim CompTypeArray(1, 1)
        ' Bubble sort on PinX, ascending, with a full pass per hose; hoses with equal X keep their
        ' order. A 1x1 array serves as the swap slot.
        For Count = 1 To totalSymbols
            For X = 1 To totalSymbols - 1
                If ArrComponents(X).PinX > ArrComponents(X + 1).PinX Then
                    CompTypeArray(1, 1) = ArrComponents(X + 1)
                    ArrComponents(X + 1) = ArrComponents(X)
                    ArrComponents(X) = CompTypeArray(1, 1)
                End If
            Next
        Next
        ' For each position, the first later hose identical to it is moved into the next slot and
        ' the ones between shift right, e.g. A, B, C, A' becomes A, A', B, C. The other hoses keep
        ' their left-to-right order, and the pairwise tests in the numbering methods then see the
        ' grouped hoses as neighbours.
        For Count = 1 To totalSymbols
            For X = Count + 1 To totalSymbols
                If CheckIdenticalSymbol(ArrComponents(Count).SymbolObjID, ArrComponents(X).SymbolObjID) = True Then
                    tempArrayshape = ArrComponents(X)
                    For Index As Short = X - 1 To Count + 1 Step -1
                        ArrComponents(Index + 1) = ArrComponents(Index)
                    Next
                    ArrComponents(Count + 1) = tempArrayshape
                    Exit For
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' True when Prefix equals any entry of the array; a linear search.
    ''' </summary>
    Private Function IsPrefixUsed(ByVal Prefix As String, ByVal LastUsedPrifix() As String) As Boolean
        For index As Integer = 0 To LastUsedPrifix.Length - 1
            If Prefix = LastUsedPrifix(index) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Replaces the last character with ReplaceStr, e.g. 5A with B gives 5B. An empty StrItemID
    ''' makes Remove throw.
    ''' </summary>
    Private Function IncrementItemIDLastDegit(ByVal StrItemID As String, ByVal ReplaceStr As String) As String
        Dim NewItemID As String
        NewItemID = StrItemID.Remove(StrItemID.Length - 1, 1)
        NewItemID = NewItemID + ReplaceStr
        Return NewItemID
    End Function
    ''' <summary>
    ''' Resolves the application ID, then the component type ID for compType within it, then that
    ''' type's component code. Both data objects are disposed before returning.
    ''' </summary>
    Private Function GetComponentCode(ByVal compType As String, ByVal HyDrawApplication As String) As String

        Dim oCompData As New HyDrawCAD_DataInterface.ComponentData

        Dim oGenHydrawData As New HyDrawCAD_DataInterface.HyDrawGenData

        Dim componentCode As String = oCompData.GetComponentCode(oCompData.GetCompTypeIDFromCompType(compType, oGenHydrawData.GetApplicationID(HyDrawApplication)))

        oCompData.Dispose()

        oCompData = Nothing

        oGenHydrawData.Dispose()

        oGenHydrawData = Nothing

        Return componentCode

    End Function
    ''' <summary>
    ''' Also handles txtPrefix changes, so editing the prefix revalidates the start number. A valid
    ''' entry is written into NumberStartAt as the parsed integer's text; an invalid one warns on
    ''' every keystroke. An empty box is skipped here and caught by the generate button.
    ''' </summary>
    Private Sub txtStartWith_TextChanged(sender As Object, e As EventArgs) Handles txtPrefix.TextChanged, txtStartWith.TextChanged
        If txtStartWith.Text <> String.Empty Then
            If Int32.TryParse(txtStartWith.Text, NumberStartAt) = False Then
                MsgBox(resManager.GetString("TheNumberIsInvalidOrTooLarge"),, Me.Text)
                txtStartWith.SelectAll()
                txtStartWith.Focus()
            End If
        End If
    End Sub
    Private Sub ChkUseCurntBalloonType_CheckedChanged(sender As Object, e As EventArgs) Handles ChkUseCurntBalloonType.CheckedChanged

    End Sub
    ''' <summary>
    ''' Opens the symbol for write under a document lock and saves the accessory collection onto it.
    ''' On any exception the transaction is aborted and nothing is saved.
    ''' </summary>
    Private Sub SaveSymbolAccessoriesData(ByVal SymbolId As ObjectId, ByVal oHydAccessries As Accessories)
        Dim acTrans As Transaction
        acTrans = acDoc.Database.TransactionManager.StartTransaction()

        ' The lock is released in Finally, before the transaction is disposed.
        Dim oDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        Try
            Dim oBlkRef As BlockReference

            oBlkRef = acTrans.GetObject(SymbolId, OpenMode.ForWrite)

            oSymbolProperty.SaveAccessories(oBlkRef, oHydAccessries)
            acTrans.Commit()
        Catch ex As Exception
            acTrans.Abort()
        Finally
            oDocLock.Dispose()
            acTrans.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Reads the component type in its own transaction under a document lock, and returns an empty
    ''' string if anything fails.
    ''' </summary>
    Private Function GetComponentType(ByVal SymbolId As ObjectId) As String
        Dim acTrans As Transaction
        Dim ComponentType As String = String.Empty
        acTrans = acDoc.Database.TransactionManager.StartTransaction()
        Dim oDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        Try
            Dim oBlkRef As BlockReference

            oBlkRef = acTrans.GetObject(SymbolId, OpenMode.ForRead)

            ComponentType = oSymbolProperty.GetComponentType(oBlkRef)

            acTrans.Commit()
        Catch ex As Exception
            acTrans.Abort()
        Finally
            oDocLock.Dispose()
            acTrans.Dispose()
        End Try
        Return ComponentType
    End Function
    ''' <summary>
    ''' Reads the application type in its own transaction under a document lock, and returns an
    ''' empty string if anything fails.
    ''' </summary>
    Private Function GetApplciationType(ByVal SymbolId As ObjectId) As String
        Dim acTrans As Transaction
        Dim ApplicationType As String = String.Empty

        acTrans = acDoc.Database.TransactionManager.StartTransaction()

        Dim oDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        Try
            ApplicationType = oSymbolProperty.GetApplicationType(acTrans, SymbolId)

            acTrans.Commit()
        Catch ex As Exception
            acTrans.Abort()
        Finally
            oDocLock.Dispose()
            acTrans.Dispose()
        End Try
        Return ApplicationType
    End Function
    ''' <summary>
    ''' Runs after the form is first displayed, so it is placed with its final size.
    ''' </summary>
    Private Sub FGenerateItem_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub
    ''' <summary>
    ''' Each item is a one-letter code, a dash and a localised name. GetMediumCode keeps only the
    ''' part before the dash, so this layout must be kept.
    ''' </summary>
    Private Sub FillMediumCodeCombo()
        CmbMediumCode.Items.Add("H - " + resManager.GetString("Hydraulics"))
        CmbMediumCode.Items.Add("P - " + resManager.GetString("Pneumatics"))
        CmbMediumCode.Items.Add("C - " + resManager.GetString("Cooling"))
        CmbMediumCode.Items.Add("K - " + resManager.GetString("CoolingLubricant"))
        CmbMediumCode.Items.Add("L - " + resManager.GetString("Lubricant"))
        CmbMediumCode.Items.Add("G - " + resManager.GetString("GasEngineering"))
    End Sub
End Class
