' A Windows Forms dialog that picks a pipe, tube or hose size for a drawing connection and writes
' the choice back to the connection and to its AutoCAD polyline. Load builds the grid columns and
' unit labels. The line-type combo then rebuilds the property sets, the columns and the material
' list. PopulateNominalSize queries the matching sizes, computes a velocity for each row and
' preselects a size whose inner diameter and pressure rating suit the entered values. Once oIsLoad
' is set at the end of Load, changes to flow, velocity, pressure or material rerun that query. In
' one transaction, OK copies the chosen row into the connection's model and design data, packs an
' XML description into binary chunks of at most 127 bytes, and stores them in an Xrecord of the
' entity's extension dictionary.
Option Explicit On

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports HyDrawCAD_DataInterface
Imports System.ComponentModel
Imports HyDrawCAD2021_Utility


Public Class ConnectionLineSize

#Region "Variable definitions"
    Private SaveDataToShape As Boolean = False
    ''' <summary>
    ''' The connection being edited; OK_Button_Click overwrites its design data, model data, symbol
    ''' and display properties in place.
    ''' </summary>
    Private mvrConnection As HyDrawSystem.Connection
    Private OpropGrid As Object
    ''' <summary>
    ''' Unit system chosen by the caller; it selects primary units, the velocity formula constants
    ''' and the property sets fetched for a line type.
    ''' </summary>
    Dim CurntUnitType As HyDrawSystem.Utilities.EnumUnitType = HyDrawSystem.Utilities.EnumUnitType.Imperial
    ''' <summary>
    ''' Data-layer object created in Load and disposed in FormClosed; every property, material and
    ''' size lookup goes through it, so the methods that use it assume Load has run.
    ''' </summary>
    Private mvarConnectionLineData As HyDrawCAD_DataInterface.ConnectionLineData
    Private oSettings As HyDrawCAD2021_Utility.Settings
    ''' <summary>
    ''' Used both as the resource key for the localized default line type and as the untranslated
    ''' name that combo index 0 maps to.
    ''' </summary>
    Private Const mvarPipe As String = "Pipe"
    Private isPipe As Boolean = True
    ''' <summary>
    ''' Shared by all instances and set through SetResourceManager; the constructor already reads
    ''' from it, so it has to be assigned before the first dialog is created.
    ''' </summary>
    Private Shared resManager As RenneRo.ResManager
    ''' <summary>
    ''' Stays False until the end of Load, so the text, velocity and material change handlers do not
    ''' requery sizes while the form is still being filled.
    ''' </summary>
    Private oIsLoad As Boolean = False
    Dim Application As String = String.Empty
    Dim oLineType As String = String.Empty
    Dim oConnectionType As String = String.Empty
    Dim oModelData As HyDrawSystem.Properties = Nothing
    Dim oDesignData As HyDrawSystem.Properties = Nothing
    ''' <summary>
    ''' Evaluated when the form object is constructed, so it refers to the document that was active
    ''' at that moment.
    ''' </summary>
    Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
    ''' <summary>
    ''' Serves as the registered application name written first in the xdata buffer and as the key
    ''' of the Xrecord in the entity's extension dictionary.
    ''' </summary>
    Public Const ConXdataAppName As String = "VESTHyDraw"
    ''' <summary>
    ''' Display property rows for the current line type; column 1 of each row holds the property
    ''' name that OK_Button_Click passes to the show/hide calls.
    ''' </summary>
    Private oDisplayData As DataTable
    ''' <summary>
    ''' Internal names of the model properties in column order, filled by PopulateDGVColumns and
    ''' passed to SelectPipeOrTube as the properties to return.
    ''' </summary>
    Private oPropererties() As String

