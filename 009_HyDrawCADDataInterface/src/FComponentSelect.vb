' Runs a modal AutoCAD dialog that searches a component library and returns the properties of one
' chosen model. The library is either the local or corporate database, reached through
' ComponentData, or the online service, reached through HyDrawComponentDataService.
' SelectComponent creates the form, copies the component's type, symbol, design data and model
' data into private fields, shows it, then reads back the chosen ModelData, the datasheet and the
' option flags. On load the form reads the search-criteria XML and builds a label plus a text box
' or combo box for each searchable model property. A search turns those controls into a flat
' criteria array, converts units, queries the chosen source, trims the table and binds it to the
' grid. OK copies the current grid row into oCompdata.
Imports System.Reflection
Imports System.IO
Imports HyDrawSystem
Imports HyDrawDataManagerForApp
#If (acadver = "2018" Or acadver = "2019" Or acadver = "2020" Or acadver = "2021") Then
Imports VESTDataGridViewAutoFilter
#End If
Imports HyDrawCAD_Exception
Imports RenneRo
Imports System.Configuration
Imports System.Xml
Imports System.Xml.Linq
Imports System.Xml.Serialization
Imports HyDrawCAD_Settings
Imports System.ServiceModel.Configuration
''' <summary>
''' A form built by the plain constructor has no data fields set, and Form_Load reads dataComponent,
''' oDesignData and oModelData. SelectComponent is therefore the entry point that fills those fields
''' before the form is shown.
''' </summary>
Public Class FComponentSelect
    ''' <summary>
    ''' Shared by all instances. SetResourceManager must run before the first form is constructed,
    ''' because New calls UpdateFromResourceFile on it.
    ''' </summary>
    Private Shared resManager As ResManager
    Private compType As String
    Private shapeName As String
    Private libName As String
    Private oDesignData As DesignData
    Private oModelData As ModelData
    ''' <summary>
    ''' Owned by the form. SelectComponent creates it before showing the dialog, and FormClosed
    ''' disposes it and sets it to Nothing, so nothing may use it once the form has closed.
    ''' </summary>
    Private dataComponent As ComponentData
    ''' <summary>
    ''' The result handed back by SelectComponent. It stays Nothing unless OK is pressed while the
    ''' grid has a current row.
    ''' </summary>
    Private oCompdata As ModelData
    Private ApplicationId As Integer
    Private UnitType As Utilities.EnumUnitType
    ''' <summary>
    ''' True once an online validation call has been recorded. Later searches then reuse
    ''' ValidOnlineDataUser instead of calling the service again.
    ''' </summary>
    Private OnlineDataUserValidated As Boolean = False
    Private ValidOnlineDataUser As Boolean = False
    ''' <summary>
    ''' Set only for online data whose selected row carries a datasheet tag. Otherwise
    ''' SaveComponentData leaves it as Nothing.
    ''' </summary>
    Private SelectModelDataSheet As LinkedDocument
    Private Const FPtMsgCaption As String = "ComponentLibrary.example Data Service"
    Private SubscriptionStartDate As Date
    Private SubscriptionExpiryDate As Date
    Private HyDrawLicenceSerialNo As String
    Private DiskID As String
    Private HyDrawVersionNumber As String
    ''' <summary>
    ''' Filled from the HyDrawSubsystem argument. When it is set, Form_Load forces local data and
    ''' disables the online option.
    ''' </summary>
    Private IsSubSystem As String
    Private SubscriptionExpired As Boolean = False
    ''' <summary>
    ''' When set, a search skips the online validation call and treats the user as valid.
    ''' </summary>
    Private IsEvalVersion As Boolean = False
    Private IsUserOnlineData As Boolean = False

    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub
    ''' <summary>
    ''' The base-model text used to look up master tables for combo boxes. It is seeded from the
    ''' BaseModel property, changed when TxtModelFamily loses focus, and restored by the Clear
    ''' button.
    ''' </summary>
    Dim oModelFamily As String = ""

    ''' <summary>
    ''' Maps ModelCode to datasheet path, or to an empty string. Each search click creates it anew,
    ''' and the grid's Sorted and DataBindingComplete handlers use it to put the datasheet icons
    ''' back.
    ''' </summary>
    Dim oDict As Dictionary(Of String, String)
    ''' <summary>
    ''' Maps a model property's internal name to the value of the design property linked to it.
    ''' GetDesignPropertiesValue fills it, and SetDesignSearchParameter uses it to prefill text
    ''' boxes.
    ''' </summary>
    Dim oDesignProp As New Dictionary(Of String, String)
    Dim TooTip1 As New ToolTip
    Dim manufactList As String()
    ''' <summary>
    ''' Filled by GetOnlineManufacturer from the online access settings file. It is read only when
    ''' the online source is selected.
    ''' </summary>
    Private mvarVESTOnlineDataSettings As ManufacturersSettings 'Manufacturer and criteria settings 

    ''' <summary>
    ''' Chooses between the model-code query and the part-number query for local searches. Online
    ''' searches always use the model code.
    ''' </summary>
    Private IsModelCodeSearch As Boolean = True
    ''' <summary>
    ''' The number of generated label/input pairs. They are named with indexes 1 to this count, and
    ''' UpdateSearchCriteria sizes its arrays from it.
    ''' </summary>
    Private PopulatedPropertyCount As Integer
    ''' <summary>
    ''' This default instance is replaced by the deserialized file when ReadSearchCriteriaXmlFile
    ''' succeeds.
    ''' </summary>
    Private SearchCriteriaSettings As New SearchCriteria()

    ''' <summary>
    ''' After the designer has built the controls, their texts and the caption are replaced with
    ''' localized strings. This needs the shared resManager to be set already.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub

    Private Sub FComponentSelect_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        If dataComponent IsNot Nothing Then
            dataComponent.Dispose()
            dataComponent = Nothing
        End If

    End Sub
    ''' <summary>
    ''' The order of these steps matters. The criteria file must be read before SearchUsing is
    ''' tested, and design values must be collected before the search controls are built so that the
    ''' text boxes can be prefilled. OK stays disabled until a grid row is clicked.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Cutility As New HyDrawCAD2021_Utility.CUtility()
        If Cutility.IsLocalData = True Then
            rbLocalComponentData.Text = resManager.GetString("MyLocalDatabase") 'My local database
        Else
            rbLocalComponentData.Text = resManager.GetString("MyCorporateDatabase") 'My corporate database
        End If

        Cutility = Nothing

        If ChkIncludeAcces.Checked = True Then
            panelAccessories.Enabled = True
        Else
            panelAccessories.Enabled = False
        End If
        ' Runs before the branch below because SearchUsing decides whether the model-code label
        ' reads Model Code or Part Number.
        ReadSearchCriteriaXmlFile(Me.SearchCriteriaSettings)

        ' The saved setting chooses the data source. Setting Checked fires the radio handlers,
        ' which refill the manufacturer list.
        If My.Settings.SearchUsingLocalLibrary = True Then
            Me.rbLocalComponentData.Checked = True

            ' If SearchUsing holds neither value, the label and IsModelCodeSearch keep their
            ' current values, and the field's default is the model-code search.
            If SearchCriteriaSettings.SearchUsing = "MODELCODE" Then
                Me.LblModelCode.Text = resManager.GetString("ModelCode")
                IsModelCodeSearch = True
            ElseIf SearchCriteriaSettings.SearchUsing = "PARTNUMBER" Then
                Me.LblModelCode.Text = resManager.GetString("PartNumber")
                IsModelCodeSearch = False
            End If
            ChkIncludeAcces.Checked = True
        Else
            Me.rbVESTOnlineData.Checked = True
            Me.LblModelCode.Text = resManager.GetString("ModelCode")
            IsModelCodeSearch = True
            ChkIncludeAcces.Checked = False

        End If
        ' A subsystem licence cannot use online data, so the local source is forced.
        If Me.IsSubSystem Then
            Me.rbVESTOnlineData.Enabled = False
            Me.rbLocalComponentData.Checked = True
            Me.rbVESTOnlineData.Enabled = False
        End If
        PopulateManufacturerCombo()
        ' Must come before UpdateDesignSearchCriteria, because SetDesignSearchParameter reads
        ' oDesignProp to prefill text boxes.
        GetDesignPropertiesValue()
        UpdateDesignSearchCriteria(SearchCriteriaSettings)
        If IsEvalVersion = True Then

        End If

        ButtOK.Enabled = False
    End Sub

    ''' <summary>
    ''' Deserializes a SearchCriteria object from the path that CUtility supplies and stores it in
    ''' the ByRef argument. Any failure, such as a missing file or malformed XML, is swallowed, and
    ''' the caller's instance is then left as it was.
    ''' </summary>
    Private Sub ReadSearchCriteriaXmlFile(ByRef SearchCriteriaSettings As SearchCriteria)
        Dim cutility As New HyDrawCAD2021_Utility.CUtility()
        Try
            Dim reader As StreamReader
            Dim serializer As New XmlSerializer(GetType(SearchCriteria))
            Dim SavetoFileName As String
            SavetoFileName = cutility.SearchCriteriaSettingsFile

            reader = Nothing
            reader = New StreamReader(SavetoFileName)
            Try
                SearchCriteriaSettings = serializer.Deserialize(reader)
            Finally
                ' The Finally closes the file even when deserialization throws, before the outer
                ' Catch swallows the error.
                reader.Close()
            End Try

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' For each design property, the first linked row gives a ModelPropertyID, which is resolved to
    ''' that model property's internal name. The name is then mapped to the design value. Design
    ''' properties with no linked row are skipped. When two design properties link to the same model
    ''' property, the first one in oDesignData wins.
    ''' </summary>
    Private Sub GetDesignPropertiesValue()
        Dim Proptable As DataTable
        For Each PropSpec As PropertySpec In oDesignData
            Proptable = dataComponent.GetDesignProperties(PropSpec.InternalName)
            If Proptable.Rows.Count > 0 Then
                Dim PropInternalName As String = PropSpec.InternalName
                Dim modelPropertyID As Integer = Proptable.Rows(0)("ModelPropertyID")
                Dim propertyRow As DataTable = dataComponent.GetPropertyDetailsByID(modelPropertyID)
                If propertyRow IsNot Nothing Then
                    If propertyRow.Rows.Count > 0 Then
                        If oDesignProp.ContainsKey(propertyRow.Rows(0)("InternalName")) = False Then
                            oDesignProp.Add(propertyRow.Rows(0)("InternalName"), PropSpec.Value)
                        End If
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Creates one control pair for each model property that the criteria settings list, leaving
    ''' out the four names below. The index advances only when SetDesignSearchParameter adds
    ''' controls, which keeps the names contiguous. For example, if three properties qualify and the
    ''' second fails, the controls are numbered 1 and 2 and PopulatedPropertyCount is 2.
    ''' </summary>
    Private Sub UpdateDesignSearchCriteria(ByVal SearchCriteriaSettings As SearchCriteria)
        If SearchCriteriaSettings.DisplayProperty Is Nothing Then Return

        If oModelData.Count > 0 Then
            Dim index As Integer = 1
            ' Assumes the model data has a BaseModel property. Its value becomes the default
            ' family filter and the key for looking up master tables.
            oModelFamily = oModelData.GetPropertyByInternalName("BaseModel").Value
            TxtModelFamily.Text = oModelFamily
            For Each PropSpec As PropertySpec In oModelData
                ' The four listed names are skipped.
                If Array.IndexOf("ModelCode,BaseModel,Manufaturer,PartNumber".Split(","c), PropSpec.InternalName) < 0 Then

                    If SearchCriteriaSettings.IsContains(PropSpec.InternalName) Then
                        If SetDesignSearchParameter(index, PropSpec, SearchCriteriaSettings) Then
                            index += 1
                        End If
                        Continue For
                    End If
                End If
            Next
            ' The panel stays hidden when no property produced controls, and also when the model
            ' data is empty.
            PopulatedPropertyCount = index - 1
            If index - 1 = 0 Then
                PanelFirstSearchProperty.Visible = False
            Else
                PanelFirstSearchProperty.Visible = True
            End If

        Else
            PanelFirstSearchProperty.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Passes the design property's internal name through to ComponentData and returns the linked
    ''' model property ID it reports.
    ''' </summary>
    Private Function LinkedModelPropertyID(ByVal DesginPropInternalName) As String
        Return dataComponent.GetDesignPropLinkedModelPropertyID(DesginPropInternalName)

    End Function

    ''' <summary>
    ''' Data type 4 gets Any/Yes/No with Any selected. A property marked UseMaster is filled from
    ''' its master table through UpdateControls, and a False result there, meaning no table or no
    ''' rows, is passed back so the caller drops the property. Every other case returns True.
    ''' </summary>
    Private Function ComboControls(ByVal index As Integer, ByRef ComboControl As ComboBox, ByVal oPropDataType As Integer,
                                   ByVal propobj As oPropertyy, ByVal PropSpec As PropertySpec) As Boolean
        Dim oValue As Boolean = False

        If oPropDataType = 4 Then
            oValue = True

        ElseIf propobj.UseMaster Then
            oValue = True
        End If

        If oValue Then
            If oPropDataType = 4 Then
                ComboControl.Items.Add(resManager.GetString("Any")) 'Any
                ComboControl.Items.Add(resManager.GetString("Yes")) 'Yes
                ComboControl.Items.Add(resManager.GetString("No")) 'No
                ComboControl.Text = ComboControl.Items(0)
            Else
                Return UpdateControls(ComboControl, propobj.TableName)
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Scales a length given for 96 DPI by the control's horizontal DPI ratio. For example, at 144
    ''' DPI a value of 192 becomes 192 × 1.5 = 288. With no control, the value is returned
    ''' unchanged.
    ''' </summary>
    Public Shared Function ChangeDimValueAccordingToDPI(ByVal Value As Double, ByVal oControl As Control) As Double
        Try
            'Handles DPI_Aware form property ,to enforce the windows scale settings
            Dim DPI As Double
            If oControl IsNot Nothing Then
                Dim g As Graphics = oControl.CreateGraphics
                ' DpiX of 96 corresponds to 100% Windows scaling, so the ratio is 1 at standard
                ' scaling.
                DPI = (g.DpiX) / 96
                ChangeDimValueAccordingToDPI = Value * DPI
                g.Dispose()

            Else
                'SEt to default .for the Design Page with Design Table
                ChangeDimValueAccordingToDPI = Value
            End If

        Catch ex As Exception

        End Try
        Return ChangeDimValueAccordingToDPI

    End Function

    ''' <summary>
    ''' Adds a label, and a text box or combo box, for one property. They are placed on a grid of
    ''' four columns, each cell 192 by 50 design pixels scaled for DPI, measured from the hidden
    ''' template controls. Returns False when nothing is added, so the caller does not advance its
    ''' index.
    ''' </summary>
    Private Function SetDesignSearchParameter(ByVal Index As Integer, ByVal PropSpec As PropertySpec, Optional ByVal SearchCriteriaSettings As SearchCriteria = Nothing) As Boolean
        If PropSpec Is Nothing Then Return False
        Dim PropName As String = PropSpec.InternalName
        Dim PropdisplayName As String = PropSpec.Name
        Dim UnitCategoryID As Integer = PropSpec.UnitCategory
        Dim DataType As Integer = PropSpec.Datatype
        ' Expected to be non-Nothing, because the caller only calls here for properties that
        ' IsContains accepted.
        Dim propobj As oPropertyy = SearchCriteriaSettings.GetPropertyy(PropName)

        Dim ComboControl As ComboBox
        Dim isCombo As Boolean = False
        Dim TexControl As TextBox
        Dim lblTemp As String = ""
        Dim loc As Point = txtDesignPropTest.Location
        Dim loc2 As Point = Me.lblDesignPropTest.Location
        If (Index > 0) Then
            ' VB's "/" is floating-point division, so Floor is needed. For example, Index 6 gives
            ' row Floor(5/4) = 1 and column 5 Mod 4 = 1, so the offset is (192, 50) before DPI
            ' scaling.
            Dim row As Integer = Math.Floor((Index - 1) / 4)
            Dim col As Integer = (Index - 1) Mod 4
            loc = New Point(loc.X + ChangeDimValueAccordingToDPI(col * 192, Me), loc.Y + ChangeDimValueAccordingToDPI(row * 50, Me))
            loc2 = New Point(loc2.X + ChangeDimValueAccordingToDPI(col * 192, Me), loc2.Y + ChangeDimValueAccordingToDPI(row * 50, Me))
        End If
        Dim oSize As Size = txtDesignPropTest.Size
        ' This local label hides the template field of the same name, so the template is reached
        ' through Me.
        Dim lblDesignPropTest As New Label
        lblDesignPropTest.Name = "lblDesignProp" & Index
        lblDesignPropTest.AccessibleName = "lblDesignProp" & Index
        lblDesignPropTest.Location = loc2
        lblDesignPropTest.AutoSize = False
        lblDesignPropTest.Size = New Size(ChangeDimValueAccordingToDPI(175, lblDesignPropTest), ChangeDimValueAccordingToDPI(18, lblDesignPropTest))
        lblDesignPropTest.AutoEllipsis = True
        lblDesignPropTest.Visible = True
        lblDesignPropTest.Anchor = Me.lblDesignPropTest.Anchor
        lblDesignPropTest.Font = Me.lblDesignPropTest.Font
        lblDesignPropTest.BackColor = Me.lblDesignPropTest.BackColor
        ' The Tag holds the internal name that UpdateSearchCriteria reads back as the criteria
        ' key.
        lblDesignPropTest.Tag = PropName
        ' Boolean and master-table properties get a drop-down list whose name ends in "Comb". Data
        ' types 1 to 3 get a text box. Any other type gets only a label, and its value slots in
        ' the criteria array stay empty.
        If DataType = 4 Or propobj.UseMaster Then
            ComboControl = New ComboBox
            ComboControl.Name = "txtDesignProp" & Index & "Comb"
            ComboControl.AccessibleName = "txtDesignProp" & Index & "Comb"
            ComboControl.Location = loc
            ComboControl.Size = oSize
            ComboControl.Anchor = txtDesignPropTest.Anchor
            ComboControl.Visible = True
            ComboControl.DropDownStyle = ComboBoxStyle.DropDownList
            ComboControl.BackColor = Color.White
            lblDesignPropTest.Text = PropdisplayName
            ' Returning here, before the label is added, means a property without master values
            ' leaves no trace on the panel.
            If Not ComboControls(Index, ComboControl, DataType, propobj, PropSpec) Then Return False
            Me.PanelFirstSearchProperty.Controls.Add(ComboControl)
        ElseIf DataType = 2 Or DataType = 1 Or DataType = 3 Then

            TexControl = New TextBox
            ' Stored as "Condition@Range", for example "=@10". UpdateSearchCriteria splits it on
            ' "@" to get the operator and the percentage tolerance.
            TexControl.Tag = propobj.Condition & "@" & propobj.Range
            TexControl.Name = "txtDesignProp" & Index
            TexControl.AccessibleName = "txtDesignProp" & Index
            TexControl.Location = loc
            TexControl.Visible = True
            TexControl.Anchor = txtDesignPropTest.Anchor
            TexControl.BackColor = Color.White
            TexControl.Size = oSize
            If oDesignProp.ContainsKey(PropSpec.InternalName) Then TexControl.Text = oDesignProp(PropSpec.InternalName)
            lblDesignPropTest.Text = PropdisplayName
            ' For example, a display name of Flow with condition "=" and range "10" becomes "Flow
            ' =  +/- 10%". Data type 1 without a range shows no operator.
            If propobj.Condition = "=" And Not propobj.Range = "" Then
                Dim lbl As Label = lblDesignPropTest
                lbl.Text = lblDesignPropTest.Text & "  " & propobj.Condition & "  +/- " & propobj.Range & "%"
            ElseIf Not DataType = 1 Then
                Dim lbl As Label = lblDesignPropTest
                lbl.Text = lblDesignPropTest.Text & "  " & propobj.Condition
            End If

            PanelFirstSearchProperty.Controls.Add(TexControl)

        End If

        PanelFirstSearchProperty.Controls.Add(lblDesignPropTest)
        Return True

    End Function

    ''' <summary>
    ''' Lists the manufacturers that have component data, taking the name from column 1. "All" is
    ''' offered only when there is more than one. The text ends up as "All" in every case.
    ''' </summary>
    Private Sub PopulateManufacturer()

        ComManufacturer.Items.Clear()
        Dim oTable As DataTable
        oTable = dataComponent.GetManufacturersWithComponentData

        If oTable.Rows.Count > 1 Then
            ComManufacturer.Items.Add(resManager.GetString("All")) 'All
        End If
        For index As Integer = 0 To oTable.Rows.Count - 1
            ComManufacturer.Items.Add(oTable.Rows(index)(1))
        Next
        If ComManufacturer.Items.Count > 0 Then ComManufacturer.Text = ComManufacturer.Items(0)

        ComManufacturer.Text = resManager.GetString("All")
    End Sub


    ''' <summary>
    ''' ComManufacturer is a checked combo: item 0 is checked, and its text holds the selection. For
    ''' local data, "All" goes first and then the database names. For online data, when the settings
    ''' file mentions IsChecked only the checked manufacturers are listed; otherwise every
    ''' manufacturer in the settings is listed.
    ''' </summary>
    Private Sub PopulateManufacturerCombo()
        ComManufacturer.Items.Clear()
        Dim oTable As DataTable = Nothing

        If rbLocalComponentData.Checked Then

            ComManufacturer.Items.Add(resManager.GetString("All")) 'All
            oTable = dataComponent.GetManufacturersWithComponentData
            For index As Integer = 0 To oTable.Rows.Count - 1
                ComManufacturer.Items.Add(oTable.Rows(index)(1))
            Next
            ' In the local branch item 0 is always "All", because it was added before the loop.
            ComManufacturer.SetItemChecked(0, True)
            ComManufacturer.Select(0, 1)
        ElseIf rbVESTOnlineData.Checked Then

            Dim ValidUSer As Boolean = GetOnlineManufacturer()

            For index As Integer = 0 To mvarVESTOnlineDataSettings.Manufacturers.Count - 1
                If ValidUSer Then
                    If mvarVESTOnlineDataSettings.Manufacturers.ManufacturerNames(index).IsChecked Then
                        ComManufacturer.Items.Add(mvarVESTOnlineDataSettings.Manufacturers.ManufacturerNames(index).Name)
                    End If
                Else
                    ComManufacturer.Items.Add(mvarVESTOnlineDataSettings.Manufacturers.ManufacturerNames(index).Name)
                End If

            Next

            If ValidUSer Then
                ' Adds "All" only when the first manufacturer in the settings is unchecked and
                ' more than one name was listed.
                If Not mvarVESTOnlineDataSettings.Manufacturers.ManufacturerNames(0).IsChecked And ComManufacturer.Items.Count > 1 Then
                    ComManufacturer.Items.Insert(0, resManager.GetString("All")) 'All

                End If
                ComManufacturer.SetItemChecked(0, True)

            Else
                ComManufacturer.Items.Insert(0, resManager.GetString("All")) 'All
                ComManufacturer.SetItemChecked(0, True)
            End If

        End If

        ' With two or more items, "All" is shown. With exactly one, that item's text is shown
        ' instead.
        If ComManufacturer.Items.Count > 1 Then

            ComManufacturer.SetItemChecked(0, True)
            ComManufacturer.Text = resManager.GetString("All")

        ElseIf ComManufacturer.Items.Count > 0 Then
            ComManufacturer.Text = ComManufacturer.Items(0)

        End If

        ' Clears the text selection left by the assignments above.
        ComManufacturer.Select(0, 0)
    End Sub

    ''' <summary>
    ''' Loads the online manufacturer settings. A missing file gives empty settings. A file that
    ''' fails to deserialize leaves the previous settings in place, or empty settings when none
    ''' were loaded before. The return value only says
    ''' whether the file mentions "IsChecked".
    ''' </summary>
    Private Function GetOnlineManufacturer() As Boolean
        Dim cutility As New HyDrawCAD2021_Utility.CUtility()
        Dim IsValid As Boolean
        Dim SavetoFileName As String
        SavetoFileName = cutility.LocalSettingsPath & "\OnlineDataAccessSettings.xml"

        IsValid = IsSelectedNodeExists(SavetoFileName)
        Try
            If File.Exists(SavetoFileName) = True Then
                Dim reader As StreamReader
                Dim serializer As New XmlSerializer(GetType(ManufacturersSettings))

                reader = New StreamReader(SavetoFileName)
                Try
                    mvarVESTOnlineDataSettings = serializer.Deserialize(reader)
                Finally
                    reader.Close()
                End Try
            Else
                mvarVESTOnlineDataSettings = New ManufacturersSettings()
            End If
        Catch ex As Exception
            If mvarVESTOnlineDataSettings Is Nothing Then mvarVESTOnlineDataSettings = New ManufacturersSettings()
        End Try
        Return IsValid
    End Function

    ''' <summary>
    ''' This is a plain substring test on the root element's inner XML, not a node lookup: any
    ''' element name, attribute or text containing "IsChecked" counts. A missing file returns False.
    ''' A load error is caught, and the function then falls through to the Boolean default, False.
    ''' </summary>
    Public Function IsSelectedNodeExists(ByVal pathToXMLFile As String) As Boolean

        Try
            Dim xmlDoc As New XmlDocument()
            If My.Computer.FileSystem.FileExists(pathToXMLFile) Then
                xmlDoc.Load(pathToXMLFile)
                Dim xdocElement As XmlElement = xmlDoc.DocumentElement

                If xdocElement.InnerXml.Contains("IsChecked") = True Then
                    Return True
                Else
                    Return False
                End If

            Else
                Return False
            End If

        Catch ex As Exception
        End Try


    End Function
    ''' <summary>
    ''' Opens the configuration of the executing assembly. When the matching ".config" file exists,
    ''' it copies the four timeouts of the first wsHttpBinding entry into a new WSHttpBinding.
    ''' </summary>
    Private Shared Sub ReadConfigurationFile()
        Dim sFile As String = ""
        Dim Config As Configuration = ConfigurationManager.OpenExeConfiguration(System.Reflection.Assembly.GetExecutingAssembly().Location)
        sFile = System.Reflection.Assembly.GetExecutingAssembly().Location & ".config"
        If Not File.Exists(sFile) Then
        Else
            Dim oServicemodel As ServiceModelSectionGroup = Config.GetSectionGroup("system.serviceModel")
            Dim oElement As WSHttpBindingElement = oServicemodel.Bindings.WSHttpBinding.Bindings(0)
            Dim sbinding As New System.ServiceModel.WSHttpBinding
            sbinding.CloseTimeout = oElement.CloseTimeout
            sbinding.OpenTimeout = oElement.OpenTimeout
            sbinding.ReceiveTimeout = oElement.ReceiveTimeout
            sbinding.SendTimeout = oElement.SendTimeout
        End If
    End Sub
    Public Shared Sub Log(ByVal str As String)

    End Sub

    ''' <summary>
    ''' Fills three slots per property: slot 3i holds the internal name, 3i+1 the value or minimum,
    ''' and 3i+2 the maximum. SearchCondition(i) holds the operator. For example, two properties
    ''' give arrays of 6 and 2 elements. Returns False after a message when a numeric property holds
    ''' non-numeric text, and the caller then aborts the search.
    ''' </summary>
    Private Function UpdateSearchCriteria(ByRef SearchCriteria() As String, ByRef SearchCondition() As String) As Boolean

        Dim ValArr As String()
        Dim deviationValue As Double
        Dim Valuefloat As Double
        Dim deviation As Double
        ReDim SearchCriteria(0 To PopulatedPropertyCount * 3 - 1)
        ReDim SearchCondition(0 To PopulatedPropertyCount - 1)

        Dim index = 0
        With PanelFirstSearchProperty.Controls
            For i As Integer = 0 To PopulatedPropertyCount - 1


                ' These names match the ones SetDesignSearchParameter generated, where index i
                ' corresponds to control number i + 1.
                Dim txtControl() As Control = .Find("txtDesignProp" & i + 1, True)
                Dim ComboControl() As Control = .Find("txtDesignProp" & i + 1 & "Comb", True)
                Dim lblControl() As Control = .Find("lblDesignProp" & i + 1, True)


                ' Every generated index has a label, so lblControl(0) exists even when there is no
                ' input control.
                SearchCriteria(index) = lblControl(0).Tag.ToString

                If txtControl.Length() = 1 Then

                    ValArr = txtControl(0).Tag.ToString.Split("@")
                    SearchCondition(i) = ValArr(0)

                    ' An empty range parses to 0, which turns off the tolerance band below.
                    deviationValue = DoubleFromString(ValArr(1))

                    If dataComponent.IsNumericProperty(SearchCriteria(index)) Then
                        If txtControl(0).Text.Trim() <> String.Empty Then

                            If Not IsNumeric(txtControl(0).Text) Then
                                Dim PropDisplayName As String
                                PropDisplayName = dataComponent.GetPropertyDisplayname(SearchCriteria(index))
                                MsgBox(resManager.GetString("Invalid") & " " & PropDisplayName & " " & resManager.GetString("ValueShouldBeNumeric"),
                                       MsgBoxStyle.OkOnly, resManager.GetString("SelectFromLibrary"))
                                txtControl(0).Focus()
                                Return False
                            End If

                        End If
                    End If

                    SearchCriteria(index + 1) = txtControl(0).Text
                    Valuefloat = DoubleFromString(SearchCriteria(index + 1))
                    ' For example, a value of 200 with a range of 10 gives a deviation of 20, so
                    ' the search runs from 180 to 220. Without a band, slot 3i+2 stays Nothing and
                    ' slot 3i+1 keeps the typed text.
                    If deviationValue > 0 And Valuefloat > 0 Then
                        deviation = Math.Round((Valuefloat * deviationValue) / 100, 4)
                        SearchCriteria(index + 1) = Valuefloat - deviation
                        SearchCriteria(index + 2) = Valuefloat + deviation

                    End If

                ElseIf ComboControl.Length() = 1 Then
                    ' Combo values always use "=". The localized "Any" is left here, and the
                    ' unit-conversion routines blank it out before the query.
                    SearchCriteria(index + 1) = ComboControl(0).Text
                    SearchCondition(i) = "="
                End If

                index = index + 3
            Next
        End With

        Return True

    End Function
    ''' <summary>
    ''' Builds the manufacturer list and the criteria, converts units for the chosen source, queries
    ''' it, then filters by model family, drops empty columns and binds the result. An empty result
    ''' clears the grid and shows a message.
    ''' </summary>
    Public Sub ShowSearchResults()


        ReadConfigurationFile()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()

        Dim err As Integer


        ' "All" means every other listed manufacturer. Otherwise the checked combo's text is split
        ' on ";" into the individual selected names.
        If ComManufacturer.Text = resManager.GetString("All") Then
            For i As Integer = 0 To ComManufacturer.Items.Count - 1
                If ComManufacturer.Items(i) <> resManager.GetString("All") Then ReDim Preserve manufactList(i - 1) : manufactList(i - 1) = ComManufacturer.Items(i).ToString
            Next
        Else
            manufactList = ComManufacturer.Text.Split(";")
        End If

        Dim NoOfColumns As Integer = 41
        Dim SearchCriteria() As String
        Dim SearchConditions() As String

        ' Validation failure has already focused the faulty box, so the search simply stops.
        If Not UpdateSearchCriteria(SearchCriteria, SearchConditions) Then Return


        Dim propTable As New DataTable
        Dim propTableService As New HyDrawComponentDataService()

        If rbLocalComponentData.Checked Then
            ' The component type ID depends on the application ID that SelectComponent resolved.
            Dim DataID As Integer = dataComponent.GetCompTypeIDFromCompType(compType, ApplicationId)
            ' Criteria are converted from the drawing's units to the database's units before
            ' querying.
            GetConvertedValue(dataComponent, SearchCriteria)
            If IsModelCodeSearch Then


                ' Linked models restricts results to the current symbol name. All models passes an
                ' empty symbol name.
                If rbLinkedModels.Checked Then
                    propTable = dataComponent.GetLinkedCompData(DataID, manufactList, TxtModelCode.Text.Trim, shapeName, NoOfColumns, SearchCriteria, SearchConditions, UnitType)
                Else
                    propTable = dataComponent.GetLinkedCompData(DataID, manufactList, TxtModelCode.Text.Trim, "", NoOfColumns, SearchCriteria, SearchConditions, UnitType)

                End If
            Else

                If rbLinkedModels.Checked Then
                    propTable = dataComponent.GetLinkedCompDataByPartNumber(DataID, manufactList, TxtModelCode.Text.Trim, shapeName, NoOfColumns, SearchCriteria, SearchConditions, UnitType)
                Else
                    propTable = dataComponent.GetLinkedCompDataByPartNumber(DataID, manufactList, TxtModelCode.Text.Trim, "", NoOfColumns, SearchCriteria, SearchConditions, UnitType)

                End If
            End If
        ElseIf rbVESTOnlineData.Checked Then

            Me.Cursor = Cursors.WaitCursor
            If NoOfColumns = 45 Then NoOfColumns = 41 'Discount Set is fixed to VESTON
            ' Online values are converted to the service's units. The request is always sent as
            ' Imperial, and the returned table is converted back to the form's UnitType.
            GetConvertedValueFromCurrentUnitToFPTUnit(dataComponent, SearchCriteria)

            propTable = propTableService.GetLinkedSymbolData2020(Me.HyDrawLicenceSerialNo, manufactList, TxtModelCode.Text.Trim, shapeName, NoOfColumns, SearchCriteria, SearchConditions, Utilities.EnumUnitType.Imperial, err, IsUserOnlineData, DiskID)
            If propTable IsNot Nothing Then
                MDataInterface.ChangeTableValuesToCurrentUnitForFPT(propTable, UnitType)
            End If


            propTableService = Nothing
            Me.Cursor = Cursors.Default

        End If
        If propTable Is Nothing Then Return

        'checking model family and and cutting the data that has model family

        ModelFamilyFilter(propTable)
        RemoveBlankColumn(propTable)

        If (propTable.Rows.Count = 0) Then
            MsgBox(resManager.GetString("SearchIsCompleteNoResultToDisplay") & Environment.NewLine &
                 resManager.GetString("ChangeTheSearchCriteriaAndTryAgain"), MsgBoxStyle.OkOnly, Me.Text)
            DGVModelProperties.DataSource = Nothing
        Else
            ' ModelCodeID is expected in every result table and is never shown.
            propTable.Columns.Remove("ModelCodeID")
            PopulateDataGridView(propTable)
        End If

    End Sub

    ''' <summary>
    ''' Keeps only the rows whose BaseModel starts with the family text, or, failing that, ends with
    ''' it. Quotes are doubled to escape the filter expression, so "AB" gives "BaseModel LIKE 'AB%'"
    ''' and then "LIKE '%AB'". A blank family keeps every row. If neither pattern matches, the outer
    ''' Catch replaces the table with an empty one.
    ''' </summary>
    Private Sub ModelFamilyFilter(ByRef propTable As DataTable)

        If propTable.Rows.Count > 0 Then
            Dim searchResult As New DataTable()
            Try
                Dim oModelFamSearchText As String = String.Empty
                Dim resultTable As New DataTable
                If Not Me.TxtModelFamily.Text.Trim() = "" Then
                    oModelFamSearchText = Me.TxtModelFamily.Text.Trim().Replace("'", "''")

                    Dim expression As String = "BaseModel LIKE '" & oModelFamSearchText & "%'"

                    Try
                        ' CopyToDataTable throws when Select returns no rows, which is why the
                        ' suffix pattern is tried in the Catch.
                        searchResult = propTable.Select(expression).CopyToDataTable
                    Catch ex As Exception
                        If (searchResult.Rows.Count = 0) Then
                            expression = "BaseModel LIKE '%" & oModelFamSearchText & "'"
                            searchResult = propTable.Select(expression).CopyToDataTable
                        End If
                    End Try


                    If searchResult.Rows.Count > 0 Then
                        propTable = searchResult
                    End If

                End If

            Catch ex As Exception
                propTable = New DataTable
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Removes every column whose values are all empty strings once converted with ToString, as
    ''' DBNull is. The DataSheet column is always kept. Walking backwards keeps the unvisited
    ''' indexes valid after RemoveAt. With zero rows, every column except DataSheet is removed.
    ''' </summary>
    Private Sub RemoveBlankColumn(ByRef propTable As DataTable)
        For index As Integer = propTable.Columns.Count - 1 To 0 Step -1

            If Not propTable.Columns(index).ToString.Equals("DataSheet") Then

                Dim removeColumn As Boolean = True
                For jindex As Integer = 0 To propTable.Rows.Count - 1


                    If Not propTable.Rows(jindex).Item(index).ToString() = "" Then

                        removeColumn = False
                        Exit For
                    End If

                Next

                If removeColumn Then
                    propTable.Columns.RemoveAt(index)
                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' Looks up the internal name in oUnitDetails, where column 2 holds the display name and column
    ''' 1 the unit category ID. An unknown name is returned as it is. An ID of 0, or an empty
    ''' category table, gives the plain display name. Otherwise the imperial or metric unit is
    ''' appended, as in "Pressure {psi}".
    ''' </summary>
    Public Function GetPropertyDisplayname(ByVal internalName As String, ByVal UnitType As Utilities.EnumUnitType, ByVal oUnitCategory As DataTable, ByVal oUnitDetails As DataTable) As String


        Dim oCollection As DataRow() = oUnitDetails.Select("InternalName ='" & internalName & "'")
        If oCollection.Length = 0 Then

            Return internalName
        Else
            Dim DispName As String = oCollection(0)(2)
            Dim UnitID As Integer = oCollection(0)(1)
            If UnitID = 0 Then

                Return DispName
            Else
                If oUnitCategory.Rows.Count > 0 Then
                    Dim oDataRow As DataRow() = oUnitCategory.Select("UnitCategoryID ='" & UnitID & "'")
                    Dim uUnitname As String
                    If UnitType = Utilities.EnumUnitType.Imperial Then
                        uUnitname = oDataRow(0)("ImperialUnit")
                    Else
                        uUnitname = oDataRow(0)("MetricUnit")

                    End If
                    Return DispName & " {" & uUnitname & "}"
                Else
                    Return DispName

                End If
            End If

        End If

    End Function

    ''' <summary>
    ''' Binds the table through a BindingSource and hides DataSheet from the grid while keeping it
    ''' in the table. Column headers are localized with units, and an image column is added at
    ''' position 0. Each row's icon and tag are taken from DataSheet, and Boolean columns are
    ''' rewritten as Yes/No text.
    ''' </summary>
    Private Sub PopulateDataGridView(ByVal tempTable As DataTable)

        DGVModelProperties.Columns.Clear()
        Dim bsTest As New BindingSource(tempTable, Nothing)
        DGVModelProperties.DataSource = bsTest

        If DGVModelProperties.Columns.Contains("DataSheet") Then
            DGVModelProperties.Columns.Remove("DataSheet")
        End If

        Dim UnitDetails As DataTable = MDataInterface.GetUnitDetails()
        Dim UnitCategory As DataTable = MDataInterface.GetUnitCategory()

        For Each dgvColumn As DataGridViewColumn In DGVModelProperties.Columns


