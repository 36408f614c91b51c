Imports System.Windows.Forms
Imports HyDrawCAD_DataInterface
Imports RenneRo
Imports System.Resources
Imports System.Xml.Serialization
Imports HyDrawCAD_Settings.CommonFunc
''' <summary>
''' Settings panel where the user picks which component, port and connection properties appear on
''' drawings.
''' </summary>
Public Class PropertyDisplayCtl

    Public Sub New()
        InitializeComponent()
        ' Called after InitializeComponent, because the controls must already exist to receive
        ' their tooltips.
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTipSettings)
    End Sub

    Public Sub LoadDisplaySettings()

        'reads the xml file defined in the Utility class and loads into the display settings structure
        '------------------------------------------------------------------------------------------------
        'create a new serializer
        Dim reader As System.IO.StreamReader = Nothing
        Try
            Dim x As New XmlSerializer(GetType(DisplaySettings))
            'Open the document
            Dim filename As String = CommonFunc.oUtility.DispSettingsFile

            reader = Nothing
            'Deserialize it
            reader = New System.IO.StreamReader(filename)
            ' Any failure here, such as a missing file or bad XML, is swallowed. In that case
            ' dispSettings and the grids keep their previous contents.
            dispSettings = CType(x.Deserialize(reader), DisplaySettings)
            'Close the XML file
            reader.Close()
            ' A file that deserializes without a Properties section empties all three grids.
            If Not dispSettings.Properties Is Nothing Then
                PopulateDisplayList()
            Else 'something wrong with the xml file
                CompDataGridView.Rows.Clear()
                PortDataGridView.Rows.Clear()
                ConnDataGridView.Rows.Clear()
            End If

        Catch ex As Exception

        Finally
            If reader IsNot Nothing Then reader.Close()
        End Try

    End Sub

    Public Sub LoadDefaultDisplaySettings()
        'This function reads the original settings directly from the resource file of the Utility class
        '-----------------------------------------------------------------------------------------------------------------
        Try
            Dim defReader As System.IO.Stream
            'Open the document of the defined display settings
            Dim x As New XmlSerializer(GetType(DisplaySettings))
            'the resource file depends on the current culture chosen by the user
            If CommonFunc.resManager.GetCurrentCulture().ToString() = "it-IT" Then
                ' Only the it-IT culture gets the Italian defaults. Every other culture falls back
                ' to the default resource. Manifest resource names must match exactly, including
                ' the namespace prefix.
                defReader = System.Reflection.Assembly.GetAssembly(GetType(HyDrawCAD2021_Utility.CUtility)).GetManifestResourceStream("HyDrawCAD2021_Utility.DisplaySettings_IT.xml")
            Else
                defReader = System.Reflection.Assembly.GetAssembly(GetType(HyDrawCAD2021_Utility.CUtility)).GetManifestResourceStream("HyDrawCAD2021_Utility.DisplaySettings.xml")
            End If

            ' If the resource name is not found, no stream is returned and this call fails. The
            ' failure is swallowed like any other error.
            dispSettings = CType(x.Deserialize(defReader), DisplaySettings)
            defReader.Close()


            If Not dispSettings.Properties Is Nothing Then
                PopulateDisplayList()
            Else 'something wrong with the xml file
                CompDataGridView.Rows.Clear()
                PortDataGridView.Rows.Clear()
                ConnDataGridView.Rows.Clear()
            End If

            x = Nothing
            defReader = Nothing

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds all three grids from dispSettings. The Show column uses 1 for shown and 0 for
    ''' hidden, and the Select/None button is set to match.
    ''' </summary>
    Private Sub PopulateDisplayList()
        Dim i As Integer

        CompDataGridView.Rows.Clear()
        PortDataGridView.Rows.Clear()
        ConnDataGridView.Rows.Clear()

        Dim oCompProperties() As oProperty = Nothing
        Dim oPortProperties() As oProperty = Nothing
        Dim oConnProperties() As oProperty = Nothing

        Try
            ' Properties is read by position: 0 holds components, 1 external ports and 2
            ' connections. A missing section raises an index error that is swallowed here, so that
            ' grid just stays empty.
            oCompProperties = dispSettings.Properties(0).DisplayProperty
            oPortProperties = dispSettings.Properties(1).DisplayProperty
            oConnProperties = dispSettings.Properties(2).DisplayProperty
        Catch
        End Try

        Dim noPropDisplaySelected As Boolean = True
        If Not IsNothing(oCompProperties) Then
            ' Rows(i) is the row just added only because the grid was cleared above and users
            ' cannot add rows, so row indexes match array indexes.
            For i = 0 To oCompProperties.Length - 1
                CompDataGridView.Rows.Add()
                CompDataGridView.Rows(i).Cells(0).Value = oCompProperties(i).DisplayName 'Property Name
                '### 27/10/14 save the real component name at the .Tag property
                CompDataGridView.Rows(i).Cells(0).Tag = oCompProperties(i).InternalName 'Component Name
                If oCompProperties(i).CheckStatus = False Then 'Show - uncheck checkbox
                    CompDataGridView.Rows(i).Cells(1).Value = 0
                Else
                    CompDataGridView.Rows(i).Cells(1).Value = 1
                    noPropDisplaySelected = False
                End If
            Next
        End If

        If Not IsNothing(oPortProperties) Then
            For i = 0 To oPortProperties.Length - 1
                PortDataGridView.Rows.Add()
                PortDataGridView.Rows(i).Cells(0).Value = oPortProperties(i).DisplayName 'Property Name
                '### 27/10/14 save the real component name at the .Tag property
                PortDataGridView.Rows(i).Cells(0).Tag = oPortProperties(i).InternalName 'Component Name
                If oPortProperties(i).CheckStatus = True Then 'Show - check checkbox
                    PortDataGridView.Rows(i).Cells(1).Value = 1
                    noPropDisplaySelected = False
                Else
                    PortDataGridView.Rows(i).Cells(1).Value = 0
                End If
            Next
        End If

        If Not IsNothing(oConnProperties) Then
            For i = 0 To oConnProperties.Length - 1
                ConnDataGridView.Rows.Add()
                ConnDataGridView.Rows(i).Cells(0).Value = oConnProperties(i).DisplayName 'Property Name
                '### 27/10/14 save the real component name at the .Tag property
                ConnDataGridView.Rows(i).Cells(0).Tag = oConnProperties(i).InternalName 'Component Name
                If oConnProperties(i).CheckStatus = True Then 'Show - check checkbox
                    ConnDataGridView.Rows(i).Cells(1).Value = 1
                    noPropDisplaySelected = False
                Else
                    ConnDataGridView.Rows(i).Cells(1).Value = 0
                End If
            Next
        End If

        'change the alignment setitng for the True/False columns
        CompDataGridView.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        'set the Text of the Select/None Button
        If noPropDisplaySelected = True Then
            ' Tag holds the value the next click writes to every Show cell: 1 (select all) when
            ' nothing is shown, otherwise 0 (none).
            BtnSelectDispProp.Text = resManager.GetString("SelectAll")
            BtnSelectDispProp.Tag = 1
        Else
            BtnSelectDispProp.Text = resManager.GetString("None")
            BtnSelectDispProp.Tag = 0
        End If
    End Sub


    Public Sub WriteDisplaySetttings()
        'writes the current settings to the xml file defined in the Utility class
        '--------------------------------------------------------------------------------------
        'create a new serializer
        Dim x As New XmlSerializer(GetType(DisplaySettings))
        'define the file to write the settings
        Using writer As New System.IO.StreamWriter(CommonFunc.oUtility.DispSettingsFile)
            ' This writes dispSettings as it stands. Checkbox changes made in the grids are not copied
            ' into it here. Exceptions reach the caller, unlike the load methods.
            x.Serialize(writer, dispSettings)
            writer.Close()
        End Using
    End Sub


    Private Sub BtnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnReset.Click
        'Reset to the display formats defined in the library
        ' ----------------------------------------------------------------------
        CompDataGridView.Rows.Clear()
        PortDataGridView.Rows.Clear()
        ConnDataGridView.Rows.Clear()

        ' The library formats do not keep per-property choices, so every property comes back as
        ' shown.
        LoadDisplayFormat()

    End Sub

    Private Sub LoadDisplayFormat()
        'This procedure gets the display properties as they are defined in the library
        '----------------------------------------------------------------------
        Dim oCompObj As New ComponentData
        Dim dt As DataTable = Nothing
        Dim oPortData As New ExternalPortData
        Dim oConnObj As New ConnectionLineData
        Dim dt2 As DataTable = Nothing
        Dim dt3 As DataTable = Nothing

        dt = oCompObj.GetDisplayProperties
        dt2 = oPortData.GetDisplayProperties
        dt3 = oConnObj.GetConnectionDisplayProperties

        Try
            If Not dt Is Nothing Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    CompDataGridView.Rows.Add()
                    ' Column 2 of the library table is the display name and column 1 is the
                    ' internal name, which is kept in the cell Tag as in PopulateDisplayList.
                    CompDataGridView.Rows(i).Cells(0).Value = dt.Rows(i).Item(2)
                    CompDataGridView.Rows(i).Cells(0).Tag = dt.Rows(i).Item(1)
                    '0 No display
                    '1 With text
                    CompDataGridView.Rows(i).Cells(1).Value = 1
                Next
            End If
            '
            If Not dt2 Is Nothing Then
                For i As Integer = 0 To dt2.Rows.Count - 1
                    PortDataGridView.Rows.Add()
                    PortDataGridView.Rows(i).Cells(0).Value = dt2.Rows(i).Item(2)
                    PortDataGridView.Rows(i).Cells(0).Tag = dt2.Rows(i).Item(1)
                    '0 No display
                    '1 With text
                    PortDataGridView.Rows(i).Cells(1).Value = 1
                Next
            End If
            '
            If Not dt3 Is Nothing Then
                For i As Integer = 0 To dt3.Rows.Count - 1
                    ConnDataGridView.Rows.Add()
                    ConnDataGridView.Rows(i).Cells(0).Value = dt3.Rows(i).Item(2)
                    ConnDataGridView.Rows(i).Cells(0).Tag = dt3.Rows(i).Item(1)
                    '0 No display
                    '1 With text
                    ConnDataGridView.Rows(i).Cells(1).Value = 1
                Next
            End If
        Catch ex As Exception
        Finally
            ' Disposed in Finally so the data objects are released even when filling a grid fails.
            oCompObj.Dispose()
            oConnObj.Dispose()
            oPortData.Dispose()
        End Try
    End Sub

    Private Sub BtnSelectDispProp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnSelectDispProp.Click
        'puts the button's tag value into the Show column of the whole list
        Dim i As Integer
        For i = 0 To CompDataGridView.Rows.Count - 1
            ' The designer sets Tag to the string "0", while code stores Integers, so it is
            ' converted before use.
            CompDataGridView.Rows(i).Cells(1).Value = CType(BtnSelectDispProp.Tag, Integer)
        Next

        For i = 0 To PortDataGridView.Rows.Count - 1
            PortDataGridView.Rows(i).Cells(1).Value = CType(BtnSelectDispProp.Tag, Integer)
        Next

        For i = 0 To ConnDataGridView.Rows.Count - 1
            ConnDataGridView.Rows(i).Cells(1).Value = CType(BtnSelectDispProp.Tag, Integer)
        Next
        'change the button text and tag
        If BtnSelectDispProp.Tag = 1 Then
            BtnSelectDispProp.Tag = 0
            BtnSelectDispProp.Text = resManager.GetString("None")
        Else
            BtnSelectDispProp.Tag = 1
            BtnSelectDispProp.Text = resManager.GetString("SelectAll")
        End If
    End Sub

End Class
