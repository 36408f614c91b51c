' A dialog that finds pump-motor adaptors by the combined pump and motor shaft length, frame size
' and pump mount, and lists the matches in a grid. When OK is clicked, it writes the chosen row
' back into the caller's ModelData. The shared resource manager must be set through
' SetResourceManager before any instance is built, because the constructor uses it at once. On
' Load the application name becomes an ID and the text boxes are filled. After that, each
' shaft-length change rewrites the face-to-face box, whose TextChanged runs the search; the length
' goes through GetConvertedValue before ComponentData is queried.
Imports HyDrawSystem
Imports HyDrawSystem.Utilities
Imports RenneRo

Public Class PumpMotorAdaptor
    Private Pumpmount As String
    Private FrameSize As String
    Private PumpShaftLength As Double
    Private MotorShaftLength As Double
    Private CurntUnitType As EnumUnitType = EnumUnitType.Imperial
    ''' <summary>
    ''' Shared by every instance and Nothing until SetResourceManager assigns it; the constructor
    ''' and the OK handler both read it.
    ''' </summary>
    Shared resManager As ResManager
    Private oModelData As ModelData
    ''' <summary>
    ''' The application ID passed to the search; it holds 1 until Load replaces it with the ID
    ''' looked up from Application.
    ''' </summary>
    Private oApplicationID As Integer = 1
    ''' <summary>
    ''' The initializer 1 becomes the string "1". Inside this class the name Application means this
    ''' field, so AutoCAD's Application is written with its full namespace below.
    ''' </summary>
    Private Application As String = 1
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub
    ''' <summary>
    ''' Only stores the arguments; the text boxes are filled later in Load. ModelData is kept by
    ''' reference and is changed only when OK is clicked.
    ''' </summary>
    Public Sub New(ByRef ModelData As ModelData, ByVal UnitType As HyDrawCAD2021_Utility.Settings.EnumUnitType, _
                   ByVal oApplication As String, ByVal opumpmount As String, ByVal oFrmaeSize As String, _
                   ByVal oMotorShaftLength As Double, ByVal oPumpShaftLength As Double)
        InitializeComponent()
        CurntUnitType = UnitType
        Pumpmount = opumpmount
        FrameSize = oFrmaeSize
        PumpShaftLength = oPumpShaftLength
        MotorShaftLength = oMotorShaftLength
        oModelData = ModelData
        Application = oApplication
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub
    Private Sub PopulateSearchResult()
        Dim oFrameSize As String = TxtFrameSize.Text
        Dim ApplyOn As String = TxtPumpMount.Text
        Dim Length As Double = 0.0
        Dim oMotorShaftLength As Double = 0.0
        ' Text that does not parse leaves 0, so an invalid box counts as zero length; for example,
        ' motor "abc" and pump "2.5" give a length of 2.5.
        Double.TryParse(TxtMotorShaftLength.Text, oMotorShaftLength)

        Dim oPumpShaftLength As Double = 0.0
        Double.TryParse(TxtPumpShaftLength.Text.Trim, oPumpShaftLength)

        ' The length comes from the shaft boxes, not from the face-to-face box, so text typed
        ' there only triggers the search. When both boxes give 0, no query runs: the grid is
        ' emptied and the status label keeps its current state.
        Length = oPumpShaftLength + oMotorShaftLength
        ' Only rows are cleared. Columns from earlier searches stay, which is why a column is
        ' added below only when its name is missing.
        DGVSearchResults.Rows.Clear()
        Dim oDataTable As DataTable = Nothing
        If Length <> 0 Then
            Dim ComponentData As New HyDrawCAD_DataInterface.ComponentData
            ' Length is a Double passed to a ByRef String, so it goes in as text and comes back
            ' converted. The two empty values are skipped, so only the Length property's display
            ' and stored units are applied.
            GetConvertedValue(ComponentData, Length, "", "", _
                                 "Length", "", "")
            Try
                ' Any failure in the query is swallowed and leaves oDataTable Nothing, which shows
                ' the no-result label just as an empty table does.
                oDataTable = ComponentData.SelectPumpMotorAdaptor(Length, oFrameSize, ApplyOn, oApplicationID, CurntUnitType)
            Catch ex As Exception
            End Try
            If oDataTable IsNot Nothing Then
                Dim RowIndex As Integer
                If oDataTable.Rows.Count > 0 Then
                    lblResultStatus.Visible = False
                    Dim DisplayName As String = String.Empty
                    For Each oCol As DataColumn In oDataTable.Columns
                        If DGVSearchResults.Columns.Contains(oCol.ColumnName) = False Then
                            Try
                                ' The header falls back to the raw column name when the lookup
                                ' returns an empty string or throws.
                                DisplayName = ComponentData.GetPropertyDisplayname(oCol.ColumnName)
                                If DisplayName <> String.Empty Then
                                    DGVSearchResults.Columns.Add(oCol.ColumnName, DisplayName)
                                Else
                                    DGVSearchResults.Columns.Add(oCol.ColumnName, oCol.ColumnName)
                                End If
                            Catch ex As Exception
                                DGVSearchResults.Columns.Add(oCol.ColumnName, oCol.ColumnName)
                            End Try
                        End If
                    Next
                    For Each oRow As DataRow In oDataTable.Rows
                        RowIndex = DGVSearchResults.Rows.Add
                        ' Grid columns that this table lacks, left over from an earlier search,
                        ' stay blank in the new rows; every value is stored as a string.
                        For Each cell As DataGridViewColumn In DGVSearchResults.Columns
                            If oDataTable.Columns.Contains(cell.Name) Then
                                DGVSearchResults.Rows(RowIndex).Cells(cell.Name).Value = oRow(cell.Name).ToString
                            End If
                        Next
                    Next
                Else
                    lblResultStatus.Visible = True
                    lblResultStatus.BringToFront()
                End If
            Else
                lblResultStatus.Visible = True
                lblResultStatus.BringToFront()
            End If
            ComponentData.Dispose()
            ComponentData = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Converts up to three values in place, each paired with a property name on DataObject; an
    ''' empty value is skipped. For each value, the stored unit comes from the property's units for
    ''' the current data unit type. The display unit is the category's primary imperial or metric
    ''' unit, picked by CurntUnitType. DataObject is late bound, so it must expose GetPropertyUnits
    ''' and GetPropertyUnitCategoryID.
    ''' </summary>
    Private Sub GetConvertedValue(ByVal DataObject As Object, ByRef Ovalue1 As String, _
                                    ByRef Ovalue2 As String, ByRef Ovalue3 As String, _
                                    ByVal Prop1 As String, ByVal Prop2 As String, ByVal Prop3 As String)
        Dim GenData As New HyDrawCAD_DataInterface.HyDrawGenData
        ' Unit categories are read against the currently active AutoCAD document.
        Dim oUnit As New HyDrawCAD2021_Utility.HyDrawUnits(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument, False)
        If Ovalue1 <> "" Then
            Dim oDataUnitType As EnumUnitType = GenData.GetCurrentDataUnitType()
            Dim oDataSaveUnit As String = DataObject.GetPropertyUnits(Prop1, oDataUnitType)
            Dim oDataSaveUnitCatID As Integer = DataObject.GetPropertyUnitCategoryID(Prop1)
            Dim oDisplayUnit As String
            If CurntUnitType = EnumUnitType.Imperial Then
                oDisplayUnit = oUnit.Categories.UnitCategory(oDataSaveUnitCatID).PrimaryUnitImperial
            Else
                oDisplayUnit = oUnit.Categories.UnitCategory(oDataSaveUnitCatID).PrimaryUnitMetric
            End If
            Dim oDisplayUnitID As Integer = GenData.GetUnitIDByInternalName(oDisplayUnit)
            Dim oDataSaveUnitID As Integer = GenData.GetUnitID(oDataSaveUnit)
            Ovalue1 = GenData.GetConvertedValue(Ovalue1, oDisplayUnitID, oDataSaveUnitID)
        End If

        ' The same steps as the first value, applied to the second value and its property.
        If Ovalue2 <> "" Then
            Dim oDataUnitType As EnumUnitType = GenData.GetCurrentDataUnitType()
            Dim oDataSaveUnit As String = DataObject.GetPropertyUnits(Prop2, oDataUnitType)
            Dim oDataSaveUnitCatID As Integer = DataObject.GetPropertyUnitCategoryID(Prop2)
            Dim oDisplayUnit As String
            If CurntUnitType = EnumUnitType.Imperial Then
                oDisplayUnit = oUnit.Categories.UnitCategory(oDataSaveUnitCatID).PrimaryUnitImperial
            Else
                oDisplayUnit = oUnit.Categories.UnitCategory(oDataSaveUnitCatID).PrimaryUnitMetric
            End If
            Dim oDisplayUnitID As Integer = GenData.GetUnitIDByInternalName(oDisplayUnit)
            Dim oDataSaveUnitID As Integer = GenData.GetUnitID(oDataSaveUnit)
            Ovalue2 = GenData.GetConvertedValue(Ovalue2, oDisplayUnitID, oDataSaveUnitID)
        End If
        If Ovalue3 <> "" Then
            Dim oDataUnitType As EnumUnitType = GenData.GetCurrentDataUnitType()
            Dim oDataSaveUnit As String = DataObject.GetPropertyUnits(Prop3, oDataUnitType)
            Dim oDataSaveUnitCatID As Integer = DataObject.GetPropertyUnitCategoryID(Prop3)
            Dim oDisplayUnit As String
            If CurntUnitType = EnumUnitType.Imperial Then
                oDisplayUnit = oUnit.Categories.UnitCategory(oDataSaveUnitCatID).PrimaryUnitImperial
            Else
                oDisplayUnit = oUnit.Categories.UnitCategory(oDataSaveUnitCatID).PrimaryUnitMetric
            End If
            Dim oDisplayUnitID As Integer = GenData.GetUnitIDByInternalName(oDisplayUnit)
            Dim oDataSaveUnitID As Integer = GenData.GetUnitID(oDataSaveUnit)
            Ovalue3 = GenData.GetConvertedValue(Ovalue3, oDisplayUnitID, oDataSaveUnitID)
        End If
        If Not GenData Is Nothing Then
            GenData.Dispose()
            GenData = Nothing
        End If
        oUnit = Nothing
    End Sub
    Private Sub LoadPumpMountNFrameSize()
        ' Frame size and mount are set before the shaft lengths because each shaft-length
        ' assignment updates the face-to-face box, which starts a search that reads frame and
        ' mount from these boxes. The search fired by the motor assignment uses whatever the pump
        ' box holds at that moment, and the pump assignment then searches with the full sum.
        TxtFrameSize.Text = FrameSize
        TxtPumpMount.Text = Pumpmount
        TxtMotorShaftLength.Text = MotorShaftLength
        TxtPumpShaftLength.Text = PumpShaftLength
    End Sub
    ''' <summary>
    ''' The application ID is looked up before the boxes are filled, since filling them starts
    ''' searches that use this ID.
    ''' </summary>
    Private Sub PumpMotorAdaptor_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim oGen As New HyDrawCAD_DataInterface.HyDrawGenData()
        oApplicationID = oGen.GetApplicationID(Application)
        oGen.Dispose()
        oGen = Nothing
        LoadPumpMountNFrameSize()
    End Sub
    Private Sub PumpMotorAdaptor_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Runs once the form is displayed, after Load has already filled the boxes and run the
        ' first searches.
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub
    Private Sub CmbMotorFrameSize_SelectedIndexChanged(sender As Object, e As EventArgs)
        PopulateSearchResult()
    End Sub
    Private Sub CmbPumpMount_SelectedIndexChanged(sender As Object, e As EventArgs)
        PopulateSearchResult()
    End Sub
    Private Sub TxtFacetoFaceLength_TextChanged(sender As Object, e As EventArgs) Handles TxtFacetoFaceLength.TextChanged
        PopulateSearchResult()
    End Sub

    ''' <summary>
    ''' Both shaft handlers compute the same sum; for example, 3.5 and 2.25 put "5.75" in the
    ''' face-to-face box. That assignment triggers PopulateSearchResult, but if the text does not
    ''' change, no search runs.
    ''' </summary>
    Private Sub TxtPumpShaftLength_TextChanged(sender As Object, e As EventArgs) Handles TxtPumpShaftLength.TextChanged
        Dim oMotorShaftLength As Double = 0.0
        Double.TryParse(TxtMotorShaftLength.Text, oMotorShaftLength)
        Dim oPumpShaftLength As Double = 0.0
        Double.TryParse(TxtPumpShaftLength.Text.Trim, oPumpShaftLength)
        Dim oLength As Double = oPumpShaftLength + oMotorShaftLength
        TxtFacetoFaceLength.Text = oLength
    End Sub

    Private Sub TxtMotorShaftLength_TextChanged(sender As Object, e As EventArgs) Handles TxtMotorShaftLength.TextChanged
        Dim oMotorShaftLength As Double = 0.0
        Double.TryParse(TxtMotorShaftLength.Text, oMotorShaftLength)
        Dim oPumpShaftLength As Double = 0.0
        Double.TryParse(TxtPumpShaftLength.Text.Trim, oPumpShaftLength)
        Dim oLength As Double = oPumpShaftLength + oMotorShaftLength
        TxtFacetoFaceLength.Text = oLength
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' With no selected row, the localized "SelectAAdaptor" message is shown and the dialog
        ' stays open.
        If DGVSearchResults.CurrentRow Is Nothing Then
            Dim sMessage As String = resManager.GetString("SelectAAdaptor")
            MsgBox(sMessage, , Me.Text)
            Exit Sub
        End If
        Dim RowIndex As Integer = DGVSearchResults.CurrentRow.Index
        Dim i As Integer
        ' Copies by column index only the grid columns whose names match a ModelData property;
        ' other columns are ignored. The copied values are the strings placed in the grid.
        For i = 0 To DGVSearchResults.ColumnCount - 1
            If oModelData.PropertyExists(DGVSearchResults.Columns(i).Name) Then
                oModelData.Item(DGVSearchResults.Columns(i).Name).Value = DGVSearchResults.Rows(RowIndex).Cells(i).Value
            End If
        Next
        ' An OK result tells the caller that the model was updated, and the settings are saved
        ' before the form closes.
        DialogResult = System.Windows.Forms.DialogResult.OK
        My.Settings.Save()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without setting an OK result, so ModelData stays unchanged.
    ''' </summary>
    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.Close()
    End Sub

End Class
