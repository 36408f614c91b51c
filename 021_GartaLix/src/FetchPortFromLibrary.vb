' A dialog for choosing an external port type and size from a library. It writes the chosen row's
' data into a Port's ModelData, and the typed flow and pressure into its DesignData. One
' constructor works on a drawing entity and saves the properties onto it through SymbolProperty;
' the other hands the port back to a property grid. Load calls PopulatePortTypeList and then
' PortDataRefresh, which queries ExternalPortData and rebuilds the flow-sorted oPortSizeList and
' the size combo. OK copies whichever oPortSizeList item is current into the port. The IsIntialize
' and IsLoad flags keep refreshes from running before the form is built or loaded.
Imports System.ComponentModel
Imports HyDrawSystem
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_DataInterface
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD_InsertSymbol
Imports RenneRo

Public Class FetchPortFromLibrary
    ''' <summary>
    ''' Only the entity constructor sets this True. OK_Button_Click uses it to choose between saving
    ''' onto mvrEntity and assigning oPort to OpropGrid.
    ''' </summary>
    Private SaveDataToShape As Boolean = False

    ''' <summary>
    ''' OK writes the selected values into this port's ModelData and DesignData.
    ''' </summary>
    Private oPort As HyDrawSystem.Port
    Private OpropGrid As Object           ' set when called from the properties grid; receives the port on OK
    Private oDocument As Document
    ''' <summary>
    ''' Set only by the entity constructor and read only when SaveDataToShape is True.
    ''' </summary>
    Private mvrEntity As Entity
    ''' <summary>
    ''' Chooses primary imperial or metric units for the labels, for the value conversion and for
    ''' the size query. It stays Imperial only until a constructor overwrites it.
    ''' </summary>
    Private CurntUnitType As Utilities.EnumUnitType = Utilities.EnumUnitType.Imperial

    ''' <summary>
    ''' Must be set through SetResourceManager before any instance is built, because both
    ''' constructors call it at once.
    ''' </summary>
    Private Shared resManager As ResManager
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub
    ''' <summary>
    ''' for Plugin shape property custom handling
    ''' </summary>
    Public Sub New(ByRef Port As HyDrawSystem.Port, ByVal oEntity As Entity, ByVal UnitType As HyDrawCAD2021_Utility.Settings.EnumUnitType)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        CurntUnitType = UnitType

        ' Add any initialization after the InitializeComponent() call.
        oPort = Port
        mvrEntity = oEntity

        SaveDataToShape = True
        ' The base height of 280 is scaled by DpiX/96, so at 120 DPI the form is 350 high.
        Me.Height = ChangeDimValueAccordingToDPI(280, Me)
        lblItemID.Visible = True
        txtItemID.Visible = True
        chkShowDialog.Visible = True

        ' Only this constructor sets oDocument. Its two users, the shape save on OK and
        ' chkShowDialog, exist only in this mode, since the grid constructor hides the checkbox.
        oDocument = Core.Application.DocumentManager.MdiActiveDocument
        ' The controls are localized using the designer title as the key, and only then is the
        ' title replaced.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        Me.Text = resManager.GetString("ConfigureExternalPort")

        IsIntialize = True
    End Sub

    ''' <summary>
    ''' custom menu for non plugin
    ''' </summary>
    Public Sub New(ByRef Port As HyDrawSystem.Port, ByRef PropertyGrid As Object, ByVal UnitType As HyDrawCAD2021_Utility.Settings.EnumUnitType)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        CurntUnitType = UnitType
        ' Add any initialization after the InitializeComponent() call.
        oPort = Port
        ' Late bound. On OK its SelectedObject is set to oPort.
        OpropGrid = PropertyGrid

        SaveDataToShape = False

        Dim oGraphics As System.Drawing.Graphics
        oGraphics = Me.CreateGraphics
        ' At exactly 120 DPI the base height is 380, so the form is 475 high. At any other DPI the
        ' base is 300, which gives 300 at 96 DPI and 450 at 144 DPI.
        If oGraphics.DpiX = 120 Then
            Me.Height = ChangeDimValueAccordingToDPI(380, Me)
        Else
            Me.Height = ChangeDimValueAccordingToDPI(300, Me)
        End If
        oGraphics.Dispose()
        ' Grid mode hides the item ID and the show-dialog option.
        lblItemID.Visible = False
        txtItemID.Visible = False
        chkShowDialog.Visible = False

        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        Me.Text = resManager.GetString("ConfigureExternalPort")

        ' Set last. PortDataRefresh does nothing while this is False, and each constructor sets it
        ' only at its end, so the designer's Checked = True on RadPressureLine cannot trigger a refresh
        ' before oPort exists.
        IsIntialize = True
    End Sub
    ''' <summary>
    ''' Checked first in PortDataRefresh, which returns at once while this is False.
    ''' </summary>
    Private IsIntialize As Boolean = False
    ''' <summary>
    ''' Stays False through Load, so that setting ComboPortType.Text in PopulatePortTypeList does
    ''' not start a second refresh through SelectedIndexChanged.
    ''' </summary>
    Private IsLoad As Boolean = False
    ''' <summary>
    ''' Rebuilt on every refresh. Its 1-based Index marks the item that OK writes and whose
    ''' description is shown.
    ''' </summary>
    Private oPortSizeList As CPortSizeList
    ''' <summary>
    ''' Order matters here. The type list and a first refresh come first, then the size fallback,
    ''' then the stored design values, then the unit labels, and finally a second refresh if any
    ''' design value was found.
    ''' </summary>
    Private Sub FetchPortFromLibrary_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PopulatePortTypeList()
        Try
            If ComboPortType.Text <> String.Empty Then


                ' A fallback only, for when the refresh left no size. It tries the last used size
                ' and then the first item. On an empty list Items(0) throws, and the Try swallows
                ' it.
                If ComboPortSize.Text = String.Empty Then
                    ComboPortSize.Text = My.Settings.LastUsedPortSize
                    If ComboPortSize.Text = String.Empty Then
                        ComboPortSize.Text = ComboPortSize.Items(0)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

        ' Read after the first refresh, so that refresh ran with the designer's empty pressure and
        ' flow. The refresh at the end of Load uses these values.
        If oPort.DesignData.PropertyExists("DesignFlow") Then TxtFlow.Text = oPort.DesignData.Item("DesignFlow").Value
        If oPort.DesignData.PropertyExists("DesignPressure") Then txtPressure.Text = oPort.DesignData.Item("DesignPressure").Value

        Dim oUnits As New HyDrawUnits(Core.Application.DocumentManager.MdiActiveDocument, False)

        Dim UnitTypeflow As String
        Dim UnitTypepressure As String

        ' Picks the internal name of the primary pressure and flow unit for the current system. It
        ' is turned into a display name below.
        If CurntUnitType = Utilities.EnumUnitType.Imperial Then
            UnitTypepressure = oUnits.Categories.UnitByInternalName("Pressure").PrimaryUnitImperial
            UnitTypeflow = oUnits.Categories.UnitByInternalName("Flow").PrimaryUnitImperial
        Else
            UnitTypepressure = oUnits.Categories.UnitByInternalName("Pressure").PrimaryUnitMetric
            UnitTypeflow = oUnits.Categories.UnitByInternalName("Flow").PrimaryUnitMetric
        End If

        Dim PrsMeasur As String = Nothing
        Dim FlowMeasur As String = Nothing
        ' If a lookup fails, the display names stay Nothing and the labels get " {}" appended.
        Try
            PrsMeasur = oUnits.Categories.UnitByInternalName("Pressure").UnitByInternalName(UnitTypepressure).DisplayName
            FlowMeasur = oUnits.Categories.UnitByInternalName("Flow").UnitByInternalName(UnitTypeflow).DisplayName
        Catch
        End Try


        lblPressure.Text = lblPressure.Text & " {" & PrsMeasur & "}"
        lblFlow.Text = lblFlow.Text & " {" & FlowMeasur & "}"

        ' Refreshes again with FromLoad True, so a PortSize and Description already stored on the
        ' port still win over the flow-matched size.
        If txtPressure.Text.Trim <> String.Empty Or TxtFlow.Text.Trim <> String.Empty Then
            PortDataRefresh(True)
        End If
        IsLoad = True
    End Sub
    ''' <summary>
    ''' Nothing is written while no size is shown. The ModelData values come from the item at
    ''' oPortSizeList.Index, not from ComboPortSize.Text.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If ComboPortSize.Text <> String.Empty Then

            If oPort.ModelData.PropertyExists("Description") Then oPort.ModelData.Item("Description").Value = txtDescription.Text
            ' Design values are stored as the raw text in the current unit system. Only the
            ' refresh query uses converted values.
            If oPort.DesignData.PropertyExists("DesignFlow") Then oPort.DesignData.Item("DesignFlow").Value = TxtFlow.Text
            If oPort.DesignData.PropertyExists("DesignPressure") Then oPort.DesignData.Item("DesignPressure").Value = txtPressure.Text

            ' Each property is written only if the port's data set already defines it.
            If oPort.ModelData.PropertyExists("RatedPressure") Then oPort.ModelData.Item("RatedPressure").Value = oPortSizeList.MaxPressurePSI
            If oPort.ModelData.PropertyExists("PressureLineMaxFlow") Then oPort.ModelData.Item("PressureLineMaxFlow").Value = oPortSizeList.PressureMaxFlowGPM
            If oPort.ModelData.PropertyExists("ReturnLineMaxFlow") Then oPort.ModelData.Item("ReturnLineMaxFlow").Value = oPortSizeList.ReturnMaxFlowGPM
            If oPort.ModelData.PropertyExists("CavityName") Then oPort.ModelData.Item("CavityName").Value = oPortSizeList.CavityFootprintName
            If oPort.ModelData.PropertyExists("PortSize") Then
                oPort.ModelData.Item("PortSize").Value = oPortSizeList.PortSize
                ' Remembered only when the port has a PortSize property. It is persisted by
                ' My.Settings.Save below.
                My.Settings.LastUsedPortSize = oPortSizeList.PortSize
            End If

            If oPort.ModelData.PropertyExists("PortType") Then
                oPort.ModelData.Item("PortType").Value = oPortSizeList.PortType
                My.Settings.LastUsedPortType = oPortSizeList.PortType
            End If
            If oPort.ModelData.PropertyExists("Mounting") Then oPort.ModelData.Item("Mounting").Value = oPortSizeList.Mounting
            If oPort.ModelData.PropertyExists("NominalID") Then oPort.ModelData.Item("NominalID").Value = oPortSizeList.NominalID

            ' Booleans are stored as the localized yes or no prompt strings.
            If oPort.ModelData.PropertyExists("WithOring") Then
                If oPortSizeList.WithOring = True Then
                    oPort.ModelData.Item("WithOring").Value = resManager.GetString("PromptDoptionYes")
                Else
                    oPort.ModelData.Item("WithOring").Value = resManager.GetString("PromptDoptionNo")
                End If
            End If


            If oPort.ModelData.PropertyExists("WithThroughBoltHoles") Then
                If oPortSizeList.WithThroughBoltHoles = True Then
                    oPort.ModelData.Item("WithThroughBoltHoles").Value = resManager.GetString("PromptDoptionYes")
                Else
                    oPort.ModelData.Item("WithThroughBoltHoles").Value = resManager.GetString("PromptDoptionNo")
                End If
            End If

            If SaveDataToShape Then
                Dim OsymbolProperty As SymbolProperty
                OsymbolProperty = New SymbolProperty(oDocument)
                ' Model data and design data are saved under the set names "ModelData" and
                ' "DesignData".
                OsymbolProperty.SaveSymbolProperties(mvrEntity, oPort.ModelData, "ModelData")
                OsymbolProperty.SaveSymbolProperties(mvrEntity, oPort.DesignData, "DesignData")
                OsymbolProperty = Nothing
            Else
                ' A late-bound assignment that makes the grid show the updated port.
                OpropGrid.SelectedObject = oPort

            End If
            My.Settings.Save()
        End If
    End Sub
    ''' <summary>
    ''' The first column of each GetPortType row becomes a combo item. The chosen type is the port's
    ''' stored PortType, else the last used type, else the first item; Items(0) throwing on an empty
    ''' list is swallowed. It ends with PortDataRefresh(True).
    ''' </summary>
    Private Sub PopulatePortTypeList()
        Dim oExternalPort As New ExternalPortData
        Dim oPortData As DataTable
        Dim i As Integer

        oPortData = oExternalPort.GetPortType
        ' The data source is disposed as soon as the table is returned. The table itself is still
        ' used below.
        If Not oExternalPort Is Nothing Then
            oExternalPort.Dispose()
            oExternalPort = Nothing
        End If
        If Not oPortData Is Nothing Then
            For i = 0 To oPortData.Rows.Count - 1
                ComboPortType.Items.Add(oPortData.Rows(i)(0))
            Next
        End If
        Try
            If oPort.ModelData.PropertyExists("PortType") Then
                ComboPortType.Text = oPort.ModelData.Item("PortType").Value
            End If
            If ComboPortType.Text = String.Empty Then
                If My.Settings.LastUsedPortType <> String.Empty Then
                    ComboPortType.Text = My.Settings.LastUsedPortType
                Else
                    ComboPortType.Text = ComboPortType.Items(0)
                End If
            End If
        Catch ex As Exception
        End Try
        PortDataRefresh(True)
    End Sub
    ''' <summary>
    ''' Rebuilds the size list for the current type, line side, pressure and flow. It then picks a
    ''' size and a description; FromLoad lets the values stored on the port take priority.
    ''' </summary>
    Private Sub PortDataRefresh(Optional ByVal FromLoad As Boolean = False)
        If IsIntialize = False Then Exit Sub
        Dim sPortType As String = ComboPortType.Text
        Dim bPressureLine As Boolean = RadPressureLine.Checked
        Dim sPressure As String = txtPressure.Text
        Dim sFlow As String = TxtFlow.Text

        Dim oExternalPort As New ExternalPortData
        ' Converts pressure and flow in place (ByRef) using the units of RatedPressure and
        ' PressureLineMaxFlow. The empty third pair is skipped. Only the pressure goes into the
        ' query; the converted flow is used for the size match further down.
        Me.GetConvertedValue(oExternalPort, sPressure, sFlow, "", "RatedPressure", "PressureLineMaxFlow", "")
        Dim oData As DataTable = oExternalPort.GetPortSizeData(bPressureLine, sPortType, sPressure, 0, CurntUnitType)

        If Not oExternalPort Is Nothing Then
            oExternalPort.Dispose()
            oExternalPort = Nothing
        End If

        If Not oPortSizeList Is Nothing Then
            oPortSizeList = Nothing
        End If

        ' Clearing can raise ComboPortSize_SelectedIndexChanged with SelectedIndex -1, which that
        ' handler ignores.
        ComboPortSize.Items.Clear()
        ComboPortSize.Text = String.Empty

        oPortSizeList = New CPortSizeList()

        If Not oData Is Nothing Then
            For i As Integer = 0 To oData.Rows.Count - 1
                oPortSizeList.AddItem()
                oPortSizeList.ID = oData.Rows(i)("PortSizeID")
                oPortSizeList.CavityFootprintName = ""
                oPortSizeList.Description = oData.Rows(i)("Description")
                oPortSizeList.MaxPressurePSI = oData.Rows(i)("RatedPressure")
                oPortSizeList.PortSize = oData.Rows(i)("PortSize")
                oPortSizeList.PortType = sPortType
                oPortSizeList.PressureMaxFlowGPM = oData.Rows(i)("PressureLineMaxFlow")
                oPortSizeList.ReturnMaxFlowGPM = oData.Rows(i)("ReturnLineMaxFlow")
                oPortSizeList.CavityFootprintName = oData.Rows(i)("CavityName")
                ' ToString turns a DBNull Mounting or NominalID into an empty string. The other
                ' columns are assigned as they come.
                oPortSizeList.Mounting = oData.Rows(i)("Mounting").ToString
                oPortSizeList.NominalID = oData.Rows(i)("NominalID").ToString
                oPortSizeList.WithOring = CBool(oData.Rows(i)("WithOring"))
                oPortSizeList.WithThroughBoltHoles = CBool(oData.Rows(i)("WithThroughBoltHoles"))
            Next
        End If
        ' Sorted before the combo is filled, so combo item k-1 always matches list Index k.
        oPortSizeList.SortAscOnFlow()

        ' List Index runs from 1 to Count, while combo items start at 0.
        For hh As Integer = 1 To oPortSizeList.Count
            oPortSizeList.Index = hh
            ComboPortSize.Items.Add(oPortSizeList.PortSize)
        Next

        If ComboPortType.Text <> String.Empty Then
            Dim sizeIndex As Integer = 1
            If sFlow <> String.Empty Then
                ' The default indexer takes the line side and a flow and returns a 1-based index.
                ' With no flow, "0" is passed.
                sizeIndex = oPortSizeList(bPressureLine, sFlow)
            Else
                sizeIndex = oPortSizeList(bPressureLine, "0")
            End If

            ' The cursor moves to the matched size even when FromLoad keeps the stored size text
            ' below.
            oPortSizeList.Index = sizeIndex

            If ComboPortSize.Items.Count > 0 Then
                If FromLoad Then
                    If oPort.ModelData.PropertyExists("PortSize") AndAlso oPort.ModelData.Item("PortSize").Value.ToString <> String.Empty Then
                        ComboPortSize.Text = oPort.ModelData.Item("PortSize").Value
                    Else
                        ' A result of 0 or less falls back to the first item. A result of 3
                        ' selects Items(2).
                        If sizeIndex > 0 Then
                            ComboPortSize.Text = ComboPortSize.Items(sizeIndex - 1).ToString
                        Else
                            ComboPortSize.Text = ComboPortSize.Items(0).ToString
                        End If
                    End If
                Else
                    If sizeIndex > 0 Then
                        ComboPortSize.Text = ComboPortSize.Items(sizeIndex - 1).ToString
                    Else
                        ComboPortSize.Text = ComboPortSize.Items(0).ToString
                    End If
                End If
            End If
            If FromLoad Then
                ' On load, a non-empty stored description is kept. Otherwise the description of
                ' the item at the cursor is shown, or empty text when the list is empty.
                If oPort.ModelData.PropertyExists("Description") AndAlso oPort.ModelData.Item("Description").Value.ToString <> String.Empty Then
                    txtDescription.Text = oPort.ModelData.Item("Description").Value
                Else
                    If oPortSizeList.Count > 0 Then
                        txtDescription.Text = oPortSizeList.Description
                    Else
                        txtDescription.Text = String.Empty
                    End If
                End If
            Else
                If oPortSizeList.Count > 0 Then
                    txtDescription.Text = oPortSizeList.Description
                Else
                    txtDescription.Text = String.Empty
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' For each non-empty value, gets the unit of the named property in the current data unit type
    ''' and that property's unit category. It picks the category's primary imperial or metric unit
    ''' according to CurntUnitType, converts the value between the two unit IDs, and writes it back
    ''' ByRef. Empty values are left as they are. DataObject is late bound, so these members are
    ''' resolved at run time.
    ''' </summary>
    Private Sub GetConvertedValue(ByVal DataObject As Object, ByRef Ovalue1 As String, ByRef Ovalue2 As String, ByRef Ovalue3 As String, ByVal Prop1 As String, ByVal Prop2 As String, ByVal Prop3 As String)
        Dim mvrData As New HyDrawGenData
        Dim oUnit As New HyDrawCAD2021_Utility.HyDrawUnits(Core.Application.DocumentManager.MdiActiveDocument, False)

        Dim CatId As Integer
        Dim DataUnitType As Utilities.EnumUnitType
        Dim DataUnit As String
        Dim ImpUnit As String
        Dim DataTypeID As Integer
        Dim ConvertedImperial As String


        Dim CatId2 As Integer
        Dim DataUnitType2 As Utilities.EnumUnitType
        Dim DataUnit2 As String
        Dim ImpUnit2 As String
        Dim DataTypeID2 As Integer
        Dim ConvertedImperial2 As String


        Dim CatId3 As Integer
        Dim DataUnitType3 As Utilities.EnumUnitType
        Dim DataUnit3 As String
        Dim ImpUnit3 As String
        Dim DataTypeID3 As Integer
        Dim ConvertedImperial3 As String


        If (Ovalue1 <> "") Then
            DataUnitType = mvrData.GetCurrentDataUnitType
            DataUnit = DataObject.GetPropertyUnits(Prop1, DataUnitType)
            DataTypeID = DataObject.GetPropertyUnitCategoryID(Prop1)
            If CurntUnitType = Utilities.EnumUnitType.Imperial Then
                ImpUnit = oUnit.Categories.UnitCategory(DataTypeID).PrimaryUnitImperial
            Else
                ImpUnit = oUnit.Categories.UnitCategory(DataTypeID).PrimaryUnitMetric
            End If
            ' CatId holds the primary unit's ID. DataTypeID is reused for the ID of the property's
            ' data unit, and the conversion gets them in that order.
            CatId = mvrData.GetUnitIDByInternalName(ImpUnit)
            DataTypeID = mvrData.GetUnitID(DataUnit)
            ConvertedImperial = mvrData.GetConvertedValue(Ovalue1, CatId, DataTypeID)
            Ovalue1 = ConvertedImperial
        End If

        If (Ovalue2 <> "") Then
            DataUnitType2 = mvrData.GetCurrentDataUnitType
            DataUnit2 = DataObject.GetPropertyUnits(Prop2, DataUnitType2)
            DataTypeID2 = DataObject.GetPropertyUnitCategoryID(Prop2)
            If CurntUnitType = Utilities.EnumUnitType.Imperial Then
                ImpUnit2 = oUnit.Categories.UnitCategory(DataTypeID2).PrimaryUnitImperial
            Else
                ImpUnit2 = oUnit.Categories.UnitCategory(DataTypeID2).PrimaryUnitMetric
            End If
            CatId2 = mvrData.GetUnitIDByInternalName(ImpUnit2)
            DataTypeID2 = mvrData.GetUnitID(DataUnit2)
            ConvertedImperial2 = mvrData.GetConvertedValue(Ovalue2, CatId2, DataTypeID2)
            Ovalue2 = ConvertedImperial2
        End If
        If (Ovalue3 <> "") Then
            DataUnitType3 = mvrData.GetCurrentDataUnitType
            DataUnit3 = DataObject.GetPropertyUnits(Prop3, DataUnitType3)
            DataTypeID3 = DataObject.GetPropertyUnitCategoryID(Prop3)
            If CurntUnitType = Utilities.EnumUnitType.Imperial Then
                ImpUnit3 = oUnit.Categories.UnitCategory(DataTypeID3).PrimaryUnitImperial
            Else
                ImpUnit3 = oUnit.Categories.UnitCategory(DataTypeID3).PrimaryUnitMetric
            End If
            CatId3 = mvrData.GetUnitIDByInternalName(ImpUnit3)
            DataTypeID3 = mvrData.GetUnitID(DataUnit3)
            ConvertedImperial3 = mvrData.GetConvertedValue(Ovalue3, CatId3, DataTypeID3)
            Ovalue3 = ConvertedImperial3
        End If
        If Not mvrData Is Nothing Then
            mvrData.Dispose()
            mvrData = Nothing
        End If
        If Not oUnit Is Nothing Then
            oUnit = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Changing the line side changes the size query and the flow match, so the list is rebuilt.
    ''' </summary>
    Private Sub RadPressureLine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadPressureLine.CheckedChanged
        PortDataRefresh()
    End Sub
    Private Sub RadReturnLine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadReturnLine.CheckedChanged
        PortDataRefresh()
    End Sub
    Private Sub ComboPortType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPortType.SelectedIndexChanged
        ' Ignored until Load finishes; see IsLoad.
        If IsLoad = False Then Exit Sub

        PortDataRefresh()
        If ComboPortType.Tag <> ComboPortType.Text Then
            Err.Clear()
        End If
    End Sub
    Private Sub ComboPortSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPortSize.SelectedIndexChanged
        ' Skips the -1 raised when PortDataRefresh clears the items.
        If ComboPortSize.SelectedIndex < 0 Then Exit Sub
        ' The 0-based combo index maps to the 1-based list cursor, so selecting item 0 makes Index
        ' 1.
        oPortSizeList.Index = ComboPortSize.SelectedIndex + 1
        txtDescription.Text = oPortSizeList.Description

    End Sub

    Private Sub TxtFlow_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TxtFlow.Validating
        ' An empty flow is accepted without a refresh. For non-numeric text, e.Cancel is left
        ' unset, so focus still moves on and only the refresh is skipped.
        If TxtFlow.Text = "" Then Exit Sub
        If Not IsNumeric(TxtFlow.Text) Then
            MsgBox(resManager.GetString("EnterNumericValueForFlow"), , Me.Text)
            Exit Sub
        End If
        PortDataRefresh()
    End Sub

    Private Sub txtPressure_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPressure.Validating
        ' Same rules as the flow check. Any numeric pressure rebuilds the size list.
        If txtPressure.Text = "" Then Exit Sub
        If Not IsNumeric(txtPressure.Text) Then
            MsgBox(resManager.GetString("EnterNumericValueForFlow"), , Me.Text)
            Exit Sub
        End If
        PortDataRefresh()
    End Sub
    Private Sub chkShowDialog_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowDialog.CheckedChanged
        ' The setting is inverted: checking the box stores ShowPortConfigDialouge False. The
        ' settings are read from the document, changed and saved back on every toggle.
        Dim HyDrawSetting As HyDrawCAD2021_Utility.Settings = CUtility.ReadData(oDocument)
        If chkShowDialog.Checked Then
            HyDrawSetting.ShowPortConfigDialouge = False
        Else
            HyDrawSetting.ShowPortConfigDialouge = True
        End If
        CUtility.SaveData(HyDrawSetting, oDocument)
        HyDrawSetting = Nothing
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.Close()
    End Sub

    Private Sub FetchPortFromLibrary_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Placement is adjusted only after the form is shown, when its size is final.
        CUtility.GetFormLocationAsPerScreen(Me)
    End Sub

    ''' <summary>
    ''' Returns Value times DpiX/96, so 280 at 144 DPI gives 420. A Nothing control returns Value
    ''' unchanged, and any exception leaves the initial 0.
    ''' </summary>
    Public Function ChangeDimValueAccordingToDPI(ByVal Value As Double, ByVal oControl As System.Windows.Forms.Control) As Double
        ChangeDimValueAccordingToDPI = 0
        Dim ratio As Double = 0
        Try
            If Not oControl Is Nothing Then
                Dim graphics As System.Drawing.Graphics = oControl.CreateGraphics
                ratio = (graphics.DpiX / 96)
                ChangeDimValueAccordingToDPI = Value * ratio
                graphics.Dispose()
            Else
                ChangeDimValueAccordingToDPI = Value
            End If
        Catch ex As Exception

        End Try
    End Function


End Class
