' Lets the user define a named display format from up to three model properties, each with an
' optional prefix, suffix and unit, and attaches it to the selected block references, envelopes
' and connection polylines of the active drawing. The command gathers object ids and opens the
' form. Load then builds, per object, a dictionary of model properties and a list of the
' properties every object shares, which the three picker buttons offer. On Add, each object gets
' its visible text and an XML fragment from GetSymbolText, which leaves the fragment in the shared
' xmlStr field; SaveDisplayProperties must run after it to merge that fragment into the object's
' DisplayProperty xrecord. The XML is stored as UTF-8 split into binary chunks and read back by
' joining them again.
Imports System.Xml

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

Imports AcadDBAl = Autodesk.AutoCAD.DatabaseServices
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application

Imports HyDrawSystem
Imports HyDrawCAD_InsertSymbol.SymbolProperty
Imports HyDrawCAD_Connections
Imports HyDrawCAD_ObjectsManager

Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_CommonFunction
Imports HyDrawCAD_DataInterface


''' <summary>
''' Modal form whose fields hold per-dialog state; the shared resource manager is the only state
''' kept across instances.
''' </summary>
Public Class FDisplayFormat

    ''' <summary>
    ''' Set in the Load handler; GetUnit, BtnAdd_Click and SaveDisplayProperties all read it, so
    ''' none of them works before the form has loaded.
    ''' </summary>
    Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document

    ''' <summary>
    ''' Used both as the XML element name that wraps one format and as the extension-dictionary key
    ''' and application name of the xrecord that stores all formats.
    ''' </summary>
    Const strDispProp As String = "DisplayProperty"
    Public Const strItemIDTag As String = "ITEM#"
    Const strDisplayText As String = "DisplayText"
    Const strRootElement As String = "HyDrawConnection"
    Const strModelData As String = "ModelData"

    ''' <summary>
    ''' Ids handed to the constructor; the Load handler and the Add handler both iterate them in the
    ''' same order.
    ''' </summary>
    Private SymbolIdCol As ObjectIdCollection

    Private oSymbolProperty As HyDrawCAD_InsertSymbol.SymbolProperty
    Private oConnectionProperty As HyDrawCAD_Connections.ConnectionProperties

    ''' <summary>
    ''' Created in the Load handler and used only by GetSymbolText to convert a value into the
    ''' alternate unit.
    ''' </summary>
    Private mvardataHyDraw As HyDrawGenData

    ''' <summary>
    ''' Holds only the properties present on every selected object, so the picker dialogs never
    ''' offer a property that some object lacks.
    ''' </summary>
    Private ComProperties As New HyDrawSystem.Properties
    ''' <summary>
    ''' Written by GetSymbolText and read by SaveDisplayProperties; each call to GetSymbolText
    ''' replaces it, so the two must be called in pairs for the same object.
    ''' </summary>
    Private xmlStr As String
    Private DisplayProp As DataTable = Nothing

    ''' <summary>
    ''' Shared so that one assignment through SetResource serves every later form instance and the
    ''' picker dialog.
    ''' </summary>
    Private Shared resManager As RenneRo.ResManager

    Private oTransactionManager As Autodesk.AutoCAD.DatabaseServices.TransactionManager


    Public Shared Sub SetResource(ByVal oresmanager As RenneRo.ResManager)
        resManager = oresmanager
    End Sub

    ''' <summary>
    ''' The constructor localizes the controls through resManager, so SetResource must have been
    ''' called first or this line fails on a Nothing field.
    ''' </summary>
    Public Sub New(ByVal SymbolIds As ObjectIdCollection)

        ' This call is required by the designer.
        InitializeComponent()
        SymbolIdCol = SymbolIds
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Show the display format dialog for the selected objects from command line
    ''' </summary>
    <CommandMethod("AddDisplayFormat1")> _
    Public Sub AddNewDisplayFormat1()
        ' Without an active drawing there is nothing to select, so the command returns silently.
        If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument Is Nothing Then
            Exit Sub
        End If

        Dim SymbolIds As New ObjectIdCollection

        ' A Nothing result ends the command here, and the count check below skips an empty
        ' collection, so the dialog only opens with at least one object.
        SymbolIds = CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument, True, True, True, True, True, "")

        If SymbolIds Is Nothing Then
            Exit Sub
        End If

        If SymbolIds.Count > 0 Then
            SetResource(resManager)
            Dim SymbolDispForm As New FDisplayFormat(SymbolIds)
            ' Blocks until the form closes; all drawing changes happen inside the form's Add
            ' handler while it is shown.
            AcadApp.ShowModalDialog(SymbolDispForm)
            SymbolDispForm = Nothing

        End If
    End Sub


    ''' <summary>
    ''' Order matters: acDoc must be set before the two property helpers are built from it, and
    ''' SymbolPropDict must exist before GetCommonProperties fills it.
    ''' </summary>
    Private Sub FDisplayProperty_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        oSymbolProperty = New HyDrawCAD_InsertSymbol.SymbolProperty(acDoc)
        oConnectionProperty = New HyDrawCAD_Connections.ConnectionProperties(acDoc)
        SymbolPropDict = New Dictionary(Of Autodesk.AutoCAD.DatabaseServices.ObjectId, Properties)
        GetCommonProperties()
        mvardataHyDraw = New HyDrawGenData

    End Sub

    ''' <summary>
    ''' Builds the visible text for one object and, as a side effect, rebuilds xmlStr with the
    ''' format's XML. Slot 2 is only read inside the slot 1 branch and slot 3 only inside the slot 2
    ''' branch. For each slot the value comes from the object's model-data xrecord, the unit
    ''' category comes from port, component or connection data, and GetUnit supplies unit names.
    ''' Segments are joined with no separator, so any spacing must come from the prefixes and
    ''' suffixes. Example: prefix "P=", value "10", unit shown as "bar", dual units on and a
    ''' conversion returning "145" in "psi" give "P=10 bar (145 psi)".
    ''' </summary>
    Public Function GetSymbolText(ByVal IsConnection As Boolean, ByVal oEntity As Entity, ByVal oConfig As Settings, ByVal oCompData As HyDrawCAD_DataInterface.ComponentData, ByVal oConnData As HyDrawCAD_DataInterface.ConnectionLineData, ByVal oPortData As HyDrawCAD_DataInterface.ExternalPortData) As String
        Dim ModelPropertyStr As String = String.Empty
        Dim PropertyStr As String = String.Empty
        Dim currentDrgUnit As HyDrawSystem.Utilities.EnumUnitType
        Dim PropertyValue As String = String.Empty
        Dim xRecData As ResultBuffer
        Dim SymbolModelData As String
        Dim UID As String
        Dim InternalCAtegoryID As Integer
        Dim InternalName As String = String.Empty
        Dim AltCAtegoryID As Integer
        Dim InternalAltName As String = String.Empty
        Dim AltvalueStr As String
        Dim ComponentType As String
        Dim PrimaryUnit As String = String.Empty
        Dim AltUnit As String = String.Empty

        ' Cleared so the fragment describes only the object passed in this call.
        xmlStr = String.Empty
        currentDrgUnit = oConfig.DrawingUnit

        ' The model-data xrecord is decoded into a string here, once, and every slot looks up its
        ' value in that same string.
        xRecData = oSymbolProperty.GetXRecordData(oEntity)
        SymbolModelData = Me.GetStrFromBuffer(xRecData)

        If TxtDisplayName.Text <> "" Then
            xmlStr = xmlStr + "<" + strDispProp
            ' The Tag read here is the proper-cased, space-free internal name that BtnAdd_Click
            ' stores just before calling this function.
            xmlStr = xmlStr + " InternalName = """ + ReplaceSpecialCharatersInXmlString(TxtDisplayName.Tag) + """"
            xmlStr = xmlStr + " DisplayName = """ + ReplaceSpecialCharatersInXmlString(TxtDisplayName.Text) + """"
            xmlStr = xmlStr + " Visible = """ + CStr(True) + """"
            xmlStr = xmlStr + ">"
        End If

        AltvalueStr = String.Empty
        ComponentType = String.Empty
        ' Connections never read ComponentType; for other objects a value of PORT (any case)
        ' routes the category lookup to port data below.
        If IsConnection = False Then
            ComponentType = oSymbolProperty.GetPropertyStoredInXData(oEntity, "ComponentType")
        End If

        If TxtProp1.Text <> "" Then
            ' An empty value means the object has no value for this property; the prefix, unit and
            ' suffix are then left out of the visible text, while the XML attributes are still
            ' written in full.
            PropertyValue = oSymbolProperty.GetPropertyValueFromInternalName(SymbolModelData, TxtProp1.Tag, strModelData)
            xmlStr = xmlStr + "<Property"
            xmlStr = xmlStr + " DisplayName = """ + ReplaceSpecialCharatersInXmlString(TxtProp1.Text) + """"
            xmlStr &= " InternalName = """ & TxtProp1.Tag & """"

            If TxtProp1Prefix.Text = "" Then
                xmlStr = xmlStr + " Prefix = """""
                ModelPropertyStr = ModelPropertyStr + String.Empty
            Else
                xmlStr = xmlStr + " Prefix = """ + ReplaceSpecialCharatersInXmlString(TxtProp1Prefix.Text) + """"
                If PropertyValue <> "" Then
                    ModelPropertyStr = ModelPropertyStr + TxtProp1Prefix.Text + String.Empty
                End If
            End If
            ' The unit category comes from the data set matching the object kind, so the same
            ' internal name can map to a different category on a port, a component or a
            ' connection.
            If IsConnection = False Then
                If ComponentType.ToUpperInvariant = "PORT" Then
                    InternalCAtegoryID = oPortData.GetPropertyUnitCategoryID(TxtProp1.Tag)
                Else
                    InternalCAtegoryID = oCompData.GetPropertyUnitCategoryID(TxtProp1.Tag)
                End If
            Else
                InternalCAtegoryID = oConnData.GetPropertyUnitCategoryID(TxtProp1.Tag)
            End If

            ' GetUnit returns display names and, through its ByRef argument, the internal unit
            ' names that are written into the XML attributes below.
            PrimaryUnit = GetUnit(InternalCAtegoryID, InternalName, True)
            AltUnit = GetUnit(InternalCAtegoryID, InternalAltName, False)

            ' Both branches of the drawing-unit test append the same text; GetUnit has already
            ' picked imperial or metric unit names from the drawing settings.
            If ChkProp1UnitDisplay.Checked = True Then
                If currentDrgUnit = HyDrawSystem.Utilities.EnumUnitType.IMPERIAL Then
                    If PropertyValue <> "" Then
                        ModelPropertyStr = ModelPropertyStr + PropertyValue + " " + PrimaryUnit
                        ' The bracketed alternate value appears only when dual units are enabled,
                        ' an alternate unit name exists and the conversion returns a non-empty
                        ' string; otherwise only "value unit" is shown.
                        If oConfig.DisplayDualUnit = True And AltUnit <> "" Then
                            AltvalueStr = mvardataHyDraw.GetConvertedValue(PropertyValue, PrimaryUnit, AltUnit)
                            If AltvalueStr <> "" Then
                                ModelPropertyStr = ModelPropertyStr + " (" + AltvalueStr + " " + AltUnit + ")"
                            End If
                        End If
                    End If
                Else
                    If PropertyValue <> "" Then
                        ModelPropertyStr = ModelPropertyStr + PropertyValue + " " + PrimaryUnit
                        If oConfig.DisplayDualUnit = True And AltUnit <> "" Then
                            AltvalueStr = mvardataHyDraw.GetConvertedValue(PropertyValue, PrimaryUnit, AltUnit)
                            If AltvalueStr <> "" Then
                                ModelPropertyStr = ModelPropertyStr + " (" + AltvalueStr + " " + AltUnit + ")"
                            End If
                        End If
                    End If
                End If
            Else
                ' With the unit box unchecked the raw value is appended alone, e.g. "10" rather
                ' than "10 bar".
                If PropertyValue <> "" Then
                    ModelPropertyStr = ModelPropertyStr + PropertyValue
                End If
            End If
            ' CStr on a Boolean gives "True" or "False", which is the form stored in every boolean
            ' attribute of this fragment.
            xmlStr = xmlStr + " ShowUnit = """ + CStr(ChkProp1UnitDisplay.Checked) + """"
            xmlStr = xmlStr + " UnitCategory = """ + CStr(InternalCAtegoryID) + """"
            xmlStr = xmlStr + " PrimaryUnit = """ + PrimaryUnit + """"
            xmlStr = xmlStr + " PmUnitInternalName = """ + InternalName + """"
            xmlStr = xmlStr + " AlternateUnit = """ + AltUnit + """"
            xmlStr = xmlStr + " AltUnitInternalName = """ + InternalAltName + """"
            xmlStr = xmlStr + " IsDesignProperty = """ + CStr(False) + """"

            ' The suffix is shown only after a non-empty value, matching how the prefix is handled
            ' above.
            If TxtProp1Suffix.Text <> "" Then
                xmlStr = xmlStr + " Suffix = """ + ReplaceSpecialCharatersInXmlString(TxtProp1Suffix.Text) + """"
                If PropertyValue <> "" Then
                    ModelPropertyStr = ModelPropertyStr + TxtProp1Suffix.Text
                End If
            Else
                xmlStr = xmlStr + " Suffix = """""
            End If

            ' Each property becomes an empty element that carries all of its settings as
            ' attributes.
            xmlStr = xmlStr + "></Property>"

            ' Nested inside the slot 1 branch, so a slot 2 property is written only when slot 1 is
            ' also set, matching the UI where the slot 2 picker is enabled only after slot 1 holds
            ' a property.
            If TxtProp2.Text <> "" Then
                PropertyValue = oSymbolProperty.GetPropertyValueFromInternalName(SymbolModelData, TxtProp2.Tag, strModelData)
                xmlStr = xmlStr + "<Property"
                xmlStr = xmlStr + " DisplayName = """ + ReplaceSpecialCharatersInXmlString(TxtProp2.Text) + """"
                xmlStr &= " InternalName = """ & TxtProp2.Tag & """"

                If TxtProp2Prefix.Text = "" Then
                    xmlStr = xmlStr + " Prefix = """""
                    ModelPropertyStr = ModelPropertyStr + String.Empty
                Else
                    xmlStr = xmlStr + " Prefix = """ + ReplaceSpecialCharatersInXmlString(TxtProp2Prefix.Text) + """"
                    If PropertyValue <> "" Then
                        ModelPropertyStr = ModelPropertyStr + TxtProp2Prefix.Text + String.Empty
                    End If
                End If
                ' Same category routing as for slot 1, using the slot 2 internal name.
                If IsConnection = False Then
                    If ComponentType.ToUpperInvariant = "PORT" Then
                        InternalCAtegoryID = oPortData.GetPropertyUnitCategoryID(TxtProp2.Tag)
                    Else
                        InternalCAtegoryID = oCompData.GetPropertyUnitCategoryID(TxtProp2.Tag)
                    End If
                Else
                    InternalCAtegoryID = oConnData.GetPropertyUnitCategoryID(TxtProp2.Tag)
                End If

                ' InternalName and InternalAltName are overwritten here, so each property element
                ' carries its own unit names.
                PrimaryUnit = GetUnit(InternalCAtegoryID, InternalName, True)
                AltUnit = GetUnit(InternalCAtegoryID, InternalAltName, False)

                If ChkProp2UnitDisplay.Checked = True Then
                    If currentDrgUnit = HyDrawSystem.Utilities.EnumUnitType.IMPERIAL Then
                        If PropertyValue <> "" Then
                            ModelPropertyStr = ModelPropertyStr + PropertyValue + " " + PrimaryUnit
                            If oConfig.DisplayDualUnit = True And AltUnit <> "" Then
                                AltvalueStr = mvardataHyDraw.GetConvertedValue(PropertyValue, PrimaryUnit, AltUnit)
                                If AltvalueStr <> "" Then
                                    ModelPropertyStr = ModelPropertyStr + " (" + AltvalueStr + " " + AltUnit + ")"
                                End If
                            End If
                        End If
                    Else
                        If PropertyValue <> "" Then
                            ModelPropertyStr = ModelPropertyStr + PropertyValue + " " + PrimaryUnit
                            If oConfig.DisplayDualUnit = True And AltUnit <> "" Then
                                AltvalueStr = mvardataHyDraw.GetConvertedValue(PropertyValue, PrimaryUnit, AltUnit)
                                If AltvalueStr <> "" Then
                                    ModelPropertyStr = ModelPropertyStr + " (" + AltvalueStr + " " + AltUnit + ")"
                                End If
                            End If
                        End If
                    End If
                Else
                    If PropertyValue <> "" Then
                        ModelPropertyStr = ModelPropertyStr + PropertyValue
                    End If
                End If
                xmlStr = xmlStr + " ShowUnit = """ + CStr(ChkProp2UnitDisplay.Checked) + """"
                xmlStr = xmlStr + " UnitCategory = """ + CStr(InternalCAtegoryID) + """"
                xmlStr = xmlStr + " PrimaryUnit = """ + PrimaryUnit + """"
                xmlStr = xmlStr + " PmUnitInternalName = """ + InternalName + """"
                xmlStr = xmlStr + " AlternateUnit = """ + AltUnit + """"
                xmlStr = xmlStr + " AltUnitInternalName = """ + InternalAltName + """"
                xmlStr = xmlStr + " IsDesignProperty = """ + CStr(False) + """"

                If TxtProp2Suffix.Text <> "" Then
                    xmlStr = xmlStr + " Suffix = """ + ReplaceSpecialCharatersInXmlString(TxtProp2Suffix.Text) + """"
                    If PropertyValue <> "" Then
                        ModelPropertyStr = ModelPropertyStr + TxtProp2Suffix.Text
                    End If
                Else
                    xmlStr = xmlStr + " Suffix = """""
                End If
                xmlStr = xmlStr + "></Property>"

                ' Slot 3 is reached only when slots 1 and 2 are both set.
                If TxtProp3.Text <> "" Then
                    PropertyValue = oSymbolProperty.GetPropertyValueFromInternalName(SymbolModelData, TxtProp3.Tag, strModelData)
                    xmlStr = xmlStr + "<Property"
                    xmlStr = xmlStr + " DisplayName = """ + ReplaceSpecialCharatersInXmlString(TxtProp3.Text) + """"
                    xmlStr &= " InternalName = """ & TxtProp3.Tag & """"
                    If TxtProp3Prefix.Text = "" Then
                        xmlStr = xmlStr + " Prefix = """""
                        ModelPropertyStr = ModelPropertyStr + String.Empty
                    Else
                        xmlStr = xmlStr + " Prefix = """ + ReplaceSpecialCharatersInXmlString(TxtProp3Prefix.Text) + """"
                        If PropertyValue <> "" Then
                            ModelPropertyStr = ModelPropertyStr + TxtProp3Prefix.Text + String.Empty
                        End If
                    End If
                    If IsConnection = False Then
                        If ComponentType.ToUpperInvariant = "PORT" Then
                            InternalCAtegoryID = oPortData.GetPropertyUnitCategoryID(TxtProp3.Tag)
                        Else
                            InternalCAtegoryID = oCompData.GetPropertyUnitCategoryID(TxtProp3.Tag)
                        End If
                    Else
                        InternalCAtegoryID = oConnData.GetPropertyUnitCategoryID(TxtProp3.Tag)
                    End If

                    ' Unit names are looked up again for slot 3, since its category can differ
                    ' from the earlier slots.
                    PrimaryUnit = GetUnit(InternalCAtegoryID, InternalName, True)
                    AltUnit = GetUnit(InternalCAtegoryID, InternalAltName, False)

                    If ChkProp3UnitDisplay.Checked = True Then
                        If currentDrgUnit = HyDrawSystem.Utilities.EnumUnitType.IMPERIAL Then
                            If PropertyValue <> "" Then
                                ModelPropertyStr = ModelPropertyStr + PropertyValue + " " + PrimaryUnit
                                If oConfig.DisplayDualUnit = True And AltUnit <> "" Then
                                    AltvalueStr = mvardataHyDraw.GetConvertedValue(PropertyValue, PrimaryUnit, AltUnit)
                                    If AltvalueStr <> "" Then
                                        ModelPropertyStr = ModelPropertyStr + " (" + AltvalueStr + " " + AltUnit + ")"
                                    End If
                                End If
                            End If
                        Else
                            If PropertyValue <> "" Then
                                ModelPropertyStr = ModelPropertyStr + PropertyValue + " " + PrimaryUnit
                                If oConfig.DisplayDualUnit = True And AltUnit <> "" Then
                                    AltvalueStr = mvardataHyDraw.GetConvertedValue(PropertyValue, PrimaryUnit, AltUnit)
                                    If AltvalueStr <> "" Then
                                        ModelPropertyStr = ModelPropertyStr + " (" + AltvalueStr + " " + AltUnit + ")"
                                    End If
                                End If
                            End If
                        End If
                    Else
                        If PropertyValue <> "" Then
                            ModelPropertyStr = ModelPropertyStr + PropertyValue
                        End If
                    End If
                    xmlStr = xmlStr + " ShowUnit = """ + CStr(ChkProp3UnitDisplay.Checked) + """"
                    xmlStr = xmlStr + " UnitCategory = """ + CStr(InternalCAtegoryID) + """"
                    xmlStr = xmlStr + " PrimaryUnit = """ + PrimaryUnit + """"
                    xmlStr = xmlStr + " PmUnitInternalName = """ + InternalName + """"
                    xmlStr = xmlStr + " AlternateUnit = """ + AltUnit + """"
                    xmlStr = xmlStr + " AltUnitInternalName = """ + InternalAltName + """"
                    xmlStr = xmlStr + " IsDesignProperty = """ + CStr(False) + """"

                    If TxtProp3Suffix.Text <> "" Then
                        xmlStr = xmlStr + " Suffix = """ + ReplaceSpecialCharatersInXmlString(TxtProp3Suffix.Text) + """"
                        If PropertyValue <> "" Then
                            ModelPropertyStr = ModelPropertyStr + TxtProp3Suffix.Text
                        End If
                    Else
                        xmlStr = xmlStr + " Suffix = """""
                    End If
                    xmlStr = xmlStr + "></Property>"
                End If
            End If
        End If
        ' Closes the element for the whole format; the caller receives only the visible text, and
        ' the XML stays in xmlStr.
        xmlStr = xmlStr + "</" + strDispProp + ">"
        Return ModelPropertyStr
    End Function

    ''' <summary>
    ''' Returns the display name of the primary or alternate unit for a category and passes the
    ''' matching internal unit name back through oInternalname. A category id of zero or less yields
    ''' empty strings for both. Otherwise the unit catalog is built for this call and the pair for
    ''' the drawing's unit system is chosen. A failed name lookup leaves the display names empty but
    ''' keeps the internal names.
    ''' </summary>
    Public Function GetUnit(ByVal CategoryID As Integer, ByRef oInternalname As String, ByVal IsPrimaryUnit As Boolean) As String
        If CategoryID > 0 Then
            Dim HydrawUnitsColl As HyDrawCAD2021_Utility.HyDrawUnits
            Dim oCategory As HyDrawCAD2021_Utility.HyDrawUnits.UnitCategory

            HydrawUnitsColl = New HyDrawCAD2021_Utility.HyDrawUnits(acDoc, False)
            oCategory = HydrawUnitsColl.Categories.UnitCategory(CategoryID)
            ' The settings are read on every call, so a change to the drawing's unit system is
            ' picked up by the next property.
            Dim SettingConfig As Settings = CUtility.ReadData(acDoc)
            Dim oPrimaryInternalname As String = String.Empty
            Dim oPrimaryUnit As String = String.Empty
            Dim oAlternateInternalname As String = String.Empty
            Dim oAlternateUnit As String = String.Empty
            ' A category the catalog does not resolve (id zero) leaves all four names empty.
            If oCategory.ID > 0 Then
                If SettingConfig.DrawingUnit = Settings.EnumUnitType.kImperial Then
                    oPrimaryInternalname = oCategory.PrimaryUnitImperial
                    oAlternateInternalname = oCategory.AlternateUnitImperial
                Else
                    oPrimaryInternalname = oCategory.PrimaryUnitMetric
                    oAlternateInternalname = oCategory.AlternateUnitMetric
                End If
                ' If the primary lookup throws, the alternate lookup is skipped too, and both
                ' display names stay empty.
                Try
                    oPrimaryUnit = oCategory.UnitByInternalName(oPrimaryInternalname).DisplayName
                    oAlternateUnit = oCategory.UnitByInternalName(oAlternateInternalname).DisplayName
                Catch
                End Try
            End If

            If IsPrimaryUnit = True Then
                oInternalname = oPrimaryInternalname
                Return oPrimaryUnit.Trim
            Else
                oInternalname = oAlternateInternalname
                Return oAlternateUnit.Trim
            End If
        Else
            oInternalname = String.Empty
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Validates the form, then adds the format to every selected object that has at least one
    ''' chosen property, all inside one locked document and one outer transaction. In-memory items
    ''' are updated only after the commit succeeds, and the form closes only on that path.
    ''' </summary>
    Private Sub BtnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAdd.Click
        If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument Is Nothing Then
            Exit Sub
        End If

        Dim SymbolConfig As HyDrawCAD2021_Utility.Settings = CUtility.ReadData(acDoc)
        Dim TextSize As Double = SymbolConfig.DisplayTextSize
        Dim MaxDiff As Double = TextSize * 1.5 + TextSize
        ' Five drawing units for metric drawings, and 5/25.4, about 0.197, for imperial ones, so
        ' the same 5 mm spacing is expressed in inches.
        Dim MidDiff As Double = 5
        If SymbolConfig.DrawingUnit = Settings.EnumUnitType.kImperial Then
            MidDiff = 5 / 25.4
        End If

        ' A display name and a first property are both required; slots 2 and 3 are optional.
        If TxtDisplayName.Text = "" Then
            MsgBox(resManager.GetString("EnterDisplayFormatName"), , resManager.GetString("AddNewDisplayFormat"))
        ElseIf TxtProp1.Text = String.Empty Then
            MsgBox(resManager.GetString("SelectAPropertyToDisplay"), MsgBoxStyle.OkOnly, resManager.GetString("AddNewDisplayFormat"))
        Else
            SymbolConfig = CUtility.ReadData(acDoc)
            ' These data objects supply the unit categories to GetSymbolText and are disposed in
            ' the Finally block.
            Dim ComponentModelDatas = New ComponentData
            Dim ConnectionModelData = New ConnectionLineData
            Dim oPortData = New ExternalPortData

            ' A modal form acting on the drawing must lock the document before writing;
            ' SaveDisplayProperties takes a further lock of its own inside this one.
            Dim acDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

            ' Collected during the loop but changed only after the commit, so an aborted
            ' transaction leaves the in-memory items untouched.
            Dim AddedItems As New List(Of Object)
            Dim acTransaction As Transaction = acDoc.TransactionManager.StartTransaction()

            Try
                Dim symId As ObjectId
                Dim oEnt As Entity
                For Each symId In SymbolIdCol
                    ' An object is skipped only when it has none of the chosen properties; having
                    ' just one of them is enough to receive the format.
                    If IsModelPropertyAvailable(symId) = True Then
                        oEnt = acTransaction.GetObject(symId, OpenMode.ForRead)
                        Dim DispText As String
                        ' The display name becomes the internal name, e.g. "flow rate info"
                        ' becomes "Flow Rate Info" and then "FlowRateInfo"; it is the key for the
                        ' duplicate checks below.
                        DispText = StrConv(TxtDisplayName.Text, VbStrConv.ProperCase, 0)
                        DispText = DispText.Replace(" ", "")
                        ' GetSymbolText reads this Tag for the InternalName attribute, and the
                        ' update loop after the commit reads it as well, so it must be set before
                        ' either.
                        TxtDisplayName.Tag = DispText
                        If TypeOf oEnt Is AcadDBAl.BlockReference Then
                            ' A block that already has a format with this internal name is left
                            ' unchanged, so repeating the command with the same name adds nothing.
                            If oSymbolProperty.DisplayTextExist(symId, DispText) = False Then
                                Dim oDisplayProperties As DisplayProperties
                                oDisplayProperties = New DisplayProperties()
                                oDisplayProperties = oSymbolProperty.ReadDisplayProperties(oEnt)
                                Dim symText As String
                                symText = GetSymbolText(False, oEnt, SymbolConfig, ComponentModelDatas, ConnectionModelData, oPortData)
                                ' GetSymbolText must run before this call and before
                                ' SaveDisplayProperties, because it produces both the text added
                                ' here and the xmlStr fragment that the save merges.
                                oSymbolProperty.AddDisplayPropertyTextEntity(symId, DispText, symText, TextSize, MidDiff, True, False, False)
                                ' SaveDisplayProperties starts its own transaction while
                                ' acTransaction is open, so it is nested, and its changes become
                                ' permanent only when acTransaction commits.
                                SaveDisplayProperties(oEnt, symId)

                                ' The in-memory item is found by the entity handle. When none
                                ' exists, only the drawing data is changed. The new property is
                                ' added hidden once the transaction commits.
                                Dim item As Object = HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(oEnt.Handle.Value.ToString())
                                If item IsNot Nothing Then
                                    AddedItems.Add(item)
                                End If
                            End If
                        ElseIf TypeOf oEnt Is AcadDBAl.Polyline Then
                            ' Polylines are split into envelopes, which have their own duplicate
                            ' check, and connection lines.
                            If oSymbolProperty.IsEnvelope(oEnt) = True Then
                                If oSymbolProperty.EnvelopeDisplayTextExist(symId, DispText) = False Then

                                    Dim EnvelopeText As String
                                    EnvelopeText = GetSymbolText(False, oEnt, SymbolConfig, ComponentModelDatas, ConnectionModelData, oPortData)

                                    Dim propItem As New PropertySpec
                                    propItem.Value = EnvelopeText
                                    propItem.InternalName = DispText
                                    propItem.Name = TxtDisplayName.Text
                                    propItem.Visible = True

                                    Dim DicText As String = String.Empty
                                    ' The string returned when the envelope text is added is
                                    ' recorded against the internal name by the next call.
                                    DicText = oSymbolProperty.AddEnvelopeOtherDisplayText(acTransaction, oEnt, propItem, TextSize)
                                    oSymbolProperty.AddEnvelopeDisplayTextHandle(oEnt, propItem.InternalName, DicText)
                                    SaveDisplayProperties(oEnt, symId)
                                    Dim EnvItem As HyDrawSystem.Envelope = HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(oEnt.Handle.Value.ToString())
                                    If EnvItem IsNot Nothing Then
                                        AddedItems.Add(EnvItem)
                                    End If
                                End If
                            Else
                                ' Any non-envelope polyline is treated as a connection line, so
                                ' GetSymbolText is called with IsConnection set and takes unit
                                ' categories from connection data; this branch runs no existence
                                ' check before adding.
                                Dim EnvelopeText As String
                                EnvelopeText = GetSymbolText(True, oEnt, SymbolConfig, ComponentModelDatas, ConnectionModelData, oPortData)
                                Dim propItem As New PropertySpec
                                propItem.Value = EnvelopeText
                                propItem.InternalName = DispText
                                propItem.Name = TxtDisplayName.Text
                                propItem.Visible = True
                                oConnectionProperty.AddOtherDisplayText(acTransaction, oEnt, propItem)
                                SaveDisplayProperties(oEnt, symId)
                                Dim ConItem As HyDrawSystem.Connection = HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(oEnt.Handle.Value.ToString())
                                If ConItem IsNot Nothing Then
                                    AddedItems.Add(ConItem)
                                End If
                            End If
                        End If


                    End If
                Next

                ' Only after the commit are the matching in-memory items told about the new
                ' format, and each receives it in the hidden state.
                acTransaction.Commit()
                For Each addedItem As Object In AddedItems
                    ' addedItem is typed Object, so Symbol is resolved by late binding at run
                    ' time.
                    addedItem.Symbol.DisplayProperties.Add(CStr(TxtDisplayName.Tag), TxtDisplayName.Text, DisplayState.Hidden)
                Next
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTransaction.Abort()
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, resManager.GetString("AddNewDisplayFormat"))
                Exit Sub
            Finally
                ' The transaction is disposed before the document lock is released.
                acTransaction.Dispose()
                acDocLock.Dispose()
                ComponentModelDatas.Dispose()
                ComponentModelDatas = Nothing
                ConnectionModelData.Dispose()
                ConnectionModelData = Nothing
                oPortData.Dispose()
                oPortData = Nothing
            End Try

            ' Closes after a commit, whether or not any object received the format.
            Me.Close()

        End If
    End Sub


    ''' <summary>
    ''' Filled in the Load handler with each object's model properties, keyed by its id, and read by
    ''' IsModelPropertyAvailable during Add.
    ''' </summary>
    Private SymbolPropDict As Dictionary(Of ObjectId, Properties)

    ''' <summary>
    ''' Check Property value available or not
    ''' </summary>
    Private Function IsModelPropertyAvailable(ByVal ObjID As ObjectId) As Boolean
        ' Returns True when any filled slot names a property the object has. An id missing from
        ' the dictionary gives False, and an exception leaves the flag as it was at that moment.
        Dim blnPropertyAvailable As Boolean = False
        Dim ModelProperties As Properties
        Try

            If SymbolPropDict.ContainsKey(ObjID) = True Then
                ModelProperties = SymbolPropDict(ObjID)

                If TxtProp1.Text <> "" Then
                    If ModelProperties.PropertyExists(TxtProp1.Tag.ToString) Then blnPropertyAvailable = True
                End If
                If TxtProp2.Text <> "" Then
                    If ModelProperties.PropertyExists(TxtProp2.Tag.ToString) Then blnPropertyAvailable = True
                End If
                If TxtProp3.Text <> "" Then
                    If ModelProperties.PropertyExists(TxtProp3.Tag.ToString) Then blnPropertyAvailable = True
                End If
            End If
        Catch ex As System.Exception

        End Try
        Return blnPropertyAvailable

    End Function

    ''' <summary>
    ''' Opens the picker over the common properties, passing this slot's current name first and the
    ''' other two slots' names after it; the True flag is passed only for slot 1.
    ''' </summary>
    Private Sub BtnSelProp1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelProp1.Click
        SelectPropertyToDisplay.SetResourceManager(resManager)
        Dim SelProp As New SelectPropertyToDisplay(ComProperties, True, TxtProp1.Text, TxtProp2.Text, TxtProp3.Text)
        Dim FlagVariableUnitAvailable As Boolean = True

        If SelProp.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Setting Text fires TxtProp1_TextChanged, which enables the unit box; the checks
            ' below then decide its final Enabled state, so they must come after this line.
            TxtProp1.Text = SelProp.SelcectedName
            TxtProp1.Tag = SelProp.SelcectedInternalName
            Dim i As Integer
            ' A property not found in the list keeps the flag True; a UnitCategory of 0 means no
            ' unit applies, so the unit box is disabled.
            For i = 0 To ComProperties.Count - 1
                If ComProperties.Item(i).InternalName.Trim = SelProp.SelcectedInternalName.Trim Then
                    If ComProperties.Item(i).UnitCategory = 0 Then
                        FlagVariableUnitAvailable = False
                    End If
                    Exit For
                End If
            Next
            ' The unit box is usable only for numerical properties that have a unit category; text
            ' properties never show a unit.
            If SelProp.SelcectedPropDataType = PropertySpec.EnumDataType.Numerical Then
                If FlagVariableUnitAvailable Then
                    ChkProp1UnitDisplay.Enabled = True
                Else
                    ChkProp1UnitDisplay.Enabled = False
                End If
            Else
                ChkProp1UnitDisplay.Enabled = False
            End If
        End If

        SelProp = Nothing
    End Sub


    Private Sub BtnSelProp2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelProp2.Click
        SelectPropertyToDisplay.SetResourceManager(resManager)
        Dim SelProp As New SelectPropertyToDisplay(ComProperties, False, TxtProp2.Text, TxtProp1.Text, TxtProp3.Text)
        Dim FlagVariableUnitAvailable As Boolean = True

        If SelProp.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Picking the localized "None" entry empties slot 2, whose TextChanged handler then
            ' clears the slot's prefix and suffix and disables the slot 3 picker.
            If SelProp.SelcectedName <> resManager.GetString("None") Then
                TxtProp2.Text = SelProp.SelcectedName
                TxtProp2.Tag = SelProp.SelcectedInternalName
                Dim i As Integer
                For i = 0 To ComProperties.Count - 1
                    If ComProperties.Item(i).InternalName.Trim = SelProp.SelcectedInternalName.Trim Then
                        If ComProperties.Item(i).UnitCategory = 0 Then
                            FlagVariableUnitAvailable = False
                        End If
                        Exit For
                    End If
                Next
                If SelProp.SelcectedPropDataType = PropertySpec.EnumDataType.Numerical Then
                    If FlagVariableUnitAvailable Then
                        ChkProp2UnitDisplay.Enabled = True
                    Else
                        ChkProp2UnitDisplay.Enabled = False
                    End If
                Else
                    ChkProp2UnitDisplay.Enabled = False
                End If
            Else
                ' Only the text is cleared; the old Tag remains but is ignored, because every
                ' later read first checks that the text is non-empty.
                TxtProp2.Text = String.Empty
            End If
        End If
        SelProp = Nothing
    End Sub


    ''' <summary>
    ''' Same flow as slot 2, with slot 3's name passed first and the other two slots after it.
    ''' </summary>
    Private Sub BtnSelProp3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelProp3.Click
        SelectPropertyToDisplay.SetResourceManager(resManager)
        Dim SelProp As New SelectPropertyToDisplay(ComProperties, False, TxtProp3.Text, TxtProp1.Text, TxtProp2.Text)
        Dim FlagVariableUnitAvailable As Boolean = True

        If SelProp.ShowDialog = Windows.Forms.DialogResult.OK Then
            If SelProp.SelcectedName <> resManager.GetString("None") Then
                TxtProp3.Text = SelProp.SelcectedName
                TxtProp3.Tag = SelProp.SelcectedInternalName
                Dim i As Integer
                For i = 0 To ComProperties.Count - 1
                    If ComProperties.Item(i).InternalName.Trim = SelProp.SelcectedInternalName.Trim Then
                        If ComProperties.Item(i).UnitCategory = 0 Then
                            FlagVariableUnitAvailable = False
                        End If
                        Exit For
                    End If
                Next
                If SelProp.SelcectedPropDataType = PropertySpec.EnumDataType.Numerical Then
                    If FlagVariableUnitAvailable Then
                        ChkProp3UnitDisplay.Enabled = True
                    Else
                        ChkProp3UnitDisplay.Enabled = False
                    End If
                Else
                    ChkProp3UnitDisplay.Enabled = False
                End If
            Else
                ' Emptying slot 3 clears its prefix, suffix and unit box through
                ' TxtProp3_TextChanged.
                TxtProp3.Text = String.Empty
            End If
        End If

        SelProp = Nothing
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Keeps each slot's prefix, suffix and unit controls in step with whether the slot holds a
    ''' property, and enables the next slot's picker only when this slot is filled.
    ''' </summary>
    Private Sub TxtProp1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtProp1.TextChanged
        If TxtProp1.Text = String.Empty Then
            lblP1prefix.Enabled = False
            lblP1suffix.Enabled = False
            TxtProp1Prefix.Enabled = False
            TxtProp1Suffix.Enabled = False
            TxtProp1Prefix.Text = String.Empty
            TxtProp1Suffix.Text = String.Empty
            BtnSelProp2.Enabled = False
            ChkProp1UnitDisplay.Enabled = False
            ' Unchecking as well as disabling makes sure a cleared slot never asks for a unit.
            ChkProp1UnitDisplay.Checked = False
        Else
            BtnSelProp2.Enabled = True
            lblP1prefix.Enabled = True
            lblP1suffix.Enabled = True
            TxtProp1Prefix.Enabled = True
            TxtProp1Suffix.Enabled = True
            ' Enabling here is provisional; the picker handler runs after the text changes and
            ' disables the box again for non-numerical or unitless properties.
            ChkProp1UnitDisplay.Enabled = True
        End If
    End Sub

    Private Sub TxtProp2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtProp2.TextChanged
        If TxtProp2.Text = String.Empty Then
            lblP2prefix.Enabled = False
            lblP2suffix.Enabled = False
            TxtProp2Prefix.Enabled = False
            TxtProp2Suffix.Enabled = False
            TxtProp2Prefix.Text = String.Empty
            TxtProp2Suffix.Text = String.Empty
            BtnSelProp3.Enabled = False
            ChkProp2UnitDisplay.Enabled = False
            ChkProp2UnitDisplay.Checked = False
        Else
            BtnSelProp3.Enabled = True
            lblP2prefix.Enabled = True
            lblP2suffix.Enabled = True
            TxtProp2Prefix.Enabled = True
            TxtProp2Suffix.Enabled = True
            ChkProp2UnitDisplay.Enabled = True
        End If
    End Sub

    Private Sub TxtProp3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtProp3.TextChanged
        If TxtProp3.Text = String.Empty Then
            lblP3prefix.Enabled = False
            lblP3suffix.Enabled = False
            TxtProp3Prefix.Enabled = False
            TxtProp3Suffix.Enabled = False
            TxtProp3Prefix.Text = String.Empty
            TxtProp3Suffix.Text = String.Empty
            ChkProp3UnitDisplay.Enabled = False
            ChkProp3UnitDisplay.Checked = False
        Else
            lblP3prefix.Enabled = True
            lblP3suffix.Enabled = True
            TxtProp3Prefix.Enabled = True
            TxtProp3Suffix.Enabled = True
            ChkProp3UnitDisplay.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Merges xmlStr into the DisplayProperty xrecord in the entity's extension dictionary. An
    ''' existing record is parsed and the fragment is appended under its first node; without a
    ''' record, a new DisplayProperties root is created around the fragment. The result is
    ''' re-encoded and either written into the existing xrecord or stored as a new one, inside this
    ''' method's own lock and transaction.
    ''' </summary>
    Public Sub SaveDisplayProperties(ByRef oEntity As Entity, ByVal SymbolId As ObjectId)
        Dim XmlDoc As New System.Xml.XmlDocument
        ' With no resolver, LoadXml fetches no external resources referenced by the stored text.
        XmlDoc.XmlResolver = Nothing
        Dim daSerialsData As New DisplayProperties()
        Dim ModelDatabuffer As ResultBuffer = Nothing
        Dim StrModelData As String = String.Empty
        Dim acDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try
            Dim acDict As DBDictionary = Nothing
            Dim oTransactionManager As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Try
                If TypeOf oEntity Is BlockReference Then
                    ' Only block references and polylines are handled; they are the only kinds the
                    ' Add handler passes in.
                    Dim acBlkRef As BlockReference = CType(oTransactionManager.GetObject(SymbolId, OpenMode.ForWrite), BlockReference)
                    If acBlkRef.ExtensionDictionary.IsNull Then
                        ModelDatabuffer = Nothing
                    End If
                    acDict = CType(oTransactionManager.GetObject(acBlkRef.ExtensionDictionary, OpenMode.ForRead), DBDictionary)
                ElseIf TypeOf oEntity Is Polyline Then
                    Dim acPoly As Polyline = CType(oTransactionManager.GetObject(SymbolId, OpenMode.ForWrite), Polyline)
                    If acPoly.ExtensionDictionary.IsNull Then
                        ModelDatabuffer = Nothing
                    End If
                    acDict = CType(oTransactionManager.GetObject(acPoly.ExtensionDictionary, OpenMode.ForRead), DBDictionary)
                End If
                Try
                    Dim lid As ObjectId
                    ' GetAt throws when the key is absent; the Catch turns that into a Nothing
                    ' buffer, which leads to a new root element below.
                    lid = acDict.GetAt(strDispProp)
                    Dim xr As Xrecord
                    xr = CType(oTransactionManager.GetObject(lid, OpenMode.ForRead), Xrecord)
                    ModelDatabuffer = xr.Data
                Catch
                    ModelDatabuffer = Nothing
                End Try

                Dim DisplayFromat As String = String.Empty
                If ModelDatabuffer IsNot Nothing Then
                    StrModelData = GetStrFromBuffer(ModelDatabuffer)
                    ' An existing record that decodes to an empty string leaves DisplayFromat
                    ' empty, so the rewritten record holds only the application name.
                    If StrModelData <> String.Empty Then
                        Try
                            XmlDoc.LoadXml(StrModelData)
                        Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        End Try

                        Dim oXmlFragment As XmlDocumentFragment = XmlDoc.CreateDocumentFragment()
                        oXmlFragment.InnerXml = xmlStr
                        ' The fragment goes after the existing children of the first node, e.g. a
                        ' root holding one DisplayProperty element ends up holding two.
                        XmlDoc.ChildNodes.Item(0).AppendChild(oXmlFragment)
                        DisplayFromat = XmlDoc.InnerXml
                    End If
                Else
                    ' First format for this object: the fragment is wrapped in a fresh
                    ' DisplayProperties root.
                    DisplayFromat = DisplayFromat + "<" + "DisplayProperties" + ">"
                    DisplayFromat = DisplayFromat + xmlStr
                    DisplayFromat = DisplayFromat + "</" + "DisplayProperties" + ">"
                End If


                ' Re-encoded in full each time, so the stored record always holds the whole
                ' document rather than just the new format.
                Dim xtXrecBuffer As ResultBuffer = GetBufferFromString(DisplayFromat, strDispProp)
                Try
                    Dim lid As ObjectId
                    lid = acDict.GetAt(strDispProp)
                    Dim xr As Xrecord
                    xr = CType(oTransactionManager.GetObject(lid, OpenMode.ForRead), Xrecord)
                    ' The xrecord is opened for read, upgraded only for the write, then downgraded
                    ' back.
                    xr.UpgradeOpen()
                    xr.Data = xtXrecBuffer
                    xr.DowngradeOpen()
                Catch
                    ' Reached when no DisplayProperty entry exists yet; the new xrecord is added
                    ' to the dictionary and registered with the transaction so it is saved on
                    ' commit.
                    Dim xr As New Xrecord()
                    xr.Data = xtXrecBuffer
                    acDict.UpgradeOpen()
                    acDict.SetAt(strDispProp, xr)
                    acDict.DowngradeOpen()
                    oTransactionManager.AddNewlyCreatedDBObject(xr, True)
                End Try
                oTransactionManager.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' Only AutoCAD runtime exceptions abort here; other exception types pass out after
                ' the Finally blocks have disposed the transaction and the lock.
                oTransactionManager.Abort()
            Finally
                oTransactionManager.Dispose()
            End Try
        Finally
            If Not acDocLock Is Nothing Then
                acDocLock.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Escapes the five characters predefined by XML so user text can sit inside a double-quoted
    ''' attribute, e.g. Flow "A&amp;B" becomes Flow &amp;quot;A&amp;amp;B&amp;quot;.
    ''' </summary>
    Private Function ReplaceSpecialCharatersInXmlString(ByVal s As String) As String
        ' & must be replaced first. Otherwise the & in entities added by the later lines would be
        ' escaped again, turning "<" into "&amp;lt;" instead of "&lt;".
        s = s.Replace("&", "&amp;")
        s = s.Replace("<", "&lt;")
        s = s.Replace(">", "&gt;")
        s = s.Replace("""", "&quot;")
        s = s.Replace("'", "&apos;")

        Return s
    End Function

    ''' <summary>
    ''' Encodes a string as UTF-8 and stores it after the application-name entry as binary chunks of
    ''' at most 127 bytes, which is the size limit of a DXF binary chunk. Example: 300 bytes give a
    ''' loop from 0 to CInt(299/127) = 2 and chunks of 127, 127 and 46 bytes. Because CInt rounds,
    ''' the loop can run once more than needed, and the ElseIf guard turns that extra pass into a
    ''' no-op. An empty string produces only the application-name entry.
    ''' </summary>
    Friend Shared Function GetBufferFromString(ByVal Str As String, ByVal AppName As String) As ResultBuffer
        Dim ResBuf As New ResultBuffer
        ResBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, AppName))
        Dim utf8Enc As New System.Text.UTF8Encoding()
        Dim bytes As Byte()
        Dim len As Integer
        Dim part() As Byte = New Byte(126) {}

        len = 0
        bytes = utf8Enc.GetBytes(Str)
        Dim i As Integer
        For i = 0 To CInt((bytes.Length - 1) / 127)
            If len < bytes.Length - 127 Then
                Array.Copy(bytes, len, part, 0, 127)
                ResBuf.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, part))
                len = len + 127
            ElseIf (len < bytes.Length) Then
                Dim k As Integer
                k = bytes.Length - len
                ReDim part(k - 1)
                Array.Copy(bytes, len, part, 0, k)
                ResBuf.Add(New TypedValue(DxfCode.ExtendedDataBinaryChunk, part))
                len = len + 127
            End If
        Next

        Return ResBuf

    End Function

    ''' <summary>
    ''' Decodes UTF-8 bytes, the inverse of the encoding used by GetBufferFromString.
    ''' </summary>
    Public Shared Function ByteArrayToStr(ByVal dBytes As Byte()) As String
        Dim utf8Enc As New System.Text.UTF8Encoding()

        Return utf8Enc.GetString(dBytes)

    End Function

    ''' <summary>
    ''' Rebuilds the string by joining every binary chunk in buffer order and skipping all other
    ''' entries, such as the application name. Example: chunks of 127 and 46 bytes grow the array to
    ''' 127 and then 173 bytes before decoding. A Nothing buffer, or one with no chunks, returns an
    ''' empty string.
    ''' </summary>
    Public Function GetStrFromBuffer(ByVal myResBuffer As ResultBuffer) As String
        Dim temp As Byte()

        If myResBuffer Is Nothing Then
            Return String.Empty
        End If

        Dim j, strt, cnt As Integer
        cnt = 1
        Dim retStr As String
        retStr = String.Empty

        For Each value As TypedValue In myResBuffer
            Try
                If value.TypeCode = DxfCode.ExtendedDataBinaryChunk Then
                    Dim a() As Byte
                    a = CType(value.Value, Byte())

                    ' cnt tells the first chunk apart, since temp is still Nothing then and has no
                    ' length to append after.
                    If cnt = 1 Then
                        strt = 0
                        cnt = 2
                    Else
                        strt = temp.Length
                        cnt = cnt + 1
                    End If 'Starting point of a portion of data

                    'Resize our array
                    j = strt + (a.Length) - 1
                    ' Preserve keeps the bytes already copied while the array grows to fit the new
                    ' chunk.
                    ReDim Preserve temp(j)

                    'Copy a new segment of data in
                    a.CopyTo(temp, strt)
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try
        Next value

        If Not IsNothing(temp) Then
            retStr = ByteArrayToStr(temp)
        End If

        Return retStr
    End Function

    ''' <summary>
    ''' Reads each selected object's model properties into SymbolPropDict and narrows ComProperties
    ''' to the properties all objects share. The first object seeds the list, and each later object
    ''' removes any name it lacks; e.g. {P,Q,R} followed by {Q,R,S} leaves {Q,R}. The return value
    ''' is the same ComProperties field.
    ''' </summary>
    Private Function GetCommonProperties() As Object

        Dim CompProperty As HyDrawSystem.Properties
        Dim IsFirstObject As Boolean = True
        Dim oTransactionManager As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try
            For Each ObjAcSymId As ObjectId In SymbolIdCol
                Dim oEntBlk As Entity = CType(oTransactionManager.GetObject(ObjAcSymId, OpenMode.ForRead), Entity)

                ' An entity that is neither a block reference nor a polyline keeps this empty set
                ' and gets no dictionary entry; as the first object it seeds nothing, and later it
                ' removes every shared property.
                CompProperty = New HyDrawSystem.Properties
                If TypeOf oEntBlk Is BlockReference Then
                    CompProperty = oSymbolProperty.ReadModelProperties(oEntBlk)
                    SymbolPropDict.Add(ObjAcSymId, CompProperty)
                ElseIf TypeOf oEntBlk Is Polyline Then
                    ' Envelopes are read like blocks, while other polylines are read as
                    ' connections, whose properties come from the connection's ModelData.
                    If oSymbolProperty.IsEnvelope(oEntBlk) = True Then
                        CompProperty = oSymbolProperty.ReadModelProperties(oEntBlk)
                        SymbolPropDict.Add(ObjAcSymId, CompProperty)
                    Else
                        Dim oConnection As New HyDrawSystem.Connection
                        oConnectionProperty.ReadConnectionModelProperties(oTransactionManager, oEntBlk, oConnection)
                        CompProperty = oConnection.ModelData
                        SymbolPropDict.Add(ObjAcSymId, CompProperty)
                        oConnection = Nothing
                    End If
                End If

                If IsFirstObject Then
                    IsFirstObject = False
                    Dim propItem As PropertySpec
                    For Each propItem In CompProperty
                        ComProperties.AddProperty(propItem)
                    Next
                Else
                    Dim J As Integer
                    ' Runs backwards so that removing an entry never shifts an index that has not
                    ' been visited yet.
                    For J = ComProperties.PropertyCount - 1 To 0 Step -1
                        If CompProperty.PropertyExists(ComProperties.Item(J).InternalName) = False Then
                            ComProperties.RemoveProperty(ComProperties.Item(J).InternalName)
                        End If
                    Next
                End If
            Next
            ' Nothing is modified here; the commit just ends the read-only transaction.
            oTransactionManager.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oTransactionManager.Abort()
        Finally
            oTransactionManager.Dispose()
        End Try

        Return ComProperties
    End Function

    ''' <summary>
    ''' Repositions the form once it is shown, through the shared utility.
    ''' </summary>
    Private Sub FDisplayFormat_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        CUtility.GetFormLocationAsPerScreen(Me)

    End Sub

End Class