#End Region
    ''' <summary>
    ''' Must run before any instance is constructed, since New reads localized text through the
    ''' shared resource manager.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As RenneRo.ResManager)
        resManager = oResourceManager
    End Sub
    ''' <summary>
    ''' A connection that carries a Version internal property takes its type from the symbol type
    ''' and keeps the caller's line type, falling back to the localized Pipe when ConnType is empty;
    ''' any other connection takes its type from the physical connection and starts as Pipe.
    ''' </summary>
    Public Sub New(ByRef oConnection As HyDrawSystem.Connection, UnitType As Settings.EnumUnitType, AppType As String, ConnType As String)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        CurntUnitType = UnitType
        mvrConnection = oConnection
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        Application = AppType
        If mvrConnection.InternalProperties.PropertyExists("Version") Then
            oConnectionType = mvrConnection.Symbol.SymbolType.Value
            If Not ConnType = "" Then
                oLineType = ConnType
            Else
                oLineType = resManager.GetString(mvarPipe)
            End If
        Else
            oConnectionType = mvrConnection.Symbol.PhysicalConnection.Value
            oLineType = resManager.GetString(mvarPipe)
        End If
    End Sub
    Private newSortColumn As Integer
    Private newColumnDirection As ListSortDirection = ListSortDirection.Ascending
    ''' <summary>
    ''' Releases the data-layer object created in Load; the Nothing check covers a form closed
    ''' before Load ran.
    ''' </summary>
    Private Sub ConnectionLineSize_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Not mvarConnectionLineData Is Nothing Then
            mvarConnectionLineData.Dispose()
            mvarConnectionLineData = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Fills the form in a fixed order: settings, line-type radio, grid columns, unit labels,
    ''' line-type combo, design values, velocity, then the first size query. oIsLoad is set only at
    ''' the end, so the text and material events raised while controls are filled do not start extra
    ''' queries.
    ''' </summary>
    Private Sub ConnectionLineSize_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Dim Unit_Pressure, Unit_Flow, Unit_Length As String
        mvarConnectionLineData = New HyDrawCAD_DataInterface.ConnectionLineData

        Try
            ' A failed read leaves oSettings as Nothing; the velocity defaults are then skipped
            ' and dSymbolSize in OK_Button_Click stays zero.
            oSettings = CUtility.ReadData(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)
        Catch ex As Exception

        End Try
        ' Checking either radio raises RadPressureLine_CheckedChanged, which copies the matching
        ' default velocity from oSettings into TxtVelocity.
        If My.Settings.LastUsedPressureLine Then
            RadPressureLine.Checked = True
        Else
            RadReturnLine.Checked = True
        End If
        If Not oLineType = "" Then
            ' The first columns come from the connection's own model data; a later line-type
            ' selection replaces them with the set for that type.
            PopulateDGVColumns(mvrConnection.ModelData)
        End If
        Dim oUnitsMgr As New HyDrawCAD2021_Utility.HyDrawUnits(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument, False)
        Dim strVelocityUnit As String = String.Empty
        ' The velocity display name is looked up only when the unit manager has that category; a
        ' missing category or a failed lookup leaves the string empty and triggers the fixed
        ' fallback below.
        Try
            If oUnitsMgr.Categories.UnitCategoryExist("Velocity") Then
                If CurntUnitType = HyDrawSystem.Utilities.EnumUnitType.Imperial Then
                    strVelocityUnit = oUnitsMgr.Categories.UnitByInternalName("Velocity").UnitByInternalName(oUnitsMgr.Categories.UnitByInternalName("Velocity").PrimaryUnitImperial).DisplayName
                Else
                    strVelocityUnit = oUnitsMgr.Categories.UnitByInternalName("Velocity").UnitByInternalName(oUnitsMgr.Categories.UnitByInternalName("Velocity").PrimaryUnitMetric).DisplayName
                End If
            End If
        Catch ex As Exception

        End Try
        If strVelocityUnit = String.Empty Then
            If CurntUnitType = HyDrawSystem.Utilities.EnumUnitType.Imperial Then
                strVelocityUnit = "ft/s"
            Else
                strVelocityUnit = "m/s"
            End If
        End If
        ' Appends the unit in braces to the designer's label text, so with the imperial fallback
        ' the label ends in {ft/s}.
        lblvelocity.Text = lblvelocity.Text & " {" & strVelocityUnit & "}"
        If DGVSearchResults.Columns.Contains(resManager.GetString("Velocity")) Then
            DGVSearchResults.Columns(resManager.GetString("Velocity")).HeaderText = DGVSearchResults.Columns(resManager.GetString("Velocity")).HeaderText & " {" & strVelocityUnit & "}"
        End If
        ' Picks the internal names of the primary pressure, flow and length units for the current
        ' system; the next block maps them to display names.
        If CurntUnitType = HyDrawSystem.Utilities.EnumUnitType.Imperial Then
            Unit_Pressure = oUnitsMgr.Categories.UnitByInternalName("Pressure").PrimaryUnitImperial
            Unit_Flow = oUnitsMgr.Categories.UnitByInternalName("Flow").PrimaryUnitImperial
            Unit_Length = oUnitsMgr.Categories.UnitByInternalName("Length").PrimaryUnitImperial
        Else
            Unit_Pressure = oUnitsMgr.Categories.UnitByInternalName("Pressure").PrimaryUnitMetric
            Unit_Flow = oUnitsMgr.Categories.UnitByInternalName("Flow").PrimaryUnitMetric
            Unit_Length = oUnitsMgr.Categories.UnitByInternalName("Length").PrimaryUnitMetric
        End If
        Dim strPressureUnit, strFlowUnit, strlengthUnit As String
        ' If a lookup throws, the remaining strings stay Nothing; VB compares Nothing as equal to
        ' String.Empty, so the checks below leave those labels unchanged.
        Try
            strPressureUnit = oUnitsMgr.Categories.UnitByInternalName("Pressure").UnitByInternalName(Unit_Pressure).DisplayName
            strFlowUnit = oUnitsMgr.Categories.UnitByInternalName("Flow").UnitByInternalName(Unit_Flow).DisplayName
            strlengthUnit = oUnitsMgr.Categories.UnitByInternalName("Length").UnitByInternalName(Unit_Length).DisplayName
        Catch ex As Exception

        End Try
        oUnitsMgr = Nothing
        If Not strFlowUnit = String.Empty Then
            lblFlow.Text = lblFlow.Text & " {" & strFlowUnit & "}"
        End If
        If Not strlengthUnit = String.Empty Then
            lblID.Text = lblID.Text & " {" & strlengthUnit & "}"
        End If
        If Not strPressureUnit = String.Empty Then
            lblPressure.Text = lblPressure.Text & " {" & strPressureUnit & "}"
        End If
        AddUnitStringToColumnHeaderText()
        Try
            ' Items are localized names added in the fixed order Pipe, Tube, Hose;
            ' GetLineTypeFromIndex relies on this order to map the selected index back to an
            ' untranslated name.
            cmbLineType.Items.Clear()
            cmbLineType.Items.Add(resManager.GetString("Pipe"))
            cmbLineType.Items.Add(resManager.GetString("Tube"))
            cmbLineType.Items.Add(resManager.GetString("Hose"))
        Catch ex As Exception

        End Try
        ' Selecting a matching item raises cmbLineType_SelectedIndexChanged, which reloads the
        ' property sets, columns and materials for that type.
        cmbLineType.Text = oLineType
        ' Design values saved on the connection prefill flow and pressure; velocity comes from the
        ' radio default instead.
        If mvrConnection.DesignData.PropertyExists("DesignFlow") Then
            TxtFlow.Text = mvrConnection.DesignData.Item("DesignFlow").Value
        End If
        If mvrConnection.DesignData.PropertyExists("DesignPressure") Then
            TxtPressure.Text = mvrConnection.DesignData.Item("DesignPressure").Value
        End If

        ' Setting Checked to the value it already has raises no event, so the velocity default is
        ' applied explicitly here.
        RadPressureLine_CheckedChanged(Nothing, Nothing)
        ' First size query; after this point oIsLoad lets the change handlers rerun it.
        PopulateNominalSize()

        oIsLoad = True
    End Sub
    ''' <summary>
    ''' For each grid column, asks the data layer for the unit category of the column's property
    ''' name and appends the primary display unit in braces. If the display name is psi, a header
    ''' Rated Pressure becomes Rated Pressure {psi}. A category of zero or less adds no unit, and an
    ''' error on one column is swallowed so the other columns still get their units.
    ''' </summary>
    Private Sub AddUnitStringToColumnHeaderText()
        Dim i As Integer
        For i = 0 To DGVSearchResults.ColumnCount - 1
            Try
                Dim oColumnName As String = DGVSearchResults.Columns.Item(i).Name
                Dim CatID As Integer = mvarConnectionLineData.GetPropertyUnitCategoryID(oColumnName)
                Dim strUnit As String = GetUnit(CatID, True, CurntUnitType)
                ' A column without header text gets its internal name as its header before the
                ' unit is appended.
                If Not oColumnName = String.Empty And DGVSearchResults.Columns(i).HeaderText = "" Then
                    DGVSearchResults.Columns(i).HeaderText = oColumnName
                End If
                If Not strUnit = String.Empty Then
                    DGVSearchResults.Columns(i).HeaderText = DGVSearchResults.Columns(i).HeaderText & " {" & strUnit.Trim & "}"
                    ' The inner-diameter column also relabels lblID with the same unit, replacing
                    ' the label text set in Load.
                    If DGVSearchResults.Columns(i).Name = resManager.GetString("InnerDiameter") Then
                        lblID.Text = resManager.GetString("InnerDiameter") & "{" & strUnit.Trim & "}"
                    End If
                End If
            Catch ex As Exception

            End Try
        Next
    End Sub
    ''' <summary>
    ''' Returns the display name of the primary or alternate unit of a category for the given
    ''' system, or an empty string for a category ID of zero or less. A failed primary lookup gives
    ''' an empty primary result. Whenever the alternate display name cannot be resolved, a request
    ''' for the alternate unit returns its internal name instead.
    ''' </summary>
    Public Function GetUnit(ByVal CategoryID As Integer, ByVal IsPrimaryUnit As Boolean, ByVal UnitType As HyDrawSystem.Utilities.EnumUnitType) As String
        If CategoryID > 0 Then
            Dim units As New HyDrawUnits(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument, False)
            Dim CURCATEGORY As HyDrawUnits.UnitCategory
            CURCATEGORY = units.Categories.UnitCategory(CategoryID)
            Dim strNewUnit As String = String.Empty, AltUnit As String = String.Empty
            Dim BaseUN As String
            If UnitType = HyDrawSystem.Utilities.EnumUnitType.Imperial Then
                BaseUN = CURCATEGORY.PrimaryUnitImperial
                AltUnit = CURCATEGORY.AlternateUnitImperial
            Else
                BaseUN = CURCATEGORY.PrimaryUnitMetric
                AltUnit = CURCATEGORY.AlternateUnitMetric
            End If
            Dim oConverter As New HyDraw_UnitConverter.HyDrawUnit
            Try
                strNewUnit = CURCATEGORY.UnitByInternalName(BaseUN).DisplayName
                AltUnit = CURCATEGORY.UnitByInternalName(AltUnit).DisplayName
            Catch ex As Exception

            End Try
            oConverter = Nothing
            If IsPrimaryUnit Then
                Return strNewUnit
            Else
                Return AltUnit
            End If
        Else
            Return String.Empty
        End If
    End Function
    ''' <summary>
    ''' Writes the selected grid row back to the connection and the drawing. Design data is rebuilt
    ''' from oDesignData, with the flow, velocity and pressure boxes replacing the values when they
    ''' are not empty. Model data is rebuilt from oModelData: line type and material come from the
    ''' combos, and every other value comes from the grid cell named by the property's internal
    ''' name. Both sets are filled by cmbLineType_SelectedIndexChanged, so a line type must have
    ''' been selected.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' OK is normally disabled without a current row; this check covers a press that happens
        ' anyway and shows a localized prompt.
        If DGVSearchResults.CurrentRow Is Nothing Then
            Dim strListNotExist As String
            strListNotExist = resManager.GetString("SelectA") & "Pipe."
            If Not isPipe Then
                strListNotExist = resManager.GetString("SelectAPipe")
            End If
            MsgBox(strListNotExist, MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        End If
        ' Clearing before re-adding leaves the connection with only the properties defined for the
        ' current line type.
        mvrConnection.DesignData.Clear()
        For Each propspec As HyDrawSystem.PropertySpec In oDesignData
            If propspec.InternalName = "DesignFlow" Then
                If Not TxtFlow.Text = "" Then propspec.Value = TxtFlow.Text
            ElseIf propspec.InternalName = "DesignVelocity" Then
                If Not TxtVelocity.Text = "" Then propspec.Value = TxtVelocity.Text
            ElseIf propspec.InternalName = "DesignPressure" Then
                If Not TxtPressure.Text = "" Then propspec.Value = TxtPressure.Text
            End If
            mvrConnection.DesignData.AddProperty(propspec)
        Next
        mvrConnection.ModelData.Clear()
        Dim index As Integer = DGVSearchResults.CurrentRow.Index
        For Each propspec As HyDrawSystem.PropertySpec In oModelData
            If propspec.InternalName = "LineType" Then
                propspec.Value = cmbLineType.Text.Trim
            ElseIf propspec.InternalName = "Material" Then
                propspec.Value = cmbMateral.Text.Trim
                My.Settings.LastUsedMaterial = cmbMateral.Text.Trim
            Else
                ' Relies on PopulateDGVColumns naming each column by the property's internal name;
                ' a property without a matching column throws here, before the transaction starts.
                propspec.Value = DGVSearchResults.Rows(index).Cells(propspec.InternalName).Value
            End If
            mvrConnection.ModelData.AddProperty(propspec)
        Next
        Dim oBlockConnectionProp As New HyDrawCAD_Connections.ConnectionProperties(acDoc)
        Dim oSymbolProp As New HyDrawCAD_InsertSymbol.SymbolProperty(acDoc)

        Dim dSymbolSize As Double
        If Not oSettings Is Nothing Then dSymbolSize = oSettings.DisplayTextSize
        ' Maps the connection type to the internal name passed to the XML builder.
        Dim strConnType As String = mvarConnectionLineData.GetConnectionInternalName(oConnectionType)

        ' Every database change below runs in this one transaction, so a failure rolls back the
        ' Xrecord and display-text changes together.
        Dim actTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try
            Dim acEnt As Polyline
            Dim oInstallationType, oConnectorType As String
            Dim strEntityHandle As String = mvrConnection.Symbol.ShapeID
            ' The symbol's ShapeID is passed as the handle text that GetEntityFromHandle parses
            ' with CLng.
            acEnt = GetEntityFromHandle(strEntityHandle)
            ' Installation and connector types are read from the entity's existing data and passed
            ' into the new XML.
            oInstallationType = oBlockConnectionProp.GetPropValue(actTrans, acEnt, "ItemID", "InternalProperties")
            oConnectorType = oBlockConnectionProp.GetPropValue(actTrans, acEnt, "ConnectorType", "InternalProperties")

            Dim StringXdata As String
            StringXdata = oBlockConnectionProp.GetXmlString(oConnectionType, strConnType, Application, oModelData, oDesignData, CurntUnitType, mvrConnection, resManager.GetString(oLineType), oInstallationType, oConnectorType)
            ' The XML becomes one registered-application entry followed by binary chunks; see
            ' GetBufferFromString.
            Dim oResBuffer As ResultBuffer = GetBufferFromString(StringXdata, ConXdataAppName)
            Dim IntTmpCounter As Integer
            ' A connection without a Version property gets its internal properties rebuilt from
            ' the InternalProperties node of the new XML, and its symbol and physical types are
            ' taken from that result. A connection with a Version property only has its physical
            ' connection renamed to the selected line type.
            If Not mvrConnection.InternalProperties.PropertyExists("Version") Then
                Dim xmldoc As New System.Xml.XmlDocument
                xmldoc.LoadXml(StringXdata)
                Dim strPrevIPData As String = String.Empty
                ' Only the children of the document's first child node are searched, and the loop
                ' stops at the first InternalProperties node.
                If xmldoc.ChildNodes.Item(0).ChildNodes.Count > 0 Then
                    For IntTmpCounter = 0 To xmldoc.ChildNodes.Item(0).ChildNodes.Count - 1
                        If xmldoc.ChildNodes.Item(0).ChildNodes.Item(IntTmpCounter).Name = "InternalProperties" Then
                            mvrConnection.InternalProperties = oBlockConnectionProp.GetInternalPropertyDataFromXMLNode(xmldoc.ChildNodes.Item(0).ChildNodes.Item(IntTmpCounter), Application, strPrevIPData)
                            Exit For
                        End If
                    Next
                End If
                mvrConnection.Symbol.SymbolType = mvrConnection.InternalProperties.Item("Connection")
                mvrConnection.Symbol.PhysicalConnection = mvrConnection.InternalProperties.Item("ConnectionType")
            Else
                If Not mvrConnection.Symbol.PhysicalConnection.Value = cmbLineType.Text.Trim Then
                    mvrConnection.Symbol.PhysicalConnection.Value = cmbLineType.Text.Trim
                End If
            End If

            ' Stores the buffer in the extension dictionary, replacing any earlier Xrecord under
            ' the same key.
            AddXRecordData(actTrans, acEnt, oResBuffer)
            ' Display properties are rebuilt below from what the entity holds after the show/hide
            ' pass, so the connection mirrors the drawing.
            mvrConnection.Symbol.DisplayProperties.Clear()

            Dim strDisplayData As String = String.Empty
            ' oDisplayData is Nothing until a line type has been selected; in that case the
            ' display texts are left alone and the connection keeps no display properties.
            If Not oDisplayData Is Nothing Then
                Dim oConData As New HyDrawCAD_DataInterface.ConnectionLineData
                oBlockConnectionProp.SaveDisplayProperties(acEnt, oLineType, oConData)
                Dim rowIndex As Integer
                For rowIndex = 0 To oDisplayData.Rows.Count - 1
                    ' Each display property named in column 1 is shown or hidden again according
                    ' to the entity's current visibility for it.
                    Dim SHow As Boolean = oBlockConnectionProp.IsPropertyVisible(acEnt, oDisplayData.Rows(rowIndex).Item(1))
                    oBlockConnectionProp.ShowHideDisplayText(acEnt, oDisplayData.Rows(rowIndex).Item(1).ToString, SHow)
                Next
                oConData.Dispose()
                oConData = Nothing

                Dim NewVDisplayData As HyDrawSystem.DisplayProperties = oBlockConnectionProp.ReadDisplayProperties(acEnt)
                Dim PropSpec As HyDrawSystem.DisplayPropertySpec
                For Each PropSpec In NewVDisplayData
                    mvrConnection.Symbol.DisplayProperties.Add(PropSpec)
                Next
                NewVDisplayData = Nothing
                PropSpec = Nothing

            End If
            ' Passes the edited entity's ID to the objects manager before the commit.
            HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(acEnt.ObjectId)
            acEnt.Dispose()
            actTrans.Commit()
        Catch ex As System.Exception
            ' After the abort the error is shown and the dialog stays open without saving its
            ' settings.
            actTrans.Abort()
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
            Exit Sub
        Finally 'All objects that are used outside the Using block should be disposed
            actTrans.Dispose()
            oBlockConnectionProp = Nothing
            oSymbolProp = Nothing
        End Try
        ' Settings are stored only after a successful commit, because the failure path leaves
        ' through Exit Sub.
        If RadPressureLine.Checked Then
            My.Settings.LastUsedPressureLine = True
        Else
            My.Settings.LastUsedPressureLine = False
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        My.Settings.Save()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Reads the Xrecord data stored under ConXdataAppName in the entity's extension dictionary; a
    ''' missing dictionary, a missing entry or any exception gives Nothing.
    ''' </summary>
    Private Function GetXRecordData(ByVal Trans As Transaction, ByVal oEntity As Entity) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Try
            If Not oEntity.ExtensionDictionary.IsNull Then
                Dim oExtensionDictionary As DBDictionary = Trans.GetObject(oEntity.ExtensionDictionary, OpenMode.ForRead)
                Try
                    Dim NODOBJ As Xrecord
                    Dim NodObjID As ObjectId = oExtensionDictionary.GetAt(ConXdataAppName)
                    NODOBJ = Trans.GetObject(NodObjID, OpenMode.ForRead)
                    Return NODOBJ.Data
                Catch
                    Return Nothing
                End Try
            End If
        Catch
            Return Nothing
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Decodes the joined chunks as UTF-8, the encoding GetBufferFromString uses.
    ''' </summary>
    Private Function ByteArrayToStr(ByVal dBytes() As Byte) As String
        Dim UE As System.Text.UTF8Encoding
        UE = New System.Text.UTF8Encoding()
        Dim dStr As String
        dStr = UE.GetString(dBytes)
        Return dStr
    End Function
    ''' <summary>
    ''' Reverses GetBufferFromString: binary-chunk entries are appended in order to one byte array
    ''' and decoded as UTF-8, while other entries such as the application name are skipped. For
    ''' chunks of 127 and 46 bytes, the second starts at offset 127 and the array grows to 173
    ''' bytes. A null buffer, or one without chunks, returns an empty string.
    ''' </summary>
    Friend Function GetStrFromBuffer(ByVal myResBuffer As ResultBuffer) As String
        If myResBuffer Is Nothing Then Return String.Empty
        Dim dBytes() As Byte
        Dim Index As Integer = 1
        Dim StartIndex As Integer
        Dim dLength As Integer
        For Each rbItem As TypedValue In myResBuffer
            Try
                If rbItem.TypeCode = DxfCode.ExtendedDataBinaryChunk Then
                    Dim ResValue As Byte() = CType(rbItem.Value, Byte())
                    ' The first chunk starts at offset zero and each later one at the current
                    ' array length, so the chunks join without gaps.
                    If Index = 1 Then
                        StartIndex = 0
                        Index = 2
                    Else
                        StartIndex = dBytes.Length
                        Index += 1
                    End If
                    dLength = StartIndex + ResValue.Length - 1
                    ReDim Preserve dBytes(dLength)
                    ResValue.CopyTo(dBytes, StartIndex)
                End If
            Catch ex As System.Exception

            End Try
        Next
        Dim dStr As String = String.Empty
        If Not IsNothing(dBytes) Then
            dStr = ByteArrayToStr(dBytes)
        End If
        Return dStr
    End Function
    ''' <summary>
    ''' Returns the Text attribute, matched case-insensitively, of the first DisplayText element in
    ''' the entity's xdata XML. Missing xdata, a missing element or attribute, or XML that does not
    ''' parse all give an empty string.
    ''' </summary>
    Friend Function GetDisplayTextHandle(ByVal acEnt As Polyline) As String
        Try
            Dim NameOfPropery As String = "Text"
            Dim oRB As ResultBuffer = acEnt.GetXDataForApplication(ConXdataAppName)
            If Not oRB Is Nothing Then
                Dim StringXdata As String
                StringXdata = GetStrFromBuffer(oRB)

                Dim xDoc1 As XDocument
                Dim Text As Xml.Linq.XElement
                xDoc1 = XDocument.Parse(StringXdata)
                Text = xDoc1.Descendants("DisplayText").ElementAtOrDefault(0)
                If Text Is Nothing Then Return String.Empty
                For Each attribute As Xml.Linq.XAttribute In Text.Attributes
                    If attribute.Name.LocalName.ToUpperInvariant() = NameOfPropery.ToUpperInvariant Then
                        Return attribute.Value
                    End If
                Next
            End If
        Catch

        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Converts handle text to an object ID in the active document; the text must be a number CLng
    ''' accepts. Blank or unparsable text returns Nothing, which is the default ObjectId.
    ''' </summary>
    Friend Function GetObjectIDFromHandle(ByVal ObjectHandle As String) As ObjectId
        If ObjectHandle.Trim = String.Empty Then Return Nothing
        Dim Perror As Integer
        Dim oReturnID As ObjectId
        Try
            oReturnID = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.GetObjectId(False, New Autodesk.AutoCAD.DatabaseServices.Handle(CLng(ObjectHandle)), Perror)
        Catch
            Return Nothing
        End Try
        Return oReturnID
    End Function
    ''' <summary>
    ''' Opens the entity for read in its own short transaction and returns it; a failed open aborts
    ''' that transaction and returns Nothing. Text that CLng cannot parse throws before the
    ''' transaction starts, so that exception reaches the caller.
    ''' </summary>
    Private Function GetEntityFromHandle(ByVal EntityHandleValue As String) As Autodesk.AutoCAD.DatabaseServices.Entity
        Dim Perror As Integer
        Dim ObjectID As ObjectId = acDoc.Database.GetObjectId(False, New Autodesk.AutoCAD.DatabaseServices.Handle(CLng(EntityHandleValue)), Perror)
        Dim TP As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try
            Dim oEntity As Entity = TP.GetObject(ObjectID, OpenMode.ForRead)
            TP.Commit()
            Return oEntity
        Catch ex As System.Exception
            TP.Abort()
        Finally 'All objects that are used outside the Using block should be disposed
            TP.Dispose()
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Writes the buffer as the data of the Xrecord keyed by ConXdataAppName in the entity's
    ''' extension dictionary, creating the dictionary when it is absent. The entity, dictionary and
    ''' record are opened for write only around each change and then downgraded again. The caller's
    ''' transaction must still be active, since a new Xrecord is registered with it.
    ''' </summary>
    Friend Shared Sub AddXRecordData(ByVal acTrans As Transaction, ByVal acEntity As Entity, ByVal BufferIn As ResultBuffer)
        ' Any failure is passed on to the caller.
        Try
            ' UpgradeOpen expects the entity to arrive open for read; it returns to read mode once
            ' the dictionary exists.
            If acEntity.ExtensionDictionary.IsNull Then
                'UpgradeOpen the entity and than run 
                acEntity.UpgradeOpen()
                acEntity.CreateExtensionDictionary()
                acEntity.DowngradeOpen()
            End If
            Dim acDict As DBDictionary
            acDict = CType(acTrans.GetObject(acEntity.ExtensionDictionary, OpenMode.ForRead), _
              DBDictionary)
            Dim acXRecord As Xrecord
            Try
                ' GetAt throws when the key is missing, and that exception leads to the branch
                ' that creates a new Xrecord.
                Dim NodObjID As ObjectId = acDict.GetAt(ConXdataAppName)
                acXRecord = acTrans.GetObject(NodObjID, OpenMode.ForRead)
                acXRecord.UpgradeOpen()
                acXRecord.Data = BufferIn
                acXRecord.DowngradeOpen()
            Catch ex As Exception
                ' The dictionary is upgraded only to add the new record, which is then handed to
                ' the transaction so it commits or rolls back with the rest.
                acXRecord = New Xrecord
                acXRecord.Data = BufferIn
                acDict.UpgradeOpen()
                acDict.SetAt(ConXdataAppName, acXRecord)
                acDict.DowngradeOpen()
                acTrans.AddNewlyCreatedDBObject(acXRecord, True)
            End Try
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Packs a string into a result buffer: the application name first, then the UTF-8 bytes in
    ''' binary chunks of 127 bytes with a shorter last one. For 300 bytes the loop runs
    ''' CInt(299/127) + 1 = 3 times and adds 127, 127 and 46 bytes. An empty string yields only the
    ''' application name entry.
    ''' </summary>
    Friend Function GetBufferFromString(ByVal Str As String, ByVal AppName As String) As ResultBuffer
        Dim ResBuf As New ResultBuffer
        ResBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppName))
        Dim whitebytes As Byte()
        Dim coder As New System.Text.UTF8Encoding
        whitebytes = New Byte((126)) {}
        Dim i As Integer = 0
        Dim mybytee As Byte() = coder.GetBytes(Str)
        ' CInt rounds, so the loop can run one pass more than there are chunks; the i < Length
        ' check makes that extra pass add nothing. For exactly 254 bytes, 253/127 rounds to 2, and
        ' the three passes add 127 bytes, 127 bytes, then nothing.
        For index As Integer = 0 To CInt((mybytee.Length - 1) / 127)
            ' The strict comparison sends a tail of exactly 127 bytes through the last-chunk
            ' branch, which sizes its array to the bytes that remain.
            If i < (mybytee.Length - 127) Then
                Array.Copy(mybytee, i, whitebytes, 0, 127)
                ResBuf.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, whitebytes))
                i += 127
            Else
                If i < mybytee.Length Then
                    Dim strBLen As Integer = mybytee.Length - i
                    whitebytes = New Byte((strBLen - 1)) {}
                    Array.Copy(mybytee, i, whitebytes, 0, strBLen)
                    ResBuf.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, whitebytes))
                    i += 127
                End If
            End If
        Next
        Return ResBuf
    End Function
    ''' <summary>
    ''' Handles both radios and fills TxtVelocity with the pressure-line or return-line default,
    ''' which reruns the size query once loading is done. Without settings the velocity is left
    ''' unchanged.
    ''' </summary>
    Private Sub RadPressureLine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadReturnLine.CheckedChanged, RadPressureLine.CheckedChanged
        If oSettings Is Nothing Then
            Exit Sub
        End If
        If RadPressureLine.Checked Then
            TxtVelocity.Text = oSettings.PressureLineVelocity
        Else
            TxtVelocity.Text = oSettings.ReturnLineVelocity
        End If
    End Sub
    ''' <summary>
    ''' Maps the combo index to untranslated names, in the order Load adds the items; any index
    ''' other than 0 or 1, including -1 for no selection, gives Hose.
    ''' </summary>
    Private Sub GetLineTypeFromIndex(ByVal Index As Integer)
        If Index = 0 Then
            oLineType = mvarPipe
        Else
            If Index = 1 Then
                oLineType = "Tube"
            Else
                oLineType = "Hose"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reloads everything that depends on the line type: captions, material list, model, design and
    ''' display property sets, grid columns with units, and the size list. An exception is swallowed
    ''' and leaves whatever was already rebuilt.
    ''' </summary>
    Private Sub cmbLineType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbLineType.SelectedIndexChanged
        ' The caption and the empty-result text use the displayed combo text followed by a plural
        ' s.
        GroupLine2.Caption = resManager.GetString("Available") & " " & cmbLineType.Text & "s"
        lblResultStatus.Text = resManager.GetString("ThereIsNo") & " " & cmbLineType.Text & " " & resManager.GetString("ToDisplay")

        GetLineTypeFromIndex(cmbLineType.SelectedIndex)
        Try
            If Not oLineType = "" Then
                Dim dtMaterials As DataTable = mvarConnectionLineData.GetPipeOrTubeMaterials(oLineType)
                cmbMateral.Items.Clear()
                ' Columns are cleared first because PopulateDGVColumns only adds, so headers and
                ' units are built once per line-type change.
                DGVSearchResults.Columns.Clear()
                oModelData = mvarConnectionLineData.GetModelPropertiesForPhysicalConnectionChanged(CurntUnitType, oLineType)
                oDesignData = mvarConnectionLineData.GetDesignPropertiesForPhysicalConnectionChanged(CurntUnitType, oLineType)
                oDisplayData = mvarConnectionLineData.GetDisplayPropertiesForPhysicalConnectionChanged(oLineType)
                PopulateDGVColumns(oModelData)
                AddUnitStringToColumnHeaderText()
                ' An empty materials table gives a zero-length array and leaves the material combo
                ' empty.
                Dim arrSizes(dtMaterials.Rows.Count - 1) As String
                For i As Integer = 0 To dtMaterials.Rows.Count - 1
                    arrSizes(i) = dtMaterials.Rows(i).Item(0).ToString
                Next
                ' Materials are ordered with CustomComparator, the same ordering the column sorts
                ' use through IsGreaterInPosition.
                System.Array.Sort(arrSizes, New CustomComparator)
                For i As Integer = 0 To arrSizes.Length - 1
                    cmbMateral.Items.Add(arrSizes(i).ToString)
                Next
                If cmbMateral.Items.Count > 0 Then
                    ' The last used material is restored only if it is in the new list; otherwise
                    ' the first item is chosen. Changing the selection raises
                    ' ComboNominalSize_SelectedIndexChanged, which stores the material in
                    ' settings.
                    If Not My.Settings.LastUsedMaterial = String.Empty And cmbMateral.Items.Contains(My.Settings.LastUsedMaterial) Then
                        cmbMateral.Text = My.Settings.LastUsedMaterial
                    Else
                        cmbMateral.SelectedIndex = 0
                    End If
                End If
                ' Runs the size query directly, since during Load the material handler skips it.
                PopulateNominalSize()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Adds columns in a fixed order: a hidden LineID at index 0, one column per model property
    ''' from index 1, then Velocity last. Each property column is named and tagged with the internal
    ''' name and headed with the display name. With three properties, Velocity lands at index 4.
    ''' Existing columns are not removed here.
    ''' </summary>
    Private Sub PopulateDGVColumns(ByVal ModelData As HyDrawSystem.Properties)
        Dim Column As New DataGridViewTextBoxColumn
        Column.Name = "LineID"
        Column.HeaderText = "Line ID"
        Column.Tag = Column.Name
        Column.Visible = False
        ' Sized to the property count, so an empty property set gives a zero-length array.
        ReDim oPropererties(ModelData.Count() - 1)
        DGVSearchResults.Columns.Add(Column)
        For i As Integer = 0 To ModelData.Count() - 1
            Dim C2 As New DataGridViewTextBoxColumn
            C2.Name = ModelData.Item(i).InternalName
            C2.HeaderText = ModelData.Item(i).Name
            C2.Tag = ModelData.Item(i).InternalName
            C2.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            DGVSearchResults.Columns.Add(C2)
            oPropererties(i) = ModelData.Item(i).InternalName
        Next
        Dim C4 As New DataGridViewTextBoxColumn
        C4.Name = "Velocity"
        C4.HeaderText = "Velocity"
        C4.Tag = C4.Name
        C4.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        DGVSearchResults.Columns.Add(C4)
        DGVSearchResults.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
    End Sub
    ''' <summary>
    ''' Recomputes the required inner diameter from flow and velocity, queries the line sizes for
    ''' the current type and material, and fills the grid with a velocity for each row. A row is
    ''' preselected when its inner diameter equals the required one, or when it is the closest
    ''' larger diameter whose rating exceeds the typed pressure. A larger row whose rating equals
    ''' that pressure ends the search at once.
    ''' </summary>
    Private Sub PopulateNominalSize()
        Dim selectedSize As Integer = 0
        Dim existingDiff As Double = 0
        Dim existingSize As Integer
        Dim existingID As Double
        Dim foundExact As Boolean
        Dim oDesignVelocity As Double = 0
        Dim oVelocity As Double = 0
        ' Unparsable text leaves zero, which turns off the diameter calculation below.
        Double.TryParse(TxtVelocity.Text.Trim, oDesignVelocity)
        Dim oFlow As Double = 0
        Double.TryParse(TxtFlow.Text.Trim, oFlow)
        Dim ID As Double
        ' Flow and velocity must both be positive; otherwise ID stays 0 and no row is preselected.
        If oFlow > 0 And oDesignVelocity > 0 Then
            ID = CalculateID(oFlow, oDesignVelocity, CurntUnitType)
            txtID.Text = ID
        Else
            txtID.Text = String.Empty
        End If
        Dim oPressure As Double = 0
        Double.TryParse(TxtPressure.Text.Trim, oPressure)
        Dim oUnitsMgr As New HyDrawCAD2021_Utility.HyDrawUnits(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument, False)
        Dim Unit_Pressure As String
        If CurntUnitType = HyDrawSystem.Utilities.EnumUnitType.Imperial Then
            Unit_Pressure = oUnitsMgr.Categories.UnitByInternalName("Pressure").PrimaryUnitImperial
        Else
            Unit_Pressure = oUnitsMgr.Categories.UnitByInternalName("Pressure").PrimaryUnitMetric
        End If
        ' A nonzero pressure is converted from the display unit to the database unit, using the
        ' unit category of the RatedPressure property.
        If Not oPressure = 0 Then
            Dim catIDP As Integer = mvarConnectionLineData.GetPropertyUnitCategoryID("RatedPressure")

            Dim oData As New HyDrawCAD_DataInterface.HyDrawGenData
            oPressure = oData.GetConvertedValueToDBUnit(oPressure, Unit_Pressure, catIDP)
            If Not oData Is Nothing Then
                oData.Dispose()
                oData = Nothing
            End If
        End If
        foundExact = False
        ' The starting tolerance for how far a candidate may exceed the required diameter is 100
        ' times that diameter, so nearly any larger size qualifies; each better candidate then
        ' narrows it to its own excess.
        existingID = ID * 100
        existingSize = -1
        DGVSearchResults.Rows.Clear()
        Dim oSInfo As DataTable = Nothing
        Try
            ' The query runs when either combo has text; its failures are swallowed and end in the
            ' empty-result label.
            If Not cmbLineType.Text = "" Or Not cmbMateral.Text = "" Then
                oSInfo = mvarConnectionLineData.SelectPipeOrTube(oLineType, cmbMateral.Text, CurntUnitType, oPropererties)

            End If
        Catch ex As Exception

        End Try
        If Not oSInfo Is Nothing Then
            If oSInfo.Rows.Count > 0 Then
                If DGVSearchResults.Columns.Count > 0 Then
                    lblResultStatus.Visible = False
                    For Each row As DataRow In oSInfo.Rows
                        Dim RowIndex As Integer = DGVSearchResults.Rows.Add()
                        DGVSearchResults.Rows(RowIndex).Height = 23
                        For Each col As DataGridViewColumn In DGVSearchResults.Columns
                            ' Columns that the query does not return, such as Velocity, start
                            ' empty.
                            If oSInfo.Columns.Contains(col.Name) Then
                                DGVSearchResults.Rows(RowIndex).Cells(col.Name).Value = row(col.Name).ToString
                            Else
                                DGVSearchResults.Rows(RowIndex).Cells(col.Name).Value = String.Empty
                            End If
                        Next
                        Dim OD, LineID, Pressure, wTickness As Double
                        LineID = 0.0#
                        wTickness = 0.0#
                        Pressure = 0

                        If Not TxtPressure.Text.Trim = "" Then Double.TryParse(TxtPressure.Text.Trim, Pressure)

                        ' The inner diameter is read from an ID column when present; otherwise it
                        ' is OD minus wall thickness, each taken as zero when its column is
                        ' missing or its value does not parse.
                        If DGVSearchResults.Columns.Contains("ID") Then
                            If DGVSearchResults.Columns.Contains("ID") Then
                                Double.TryParse(DGVSearchResults.Rows(RowIndex).Cells("ID").Value, LineID)
                            Else
                                If mvarConnectionLineData.CheckIfTableExists("TableNameID") Then
                                    LineID = mvarConnectionLineData.GetValueOfOtherProperties("ID", row("LineID"))
                                End If

                            End If
                        Else
                            OD = 0.0#
                            If DGVSearchResults.Columns.Contains("OD") Then
                                Double.TryParse(DGVSearchResults.Rows(RowIndex).Cells("OD").Value, OD)
                            End If
                            If DGVSearchResults.Columns.Contains("WallThickness") Then
                                Double.TryParse(DGVSearchResults.Rows(RowIndex).Cells("WallThickness").Value, wTickness)
                            End If
                            LineID = OD - wTickness
                        End If
                        ' This row's RatedPressure is compared below with the number typed in
                        ' TxtPressure.
                        Dim lineSizePressureRating As Double = row("RatedPressure")
                        ' Worked case: required ID 0.522, typed pressure 2000, and rows in order
                        ' with inner diameters 0.5, 0.6 and 0.75, each rated 3000. Row 0.5 is
                        ' smaller and skipped. Row 0.6 exceeds the required ID by 0.078 with a
                        ' higher rating and becomes the candidate. Row 0.75 exceeds it by 0.228,
                        ' which is beyond the narrowed tolerance, and is ignored.
                        If ID > 0.0# And foundExact = False Then
                            ' Equality is exact on doubles, so only a stored diameter identical to
                            ' the rounded calculated ID counts as an exact match.
                            If LineID.Equals(ID) Then
                                existingSize = RowIndex
                                foundExact = True
                            Else
                                If ((LineID - ID > 0.0#) And (LineID - ID <= existingID)) Then
                                    If lineSizePressureRating = Pressure Then
                                        existingSize = RowIndex
                                        foundExact = True
                                    ElseIf lineSizePressureRating > Pressure Then
                                        existingID = LineID - ID
                                        existingSize = RowIndex

                                    End If
                                End If
                            End If
                        End If
                        ' Without a positive flow, zero is passed, which gives a velocity of zero
                        ' for any nonzero diameter.
                        If oFlow > 0 Then
                            DGVSearchResults.Rows(RowIndex).Cells("Velocity").Value = CalculateVelocity(oFlow, LineID, CurntUnitType)
                        Else
                            DGVSearchResults.Rows(RowIndex).Cells("Velocity").Value = CalculateVelocity(0, LineID, CurntUnitType)
                        End If
                    Next
                End If
                If existingSize > -1 Then
                    ' Cell index 3 is the third model property column after the hidden LineID;
                    ' setting it raises CurrentCellChanged, which enables OK.
                    DGVSearchResults.CurrentCell = DGVSearchResults.Rows(existingSize).Cells(3)
                Else
                    ' Without a candidate the selection is cleared, which disables OK through the
                    ' same event.
                    DGVSearchResults.CurrentCell = Nothing
                End If
            Else
                lblResultStatus.Visible = True
            End If
        Else
            lblResultStatus.Visible = True
        End If

    End Sub
    ''' <summary>
    ''' Returns True when StringToComapre sorts after StringComapreWith under CustomComparator.
    ''' Equal strings return False, because the first array element then equals StringToComapre
    ''' whatever order the sort leaves.
    ''' </summary>
    Function IsGreaterInPosition(StringToComapre As String, StringComapreWith As String) As Boolean
        Dim IsGreater As Boolean = False
        Dim arrValues() As String = {StringToComapre, StringComapreWith}
        System.Array.Sort(arrValues, New CustomComparator)
        If arrValues(0) = StringToComapre Then
            IsGreater = False
        Else
            IsGreater = True
        End If
        Return IsGreater
    End Function
    ''' <summary>
    ''' Orders rows by the given column by comparing every pair (j, k) with k after j and swapping
    ''' them when row j sorts after row k, so after pass j the smallest remaining value sits in row
    ''' j. Only cell values move, column by column, and row j's values reach row k as strings, with
    ''' Nothing becoming an empty string.
    ''' </summary>
    Sub SortRowsAscending(ByVal columnIndex As Integer)
        Dim RowsCount As Integer
        RowsCount = DGVSearchResults.RowCount
        For j As Integer = 0 To RowsCount - 1 'for each rows
            For k As Integer = j + 1 To RowsCount - 1 'for current rows and next rows values comparision
                Dim firstValue, secondValue As String
                Try
                    ' A cell whose value is Nothing throws on ToString and is compared as an empty
                    ' string.
                    firstValue = DGVSearchResults.Rows(j).Cells(columnIndex).Value.ToString()
                Catch ex As Exception
                    firstValue = String.Empty
                End Try
                Try
                    secondValue = DGVSearchResults.Rows(k).Cells(columnIndex).Value.ToString()
                Catch ex As Exception
                    secondValue = String.Empty
                End Try

                If IsGreaterInPosition(firstValue, secondValue) = True Then 'comparing current and next cell values
                    Dim AllCellValueString As String = String.Empty
                    Dim readonPro As Boolean = False
                    For colIndex As Integer = 0 To DGVSearchResults.Columns.Count - 1
                        If Not DGVSearchResults.Rows(j).Cells(colIndex).Value Is Nothing Then
                            AllCellValueString = DGVSearchResults.Rows(j).Cells(colIndex).Value.ToString()
                            readonPro = DGVSearchResults.Rows(j).Cells(colIndex).ReadOnly
                        Else
                            AllCellValueString = String.Empty
                            readonPro = True
                        End If
                        DGVSearchResults.Rows(j).Cells(colIndex).Value = DGVSearchResults.Rows(k).Cells(colIndex).Value
                        DGVSearchResults.Rows(k).Cells(colIndex).Value = AllCellValueString
                    Next
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Mirror of SortRowsAscending that swaps whenever row j does not sort after row k, which puts
    ''' the largest value first. Equal keys also give False, so rows with equal keys are swapped as
    ''' well.
    ''' </summary>
    Sub SortRowDescending(ByVal columnIndex As Integer)
        Dim RowsCount As Integer
        RowsCount = DGVSearchResults.RowCount
        For j As Integer = 0 To RowsCount - 1 'for each rows
            For k As Integer = j + 1 To RowsCount - 1 'for current rows and next rows values comparision
                Dim firstValue, secondValue As String
                Try
                    firstValue = DGVSearchResults.Rows(j).Cells(columnIndex).Value.ToString()
                Catch ex As Exception
                    firstValue = String.Empty
                End Try

                Try
                    secondValue = DGVSearchResults.Rows(k).Cells(columnIndex).Value.ToString()
                Catch ex As Exception
                    secondValue = String.Empty
                End Try
                If IsGreaterInPosition(firstValue, secondValue) = False Then 'comparing current and next cell values
                    Dim AllCellValueString As String = String.Empty
                    For colIndex As Integer = 0 To DGVSearchResults.Columns.Count - 1
                        If Not DGVSearchResults.Rows(j).Cells(colIndex).Value Is Nothing Then
                            AllCellValueString = DGVSearchResults.Rows(j).Cells(colIndex).Value.ToString()
                        Else
                            AllCellValueString = String.Empty
                        End If
                        DGVSearchResults.Rows(j).Cells(colIndex).Value = DGVSearchResults.Rows(k).Cells(colIndex).Value
                        DGVSearchResults.Rows(k).Cells(colIndex).Value = AllCellValueString
                    Next
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Converts Ovalue1 from the database unit to the primary pressure unit of the current system,
    ''' using the unit category that DataObject reports for Prop1. DataObject is late bound, so it
    ''' needs a GetPropertyUnitCategoryID method at run time.
    ''' </summary>
    Private Sub GetConvertedValue(ByVal DataObject As Object, ByRef Ovalue1 As String, ByRef Ovalue2 As String, ByRef Ovalue3 As String, ByVal Prop1 As String, ByVal Prop2 As String, ByVal Prop3 As String)

        Dim oUnit As New HyDrawCAD2021_Utility.HyDrawUnits(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument, False)
        Dim Unit_Pressure As String
        If CurntUnitType = HyDrawSystem.Utilities.EnumUnitType.Imperial Then
            Unit_Pressure = oUnit.Categories.UnitByInternalName("Pressure").PrimaryUnitImperial
        Else
            Unit_Pressure = oUnit.Categories.UnitByInternalName("Pressure").PrimaryUnitMetric
        End If
        Dim categID As Integer = DataObject.GetPropertyUnitCategoryID(Prop1)
        Dim oData As New HyDrawCAD_DataInterface.HyDrawGenData
        Ovalue1 = oData.GetConvertedValueFromDBUnit(Ovalue1, Unit_Pressure, categID)

        If Not oData Is Nothing Then
            oData.Dispose()
            oData = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Shows a message for non-numeric text but does not set e.Cancel, so focus still moves on;
    ''' PopulateNominalSize then reads such text as zero.
    ''' </summary>
    Private Sub TxtFlow_Validating(sender As Object, e As CancelEventArgs) Handles TxtFlow.Validating
        If Not TxtFlow.Text = String.Empty Then
            If Not IsNumeric(TxtFlow.Text) Then
                MsgBox(resManager.GetString("EnterNumericValueForFlow"), MsgBoxStyle.OkOnly, Me.Text)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same non-blocking check for pressure; non-numeric pressure is read as zero by
    ''' PopulateNominalSize, which then skips the unit conversion.
    ''' </summary>
    Private Sub txtPressure_Validating(sender As Object, e As CancelEventArgs) Handles TxtPressure.Validating
        If Not TxtPressure.Text = String.Empty Then
            If Not IsNumeric(TxtPressure.Text) Then
                MsgBox(resManager.GetString("EnterNumericValueForFlow"), MsgBoxStyle.OkOnly, Me.Text)
            End If
        End If
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' CalculateVelocity and CalculateID share the same constant for each unit type, so they invert
    ''' each other up to rounding. For kImperial, flow 10 and velocity 15 give ID 0.522, and
    ''' 0.408498*10/0.522² gives back 15.0. For the other type, flow 100 and velocity 5 give ID 20.6
    ''' and a velocity of 5.00.
    ''' </summary>
    Private Function CalculateVelocity(ByVal Flow As Double, ByVal ID As Double, ByVal unitType As Settings.EnumUnitType) As Double
        ' The result is rounded to one decimal for kImperial and to two decimals otherwise.
        If unitType = Settings.EnumUnitType.kImperial Then
            Return Math.Round(0.408498 * Flow / (ID * ID), 1)
        Else
            Return Math.Round(21.22291 * Flow / (ID * ID), 2)

        End If


    End Function
    ''' <summary>
    ''' Solves the velocity formula for the diameter, rounding to three decimals for kImperial and
    ''' to one otherwise; PopulateNominalSize calls it only with positive flow and velocity, so the
    ''' square root receives a positive argument.
    ''' </summary>
    Private Function CalculateID(ByVal Flow As Double, ByVal Velocity As Double, ByVal unitType As Settings.EnumUnitType) As Double
        If unitType = Settings.EnumUnitType.kImperial Then
            Return Math.Round(Math.Sqrt(0.408498 * Flow / Velocity), 3)
        Else
            Return Math.Round(Math.Sqrt(21.22291 * Flow / Velocity), 1)
        End If
    End Function
    ''' <summary>
    ''' Saves the material immediately, even during Load, and reruns the size query only after
    ''' loading has finished.
    ''' </summary>
    Private Sub ComboNominalSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMateral.SelectedIndexChanged
        My.Settings.LastUsedMaterial = cmbMateral.Text
        My.Settings.Save()
        If oIsLoad Then
            PopulateNominalSize()
        End If
    End Sub
    ''' <summary>
    ''' Shared by the flow, velocity and pressure boxes, so once the form is loaded every keystroke
    ''' in any of them requeries and reselects sizes.
    ''' </summary>
    Private Sub TxtFlow_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtFlow.TextChanged, TxtVelocity.TextChanged, TxtPressure.TextChanged
        If oIsLoad Then
            PopulateNominalSize()
        End If
    End Sub
    ''' <summary>
    ''' Keeps OK enabled only while a row is current, since OK_Button_Click reads the chosen size
    ''' from that row.
    ''' </summary>
    Private Sub DGVSearchResults_CurrentCellChanged(sender As Object, e As EventArgs) Handles DGVSearchResults.CurrentCellChanged
        If DGVSearchResults.CurrentRow Is Nothing Then
            OK_Button.Enabled = False
        Else
            OK_Button.Enabled = True
        End If
    End Sub
    Private Sub ConnectionLineSize_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Positions the form through CUtility after it is shown.
        CUtility.GetFormLocationAsPerScreen(Me)
    End Sub
    ''' <summary>
    ''' Clicking the current sort column again flips the direction, while clicking another column
    ''' keeps the direction as it is. Starting from column 0 and Ascending, a first click on column
    ''' 2 sorts it ascending and a second click on it sorts descending.
    ''' </summary>
    Private Sub DGVSearchResults_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DGVSearchResults.ColumnHeaderMouseClick
        ' Sort functionality between columns when clicked
        If Not DGVSearchResults.Columns(e.ColumnIndex).SortMode = DataGridViewColumnSortMode.NotSortable Then
            If e.ColumnIndex = newSortColumn Then
                If newColumnDirection = ListSortDirection.Ascending Then
                    newColumnDirection = ListSortDirection.Descending
                Else
                    newColumnDirection = ListSortDirection.Ascending
                End If
            End If
            newSortColumn = e.ColumnIndex

            Select Case newColumnDirection
                Case ListSortDirection.Ascending
                    SortRowsAscending(newSortColumn)
                Case ListSortDirection.Descending
                    SortRowDescending(newSortColumn)
            End Select
        End If
    End Sub
End Class