#If (acadver = "2018" Or acadver = "2019" Or acadver = "2020" Or acadver = "2021") Then

            ' Adds the auto-filter drop-down to each header when built for the AutoCAD versions
            ' listed in the directive.
            dgvColumn.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(dgvColumn.HeaderCell)
#End If
            dgvColumn.HeaderText = GetPropertyDisplayname(dgvColumn.Name, UnitType, UnitDetails, UnitCategory)
            If dgvColumn.HeaderText.Trim() = "" Then dgvColumn.HeaderText = dgvColumn.Name
            dgvColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            ' Ensures a minimum width of 6 pixels per header character; a 20-character header, for
            ' example, gets at least 120 pixels.
            If dgvColumn.Width < dgvColumn.HeaderText.Length * 6 Then dgvColumn.Width = dgvColumn.HeaderText.Length * 6

        Next
        DGVModelProperties.ColumnHeadersVisible = True

        Dim oImageColumn As New DataGridViewImageColumn()


        With oImageColumn
            .HeaderText = resManager.GetString("DataSheet") 'Datasheet
            .Name = "Data Sheet"
            .Width = 40
        End With


        DGVModelProperties.Columns.Insert(0, oImageColumn)
        oImageColumn = Nothing
        Try

            ' The grid row at Index matches the table row at Index here because binding has only
            ' just happened and no sort or filter has been applied yet.
            For Index As Integer = 0 To tempTable.Rows.Count - 1
                If tempTable.Rows(Index)("DataSheet").ToString <> String.Empty Then
                    ' The Tag carries the datasheet path that CellMouseClick opens and
                    ' SaveComponentData splits.
                    DGVModelProperties.Rows(Index).Cells(0).Value = My.Resources.Catalog_Alternate
                    DGVModelProperties.Rows(Index).Cells(0).Tag = tempTable.Rows(Index)("DataSheet").ToString
                    ' Records ModelCode -> datasheet so icons can be restored after sorting or
                    ' filtering. A duplicate ModelCode keeps the datasheet of the later row.
                    oDict(tempTable.Rows(Index)("ModelCode").ToString) = tempTable.Rows(Index)("DataSheet").ToString
                Else
                    DGVModelProperties.Rows(Index).Cells(0).Value = My.Resources.Catalog
                    DGVModelProperties.Rows(Index).Cells(0).Tag = String.Empty
                    oDict(tempTable.Rows(Index)("ModelCode").ToString) = String.Empty
                End If
            Next

            ' Table column i is shown as grid column i + 1 because of the image column. The loop
            ' stops before the last table column, so this mapping lines up when DataSheet is the
            ' table's last column.
            For i As Integer = 0 To tempTable.Columns.Count - 2 Step 1


                If tempTable.Columns(i).DataType Is Type.GetType("System.Boolean") Then


                    'sets a exception for boolean columns of model properties treat it as a string from the combobox

                    DGVModelProperties.Columns(i + 1).ValueType = Type.GetType("System.String")


                    'for reset all the cell values on the exclusion datatype culumn.

                    For j As Integer = 0 To tempTable.Rows.Count - 1

                        ' CBool accepts "True" or "False". An empty cell makes it throw, and the
                        ' outer Catch then ends all remaining conversions without a message.
                        If CBool(tempTable.Rows(j)(i).ToString.Trim()) Then


                            DGVModelProperties.Rows(j).Cells(i + 1).Value = "Yes"

                        Else


                            DGVModelProperties.Rows(j).Cells(i + 1).Value = "No"

                        End If

                    Next

                End If

            Next

        Catch ex As Exception

        End Try

        DGVModelProperties.ClearSelection()

    End Sub

    ''' <summary>
    ''' Walks the criteria triples, blanks any "Any" value, and for properties with a unit category
    ''' converts the minimum and maximum. They go from the primary unit for UnitType to the unit the
    ''' database uses for its current data unit type. DataObject is typed Object, so these calls are
    ''' bound at run time.
    ''' </summary>
    Private Sub GetConvertedValue(ByVal DataObject As Object, ByRef SearchCriteria() As String)
        Dim DataUnitType As Utilities.EnumUnitType
        Dim UnitCategoryID As Integer
        Dim PrimaryUnitInternalName As String
        Dim PrimaryUnitID As Integer
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim UnitUtils As New HyDrawCAD2021_Utility.HyDrawUnits(doc, False)
        Dim oDataUnitName As String
        Dim oToDataBaseUnit As Integer
        Dim Convertedvalue As String
        Dim ConvertedMax As String
        Dim CommonGenData As New HyDrawGenData

        For i As Integer = 0 To SearchCriteria.Length - 1 Step 3

            Dim SearchPropName As String = SearchCriteria(i)

            If SearchCriteria(i + 1) = resManager.GetString("Any") Then SearchCriteria(i + 1) = "" 'Any
            If SearchCriteria(i + 2) = resManager.GetString("Any") Then SearchCriteria(i + 2) = "" 'Any
            Dim MinSearchCriteria As String = SearchCriteria(i + 1)
            Dim MaxSearchCriteria As String = SearchCriteria(i + 2)
            ' A blank minimum means no filter, so both conversions are skipped. The maximum is
            ' only set when a tolerance band produced a minimum anyway.
            If MinSearchCriteria <> "" Then
                PrimaryUnitInternalName = String.Empty
                DataUnitType = CommonGenData.GetCurrentDataUnitType
                oDataUnitName = DataObject.GetPropertyUnits(SearchPropName, DataUnitType)

                UnitCategoryID = DataObject.GetPropertyUnitCategoryID(SearchPropName)
                If UnitCategoryID > 0 Then

                    If UnitType = Utilities.EnumUnitType.Imperial Then
                        PrimaryUnitInternalName = UnitUtils.Categories.UnitCategory(UnitCategoryID).PrimaryUnitImperial

                    Else
                        PrimaryUnitInternalName = UnitUtils.Categories.UnitCategory(UnitCategoryID).PrimaryUnitMetric

                    End If

                    PrimaryUnitID = CommonGenData.GetUnitIDByInternalName(PrimaryUnitInternalName)
                    oToDataBaseUnit = CommonGenData.GetUnitID(oDataUnitName)

                    Convertedvalue = CommonGenData.GetConvertedValue(MinSearchCriteria, PrimaryUnitID, oToDataBaseUnit)
                    SearchCriteria(i + 1) = Convertedvalue

                    If Not MaxSearchCriteria Is Nothing Then
                        If Not MaxSearchCriteria = "" Then
                            ConvertedMax = CommonGenData.GetConvertedValue(MaxSearchCriteria, PrimaryUnitID, oToDataBaseUnit)
                            SearchCriteria(i + 2) = ConvertedMax
                        End If
                    End If

                End If

            End If

        Next
        CommonGenData.Dispose()
        CommonGenData = Nothing
        UnitUtils = Nothing


    End Sub

    ''' <summary>
    ''' Like GetConvertedValue, but the target unit comes from the FPT unit collection, keyed by the
    ''' unit category's internal name. A category missing from that collection makes Item throw, the
    ''' target becomes 0, and the value is sent unconverted.
    ''' </summary>
    Private Sub GetConvertedValueFromCurrentUnitToFPTUnit(ByVal DataObject As Object, ByRef SearchCriteria() As String)
        Dim UnitCategoryID As Integer
        Dim PrimaryUnitInternalName As String
        Dim PrimaryUnitID As Integer
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim UnitUtils As New HyDrawCAD2021_Utility.HyDrawUnits(doc, False)
        Dim oToDataBaseUnit As Integer
        Dim Convertedvalue As String
        Dim ConvertedMax As String
        Dim CommonGenData As New HyDrawGenData
        Dim oFPTUnitTable As New Collection
        MDataInterface.GetFPTUnitCollection(oFPTUnitTable)
        For i As Integer = 0 To SearchCriteria.Length - 1 Step 3

            Dim SearchPropName As String = SearchCriteria(i)

            If SearchCriteria(i + 1) = resManager.GetString("Any") Then SearchCriteria(i + 1) = "" 'Any
            If SearchCriteria(i + 2) = resManager.GetString("Any") Then SearchCriteria(i + 2) = "" 'Any
            Dim MinSearchCriteria As String = SearchCriteria(i + 1)
            Dim MaxSearchCriteria As String = SearchCriteria(i + 2)
            If MinSearchCriteria <> "" Then
                PrimaryUnitInternalName = String.Empty

                Dim oUnitInternalName As String = String.Empty

                UnitCategoryID = DataObject.GetPropertyUnitCategoryID(SearchPropName)
                If UnitCategoryID > 0 Then

                    If UnitType = Utilities.EnumUnitType.Imperial Then
                        PrimaryUnitInternalName = UnitUtils.Categories.UnitCategory(UnitCategoryID).PrimaryUnitImperial

                    Else
                        PrimaryUnitInternalName = UnitUtils.Categories.UnitCategory(UnitCategoryID).PrimaryUnitMetric

                    End If

                    PrimaryUnitID = CommonGenData.GetUnitIDByInternalName(PrimaryUnitInternalName)
                    oUnitInternalName = UnitUtils.Categories.UnitCategory(UnitCategoryID).InternalName
                    Try
                        oToDataBaseUnit = CommonGenData.GetUnitIDByInternalName(oFPTUnitTable.Item(oUnitInternalName))
                    Catch
                        oToDataBaseUnit = 0
                    End Try

                    If oToDataBaseUnit > 0 Then

                        Convertedvalue = CommonGenData.GetConvertedValue(MinSearchCriteria, PrimaryUnitID, oToDataBaseUnit)
                        MinSearchCriteria = Convertedvalue
                        SearchCriteria(i + 1) = MinSearchCriteria

                        If Not MaxSearchCriteria Is Nothing Then
                            If Not MaxSearchCriteria = "" Then
                                ConvertedMax = CommonGenData.GetConvertedValue(MaxSearchCriteria, PrimaryUnitID, oToDataBaseUnit)
                                MaxSearchCriteria = ConvertedMax
                                SearchCriteria(i + 2) = MaxSearchCriteria
                            End If
                        End If
                    End If
                End If
            End If
        Next
        oFPTUnitTable = Nothing
        CommonGenData.Dispose()
        CommonGenData = Nothing
        UnitUtils = Nothing


    End Sub


    ''' <summary>
    ''' SelectComponent reads oCompdata only after the modal dialog returns, so the row must be
    ''' saved before Close.
    ''' </summary>
    Private Sub ButtOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtOK.Click

        SaveComponentData()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Copies every grid column except the image column into a new ModelData, using the column name
    ''' as the internal name and the header text as the display name. Boolean cells are already
    ''' "Yes"/"No" text. For online data, a tag such as "a/b/c.pdf" gives the file name "c.pdf" and
    ''' the folder "a/b".
    ''' </summary>
    Private Sub SaveComponentData()
        Dim oTextFileName As String
        Dim oFileName As String
        Dim oFileNameArry As String()
        If DGVModelProperties.CurrentRow Is Nothing Then Exit Sub

        oCompdata = New ModelData
        For index As Integer = 1 To DGVModelProperties.Columns.Count - 1
            Dim PropSpec As New PropertySpec

            PropSpec.InternalName = DGVModelProperties.Columns(index).Name
            PropSpec.Name = DGVModelProperties.Columns(index).HeaderText
            If Not DGVModelProperties.CurrentRow.Cells(index).Value Is Nothing Then
                PropSpec.Value = DGVModelProperties.CurrentRow.Cells(index).Value.ToString
            End If

            oCompdata.AddProperty(PropSpec)
            PropSpec = Nothing
        Next
        ' Reset first so that a local selection, or a row without a datasheet, returns Nothing.
        SelectModelDataSheet = Nothing
        If rbVESTOnlineData.Checked Then
            oTextFileName = DGVModelProperties.CurrentRow.Cells(0).Tag
            If oTextFileName.Trim() <> String.Empty Then
                Try
                    oFileNameArry = oTextFileName.Split("/")
                    oFileName = oFileNameArry(oFileNameArry.Length - 1)
                    SelectModelDataSheet = New LinkedDocument
                    SelectModelDataSheet.FileName = oFileName
                    SelectModelDataSheet.FolderPath = oTextFileName.Replace("/" & oFileName, String.Empty)
                    SelectModelDataSheet.Description = resManager.GetString("DataSheet") 'Datasheet
                Catch ex As Exception

                End Try
            End If
        End If

    End Sub

    Private Sub ButtCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtCancel.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Every search starts a fresh oDict and an empty grid. For online data outside evaluation
    ''' mode, the user is checked with the service: a locked account aborts the search, and an
    ''' invalid one is shown the subscription dialog, where Cancel aborts and anything else lets the
    ''' search go on. After validation, the search runs with the button disabled.
    ''' </summary>
    Private Sub ButtSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtSearch.Click
        oDict = New Dictionary(Of String, String)
        Try

            Me.Cursor = Cursors.WaitCursor
            DGVModelProperties.DataSource = Nothing
            DGVModelProperties.Columns.Clear()
            If rbVESTOnlineData.Checked Then

                If Me.IsEvalVersion Then
                    ValidOnlineDataUser = True
                Else
                    StatusLbl.Visible = True
                    StatusLbl.Text = resManager.GetString("ConnectingDot") 'Connecting...
                    System.Windows.Forms.Application.DoEvents()
                    If Not OnlineDataUserValidated Then
                        Try
                            Me.Cursor = Cursors.WaitCursor
                            Dim oHyDrawComService As New HyDrawComponentDataService()
                            Dim IsLocked As Boolean = False
                            ValidOnlineDataUser = oHyDrawComService.ValidateVESTOnlineDataUser(Me.HyDrawLicenceSerialNo, IsLocked,
                                                                                               Me.SubscriptionStartDate,
                                                                                                Me.SubscriptionExpiryDate,
                                                                                                Me.SubscriptionExpired)
                            oHyDrawComService = Nothing
                            If Not IsLocked Then
                                If Not ValidOnlineDataUser Then
                                    If Not Me.SubscriptionExpired Then
                                    End If
                                    ' Only the invalid-user path records that validation happened.
                                    ' A valid user is therefore checked again on every search.
                                    OnlineDataUserValidated = True
                                    Dim osub As New SubscriptionExpired()
                                    If Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(osub) = System.Windows.Forms.DialogResult.Cancel Then
                                        osub = Nothing
                                        Exit Sub
                                    End If
                                    osub = Nothing
                                End If
                            Else
                                Exit Sub
                            End If

                        Catch ex As Exception
                            MsgBox(resManager.GetString("FollowingErrorOccurredWhileAuthenticatingTheUser") & ex.Message, MsgBoxStyle.OkOnly, FPtMsgCaption)

                            Exit Sub
                        Finally
                            Me.Cursor = Cursors.Default
                        End Try

                    Else
                        ' This uses the cached result from an earlier check, so the subscription
                        ' dialog appears again without another service call.
                        If Not ValidOnlineDataUser Then
                            Dim osub As New SubscriptionExpired()
                            If Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(osub) = System.Windows.Forms.DialogResult.Cancel Then
                                osub = Nothing
                                Exit Sub
                            End If
                            osub = Nothing
                        End If
                    End If
                End If
            End If

            ' OK is disabled while the grid is refilled, because the previous row selection no
            ' longer applies.
            ButtOK.Enabled = False
            StatusLbl.Visible = True
            StatusLbl.Text = resManager.GetString("PopulatingModels") '"Populating models..."
            ButtSearch.Enabled = False
            System.Windows.Forms.Application.DoEvents()
            ShowSearchResults()
            System.Windows.Forms.Application.DoEvents()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        End Try

        ' Reached after a normal search or a caught error, restoring the button, the status label
        ' and the cursor.
        StatusLbl.Visible = False
        ButtSearch.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds a separate form, fills it from the component's internal ComponentType, SymbolName and
    ''' LibraryName properties and its design and model data, and shows it modally through AutoCAD.
    ''' The controls are read after the dialog returns and before disposal. Returns Nothing when the
    ''' user cancels or no row was saved.
    ''' </summary>
    Public Function SelectComponent(ByVal Component As Component, ByVal UnitType As Utilities.EnumUnitType,
                                    ByRef includeAcc As Boolean,
                                    ByRef AddAcc As Boolean, ByRef OnLineData As Boolean, ByRef DataSheet As LinkedDocument, _
                                    ByVal HyDrawSerialNumber As String, ByVal HyDrawVersion As String, ByVal HyDrawSubsystem As Boolean, ByVal IsEvalVersion As Boolean) As ModelData

        Dim oFComponentSelect As New FComponentSelect()
        ' Must be set before the dialog is shown, because Form_Load queries it straight away.
        oFComponentSelect.dataComponent = New ComponentData()

        Dim compType As String = Component.InternalProperties("ComponentType").Value
        Dim shapename As String = Component.InternalProperties.Item("SymbolName").Value
        Dim libname As String = Component.InternalProperties.Item("LibraryName").Value

        oFComponentSelect.IsEvalVersion = IsEvalVersion
        oFComponentSelect.compType = compType
        oFComponentSelect.shapeName = shapename
        oFComponentSelect.libName = libname
        oFComponentSelect.oDesignData = Component.DesignData
        oFComponentSelect.oModelData = Component.ModelData
        oFComponentSelect.UnitType = UnitType
        oFComponentSelect.HyDrawLicenceSerialNo = HyDrawSerialNumber
        oFComponentSelect.HyDrawVersionNumber = HyDrawVersion
        oFComponentSelect.IsSubSystem = HyDrawSubsystem

        Dim CGen As New HyDrawGenData()
        ' The application ID scopes the component-type lookup in local searches.
        oFComponentSelect.ApplicationId = CGen.GetApplicationID(Component.Application)
        CGen.Dispose()
        CGen = Nothing


        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(oFComponentSelect)

        If oFComponentSelect.ChkIncludeAcces.Checked = True Then
            includeAcc = True
        Else
            includeAcc = False
        End If

        If oFComponentSelect.RadAdd.Checked = True Then
            AddAcc = True
        Else
            AddAcc = False
        End If
        DataSheet = oFComponentSelect.SelectModelDataSheet
        OnLineData = oFComponentSelect.rbVESTOnlineData.Checked
        Dim oSelected As ModelData = oFComponentSelect.oCompdata
        ' Dispose comes only after every output has been copied out of the form's controls and
        ' fields.
        oFComponentSelect.Dispose()
        Return oSelected


    End Function
    ''' <summary>
    ''' Parses with the current culture. Text that fails to parse, such as "" or "abc", gives 0,
    ''' which the tolerance logic treats as no value.
    ''' </summary>
    Private Function DoubleFromString(ByVal Value As String) As Double

        Dim result As Double
        Double.TryParse(Value, result)

        Return result

    End Function

    Private Function GetSearchDeviationValue(ByVal Value As String, ByVal DevPercent As Double) As Double
        Return DevPercent
    End Function

    Private Sub butDesignProp1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim oPropSpec As PropertySpec = GetNewParamaeter()
        If oPropSpec Is Nothing Then
            Exit Sub
        End If
        Dim oDesignProp As DataTable = dataComponent.GetDesignProperties(oPropSpec.InternalName)
    End Sub

    ''' <summary>
    ''' Offers the design properties whose linked model property is not already used and returns the
    ''' one the user picks. The names and PropertySpecs are kept in parallel arrays grown together
    ''' with ReDim Preserve. A negative index from SelectProperty falls through to the function
    ''' default, Nothing, which callers treat as no choice.
    ''' </summary>
    Private Function GetNewParamaeter() As PropertySpec
        Dim oPropsCount As Integer
        Dim oCollection As String() = Nothing
        Dim oPropSpecCollection As PropertySpec() = Nothing

        For i As Integer = 0 To oDesignData.PropertyCount - 1
            Dim ModPropertyID As Integer = dataComponent.GetDesignPropLinkedModelPropertyID(oDesignData.Item(i).InternalName)
            Dim oProp As String = dataComponent.GetPropertyInternalName(ModPropertyID)
            If Not IsProipertyUsed(oProp) Then ' Add only unused properites
                ReDim Preserve oCollection(0 To oPropsCount)
                ReDim Preserve oPropSpecCollection(0 To oPropsCount)
                oCollection(oPropsCount) = dataComponent.GetPropertyDisplayname(ModPropertyID, Me.UnitType)
                oPropSpecCollection(oPropsCount) = oDesignData.Item(i)
                oPropsCount = oPropsCount + 1
            End If
        Next

        Dim selprop As New SelectProperty
        Dim Lindex As Integer = selprop.Selectproperty(oCollection)
        selprop = Nothing

        If Lindex >= 0 Then
            Return oPropSpecCollection(Lindex)
        End If
    End Function

    Private Sub butDesignProp2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim oPropSpec As PropertySpec = GetNewParamaeter()
        If oPropSpec Is Nothing Then
            Exit Sub
        End If
        Dim oDesignProp As DataTable = dataComponent.GetDesignProperties(oPropSpec.InternalName)

    End Sub

    Private Sub butDesignProp3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim oPropSpec As PropertySpec = GetNewParamaeter()
        If oPropSpec Is Nothing Then
            Exit Sub
        End If
        Dim oDesignProp As DataTable = dataComponent.GetDesignProperties(oPropSpec.InternalName)

    End Sub

    ''' <summary>
    ''' Compares only against the template label's Tag, not against the generated labels.
    ''' </summary>
    Private Function IsProipertyUsed(ByVal PropName As String) As Boolean

        If lblDesignPropTest.Tag = PropName Then
            Return True
        End If

        Return False
    End Function

    Private Sub ChkIncludeAcces_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkIncludeAcces.CheckedChanged
        If ChkIncludeAcces.Checked = True Then
            panelAccessories.Enabled = True
        Else
            panelAccessories.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Online mode forces linked models, turns off accessories and switches to model-code search.
    ''' Local mode restores the label from SearchUsing. In both cases the choice is saved, the grid
    ''' is cleared, the manufacturers are refilled and the master combos are reloaded from the new
    ''' source.
    ''' </summary>
    Private Sub rbVESTOnlineData_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbVESTOnlineData.CheckedChanged
        If rbVESTOnlineData.Checked Then

            rbAllModels.Checked = False
            rbAllModels.Enabled = False
            rbLinkedModels.Checked = True

            rbLocalComponentData.Checked = False

            IsUserOnlineData = False
            ChkIncludeAcces.Enabled = False
            Me.LblModelCode.Text = resManager.GetString("ModelCode")
            IsModelCodeSearch = True
        Else
            rbAllModels.Enabled = True
            If SearchCriteriaSettings.SearchUsing = "MODELCODE" Then
                Me.LblModelCode.Text = resManager.GetString("ModelCode")
                IsModelCodeSearch = True
            ElseIf SearchCriteriaSettings.SearchUsing = "PARTNUMBER" Then
                Me.LblModelCode.Text = resManager.GetString("PartNumber")
                IsModelCodeSearch = False
            End If
            ChkIncludeAcces.Enabled = True
        End If
        ButtOK.Enabled = False
        ' Persisting this setting lets the next dialog, through Form_Load and Shown, open on the
        ' same source.
        My.Settings.SearchUsingLocalLibrary = rbLocalComponentData.Checked
        My.Settings.Save()

        DGVModelProperties.Columns.Clear()
        PopulateManufacturerCombo()
        UpdateMasterControls()

    End Sub

    Private Sub rbAllModels_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAllModels.CheckedChanged
        ButtOK.Enabled = False
    End Sub

    ''' <summary>
    ''' Builds a LinkedDocument from columns 1 to 5: file name, description, folder, base path and a
    ''' URL flag. The base path and folder are joined with "\" for files or "/" for URLs unless the
    ''' folder already starts with that separator. For example, "Base" and "Sub" give "Base\Sub".
    ''' </summary>
    Private Function PopulateLinkedDoc(ByVal LinkedDocDataRow As DataRow) As LinkedDocument
        Dim LinkedDoc As New LinkedDocument
        LinkedDoc.FileName = LinkedDocDataRow(1)
        LinkedDoc.Description = LinkedDocDataRow(2)
        Dim sOldFolderPath As String
        Dim sOldPath As String
        Dim IsUrl As Boolean
        sOldFolderPath = LinkedDocDataRow(3)
        sOldPath = LinkedDocDataRow(4)
        IsUrl = LinkedDocDataRow(5)
        If IsUrl = False Then
            If Not sOldFolderPath.StartsWith("\") Then
                LinkedDoc.FolderPath = sOldPath + "\" + sOldFolderPath
            Else
                LinkedDoc.FolderPath = sOldPath + sOldFolderPath
            End If
        Else
            If Not sOldFolderPath.StartsWith("/") Then
                LinkedDoc.FolderPath = sOldPath + "/" + sOldFolderPath
            Else
                LinkedDoc.FolderPath = sOldPath + sOldFolderPath
            End If

        End If

        Return LinkedDoc


    End Function
    ''' <summary>
    ''' Switching to local data enables the accessory options. Either way, the OK button is
    ''' disabled, the grid is cleared and the manufacturers are refilled.
    ''' </summary>
    Private Sub rbLocalComponentData_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLocalComponentData.CheckedChanged

        If rbLocalComponentData.Checked Then
            panelAccessories.Enabled = True
            ChkIncludeAcces.Enabled = True
            rbVESTOnlineData.Checked = False
        Else
            panelAccessories.Enabled = False
            ChkIncludeAcces.Enabled = False
        End If
        'disable OK button when user starts a new search
        ButtOK.Enabled = False
        DGVModelProperties.Columns.Clear()

        PopulateManufacturerCombo()

    End Sub

    Private Sub FComponentSelect_ResizeBegin(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.ResizeBegin

    End Sub
    ''' <summary>
    ''' Places the form for the current screen and applies the saved source again. If the source
    ''' already matches what Form_Load set, no CheckedChanged event fires.
    ''' </summary>
    Private Sub FComponentSelect_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
        If My.Settings.SearchUsingLocalLibrary = True Then
            Me.rbLocalComponentData.Checked = True
        Else
            Me.rbVESTOnlineData.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Reapplies the datasheet icon and tag to each visible row by its ModelCode, looked up in
    ''' oDict. Rows whose code is not in the dictionary are left as they are. The grid must have a
    ''' ModelCode column.
    ''' </summary>
    Private Sub DGVModelProperties_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles DGVModelProperties.DataBindingComplete
        Dim s As String = DataGridViewAutoFilterColumnHeaderCell.GetFilterStatus(DGVModelProperties)
        If Not DGVModelProperties Is Nothing Then
            If DGVModelProperties.Rows.Count > 0 Then
                Dim oModelCode As String = String.Empty
                For i As Integer = 0 To DGVModelProperties.Rows.Count - 1
                    oModelCode = DGVModelProperties.Rows(i).Cells("ModelCode").Value
                    If oDict.Count > 0 Then
                        If oDict.ContainsKey(oModelCode) Then
                            If oDict(oModelCode) = String.Empty Then
                                DGVModelProperties.Rows(i).Cells(0).Value = My.Resources.Catalog
                                DGVModelProperties.Rows(i).Cells(0).Tag = ""
                            Else
                                DGVModelProperties.Rows(i).Cells(0).Value = My.Resources.Catalog_Alternate
                                DGVModelProperties.Rows(i).Cells(0).Tag = oDict(oModelCode)
                            End If
                        End If
                    End If
                Next
            End If

        End If
    End Sub

    ''' <summary>
    ''' Alt+Up or Alt+Down opens the auto-filter list for the current column instead of changing the
    ''' cell.
    ''' </summary>
    Private Sub DGVModelProperties_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DGVModelProperties.KeyDown

        If (e.Alt AndAlso (e.KeyCode = Keys.Down OrElse e.KeyCode = Keys.Up)) Then

            ' Get the header cell for the current cell.
            Dim filterCell As DataGridViewAutoFilterColumnHeaderCell = TryCast(DGVModelProperties.CurrentCell.OwningColumn.HeaderCell, DataGridViewAutoFilterColumnHeaderCell)

            If filterCell IsNot Nothing Then

                ' Set the Handled flag so the DataGridView does not attempt
                ' to use the Alt + Down Arrow to change the current cell value.
                filterCell.ShowDropDownList()
                e.Handled = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' Clicking any data row enables OK, unless the online user was not validated. Clicking the
    ''' icon cell of a row with a datasheet opens it. For online data only http and https addresses
    ''' are opened; anything else raises an error and the failure message is shown.
    ''' </summary>
    Private Sub DGVModelProperties_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DGVModelProperties.CellMouseClick
        Dim rowindex As Integer = e.RowIndex
        If rowindex < 0 Then Exit Sub
        ButtOK.Enabled = True
        If rbVESTOnlineData.Checked And Not ValidOnlineDataUser Then ButtOK.Enabled = False
        If e.ColumnIndex = 0 And DGVModelProperties.Rows(rowindex).Cells(0).Tag <> String.Empty Then
            Dim sFile As String = DGVModelProperties.Rows(rowindex).Cells(0).Tag
            Try
                If rbVESTOnlineData.Checked AndAlso Not IsWebAddress(sFile) Then
                    Throw New ArgumentException(sFile)
                End If
                Process.Start(sFile)
            Catch
                MsgBox(resManager.GetString("CouldNotOpenFile") & " " + sFile + ".", MsgBoxStyle.OkOnly, Me.Text)
            End Try
        End If


    End Sub

    ''' <summary>
    ''' True only for an absolute URI whose scheme is http or https. A relative path, or a file URI,
    ''' returns False.
    ''' </summary>
    Private Shared Function IsWebAddress(ByVal sAddress As String) As Boolean
        Dim oUri As Uri = Nothing
        Return Uri.TryCreate(sAddress, UriKind.Absolute, oUri) AndAlso
            (oUri.Scheme = Uri.UriSchemeHttp OrElse oUri.Scheme = Uri.UriSchemeHttps)
    End Function

    Private Sub DGVModelProperties_CellMouseLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGVModelProperties.CellMouseLeave
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Shows a hand cursor only over icon cells that carry a datasheet tag.
    ''' </summary>
    Private Sub DGVModelProperties_CellMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DGVModelProperties.CellMouseMove
        Dim rowindex As Integer = e.RowIndex
        If Not rowindex < 0 Then

            If e.ColumnIndex = 0 And DGVModelProperties.Rows(rowindex).Cells(0).Tag <> String.Empty Then
                Me.Cursor = Cursors.Hand
            Else
                Me.Cursor = Cursors.Default

            End If
        Else
            Me.Cursor = Cursors.Default
        End If

    End Sub

    Private Sub DGVModelProperties_BindingContextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGVModelProperties.BindingContextChanged
        If DGVModelProperties.DataSource Is Nothing Then Exit Sub
        DGVModelProperties.AutoResizeColumns()

    End Sub

    ''' <summary>
    ''' Validates the user once unless this has already been done, and records that validation
    ''' happened whenever the account is not locked. It then shows the subscription details, or a
    ''' message saying the user is unsubscribed or the subscription has expired.
    ''' </summary>
    Private Sub tsmSubscriptionInformation_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not OnlineDataUserValidated Then
            Try
                Me.Cursor = Cursors.WaitCursor
                Dim oHyDrawComService As New HyDrawComponentDataService()
                Dim IsLocked As Boolean = False
                ValidOnlineDataUser = oHyDrawComService.ValidateVESTOnlineDataUser(Me.HyDrawLicenceSerialNo, IsLocked,
                                                                               Me.SubscriptionStartDate,
                                                                                Me.SubscriptionExpiryDate,
                                                                                Me.SubscriptionExpired)
                oHyDrawComService = Nothing
                If Not IsLocked Then
                    OnlineDataUserValidated = True
                Else
                    Exit Sub
                End If

            Catch ex As Exception
                MsgBox(resManager.GetString("FollowingErrorOccurredWhileAuthenticatingTheUser") & " " & ex.Message, MsgBoxStyle.OkOnly, FPtMsgCaption)
                Exit Sub
            Finally

                Me.Cursor = Cursors.Default
            End Try

        End If

        If ValidOnlineDataUser Then
            Dim OSubsDetails As New SubscriptionDetails(Me.SubscriptionStartDate, Me.SubscriptionExpiryDate, Me.HyDrawLicenceSerialNo, Me.HyDrawVersionNumber)
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(OSubsDetails)
            OSubsDetails = Nothing
        Else
            If Not Me.SubscriptionExpired Then
                MsgBox(resManager.GetString("YouHaveNotSubscribedToThisService"), MsgBoxStyle.OkOnly, FPtMsgCaption)
            ElseIf Me.SubscriptionExpired Then

                MsgBox(resManager.GetString("YourSubscrptionHasBeenExpired"), MsgBoxStyle.OkOnly, FPtMsgCaption)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the service's web page with the default handler. Failures are ignored.
    ''' </summary>
    Private Sub ViewDataLibraryToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Process.Start("http://www.componentlibrary.example/ComponentData.htm")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ContactToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Process.Start("http://www.componentlibrary.example/Contact-Us.htm")
        Catch ex As Exception
        End Try

    End Sub

    Private Sub UsageTermsAndCondtionsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Process.Start("http://www.componentlibrary.example/Terms-and-Conditions-Disclaimer.htm")
        Catch ex As Exception
        End Try

    End Sub

    Private Sub rbUserOnlineData_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ButtOK.Enabled = True
        DGVModelProperties.Rows.Clear()
    End Sub

    Private Sub savesettings()
        If rbLocalComponentData.Checked Then
            panelAccessories.Enabled = True
            ChkIncludeAcces.Enabled = True
            rbVESTOnlineData.Checked = False

        ElseIf rbVESTOnlineData.Checked = True Then

            rbAllModels.Checked = False
            rbAllModels.Enabled = False
            rbLinkedModels.Checked = True
            ComManufacturer.Enabled = False
            LblManufacturer.Enabled = False

        End If
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objException As New HyDrawException()
        objException.ShowHyDrawInformation()
        objException = Nothing

    End Sub

    ''' <summary>
    ''' When the service has user data for this licence, each returned entry is listed as "1.", "2."
    ''' and so on, one per line, in a message dialog.
    ''' </summary>
    Private Sub ToolStripMenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim oComService As New HyDrawComponentDataService
        Dim UserData As Boolean = False
        If oComService.ISUserDataAvailable(HyDrawLicenceSerialNo) Then
            Dim DataStr As String() = oComService.UserLicenseUsed(HyDrawLicenceSerialNo, UserData)
            Dim Message As String = String.Empty
            For index As Integer = 0 To DataStr.Length - 1
                Message = Message & index + 1 & "." & DataStr(index)
                Message = Message & vbNewLine
            Next
            Dim ousermsg = New UserOnlineMsgBox(Message)
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(ousermsg)
            ousermsg = Nothing
        Else
            Dim Message As String = resManager.GetString("YouDoNotHaveAccessToThisFacilityPleaseContactToSupport@cymero.comIfYouHaveBeenProvidedToThisFacililtyAndItIsNotWorking")
            Dim oException = New HyDrawException()
            oException = Nothing

        End If
        oComService = Nothing
    End Sub

    ''' <summary>
    ''' Opens the manufacturer settings view for this licence. Errors are swallowed, and the cursor
    ''' is always restored.
    ''' </summary>
    Private Sub tsmDataAccessSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Me.Cursor = Cursors.WaitCursor

            Dim oView As New ManufacturerNames(Me.HyDrawLicenceSerialNo, Me.IsUserOnlineData)
            oView.ShowSettingsOption()
            oView = Nothing

        Catch ex As Exception

        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Like DataBindingComplete, this reapplies icons by ModelCode after a sort, because the rows
    ''' have been reordered and the icons are matched by code rather than by position.
    ''' </summary>
    Private Sub DGVModelProperties_Sorted(sender As Object, e As EventArgs) Handles DGVModelProperties.Sorted
        If Not DGVModelProperties Is Nothing Then
            If DGVModelProperties.Rows.Count > 0 Then
                Dim oModelCode As String = String.Empty
                For i As Integer = 0 To DGVModelProperties.Rows.Count - 1
                    oModelCode = DGVModelProperties.Rows(i).Cells("ModelCode").Value
                    If oDict.Count > 0 Then
                        If oDict.ContainsKey(oModelCode) Then
                            If oDict(oModelCode) = String.Empty Then
                                DGVModelProperties.Rows(i).Cells(0).Value = My.Resources.Catalog
                                DGVModelProperties.Rows(i).Cells(0).Tag = ""
                            Else
                                DGVModelProperties.Rows(i).Cells(0).Value = My.Resources.Catalog_Alternate
                                DGVModelProperties.Rows(i).Cells(0).Tag = oDict(oModelCode)
                            End If
                        End If
                    End If
                Next
            End If

        End If
    End Sub


    ''' <summary>
    ''' Restores the loaded model family, clears the model code and selects "All". Every generated
    ''' text box is emptied and every combo is set to "Any"; the two controls named in the test are
    ''' left alone.
    ''' </summary>
    Private Sub ButtnClear_Click(sender As Object, e As EventArgs) Handles ButtnClear.Click
        TxtModelFamily.Text = oModelFamily
        TxtModelCode.Text = String.Empty
        ComManufacturer.SetItemCheckState(0, CheckState.Checked)
        ComManufacturer.Text = resManager.GetString("All")
        For index As Integer = PanelFirstSearchProperty.Controls.Count - 1 To 0 Step -1
            Dim oControl As Control = PanelFirstSearchProperty.Controls(index)

            If oControl.Name <> "TextParameterTest" And oControl.Name <> "LblParameterTest" Then
                If TypeOf (oControl) Is TextBox Then
                    oControl.Text = ""
                ElseIf TypeOf (oControl) Is ComboBox Then
                    oControl.Text = resManager.GetString("Any") 'Any
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reloads each combo whose Tag holds a master table name; Boolean combos have no Tag and are
    ''' skipped. When a reload fails, the combo and its label are hidden. The label is found by
    ''' stripping the name, so "txtDesignProp3Comb" becomes "3" and then "lblDesignProp3". Errors
    ''' are swallowed.
    ''' </summary>
    Private Sub UpdateMasterControls()
        Try
            For index As Integer = 0 To Me.PanelFirstSearchProperty.Controls.Count - 1
                Dim oControl As Control = PanelFirstSearchProperty.Controls(index)

                If TypeOf (oControl) Is ComboBox Then
                    Dim oComboBox As ComboBox = oControl

                    If Not oComboBox.Tag Is Nothing Then
                        If Not UpdateControls(oComboBox, oComboBox.Tag) Then
                            Dim ocName As String = oComboBox.Name
                            ocName = ocName.Replace("txtDesignProp", "")
                            ocName = ocName.Replace("Comb", "")
                            Dim lblArr() As Control = PanelFirstSearchProperty.Controls.Find("lblDesignProp" + ocName, True)
                            If lblArr.Length = 1 Then
                                oComboBox.Visible = False
                                lblArr(0).Visible = False
                            End If

                        End If
                    End If

                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Loads master values from the online service by model family, or locally by component type
    ''' when the family is blank and otherwise by family. A single value is shown fixed and
    ''' disabled. Several values get "Any" first, with "Any" selected. Returns False for a missing
    ''' or empty table, leaving the existing items untouched.
    ''' </summary>
    Private Function UpdateControls(ByRef ComboControl As ComboBox, ByVal oTableName As String) As Boolean
        Dim oTable As DataTable

        If oModelFamily.Trim() = "" Then
            ComboControl.Enabled = True
        End If
        If rbVESTOnlineData.Checked Then
            Dim VestService As New HyDrawComponentDataService()
            oTable = VestService.GetMasterTableByModelFamily(oModelFamily, oTableName)
            VestService = Nothing
        Else
            If oModelFamily.Trim() = "" Then
                oTable = dataComponent.GetMasterTableByComponentType(compType, oTableName)
            Else
                oTable = dataComponent.GetMasterTableByModelFamily(oModelFamily, oTableName)
            End If
        End If


        If Not oTable Is Nothing Then

            If oTable.Rows.Count > 0 Then
                ComboControl.Items.Clear()
                If oTable.Rows.Count = 1 Then
                    ComboControl.Items.Add(oTable.Rows(0)(0).ToString)
                    ComboControl.Text = ComboControl.Items(0)
                    ComboControl.Enabled = False
                Else
                    ComboControl.Enabled = True
                    ComboControl.Items.Add(resManager.GetString("Any")) 'Any
                    For index As Integer = 0 To oTable.Rows.Count - 1
                        Dim c As String = oTable.Rows(index)(0).ToString
                        ComboControl.Items.Add(c)
                    Next
                    ComboControl.Text = ComboControl.Items(0)
                End If
                ' The Tag is set only on success, which marks the combo for UpdateMasterControls
                ' and InsertAnyInMasterControl.
                ComboControl.Tag = oTableName
            Else
                Return False
            End If
        Else
            Return False
        End If
        Return True

    End Function

    Private Sub ComManufacturer_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComManufacturer.KeyPress

        ComManufacturer.Text = sender.windowtext


    End Sub

    ''' <summary>
    ''' The tooltip shows the full selection text, which can be longer than the box.
    ''' </summary>
    Private Sub ComManufacturer_MouseHover(sender As Object, e As EventArgs) Handles ComManufacturer.MouseHover
        TooTip1.SetToolTip(ComManufacturer, ComManufacturer.Text)
        TooTip1.ShowAlways = True
    End Sub

    ''' <summary>
    ''' Used for online data instead of reloading: each master combo gets "Any" at the top, selected
    ''' and enabled, unless it already has it.
    ''' </summary>
    Private Sub InsertAnyInMasterControl()

        For index As Integer = 0 To Me.PanelFirstSearchProperty.Controls.Count - 1
            Dim oControl As Control = PanelFirstSearchProperty.Controls(index)

            If TypeOf (oControl) Is ComboBox Then

                Dim oComboBox As ComboBox = oControl
                If Not oComboBox.Tag Is Nothing Then
                    If Not oComboBox.Items.Contains(resManager.GetString("Any")) Then 'Any
                        oComboBox.Items.Insert(0, resManager.GetString("Any")) 'Any
                        oComboBox.SelectedIndex = 0
                        oComboBox.Enabled = True
                    End If


                End If
            End If
        Next

    End Sub

    Private Sub TxtModelFamily_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtModelFamily.LostFocus

        ' Acts only when the text has actually changed. Online mode just reopens the combos with
        ' "Any"; local mode reloads the master tables for the new family.
        If Not TxtModelFamily.Text = oModelFamily Then
            oModelFamily = TxtModelFamily.Text
            If rbVESTOnlineData.Checked Then
                InsertAnyInMasterControl()
            Else
                UpdateMasterControls()
            End If

        End If

    End Sub

End Class
