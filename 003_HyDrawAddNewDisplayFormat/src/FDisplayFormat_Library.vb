' A Windows form that lists the display formats defined for the component type picked on the
' ribbon, and places a chosen one in model space as an attribute definition. On load it reads the
' application and component type from ribbon combos and maps the application to an ID. It then
' fills the list from the data layer's display-property table, and closes itself when nothing is
' found. Clicking Add hides the form, asks for an insertion point and an optional rotation, and
' creates the attribute inside one locked transaction, tagged with XData. The table loaded on
' start is shared state: its third column feeds the list, and its second column supplies the
' attribute tag.
Imports System.Deployment.Application
Imports System.Drawing.Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal.Utils
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.Windows
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD2021_Utility
Imports System.Reflection.Emit
Imports System.Runtime.CompilerServices

Public Class FDisplayFormat_Library

    ''' <summary>
    ''' Component type read from the ribbon in GetApplicationAndComponentType; LoadDisplayProperty
    ''' uses it as the data-layer key, and it becomes "PORT" when the type panel is hidden.
    ''' </summary>
    Public CompType As String

    Public oApplication As String

    ''' <summary>
    ''' Starts at 1, so an application name other than Hydraulic, Pneumatic or Electrical leaves the
    ''' Hydraulic ID in place.
    ''' </summary>
    Public AppID As Integer = 1
    Public oHydSettings As HyDrawCAD2021_Utility.Settings
    Private WithEvents acDoc As Document

    'Implement singleton pattern   
    Friend Shared myInstance As FDisplayFormat_Library
    ''' <summary>
    ''' Shared by every instance, so SetResource changes the strings for all forms.
    ''' </summary>
    Private Shared ResManager As RenneRo.ResManager = New RenneRo.ResManager

    ''' <summary>
    ''' Order matters here: the ribbon values must be read before AppID is chosen, and AppID must be
    ''' set before LoadDisplayProperty queries the data layer with it.
    ''' </summary>
    Private Sub Modified_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            ' The drawing counts as opened for editing when the last path segment of the active
            ' document equals the name stored in the AddEditType xrecord plus ".dwg". For example,
            ' ...\Valve.dwg matches a stored "Valve".
            Dim fileNAme As String = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Name
            Dim params As String() = fileNAme.Split("\".ToCharArray())
            If params(params.Length - 1).Equals(GetFileName() + ".dwg") Then
                IsOpenForEdit = True
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

        Dim oComponentDataTable As DataTable
        oComponentDataTable = Nothing
        dataComponent = New HyDrawCAD_DataInterface.ComponentData()
        GetApplicationAndComponentType()

        If oApplication.ToUpperInvariant() = "Hydraulic".ToUpperInvariant() Then
            AppID = 1
        ElseIf oApplication.ToUpperInvariant() = "Pneumatic".ToUpperInvariant() Then
            AppID = 2
        ElseIf (oApplication.ToUpperInvariant() = "Electrical".ToUpperInvariant()) Then
            AppID = 3
        End If


        LoadDisplayProperty()
        ' An empty list means the data layer returned no format for this type. The message wording
        ' depends on whether the caller passed SubSystems, and the form closes straight away.
        If DisplayFormatList.Items.Count() = 0 Then
            If ItmtypeFromLib = ItemCheckedEnum.SubSystems Then
                MsgBox(ResManager.GetString("NoDisplayFormatFoundForSubsystemType") + " " + CompType, MsgBoxStyle.OkOnly, ResManager.GetString("AddNewDisplayFormat"))
            Else
                MsgBox(ResManager.GetString("NoDisplayFormatFoundForComponentType") + " " + CompType, MsgBoxStyle.OkOnly, ResManager.GetString("AddNewDisplayFormat"))
            End If
            Me.Close()
        End If


    End Sub
    ''' <summary>
    ''' Finds the tab by one of two IDs chosen by whether the current culture is en-US, then reads
    ''' both combos from the panel "ID_Type". AutoCAD runtime exceptions are swallowed, leaving
    ''' oApplication and CompType unchanged.
    ''' </summary>
    Public Sub GetApplicationAndComponentType()
        Try
            Dim oRibbonControl As RibbonControl
            oRibbonControl = ComponentManager.Ribbon
            Dim appCombo As RibbonCombo
            Dim ComponentTypeCombo As RibbonCombo
            Dim ComponentPanel As RibbonPanel

            Dim objRibbonTab As RibbonTab
            If ResManager.GetCurrentCulture().ToString() = "en-US" Then
                objRibbonTab = oRibbonControl.FindTab("HYDRAWCAD.RBNU_240_62CB5")
            Else
                objRibbonTab = oRibbonControl.FindTab("HYDRAWCAD.RBNU_240_7B877")
            End If

            ComponentPanel = objRibbonTab.FindPanel(("ID_Type"))
            appCombo = ComponentPanel.FindItem("ID_Application")
            ComponentTypeCombo = ComponentPanel.FindItem("ID_ComponentType")
            oApplication = CStr(appCombo.Current.Text)
            If ComponentPanel.IsVisible Then
                CompType = CStr(ComponentTypeCombo.Current.text)
            Else
                CompType = "PORT"
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the value at index 3 of the AddEditType xrecord, or an empty string when that
    ''' xrecord cannot be read.
    ''' </summary>
    Public Function GetLibraryModeInEdit() As String
        Try
            GetLibraryModeInEdit = ""
            Dim oResultBuffer As ResultBuffer = ReadDocumentXData(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument, "AddEditType")
            If oResultBuffer IsNot Nothing Then
                GetLibraryModeInEdit = CStr(oResultBuffer.AsArray()(3).Value)
                Return GetLibraryModeInEdit
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Function
    ''' <summary>
    ''' Returns the first ASCII-string entry of the AddEditType xrecord, or an empty string when
    ''' there is none or the xrecord is absent.
    ''' </summary>
    Public Function GetFileName() As String
        Try
            Dim fileName As String = String.Empty
            Dim oResultBuffer As ResultBuffer = ReadDocumentXData(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument, "AddEditType")
            If oResultBuffer IsNot Nothing Then
                For Each oTypedValue As TypedValue In oResultBuffer
                    If oTypedValue.TypeCode = DxfCode.ExtendedDataAsciiString Then
                        fileName = CStr(oTypedValue.Value)
                        Return fileName
                    End If
                Next
            End If
            Return fileName
        Catch ex As System.Exception

        End Try
    End Function
    ''' <summary>
    ''' Looks for the xrecord in the extension dictionary of the named objects dictionary, not in
    ''' that dictionary itself. ObjectId.GetObject needs the open transaction as its top
    ''' transaction. Any exception aborts the transaction and yields Nothing.
    ''' </summary>
    Private Shared Function ReadDocumentXData(ByVal Doc As Document, ByVal XRecordName As String) As ResultBuffer
        ReadDocumentXData = Nothing
        Using tr As Transaction = Doc.TransactionManager.StartTransaction()
            Try

                Dim objDBDictionary As DBDictionary = CType(Doc.Database.NamedObjectsDictionaryId.GetObject(OpenMode.ForRead), DBDictionary)
                Dim objDBDictionaryID As ObjectId = objDBDictionary.ExtensionDictionary

                If Not objDBDictionaryID.IsNull Then
                    Dim dbDictionary As DBDictionary = CType(objDBDictionaryID.GetObject(OpenMode.ForRead), DBDictionary)
                    ReadDocumentXData = ReadDictionary(tr, dbDictionary, XRecordName)
                End If
                tr.Commit()

            Catch ex As System.Exception
                tr.Abort()
                Return Nothing
            End Try
        End Using

    End Function

    Private Shared Function ReadDictionary(ByVal acTrans As Transaction, ByVal DictionaryIn As DBDictionary, ByVal XRecordName As String) As ResultBuffer
        ReadDictionary = Nothing
        Try


            ' GetAt throws when no entry has this name; the catch turns that into a Nothing
            ' result.
            Dim xRec As Xrecord = CType(DictionaryIn.GetAt(XRecordName).GetObject(OpenMode.ForRead), Xrecord)

            ReadDictionary = xRec.Data
        Catch ex As System.Exception

        End Try


    End Function

    Private Function LoadApplicationType() As Integer
        Return Nothing
    End Function
    Public Shared Sub SetResource(ByVal oresmanager As RenneRo.ResManager)
        ResManager = oresmanager
    End Sub
    ''' <summary>
    ''' Creates the form only when none exists, and returns Nothing otherwise. Callers get Nothing
    ''' while a form is open, until FormClosed clears myInstance.
    ''' </summary>
    Friend Shared Function GetInstance(ByVal comTyp As String, ItemType As ItemCheckedEnum) As FDisplayFormat_Library
        If (myInstance Is Nothing) Then
            myInstance = New FDisplayFormat_Library(comTyp, ItemType)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function
    ' - OBJECT VARIABLES
    Dim dataComponent As ComponentData
    ''' <summary>
    ''' Values read from the user settings when the form is built.
    ''' </summary>
    Private CompInSettings As String = My.Settings.ComponentType
    Private ItemInSettings As Integer = My.Settings.ItemType
    ''' <summary>
    ''' Filled by LoadDisplayProperty and read later by GetInternalName: column 2 holds display
    ''' names and column 1 holds internal names.
    ''' </summary>
    Private oDisplayPropTable As DataTable = Nothing
    Private ItmtypeFromLib As ItemCheckedEnum = ItemCheckedEnum.None
    Private CompFromLibrary As String
    Private IsOpenForEdit As Boolean = False
    ''' <summary>
    ''' Captures the active document here. AddDisplay_Click later refuses to act when a different
    ''' document has become active.
    ''' </summary>
    Public Sub New(ByVal compTyp As String, ItemType As ItemCheckedEnum)

        ' This call is required by the designer.
        InitializeComponent()
        ' Only the SubSystems check in the load handler reads this item type.
        ItmtypeFromLib = ItemType
        CompFromLibrary = compTyp
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        oHydSettings = HyDrawCAD2021_Utility.CUtility.ReadData(acDoc)
        ResManager.UpdateFromResourceFile(Me.Controls, Me.Text)

    End Sub
    ''' <summary>
    ''' PORT uses the external-port properties; any other type is queried with AppID. Duplicate
    ''' display names from several rows are added to the list only once.
    ''' </summary>
    Private Sub LoadDisplayProperty()
        If CompType = "" Then Exit Sub

        'fetch display properties from database and show them in list box.
        Try
            If CompType.ToUpperInvariant() = "PORT" Then
                Dim dataExternalPort As ExternalPortData = New ExternalPortData()
                oDisplayPropTable = dataExternalPort.GetDisplayProperties()
                dataExternalPort.Dispose()
                dataExternalPort = Nothing
            Else
                Dim dataComponent As ComponentData = New ComponentData()
                oDisplayPropTable = dataComponent.GetComponentDisplayProperties(CompType, (AppID))
                dataComponent.Dispose()
                dataComponent = Nothing
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try

        For v As Integer = 0 To oDisplayPropTable.Rows.Count - 1
            If DisplayFormatList.Items.Contains(oDisplayPropTable.Rows(v)(2)) = False Then
                DisplayFormatList.Items.Add(oDisplayPropTable.Rows(v)(2))
            End If

        Next


    End Sub
    ''' <summary>
    ''' Compares localized strings, so an AppType whose translation matches none of the three
    ''' returns the Integer default, 0.
    ''' </summary>
    Private Function GetAppID(ByVal AppType As String) As Integer
        If ResManager.GetString("Hydraulic") = ResManager.GetString(AppType) Then
            GetAppID = 1
        ElseIf ResManager.GetString("Pneumatic") = ResManager.GetString(AppType) Then
            GetAppID = 2
        ElseIf ResManager.GetString("Electrical") = ResManager.GetString(AppType) Then
            GetAppID = 3

        End If

    End Function
    Private Sub AddDisplay_Click(sender As Object, e As EventArgs) Handles AddDisplay.Click

        ' Runs only while the document captured in the constructor is still the active one.
        If acDoc IsNot Nothing Then
            If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument <> acDoc Then
                Exit Sub
            End If

        Else
            Exit Sub
        End If
        ' Settings are re-read on each click, so a changed DisplayTextSize applies to the next
        ' insertion.
        oHydSettings = HyDrawCAD2021_Utility.CUtility.ReadData(acDoc)
        Dim oDispPropertyText As String

        Dim NewPrp As Double = oHydSettings.DisplayTextSize


        ' Maps the selected display name to its internal name through the shared table. The
        ' angle-bracketed display name below becomes the visible text.
        oDispPropertyText = GetInternalName(CStr(DisplayFormatList.SelectedItem))

        Dim PropInternalName As String = "<" & DisplayFormatList.SelectedItem & ">"

        ' The arguments go in as display name, internal name (used as tag), bracketed text and
        ' height, in the order of the parameters.
        AddDisplayTextShape(CStr(DisplayFormatList.SelectedItem), oDispPropertyText, PropInternalName, NewPrp, True)

        ' Clearing and restoring the index raises SelectedIndexChanged twice. The handler enables
        ' AddDisplay only when an item is selected, so the button ends enabled for the same item.
        Dim selectedIndex As Integer = DisplayFormatList.SelectedIndex
        DisplayFormatList.SelectedIndex = -1
        DisplayFormatList.SelectedIndex = selectedIndex

        My.Settings.Save()
    End Sub

    Private Function GetInternalName(ByVal DisplayName As String) As String

        For v As Int32 = 0 To oDisplayPropTable.Rows.Count - 1
            If (oDisplayPropTable.Rows(v)(2) = DisplayName) Then
                GetInternalName = oDisplayPropTable.Rows(v)(1)
                Return GetInternalName
            End If

        Next
        Return String.Empty

    End Function
    ''' <summary>
    ''' The form is hidden while the user picks points and reshown in Finally. On cancel, Exit Sub
    ''' still runs Finally, which disposes the lock and the uncommitted transaction, but skips the
    ''' trailing PostCommandPrompt. Example text: display name "Flow {l/min}" gives "&lt;Flow
    ''' {l/min}&gt; l/min".
    ''' </summary>
    Public Sub AddDisplayTextShape(ByVal PropDisplayName As String, ByVal PropInternalName As String, ByVal oText As String, ByVal TextHeight As Double, ByVal Visible As Boolean)
        Dim pntDisplayLocation As Point3d
        acDoc.Window.Focus()
        ' The document is locked because this runs from a modeless form, outside a command
        ' context, while it writes to model space.
        Dim docck As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Try
            Me.Hide()
            Dim acEditor As Editor = acDoc.Editor
            Dim pointOption As New PromptPointOptions(vbCrLf & ResManager.GetString("SpecifyInsertionPoint"))
            Dim pointInsert As PromptPointResult = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.GetPoint(pointOption)
            If pointInsert.Status = PromptStatus.OK Then
                pntDisplayLocation = pointInsert.Value
                PostCommandPrompt()
            End If
            If pointInsert.Status = PromptStatus.Cancel Then
                Exit Sub
            End If
            Dim RotateANgle As Double = RotateProp(acEditor)
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim attDefExist As Boolean = False
            Dim displayAttr As AttributeDefinition = Nothing
            'work as per current insertion point                    
            If (Not AtrbDefinitionExist(displayAttr, "ITEM#", acBlkTblRec, acTrans)) Then
                displayAttr = New AttributeDefinition()
                ' The prompt returns degrees; AutoCAD stores radians, so 90 becomes π/2.
                displayAttr.Rotation = (RotateANgle * Math.PI / 180)
                displayAttr.Tag = PropInternalName
                displayAttr.Visible = True
                displayAttr.TextString = (oText + " " + GetUnitsString(PropDisplayName)).Trim()
                displayAttr.Justify = AttachmentPoint.BaseLeft
                displayAttr.Position = pntDisplayLocation
                displayAttr.Height = TextHeight
                displayAttr.LayerId = GetLayer(acDoc, acTrans, "ISO_TEX_DES")
                displayAttr.Preset = True
                acBlkTblRec.AppendEntity(displayAttr)
                ' The XData call must follow AppendEntity: the handle used as the registered
                ' application name is assigned only once the object is in the database.
                acTrans.AddNewlyCreatedDBObject(displayAttr, True)
                updatedisplayPropertyXdata((180 / Math.PI * displayAttr.Rotation), acTrans, displayAttr, displayAttr.Handle.Value)
                ' Uses the drawing's current color (CECOLOR), read through the now-set Database
                ' property.
                displayAttr.Color = displayAttr.Database.Cecolor
                attDefExist = True
            End If
            If Not attDefExist Then
                Dim POSAttr As New AttributeDefinition()
                ' Starts from the found ITEM# definition, then overrides rotation, tag, text,
                ' position, height, layer and color. SetDatabaseDefaults sits before the
                ' justification, position, height, layer and color lines, so those later values
                ' are kept.
                POSAttr.CopyFrom(displayAttr)
                POSAttr.Rotation = (RotateANgle * Math.PI / 180)
                POSAttr.Tag = PropInternalName
                POSAttr.Visible = True
                POSAttr.TextString = (oText + " " + GetUnitsString(PropDisplayName)).Trim()
                POSAttr.SetDatabaseDefaults()
                POSAttr.Justify = AttachmentPoint.BaseLeft
                POSAttr.Prompt = PropInternalName
                POSAttr.Position = pntDisplayLocation
                POSAttr.Preset = True
                POSAttr.Height = TextHeight
                POSAttr.LayerId = GetLayer(acDoc, acTrans, "ISO_TEX_DES")
                POSAttr.Color = displayAttr.Database.Cecolor
                acBlkTblRec.AppendEntity(POSAttr)
                acTrans.AddNewlyCreatedDBObject(POSAttr, True)
                updatedisplayPropertyXdata((180 / Math.PI * POSAttr.Rotation), acTrans, POSAttr, POSAttr.Handle.Value)
            End If
            ' Drops the model-space record back to read mode before the commit.
            acBlkTblRec.DowngradeOpen()
            acTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()

        Finally

            docck.Dispose()
            acDoc.Editor.UpdateScreen()
            acTrans.Dispose()
            If Not Me.Visible Then
                Me.Show()
            End If

        End Try
        PostCommandPrompt()
    End Sub
    ''' <summary>
    ''' Walks every entity in the block record and stops at the first attribute definition whose tag
    ''' matches, ignoring case. On no match, the ByRef argument is reset to Nothing rather than left
    ''' at the last definition seen.
    ''' </summary>
    Public Function AtrbDefinitionExist(ByRef atrbDef As AttributeDefinition, TagName As String, ByVal blkDef As BlockTableRecord, ByVal acTrans As Transaction) As Boolean

        Dim oBlockTableRecordEnumerator As BlockTableRecordEnumerator = blkDef.GetEnumerator()
        While oBlockTableRecordEnumerator.MoveNext()
            Dim oDBObj As DBObject = acTrans.GetObject(oBlockTableRecordEnumerator.Current, OpenMode.ForRead)
            If TypeOf oDBObj Is AttributeDefinition Then
                atrbDef = oDBObj
                If (atrbDef.Tag.ToUpperInvariant() = TagName.ToUpperInvariant()) Then
                    Return True
                End If

            End If
        End While
        atrbDef = Nothing
        Return False
    End Function

    ''' <summary>
    ''' Stores two values: the registered application name, which callers pass as the entity's
    ''' handle value converted to text, and the rotation in degrees. Example: π/2 radians is stored
    ''' as 90.
    ''' </summary>
    Private Sub updatedisplayPropertyXdata(ByVal RotationAngleINDegree As Double, actrans As Transaction, ByVal Attdef As AttributeDefinition, ByVal PropertyName As String)
        Dim resbuff As ResultBuffer
        resbuff = New ResultBuffer()
        resbuff.Add(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), PropertyName))
        resbuff.Add(New TypedValue(CInt(DxfCode.ExtendedDataReal), RotationAngleINDegree))

        ' The application name must exist in the RegApp table before XData using it is assigned.
        RegisterXData(actrans, resbuff)
        Attdef.XData = resbuff
    End Sub

    Private Sub RegisterXData(ByVal acTrans As Transaction, ByVal oResbuffer As ResultBuffer)

        Dim acRegAppTbl As RegAppTable
        ' Opened through the top transaction, so a record added here is committed or aborted with
        ' the attribute.
        acRegAppTbl = acDoc.Database.RegAppTableId.GetObject(OpenMode.ForWrite)
        If acRegAppTbl.Has(oResbuffer.AsArray()(0).Value) = False Then
            Dim acRegAppTblRec As RegAppTableRecord
            acRegAppTblRec = New RegAppTableRecord()
            acRegAppTblRec.Name = oResbuffer.AsArray()(0).Value
            acRegAppTbl.Add(acRegAppTblRec)
            acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
        End If

    End Sub
    ''' <summary>
    ''' "No" is the default. "Yes" leads to a second prompt where Left gives 90 and Right gives -90.
    ''' If "Yes" is followed by neither keyword, the function falls through and returns the Double
    ''' default, 0.
    ''' </summary>
    Public Function RotateProp(ByVal ed As Editor) As Double
        Dim optypeText As New PromptKeywordOptions(ResManager.GetString("RotateProperty"))
        optypeText.Keywords.Add(ResManager.GetString("Yes"))
        optypeText.Keywords.Add(ResManager.GetString("No"))

        optypeText.Keywords.Default = ResManager.GetString("No")

        Dim oRes2 As PromptResult = ed.GetKeywords(optypeText)

        If oRes2.StringResult.Trim().ToUpperInvariant() = ResManager.GetString("Yes").ToUpperInvariant() Then
            Dim odirectionText As New PromptKeywordOptions("")
            odirectionText.Keywords.Add(ResManager.GetString("Left"))
            odirectionText.Keywords.Add(ResManager.GetString("Right"))
            Dim oRes1 As PromptResult = ed.GetKeywords(odirectionText)
            If oRes1.StringResult.ToUpperInvariant() = ResManager.GetString("Left").ToUpperInvariant() Then
                Return 90
            End If

            If oRes1.StringResult.ToUpperInvariant() = ResManager.GetString("Right").ToUpperInvariant() Then
                Return -90
            End If
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Takes only the text after the first "{" and strips every "}". "Flow {l/min}" gives "l/min",
    ''' and a name without a brace gives an empty string.
    ''' </summary>
    Public Function GetUnitsString(ByVal DisplayName As String) As String
        If DisplayName.Contains("{") Then
            Dim param As String() = DisplayName.Split("{"c)
            Return (param(1).Replace("}", String.Empty))
        Else
            Return String.Empty
        End If
    End Function
    ''' <summary>
    ''' Returns the existing layer's ID, or creates the layer: ISO_TEX_POS in cyan, ISO_TEX_DES in
    ''' yellow, any other name with the default color. The table is upgraded to write only when a
    ''' layer must be added.
    ''' </summary>
    Public Function GetLayer(ByVal acDoc As Document, ByVal acTrans As Transaction, ByVal LayerName As String) As ObjectId
        Dim oLayerTbl As LayerTable
        oLayerTbl = acTrans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)
        If oLayerTbl.Has(LayerName) = False Then
            Dim objLayer As LayerTableRecord = New LayerTableRecord()
            objLayer.Name = LayerName
            If LayerName = "ISO_TEX_POS" Then
                objLayer.Color = Autodesk.AutoCAD.Colors.Color.FromRgb(0, 255, 255)
            ElseIf LayerName = "ISO_TEX_DES" Then
                objLayer.Color = Autodesk.AutoCAD.Colors.Color.FromColor(System.Drawing.Color.Yellow)
            End If

            oLayerTbl.UpgradeOpen()
            Dim LayerID As ObjectId = oLayerTbl.Add(objLayer)
            acTrans.AddNewlyCreatedDBObject(objLayer, True)
            Return LayerID
        Else
            Return oLayerTbl(LayerName)
        End If


    End Function

    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DisplayFormatList.SelectedIndexChanged
        If DisplayFormatList.SelectedItem IsNot Nothing Then
            AddDisplay.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Clearing myInstance lets GetInstance create a new form after this one closes.
    ''' </summary>
    Private Sub FDisplayFormat_Library_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        FDisplayFormat_Library.myInstance = Nothing
        Me.Finalize()
        PostCommandPrompt()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Scales a value by the control's horizontal DPI relative to 96. At 144 DPI the factor is 1.5,
    ''' so 10 becomes 15. With no control, the value is returned unchanged.
    ''' </summary>
    Function ChangeDimValueAccordingToDPI(ByVal Value As Double, ByVal oControl As Control) As Double
        Try
            If oControl IsNot Nothing Then
                Dim ograph = oControl.CreateGraphics()
                Dim DPI = ograph.DpiX / 96
                Value = Value * DPI
                ograph.Dispose()
                Return Value
            End If
            Return Value
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Function
    ''' <summary>
    ''' Positions the form on screen once it is first shown.
    ''' </summary>
    Private Sub FDisplayFormat_Library_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        CUtility.GetFormLocationAsPerScreen(Me)
    End Sub
End Class
