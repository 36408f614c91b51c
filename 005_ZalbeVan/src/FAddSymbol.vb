' Turns entities picked in the active drawing into a stored library symbol or subsystem drawing.
' Loading the form prompts for the selection and fills the application and component-type lists.
' OK asks for an insertion point, copies the selection into a temporary document and rescales it.
' It then makes sure an ITEM# attribute definition exists, re-creates solenoid ID and function
' labels as tagged text, saves the DWG and, for a new symbol, records it in the menu database and
' captures a GIF preview. The selected ids, the existing component type and the three solenoid
' dictionaries are filled during loading or the copy and read later by the OK handler, so Load
' must run before OK. SetResourceManager has to be called before the form is constructed, because
' the constructor already uses the shared resource manager.
Imports HyDrawCAD2021_Utility
Imports CadApplication = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Windows
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_CommonFunction
Imports RenneRo
Imports System.IO
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' Holds the working state for one add operation. After an OK that gets past the point prompt, the
''' form closes itself whether or not saving succeeded.
''' </summary>
Friend Class FAddSymbol
    Inherits System.Windows.Forms.Form

    Private acDoc As Autodesk.AutoCAD.ApplicationServices.Document
    ''' <summary>
    ''' Created on demand against acDoc, then replaced in the OK handler by an instance bound to the
    ''' temporary document.
    ''' </summary>
    Private oSymbolProperty As SymbolProperty
    Private oUtility As CUtility
    ''' <summary>
    ''' Point picked in the OK handler; it is the base point given to Wblock and the centre of the
    ''' later rescale.
    ''' </summary>
    Private BasePoint As Autodesk.AutoCAD.Geometry.Point3d
    Private mvrDrawingName As String
    ''' <summary>
    ''' True when a subsystem is added: the stackable option is hidden, the subsystem data path is
    ''' used instead of the symbol library path, component types are listed without the symbol
    ''' filter, and the selection's xdata is updated before copying.
    ''' </summary>
    Private SubSystem As Boolean
    ''' <summary>
    ''' Ids picked in Load and walked by UpdateHandlesInSelfXdata and the OK handler.
    ''' </summary>
    Private SeletedEntities() As ObjectId
    Private acSSPrompt As PromptSelectionResult
    Private Shared resManager As RenneRo.ResManager
    ''' <summary>
    ''' Component type read from a single selected symbol. While it stays empty, the component list
    ''' preselects its first entry, the localized None.
    ''' </summary>
    Private ExistingCompType As String = String.Empty
    ''' <summary>
    ''' Index 0 holds X and index 1 holds Y. GetBoundingBox fills these fields and
    ''' GetTextLocationForSol reads them. The OK handler declares locals with the same names, so its
    ''' own bound computation does not touch them.
    ''' </summary>
    Private minBoundryExt(1) As Double
    Private maxBoundryExt(1) As Double
    ''' <summary>
    ''' Maps a key such as Solenoid1ID or Solenoid0Function to the label text. The alignment and
    ''' position dictionaries use the same keys. All three are filled together in
    ''' ReadSolenoidIDForComponent and never cleared, so adding a key a second time throws from
    ''' Dictionary.Add.
    ''' </summary>
    Private SolDictionary As New Dictionary(Of String, String)
    Private SolAlignmentDictionary As New Dictionary(Of String, String)
    Private SolPositionDictionary As New Dictionary(Of String, Point3d)

    ''' <summary>
    ''' Must be called before any instance is created, because the constructor, Load and every
    ''' message box read this shared manager.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As RenneRo.ResManager)
        resManager = oResourceManager
    End Sub

    ''' <summary>
    ''' An empty DrawingName gives a new symbol a fresh GUID name. A non-empty one puts the OK
    ''' handler in edit mode, which overwrites that drawing without adding a database row or
    ''' preview. The active document is captured here and used for selection and xdata.
    ''' </summary>
    Public Sub New(ByVal DrawingName As String, ByVal IsSubSystems As Boolean)

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        mvrDrawingName = DrawingName
        acDoc = CadApplication.DocumentManager.MdiActiveDocument
        oUtility = New CUtility
        SubSystem = IsSubSystems

        ' Localizes the controls' designer texts and the caption before the form is shown.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub

    ''' <summary>
    ''' For a subsystem, adds child-component xdata to each selected entity that is a valid symbol
    ''' or a connector, before the selection is copied, so the copies in the new drawing carry it.
    ''' Other entities are left untouched. The lock is held around the whole transaction, and any
    ''' exception aborts it, undoing the entries already written.
    ''' </summary>
    Private Sub UpdateHandlesInSelfXdata()
        If oSymbolProperty Is Nothing Then
            oSymbolProperty = New SymbolProperty(acDoc)
        End If

        Using acDocLock As DocumentLock = acDoc.LockDocument()

            Using oTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                Dim idx As Int32
                Try
                    For idx = 0 To SeletedEntities.Length - 1
                        If oSymbolProperty.IsValidSymbol(SeletedEntities(idx)) Then
                            ' Opened for read and upgraded only for the write, then downgraded
                            ' again before the next entity.
                            Dim oBlkRef As Entity = CType(oTrans.GetObject(SeletedEntities(idx), OpenMode.ForRead), Entity)
                            oBlkRef.UpgradeOpen()
                            oSymbolProperty.AddXDataToChildComponent(oBlkRef)
                            oBlkRef.DowngradeOpen()
                        Else
                            Dim oBlkConnector As Entity = CType(oTrans.GetObject(SeletedEntities(idx), OpenMode.ForRead), Entity)
                            ' Entities that are not valid symbols still get the xdata when they
                            ' are connectors; anything else is skipped.
                            If oSymbolProperty.IsHyDrawConnector(oBlkConnector) Then
                                oBlkConnector.UpgradeOpen()
                                oSymbolProperty.AddXDataToChildComponent(oBlkConnector)
                                oBlkConnector.DowngradeOpen()
                            End If

                        End If

                    Next
                    oTrans.Commit()
                Catch ex As System.Exception
                    oTrans.Abort()
                End Try
            End Using

        End Using

    End Sub

    ''' <summary>
    ''' Runs the selection prompt before the form becomes usable, records the component type of a
    ''' lone selected symbol and fills the application list.
    ''' </summary>
    Private Sub FAddSymbol_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If SubSystem = True Then
            Me.Text = resManager.GetString("AddSubSystem")
            LblMessage.Text = resManager.GetString("AddingNewSubSystem")
            Label1.Text = resManager.GetString("SubSystemType")
            chkStackable.Checked = False
            chkStackable.Visible = False
        End If

        ' Hands SetImpliedSelection a Nothing array before prompting. If that call throws, loading
        ' stops with both lists left empty.
        Dim ids() As ObjectId = Nothing
        Try
            acDoc.Editor.SetImpliedSelection(ids)
        Catch ex As System.Exception
            Exit Sub
        End Try

        ' Several picks are allowed, and the same object cannot be added twice.
        Dim opt As New Autodesk.AutoCAD.EditorInput.PromptSelectionOptions
        opt.MessageForAdding = resManager.GetString("SelectSymbolToAdd")
        opt.AllowDuplicates = False
        opt.SingleOnly = False

        acSSPrompt = acDoc.Editor.GetSelection(opt)

        ' On cancel or any other non-OK status, the form is shown without the message label and
        ' the lists stay empty.
        If acSSPrompt.Status = PromptStatus.OK Then
            SeletedEntities = acSSPrompt.Value.GetObjectIds()
        Else
            Me.Visible = True
            LblMessage.Visible = False
            Exit Sub
        End If
        ' A lone selection is checked as a symbol so that editing an existing one preselects its
        ' current component type. With several entities, ExistingCompType stays empty.
        If SeletedEntities.Count = 0 Then
            MsgBox(resManager.GetString("SelectSymbolToAddIntoLibrary"), , Me.Text)
            Me.Visible = True
            Exit Sub
        ElseIf SeletedEntities.Count = 1 Then
            oSymbolProperty = New SymbolProperty(acDoc)
            If oSymbolProperty.IsValidSymbol(SeletedEntities(0)) Then

                ' A read-only lookup, so the commit only closes the transaction. A failure leaves
                ' ExistingCompType empty.
                Using oTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                    Try
                        ExistingCompType = oSymbolProperty.GetComponentType(oTrans, SeletedEntities(0))
                        oTrans.Commit()
                    Catch ex As System.Exception
                        oTrans.Abort()
                    End Try
                End Using
            End If
        End If


        Dim genData As HyDrawGenData
        genData = New HyDrawGenData()

        ' Column 0 of the applications table holds the name shown in ComboSymbolType. The data
        ' object is disposed as soon as the table is read.
        Dim oAppnames As DataTable = genData.GetApplications()
        genData.Dispose()
        genData = Nothing
        ComboSymbolType.Items.Clear()
        Dim iRow As Int32
        For iRow = 0 To oAppnames.Rows.Count - 1
            Me.ComboSymbolType.Items.Add(oAppnames.Rows(iRow).Item(0))
        Next
        ' Selecting index 0 raises SelectedIndexChanged, which fills ComboCompType, so this has to
        ' follow the loop.
        Me.ComboSymbolType.SelectedIndex = 0
        LblMessage.Visible = False
    End Sub

    ''' <summary>
    ''' Refills the component types for the chosen application. The application name is turned into
    ''' an id; subsystems list all types of that id, while symbols use GetComponentTypesWithSymbol.
    ''' Column 1 of the result is the shown name, placed after a first localized None entry.
    ''' </summary>
    Private Sub ComboSymbolType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSymbolType.SelectedIndexChanged

        Dim compData As ComponentData
        compData = New ComponentData()
        Dim appid As Int32
        Me.ComboCompType.Items.Clear()

        Dim hydrawCAD2021 As New HyDrawGenData()
        appid = hydrawCAD2021.GetApplicationID(Me.ComboSymbolType.SelectedItem.ToString)
        hydrawCAD2021.Dispose()
        hydrawCAD2021 = Nothing

        Dim oComponentTypes As DataTable

        If SubSystem = True Then
            oComponentTypes = compData.GetComponentTypes(appid, SubSystem)
        Else
            oComponentTypes = compData.GetComponentTypesWithSymbol(appid, SubSystem)
        End If

        compData.Dispose()
        compData = Nothing

        Me.ComboCompType.Items.Add(resManager.GetString("None"))
        Dim iRow As Int32
        For iRow = 0 To oComponentTypes.Rows.Count - 1
            Me.ComboCompType.Items.Add(oComponentTypes.Rows(iRow).Item(1))
        Next


        ' A non-empty ExistingCompType is written into the combo text; otherwise the first entry,
        ' None, is shown.
        If ExistingCompType.Trim = "" Then ' in add new symbol i.e. Clicked on Add submenu.
            ComboCompType.Text = CStr(Me.ComboCompType.Items(0))
        Else
            ComboCompType.Text = ExistingCompType
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Collects labels from the component's attribute references into the three solenoid
    ''' dictionaries. Tags containing SOLENOID but not FUNCTION get keys Solenoid1ID, Solenoid2ID
    ''' and so on. Any tag containing FUNCTION, with or without SOLENOID, gets a key built from the
    ''' counter before it is incremented, so the first is Solenoid0Function. An empty text is
    ''' replaced by a placeholder: Solenoid2ID for the second ID attribute, Solenoid1Function for
    ''' the first function attribute.
    ''' </summary>
    Private Sub ReadSolenoidIDForComponent(ByVal acTrans As Transaction, ByVal blkRef As BlockReference)
        Dim TextAlignValue As String = String.Empty
        Dim Counter As Integer = 0
        Dim SolenoidFunctionCounter As Integer = 0

        Dim attCol As AttributeCollection = blkRef.AttributeCollection

        For Each objID As ObjectId In attCol
            Dim Horizontal As String = "LEFT"
            Dim Vertical As String = "BOTTOM"

            ' Tag tests use upper-case copies, so matching ignores case.
            Dim idAttRef As AttributeReference = acTrans.GetObject(objID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            If idAttRef.Tag.ToUpper.Contains("SOLENOID") = True And idAttRef.Tag.ToUpper.Contains("FUNCTION") = False Then
                If idAttRef.TextString Is Nothing Or idAttRef.TextString = String.Empty Then
                    TextAlignValue = "Solenoid" + Convert.ToString(Counter + 1) + "ID"
                Else
                    TextAlignValue = idAttRef.TextString
                End If
                Counter = Counter + 1
                SolDictionary.Add("Solenoid" + Counter.ToString + "ID", TextAlignValue)
                ' Keyed by the same name as SolDictionary, so every solenoid attribute gets its
                ' own entry whatever its text.
                SolPositionDictionary.Add("Solenoid" + Counter.ToString + "ID", idAttRef.Position)
                ' Horizontal and Vertical start as LEFT and BOTTOM for each attribute and are
                ' overwritten by the midpoint comparison. The pair is stored joined by a bar, for
                ' example RIGHT|TOP.
                GetTextAlignmentPosition(acTrans, blkRef, idAttRef, Vertical, Horizontal, TextAlignValue)
                SolAlignmentDictionary.Add("Solenoid" + Counter.ToString + "ID", Horizontal + "|" + Vertical)
            ElseIf idAttRef.Tag.ToUpper.Contains("FUNCTION") = True Then
                Dim IDPropName As String = "Solenoid" + SolenoidFunctionCounter.ToString + "Function"
                If idAttRef.TextString Is Nothing Or idAttRef.TextString = String.Empty Then
                    TextAlignValue = "Solenoid" + Convert.ToString(SolenoidFunctionCounter + 1) + "Function"
                Else
                    TextAlignValue = idAttRef.TextString
                End If
                SolenoidFunctionCounter = SolenoidFunctionCounter + 1
                SolDictionary.Add(IDPropName, TextAlignValue)
                SolPositionDictionary.Add(IDPropName, idAttRef.Position)
                GetTextAlignmentPosition(acTrans, blkRef, idAttRef, Vertical, Horizontal, TextAlignValue)
                SolAlignmentDictionary.Add(IDPropName, Horizontal + "|" + Vertical)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Classifies where a label sits on the symbol by comparing the midpoints of their extents. A
    ''' label centre left of or on the block centre gives LEFT, otherwise RIGHT; BOTTOM and TOP
    ''' follow the same rule, so ties go to LEFT and BOTTOM. Example: a block spanning X 0 to 10 has
    ''' its middle at 5, and a label spanning X 6 to 8 has its middle at 7, so the label is RIGHT.
    ''' </summary>
    Private Sub GetTextAlignmentPosition(ByVal acTrans As Transaction, ByVal ParentShape As BlockReference, ByVal SolShape As DBText, ByRef Vertical As String, ByRef Horizontal As String, ByVal IDText As String)
        Dim ParentMiddleX As Double = (ParentShape.GeometricExtents.MaxPoint.X + ParentShape.GeometricExtents.MinPoint.X) / 2
        Dim ParentMiddleY As Double = (ParentShape.GeometricExtents.MaxPoint.Y + ParentShape.GeometricExtents.MinPoint.Y) / 2

        Dim SolenoidMiddleX As Double
        Dim SolenoidMiddleY As Double

        ' For an empty text, the placeholder IDText is measured in its place. The text is then set
        ' back to empty before downgrading, so the attribute keeps its empty value.
        If SolShape.TextString Is Nothing Or SolShape.TextString = String.Empty Then
            SolShape.UpgradeOpen()
            SolShape.TextString = IDText
            SolenoidMiddleX = (SolShape.GeometricExtents.MaxPoint.X + SolShape.GeometricExtents.MinPoint.X) / 2
            SolenoidMiddleY = (SolShape.GeometricExtents.MaxPoint.Y + SolShape.GeometricExtents.MinPoint.Y) / 2
            SolShape.TextString = String.Empty
            SolShape.DowngradeOpen()
        Else
            SolenoidMiddleX = (SolShape.GeometricExtents.MaxPoint.X + SolShape.GeometricExtents.MinPoint.X) / 2
            SolenoidMiddleY = (SolShape.GeometricExtents.MaxPoint.Y + SolShape.GeometricExtents.MinPoint.Y) / 2

        End If

        If SolenoidMiddleX <= ParentMiddleX Then
            Horizontal = "LEFT"
        Else
            Horizontal = "RIGHT"
        End If

        If SolenoidMiddleY <= ParentMiddleY Then
            Vertical = "BOTTOM"
        Else
            Vertical = "TOP"
        End If

    End Sub

    ''' <summary>
    ''' Replaces the entity's XData with BufferIn. The first TypedValue must be the application
    ''' name: it is registered first, in a separate transaction, because XData under an unregistered
    ''' name is refused. An empty buffer fails at AsArray(0) before any lock is taken.
    ''' </summary>
    Public Sub AddXData(ByVal acDocument As Autodesk.AutoCAD.ApplicationServices.Document, ByVal EntityID As Autodesk.AutoCAD.DatabaseServices.ObjectId, ByVal BufferIn As Autodesk.AutoCAD.DatabaseServices.ResultBuffer)
        AddXDataApp(acDocument, BufferIn.AsArray(0).Value)
        Dim acDocLock As DocumentLock = acDocument.LockDocument()

        Using oTrans As Transaction = acDocument.Database.TransactionManager.StartTransaction()
            Try
                Dim oBlkRef As Entity = CType(oTrans.GetObject(EntityID, OpenMode.ForWrite), Entity)
                oBlkRef.XData = BufferIn
                oTrans.Commit()
            Catch ex As System.Exception
                oTrans.Abort()
            Finally
                ' Disposing the lock in Finally releases it after both commit and abort.
                acDocLock.Dispose()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Adds AppName to the registered applications table only when it is missing, so calling this
    ''' for a name that is already registered changes nothing. Any failure aborts, and the lock is
    ''' released in Finally.
    ''' </summary>
    Public Sub AddXDataApp(ByVal acDocument As Autodesk.AutoCAD.ApplicationServices.Document, ByVal AppName As String)
        'Get the document lock
        Dim acDocLock As DocumentLock = acDocument.LockDocument()

        'Start a new transaction
        Using acTrans As Transaction = acDocument.Database.TransactionManager.StartTransaction
            Try
                'Open the registered applications table
                Dim acRegAppTbl As RegAppTable = acDocument.Database.RegAppTableId.GetObject(OpenMode.ForWrite)

                ' Create a new register application table record
                Dim acRegAppTblRec As RegAppTableRecord

                ' Register the application name if it is not there yet
                If Not acRegAppTbl.Has(AppName) Then
                    acRegAppTblRec = New RegAppTableRecord

                    'Update its properties
                    acRegAppTblRec.Name = AppName

                    'Add it to the registered applications table
                    acRegAppTbl.Add(acRegAppTblRec)

                    'Let the transaction know about the new object
                    acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                End If

                acTrans.Commit()

            Catch ex As System.Exception
                'Abort the transacted operation
                acTrans.Abort()
            Finally
                acDocLock.Dispose()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Builds the symbol drawing from the selection, with each step depending on the one before.
    ''' The library record supplies the folders, and the temporary document receives the copy, which
    ''' is rescaled. The ITEM# definition and solenoid labels are added, and only then is the DWG
    ''' saved and, for a new symbol, the record and preview written.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        ' Without a component type nothing happens and the form stays open.
        If String.IsNullOrEmpty(ComboCompType.Text) Then
            MsgBox(resManager.GetString("PleaseSelectComponentType"), , Me.Text)
            Exit Sub
        End If
        ' Hidden while the point is picked in the drawing, and shown again in both outcomes.
        Me.Visible = False
        Dim oEditor As Editor = acDoc.Editor
        Dim oPointOptions As New PromptPointOptions(vbLf & resManager.GetString("SpecifyInsertionPoint"))
        Dim oPointResult As PromptPointResult = oEditor.GetPoint(oPointOptions)

        ' Only OK and Keyword results continue; a cancel returns to the form with nothing changed.
        ' BasePoint is given to Wblock as the base point of the copy and is the centre of the
        ' later rescale.
        If Not (oPointResult.Status = PromptStatus.OK) And Not (oPointResult.Status = PromptStatus.Keyword) Then
            Me.Visible = True
            Exit Sub
        Else
            Me.Visible = True
            MiscMethods.acedPostCommandPrompt()
            BasePoint = oPointResult.Value
            oPointOptions.BasePoint = BasePoint
            oPointOptions.UseBasePoint = True
        End If

        ' Subsystem xdata is written into the source entities now, before Wblock copies them.
        If SubSystem = True Then
            UpdateHandlesInSelfXdata()
        End If

        ' These locals hide the same-named fields for the rest of this method. GetBoundingBox,
        ' called later, writes the fields instead.
        Dim minBoundryExt(1) As Double
        Dim maxBoundryExt(1) As Double

        LblMessage.Visible = True

        ' Wblock takes an ObjectIdCollection, so the picked ids are copied into one.
        Dim oComponents As New ObjectIdCollection
        Dim oSelectedObject As ObjectId
        For Each oSelectedObject In SeletedEntities
            oComponents.Add(oSelectedObject)
        Next

        Dim strApplicationName As String = Trim(ComboSymbolType.Text)
        Dim strComponentType As String = Trim(ComboCompType.Text)

        ' For a subsystem the folder is <SubSystemDataPath>\Symbols. For a symbol it is
        ' <SymbolLibraryPath>\<library's SymbolLibraryPath column>\Symbols.
        Dim TempDataPath As String
        If SubSystem = True Then
            TempDataPath = oUtility.SubSystemDataPath
        Else
            TempDataPath = oUtility.SymbolLibraryPath
        End If
        Dim genData As New HyDrawGenData()
        ' Only the first row of the library detail for MModifySymbol.mvrLibraryID is read. A
        ' subsystem uses just its DataBaseName, while a symbol also uses LibraryName and the
        ' SymbolLibraryPath column.
        Dim LibraryDetail As DataTable = genData.GetLibraryDetail(MModifySymbol.mvrLibraryID)
        genData.Dispose()
        genData = Nothing
        If SubSystem = True Then
            TempDataPath += "\Symbols"
        Else
            TempDataPath = TempDataPath & "\" & LibraryDetail.Rows(0)("SymbolLibraryPath") & "\Symbols"
        End If
        ' The menu database is <root>\MenuData\<DataBaseName>; for a symbol, the library's
        ' LibraryName folder sits between the root and MenuData.
        Dim MenuDBPath As String
        If SubSystem = True Then
            MenuDBPath = oUtility.SubSystemDataPath + "\MenuData\" & LibraryDetail.Rows(0)("DataBaseName")
        Else
            MenuDBPath = oUtility.SymbolLibraryPath + "\" & LibraryDetail.Rows(0)("LibraryName") & "\MenuData\" & LibraryDetail.Rows(0)("DataBaseName")
        End If
        oUtility = Nothing

        ' Each folder level is created if missing, ending with 001gif and 001dwg under \001.
        ' Example: a Symbols folder S gets S\001\001dwg\<name>.dwg and S\001\001gif\<name>.gif.
        ' 001 is also the folder code stored with a new symbol.
        Dim DWgFileLocation As String = TempDataPath
        If Directory.Exists(DWgFileLocation) = False Then
            Directory.CreateDirectory(DWgFileLocation)
        End If
        DWgFileLocation = DWgFileLocation + "\001"
        If Directory.Exists(DWgFileLocation) = False Then
            Directory.CreateDirectory(DWgFileLocation)
        End If
        Dim GifFilepath As String = DWgFileLocation + "\001gif\"
        Dim DWgFilepath As String = DWgFileLocation + "\001dwg\"
        If Directory.Exists(GifFilepath) = False Then
            Directory.CreateDirectory(GifFilepath)
        End If
        If Directory.Exists(DWgFilepath) = False Then
            Directory.CreateDirectory(DWgFilepath)
        End If


        ' Edit mode reuses the passed drawing name, so the existing DWG is overwritten. A new
        ' symbol is named with an upper-cased GUID, using the culture the resource manager
        ' provides.
        Dim SymbolName As String
        Dim IsEditMode As Boolean = False
        If mvrDrawingName.Trim <> String.Empty Then
            SymbolName = mvrDrawingName
            IsEditMode = True
        Else
            SymbolName = System.Guid.NewGuid.ToString.ToUpper(resManager.GetEnCurrentCulture)
        End If
        GifFilepath += SymbolName + ".gif"
        DWgFilepath += SymbolName + ".dwg"

        Dim setting As Settings
        ' The active document's drawing unit gives the starting scale: metric yields
        ' Math.Round(0.03937007874015748, 6) = 0.03937, anything else 1. A PORT block found later
        ' overrides this value.
        setting = CUtility.ReadData(acDoc)
        Dim ScaleValue As Double
        If setting.DrawingUnit = Settings.EnumUnitType.kMetric Then
            ScaleValue = Math.Round(0.03937007874015748, 6)
        Else
            ScaleValue = 1.0
        End If
        Dim Stackable As Boolean = False
        ' Any state other than Unchecked, Indeterminate included, counts as stackable.
        If chkStackable.CheckState <> 0 Then
            Stackable = True
        End If
        Try
            Dim acTempDoc As Document
            Try

                ' The temporary document comes from the template by name first, then from the same
                ' template under LocalSettingsPath. If neither works, acTempDoc stays Nothing, the
                ' next statement throws, and the outer handler ends the method silently and closes
                ' the form.
                acTempDoc = MModifySymbol.acDocMgr.Add("HyDraw Metric.dwt")
            Catch ex As System.Exception
                Dim oUtil As New CUtility
                Dim TemporarySetupFileName As String = oUtil.LocalSettingsPath + "\HyDraw Metric.dwt"
                oUtil = Nothing
                If System.IO.File.Exists(TemporarySetupFileName) Then
                    acTempDoc = MModifySymbol.acDocMgr.Add(TemporarySetupFileName)
                End If
            End Try

            ' SymbolProperty is rebuilt against the temporary document so that symbol checks look
            ' at the copied objects.
            oSymbolProperty = New SymbolProperty(acTempDoc)
            Dim acDocDB As Database = acTempDoc.Database
            ' The transaction starts before the lock is taken. Transactions that the helpers open
            ' later on the same database are nested inside it, so an abort here also rolls back
            ' what they committed.
            Using oTrans As Transaction = acTempDoc.Database.TransactionManager.StartTransaction()
                Dim DocLock As DocumentLock = acTempDoc.LockDocument()
                Using DocLock

                    Try
                        ' Copies the selection into the temporary database with BasePoint as its
                        ' base point. Replace lets the source's records overwrite same-named table
                        ' records already there.
                        acDoc.Database.Wblock(acDocDB, oComponents, BasePoint, DuplicateRecordCloning.Replace)
                        acTempDoc.Editor.Regen()
                        Dim oBlkTbl As BlockTable = oTrans.GetObject(acDocDB.BlockTableId, OpenMode.ForRead)
                        Dim oBlkTblRcd As BlockTableRecord = oTrans.GetObject(oBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                        Dim oBlockTableEnumerator As BlockTableRecordEnumerator = oBlkTblRcd.GetEnumerator()

                        Dim SolTransform As Matrix3d = Matrix3d.Identity
                        ' With exactly one entity selected, only the first model-space entity is
                        ' inspected, because the loop always exits after one pass. If that entity
                        ' is a valid symbol block, its solenoid labels are read and its attribute
                        ' definitions erased. It is then rescaled to ScaleValue, exploded into
                        ' plain entities and erased.
                        If oComponents.Count = 1 Then
                            While oBlockTableEnumerator.MoveNext()
                                Dim oEntity As Entity = CType(oTrans.GetObject(oBlockTableEnumerator.Current, OpenMode.ForWrite), Entity)
                                If TypeOf oEntity Is BlockReference Then
                                    Dim oComponent As BlockReference = CType(oEntity, BlockReference)
                                    If oSymbolProperty.IsValidSymbol(oComponent) Then
                                        ReadSolenoidIDForComponent(oTrans, oComponent)
                                        ' Erasing the definition's attribute definitions first
                                        ' keeps them out of the exploded entities; the labels
                                        ' survive only in the dictionaries.
                                        DeleteDisplayText(oTrans, oComponent)
                                        ' SolTransform is the new transform times the inverse of
                                        ' the old one, so it maps a point placed by the old block
                                        ' transform to where the rescaled block puts it. Example:
                                        ' a block at 0,0 with scale 1, rescaled to 0.03937, gives
                                        ' a scaling by 0.03937 about 0,0, so a label recorded at
                                        ' 100,0 maps to 3.937,0. The labels were read before the
                                        ' rescale, so this keeps them with the geometry.
                                        Dim OldTransform As Matrix3d = oComponent.BlockTransform
                                        oComponent.ScaleFactors = New Scale3d(ScaleValue)
                                        SolTransform = oComponent.BlockTransform * OldTransform.Inverse()
                                        oComponent.ExplodeToOwnerSpace()
                                        oComponent.Erase()
                                    End If
                                End If
                                oEntity.DowngradeOpen()
                                Exit While
                            End While
                        End If

                        ' A block named PORT, in any case, sets the scale to the absolute value of
                        ' its X scale factor, and the first one found wins. Without one,
                        ' ScaleValue keeps the unit-based value.
                        oBlockTableEnumerator = oBlkTblRcd.GetEnumerator()

                        While oBlockTableEnumerator.MoveNext()
                            Dim oEntity As Entity = CType(oTrans.GetObject(oBlockTableEnumerator.Current, OpenMode.ForRead), Entity)
                            If TypeOf oEntity Is BlockReference Then
                                Dim oBlockRef As BlockReference = CType(oEntity, BlockReference)
                                If oBlockRef.Name.ToUpper = "PORT" Then
                                    ScaleValue = Math.Abs(oBlockRef.ScaleFactors.X)
                                    Exit While
                                End If
                            End If
                        End While

                        ' Everything in model space is scaled about BasePoint by 1 / ScaleValue,
                        ' rounded to one decimal. Example: a PORT X scale of 0.5 gives factor 2,
                        ' and the metric value 0.03937 gives 25.4000508, rounded to 25.4. The same
                        ' scaling is put in front of SolTransform so that solenoid positions
                        ' follow.
                        If ScaleValue.Equals(1.0) = False Then

                            Dim OScale As Autodesk.AutoCAD.Geometry.Matrix3d = Autodesk.AutoCAD.Geometry.Matrix3d.Scaling(Math.Round(1.0 / ScaleValue, 1), BasePoint)
                            SolTransform = OScale * SolTransform
                            oBlockTableEnumerator = oBlkTblRcd.GetEnumerator()
                            While oBlockTableEnumerator.MoveNext()
                                Dim oEntity As Entity = CType(oTrans.GetObject(oBlockTableEnumerator.Current, OpenMode.ForWrite), Entity)
                                oEntity.TransformBy(OScale)
                                oEntity.DowngradeOpen()
                            End While
                        End If
                        ' Stays the null id until an attribute definition tagged ITEM# is found,
                        ' either among the copied entities or in the inserted ItemID drawing. Its
                        ' state decides whether the drawing is saved.
                        Dim ItemIsIdCollection As ObjectId

                        ' Attribute definitions are left out of the bounds. An entity with no
                        ' extents, such as an empty text, is skipped. With no visible entity they
                        ' stay 0.
                        Dim FirstBound As Boolean = True
                        ' Any other exception in this pass is swallowed, leaving the bounds
                        ' gathered so far.
                        Try
                            oBlockTableEnumerator = oBlkTblRcd.GetEnumerator()
                            While oBlockTableEnumerator.MoveNext()
                                Dim oEntity As Entity = CType(oTrans.GetObject(oBlockTableEnumerator.Current, OpenMode.ForRead), Entity)
                                If TypeOf oEntity Is AttributeDefinition Then
                                    Dim ItemAttDef As AttributeDefinition = CType(oEntity, AttributeDefinition)
                                    ' The tag comparison is exact and case-sensitive.
                                    If ItemAttDef.Tag = "ITEM#" Then
                                        ItemIsIdCollection = ItemAttDef.ObjectId
                                    End If
                                Else
                                    Dim obj As Entity = oEntity
                                    If obj.Visible = True Then
                                        Dim pointExt As Extents3d
                                        Try
                                            pointExt = obj.GeometricExtents()
                                        Catch exExt As Autodesk.AutoCAD.Runtime.Exception
                                            Continue While
                                        End Try
                                        If FirstBound Then
                                            minBoundryExt(0) = pointExt.MinPoint.X
                                            minBoundryExt(1) = pointExt.MinPoint.Y
                                            maxBoundryExt(0) = pointExt.MaxPoint.X
                                            maxBoundryExt(1) = pointExt.MaxPoint.Y
                                            FirstBound = False
                                        Else
                                            If pointExt.MinPoint.X <= minBoundryExt(0) Then
                                                minBoundryExt(0) = pointExt.MinPoint.X
                                            End If
                                            If pointExt.MinPoint.Y <= minBoundryExt(1) Then
                                                minBoundryExt(1) = pointExt.MinPoint.Y
                                            End If
                                            If pointExt.MaxPoint.X >= maxBoundryExt(0) Then
                                                maxBoundryExt(0) = pointExt.MaxPoint.X
                                            End If
                                            If pointExt.MaxPoint.Y >= maxBoundryExt(1) Then
                                                maxBoundryExt(1) = pointExt.MaxPoint.Y
                                            End If
                                        End If
                                    End If
                                End If
                            End While

                        Catch ex As System.Exception
                        End Try
                        ' Without an ITEM# definition, the ItemID drawing is inserted at the
                        ' lower-right corner of the bounds. Its ITEM# is then moved so that the
                        ' minimum corner of its extents sits one text height right of and above
                        ' that corner. Example: a max X of 50, a min Y of 10 and a height of 2.5
                        ' put that corner at 52.5, 12.5.
                        If ItemIsIdCollection.IsNull = True Then
                            Dim pt1 As Point3d = New Point3d(maxBoundryExt(0), minBoundryExt(1), 0)
                            ' If the ItemID file is missing or the insertion fails,
                            ' ItemIsIdCollection stays null and nothing is saved below.
                            If InsertItemID(oTrans, acTempDoc, pt1) = True Then
                                oBlockTableEnumerator = oBlkTblRcd.GetEnumerator()
                                While oBlockTableEnumerator.MoveNext()
                                    Dim oEntity As Entity = CType(oTrans.GetObject(oBlockTableEnumerator.Current, OpenMode.ForRead), Entity)
                                    If TypeOf oEntity Is AttributeDefinition Then
                                        Dim ItemAttDef As AttributeDefinition = CType(oEntity, AttributeDefinition)
                                        If ItemAttDef.Tag = "ITEM#" Then
                                            ItemIsIdCollection = ItemAttDef.ObjectId
                                            ItemAttDef.UpgradeOpen()
                                            ItemAttDef.TransformBy(Autodesk.AutoCAD.Geometry.Matrix3d.Displacement(ItemAttDef.GeometricExtents.MinPoint.GetVectorTo(New Point3d(maxBoundryExt(0) + ItemAttDef.Height, minBoundryExt(1) + ItemAttDef.Height, 0))))
                                            ItemAttDef.DowngradeOpen()
                                            Exit While
                                        End If
                                    End If
                                End While
                            End If
                        End If


                        ' Labels are added only when the single-selection path read some.
                        ' GetBoundingBox first refreshes the field bounds over everything now in
                        ' model space, the ITEM# definition included.
                        If SolDictionary.Count > 0 Then
                            GetBoundingBox(acTempDoc)
                            For idx As Integer = 0 To SolDictionary.Count - 1
                                ' Each label uses its key as the XData application name and is
                                ' placed at its recorded position mapped through SolTransform.
                                ' Keys and positions are paired by index, which relies on both
                                ' dictionaries having received the same keys in the same order.
                                AddOrUpdateSolenoidID(acTempDoc, SolDictionary.Keys(idx), SolDictionary.Values(idx), True, SolAlignmentDictionary(SolDictionary.Keys(idx)), SolPositionDictionary.Values(idx).TransformBy(SolTransform))
                            Next
                        End If

                        ' Only a drawing with an ITEM# definition is saved. A new symbol also gets
                        ' a database row under MModifySymbol.mvrFolderID with folder code 001,
                        ' plus a preview; edit mode only overwrites the DWG.
                        If ItemIsIdCollection.IsNull = False Then
                            acTempDoc.Editor.Regen()
                            acTempDoc.Database.SaveAs(DWgFilepath, DwgVersion.Current)
                            If IsEditMode = False Then
                                Dim symbolData As SymbolLibraryData
                                symbolData = New SymbolLibraryData(MenuDBPath)
                                symbolData.AddNewSymbolData(SymbolName, MModifySymbol.mvrFolderID, "001", strComponentType, strApplicationName, Stackable)
                                symbolData.Dispose()
                                symbolData = Nothing
                                ' The preview runs after SaveAs, so the changes it makes for the
                                ' picture (erased definitions and labels, port text height, hidden
                                ' layers) never reach the saved file and are discarded with the
                                ' temporary document.
                                SaveImage(acTempDoc, GifFilepath)
                            End If

                        End If
                        oTrans.Commit()


                    Catch ex As System.Exception
                        ' A failure anywhere above aborts the whole copy, nested helper
                        ' transactions included, and shows the exception message. The temporary
                        ' document is still closed below.
                        oTrans.Abort()
                        LblMessage.Visible = False
                        MsgBox(ex.Message, , Me.Text)
                    End Try
                End Using
            End Using
            ' After the temporary document is closed without saving, whichever document is now
            ' active becomes acDoc again. Its window is minimized and it is made current.
            acTempDoc.CloseAndDiscard()

            acDoc = MModifySymbol.acDocMgr.MdiActiveDocument
            acDoc.Window.WindowState = Autodesk.AutoCAD.Windows.Window.State.Minimized
            MModifySymbol.acDocMgr.CurrentDocument = acDoc

        Catch ex As System.Exception
        End Try

        LblMessage.Visible = False
        Me.Close()
    End Sub
    ''' <summary>
    ''' Prepares the temporary document for the picture and captures it as a GIF. Port name height,
    ''' the label layers and MModifySymbol.ChangeSymbolToNonColor are applied first. Attribute
    ''' definitions and solenoid labels are then erased, and the remaining visible entities are
    ''' bounded. Display settings are switched for the capture and restored after it.
    ''' </summary>
    Private Sub SaveImage(ByVal acTempDoc As Document, ByVal GifFilepath As String)
        ChangePortName(acTempDoc)
        ChangeSolinoidLayer(acTempDoc)

        MModifySymbol.ChangeSymbolToNonColor(acTempDoc)

        Dim ofpt As Double() = New Double(1) {}
        Dim opt As Double() = New Double(1) {}

        Using acTrans As Transaction = acTempDoc.Database.TransactionManager.StartTransaction()
            Dim DocLock As DocumentLock = acTempDoc.LockDocument()
            Dim acBlkTbl As BlockTable = acTrans.GetObject(acTempDoc.Database.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim oBlockTableEnumerator As BlockTableRecordEnumerator = acBlkTblRec.GetEnumerator()
            Dim FirstBound As Boolean = True
            ' Any exception, such as an entity without extents, aborts the transaction: the
            ' erasures are undone, and the bounds keep what was gathered before it.
            Try
                While oBlockTableEnumerator.MoveNext()
                    Dim oEntity As Entity = CType(acTrans.GetObject(oBlockTableEnumerator.Current, OpenMode.ForRead), Entity)

                    If TypeOf oEntity Is AttributeDefinition Then
                        Dim acAttDef2 As AttributeDefinition = oEntity
                        acAttDef2.UpgradeOpen()
                        acAttDef2.Erase()

                    ElseIf TypeOf oEntity Is DBText Then
                        ' Only texts whose XData IsSolenoidTextEntity recognizes, such as the
                        ' labels from AddOrUpdateSolenoidID, are erased; other text is not counted
                        ' in the bounds.
                        If IsSolenoidTextEntity(CType(oEntity, DBText)) Then
                            oEntity.UpgradeOpen()
                            oEntity.Erase()
                        End If

                    Else
                        Dim obj As Entity = oEntity
                        If obj.Visible = True Then
                            Dim pointExt As Extents3d = obj.GeometricExtents()
                            If FirstBound Then
                                ofpt(0) = pointExt.MinPoint.X
                                ofpt(1) = pointExt.MinPoint.Y
                                opt(0) = pointExt.MaxPoint.X
                                opt(1) = pointExt.MaxPoint.Y
                                FirstBound = False
                            Else
                                If pointExt.MinPoint.X <= ofpt(0) Then
                                    ofpt(0) = pointExt.MinPoint.X
                                End If
                                If pointExt.MinPoint.Y <= ofpt(1) Then
                                    ofpt(1) = pointExt.MinPoint.Y
                                End If
                                If pointExt.MaxPoint.X >= opt(0) Then
                                    opt(0) = pointExt.MaxPoint.X
                                End If
                                If pointExt.MaxPoint.Y >= opt(1) Then
                                    opt(1) = pointExt.MaxPoint.Y
                                End If
                            End If
                        End If

                    End If
                End While

                acTrans.Commit()
            Catch ex As System.Exception
                acTrans.Abort()
            Finally
                DocLock.Dispose()
            End Try
        End Using
        acTempDoc.Editor.Regen()

        Dim Width As UInt32
        Dim Height As UInt32
        Dim logoBackgroundColor As UInt32

        ' Image size is the bounds times 3.9 pixels. Width is held between 116 and 256, with
        ' height shrunk in proportion when the width is capped, and height is at least 40.
        ' Example: bounds of 100 by 40 give 390 by 156; width is capped at 256 and height becomes
        ' 156 × 256 / 390 = 102.4, stored as 102.
        Width = CUInt(Math.Abs(opt(0) - ofpt(0)))
        Height = CUInt(Math.Abs(opt(1) - ofpt(1)))

        Width = CUInt(Width * 3.9)
        Height = CUInt(Height * 3.9)
        If Width > 256 Then
            Height = CUInt(Height * 256 / Width)
            Width = 256
        ElseIf Width < 116 Then
            Width = 116
        End If
        ' Example: bounds of 20 by 5 give 78 by 19.5, which CUInt rounds half to even to 20. Width
        ' rises to 116 without changing height, and height then rises to 40.
        If Height < 40 Then
            Height = 40
        End If
        Try
            ' The model background is switched to white for the picture and restored afterwards.
            ' Failures to read or set the preference are ignored.
            logoBackgroundColor = Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor

            Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor = Convert.ToUInt32(ColorTranslator.ToOle(Color.White))
        Catch ex As System.Exception

        End Try
        ' HQGEOM is turned off only when it is 1, while LINESMOOTHING is always turned off during
        ' the capture. Both are set back to their previous values afterwards.
        Dim modelGeoValue = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("HQGEOM")

        If modelGeoValue = 1 Then
            Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("HQGEOM", 0)

        End If

        Dim LineSmoothingValue = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("LINESMOOTHING")
        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("LINESMOOTHING", 0)

        MModifySymbol.CaptureImage(acTempDoc, GifFilepath, CInt(Width), CInt(Height), Me)

        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("LINESMOOTHING", LineSmoothingValue)
        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("HQGEOM", modelGeoValue)
        Try

            Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor = logoBackgroundColor
        Catch ex As System.Exception

        End Try

    End Sub

    ''' <summary>
    ''' Sets the text height of every PORT_NAME attribute on PORT blocks in the form's own drawing,
    ''' acDoc, to 2.0, swallowing any failure. The overload that takes a document does the same for
    ''' that document.
    ''' </summary>
    Private Sub ChangePortName()

        Try
            Dim DocLock As DocumentLock = acDoc.LockDocument()

            Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                Try
                    Dim acBlkTbl As BlockTable = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
                    Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                    Dim oBlockTableEnumerator As BlockTableRecordEnumerator = acBlkTblRec.GetEnumerator()
                    While oBlockTableEnumerator.MoveNext()
                        Dim oEntity As DBObject = acTrans.GetObject(oBlockTableEnumerator.Current, OpenMode.ForRead)

                        If TypeOf oEntity Is BlockReference Then
                            Dim BlkRef As BlockReference = CType(oEntity, BlockReference)
                            If BlkRef.Name.ToUpper = "PORT" Then
                                Dim attCol As AttributeCollection = BlkRef.AttributeCollection
                                For idx As Integer = 0 To attCol.Count - 1
                                    Dim Attref As AttributeReference = acTrans.GetObject(attCol.Item(idx), OpenMode.ForRead)
                                    If Attref.Tag = "PORT_NAME" Then
                                        Attref.UpgradeOpen()
                                        Attref.Height = 2.0
                                    End If
                                Next
                            End If
                        End If
                    End While

                    acTrans.Commit()
                Catch ex As System.Exception
                    acTrans.Abort()
                Finally
                    DocLock.Dispose()
                End Try
            End Using
        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Turns the named layer of acDoc on or off. When the layer is missing, it is created yellow
    ''' with a 0.25 mm lineweight. Only the first layer whose name matches exactly is changed.
    ''' </summary>
    Private Sub ChangeSolinoidLayer(ByVal LayerName As String, ByVal IsVisible As Boolean)
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Dim DocLock As DocumentLock = acDoc.LockDocument()
            Try
                Dim valueStatus As Boolean = False
                Dim acLyrTbl As LayerTable
                acLyrTbl = acTrans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)

                Dim acLyrTblRec As LayerTableRecord
                For Each acObjId As ObjectId In acLyrTbl
                    acLyrTblRec = acTrans.GetObject(acObjId, OpenMode.ForRead)
                    If acLyrTblRec.Name = LayerName Then
                        valueStatus = True
                        acLyrTblRec.UpgradeOpen()
                        acLyrTblRec.IsOff = (Not IsVisible)
                        Exit For
                    End If
                Next
                If valueStatus = False Then
                    acLyrTbl.UpgradeOpen()
                    acLyrTblRec = New LayerTableRecord
                    acLyrTblRec.Name = LayerName
                    acLyrTblRec.Color = Autodesk.AutoCAD.Colors.Color.FromColor(System.Drawing.Color.Yellow)
                    acLyrTblRec.LineWeight = Autodesk.AutoCAD.DatabaseServices.LineWeight.LineWeight025
                    acLyrTblRec.IsOff = (Not IsVisible)
                    acLyrTbl.Add(acLyrTblRec)
                    acTrans.AddNewlyCreatedDBObject(acLyrTblRec, True)
                End If
                acTrans.Commit()
            Catch ex As System.Exception
                acTrans.Abort()
            Finally
                DocLock.Dispose()
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Returns True when the text's XData names an application whose name contains ID or Function
    ''' (case-sensitive) and the entity has data for that application. Labels from
    ''' AddOrUpdateSolenoidID are named like Solenoid1ID or Solenoid0Function, so they match; any
    ''' other application name containing ID matches as well.
    ''' </summary>
    Private Function IsSolenoidTextEntity(ByVal blkEntity As DBText) As Boolean
        If blkEntity.XData Is Nothing = False Then
            Dim rb As ResultBuffer

            rb = blkEntity.XData
            For Each resBuf As TypedValue In rb
                If resBuf.TypeCode = DxfCode.ExtendedDataRegAppName Then
                    If resBuf.Value.ToString.Contains("ID") Then
                        Dim RBIDEndWith As ResultBuffer
                        RBIDEndWith = blkEntity.GetXDataForApplication(resBuf.Value.ToString)
                        If RBIDEndWith Is Nothing = False Then
                            Return True
                        End If
                    End If
                    If resBuf.Value.ToString.Contains("Function") Then
                        Dim RBIDEndWith As ResultBuffer
                        RBIDEndWith = blkEntity.GetXDataForApplication(resBuf.Value.ToString)
                        If RBIDEndWith Is Nothing = False Then
                            Return True
                        End If
                    End If

                End If
            Next

        End If
        Return False
    End Function
    ''' <summary>
    ''' Turns off every layer named ISO_TEX_DES_EU or ISO_TEX_DES_US in the given document; missing
    ''' layers are not created.
    ''' </summary>
    Private Sub ChangeSolinoidLayer(ByVal acTempDoc As Document)
        Using acTrans As Transaction = acTempDoc.Database.TransactionManager.StartTransaction()
            Dim DocLock As DocumentLock = acTempDoc.LockDocument()
            Try
                Dim valueStatus As Boolean = False
                Dim acLyrTbl As LayerTable
                acLyrTbl = acTrans.GetObject(acTempDoc.Database.LayerTableId, OpenMode.ForRead)

                Dim acLyrTblRec As LayerTableRecord
                For Each acObjId As ObjectId In acLyrTbl
                    acLyrTblRec = acTrans.GetObject(acObjId, OpenMode.ForRead)
                    If acLyrTblRec.Name = "ISO_TEX_DES_EU" Or acLyrTblRec.Name = "ISO_TEX_DES_US" Then
                        valueStatus = True
                        acLyrTblRec.UpgradeOpen()
                        acLyrTblRec.IsOff = True
                    End If
                Next

                acTrans.Commit()
            Catch ex As System.Exception
                acTrans.Abort()
            Finally
                DocLock.Dispose()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Turns the same two layers, ISO_TEX_DES_EU and ISO_TEX_DES_US, back on in the given document.
    ''' </summary>
    Private Sub ChangeSolinoidLayerOn(ByVal acTempDoc As Document)
        Using acTrans As Transaction = acTempDoc.Database.TransactionManager.StartTransaction()
            Dim DocLock As DocumentLock = acTempDoc.LockDocument()
            Try
                Dim valueStatus As Boolean = False
                Dim acLyrTbl As LayerTable
                acLyrTbl = acTrans.GetObject(acTempDoc.Database.LayerTableId, OpenMode.ForRead)

                Dim acLyrTblRec As LayerTableRecord
                For Each acObjId As ObjectId In acLyrTbl
                    acLyrTblRec = acTrans.GetObject(acObjId, OpenMode.ForRead)
                    If acLyrTblRec.Name = "ISO_TEX_DES_EU" Or acLyrTblRec.Name = "ISO_TEX_DES_US" Then
                        valueStatus = True
                        acLyrTblRec.UpgradeOpen()
                        acLyrTblRec.IsOff = False
                    End If
                Next

                acTrans.Commit()
            Catch ex As System.Exception
                acTrans.Abort()
            Finally
                DocLock.Dispose()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Gives every PORT_NAME attribute on blocks named PORT (in any case) in acTemp a text height
    ''' of 2.0. The attribute is upgraded only when its tag matches exactly, and the lock is
    ''' released in Finally after commit or abort.
    ''' </summary>
    Private Sub ChangePortName(ByVal acTemp As Document)


        Dim DocLock As DocumentLock = acTemp.LockDocument()

        Using acTrans As Transaction = acTemp.Database.TransactionManager.StartTransaction()
            Try
                Dim acBlkTbl As BlockTable = acTrans.GetObject(acTemp.Database.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                Dim oBlockTableEnumerator As BlockTableRecordEnumerator = acBlkTblRec.GetEnumerator()
                While oBlockTableEnumerator.MoveNext()
                    Dim oEntity As DBObject = acTrans.GetObject(oBlockTableEnumerator.Current, OpenMode.ForRead)

                    If TypeOf oEntity Is BlockReference Then
                        Dim BlkRef As BlockReference = CType(oEntity, BlockReference)
                        If BlkRef.Name.ToUpper = "PORT" Then
                            Dim attCol As AttributeCollection = BlkRef.AttributeCollection
                            For idx As Integer = 0 To attCol.Count - 1
                                Dim Attref As AttributeReference = acTrans.GetObject(attCol.Item(idx), OpenMode.ForRead)
                                If Attref.Tag = "PORT_NAME" Then
                                    Attref.UpgradeOpen()
                                    Attref.Height = 2.0
                                End If
                            Next
                        End If
                    End If
                End While

                acTrans.Commit()
            Catch ex As System.Exception
                acTrans.Abort()
            Finally
                DocLock.Dispose()
            End Try
        End Using


    End Sub

    ''' <summary>
    ''' Erases every attribute definition in the block definition that the reference points to. This
    ''' changes the definition itself, so every reference to it in that database loses them; here it
    ''' runs on the copy in the temporary database.
    ''' </summary>
    Private Sub DeleteDisplayText(ByVal acTrans As Transaction, ByRef BlkRef As BlockReference)
        Dim blockTrRec As BlockTableRecord = CType(acTrans.GetObject(BlkRef.BlockTableRecord, OpenMode.ForWrite), BlockTableRecord)
        Dim oBlockTableEnumerator As BlockTableRecordEnumerator = blockTrRec.GetEnumerator()
        While oBlockTableEnumerator.MoveNext()
            Dim DataObject As DBObject = acTrans.GetObject(oBlockTableEnumerator.Current, OpenMode.ForWrite)
            If TypeOf DataObject Is AttributeDefinition Then
                DataObject.Erase()
            End If
        End While
    End Sub

    ''' <summary>
    ''' Opens the given DWG as a document and closes it again with CloseAndDiscard, so nothing done
    ''' to it in between is saved.
    ''' </summary>
    Private Sub SaveImage(ByVal GifFilepath As String, ByVal DWgFile As String)
        Dim acTempDoc As Document = MModifySymbol.acDocMgr.Open(DWgFile)

        Dim ofpt As Double() = New Double(1) {}
        Dim opt As Double() = New Double(1) {}

        Using acTrans As Transaction = acTempDoc.Database.TransactionManager.StartTransaction()
            Dim DocLock As DocumentLock = acTempDoc.LockDocument()
            Dim acBlkTbl As BlockTable = acTrans.GetObject(acTempDoc.Database.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim oBlockTableEnumerator As BlockTableRecordEnumerator = acBlkTblRec.GetEnumerator()
            Dim FirstBound As Boolean = True
            Try
                While oBlockTableEnumerator.MoveNext()
                    Dim oEntity As Entity = CType(acTrans.GetObject(oBlockTableEnumerator.Current, OpenMode.ForRead), Entity)

                    If TypeOf oEntity Is AttributeDefinition Then
                        Dim acAttDef2 As AttributeDefinition = oEntity
                        acAttDef2.UpgradeOpen()
                        acAttDef2.Erase()

                    Else

                        If oEntity.Visible = True Then
                            Dim pointExt As Extents3d = oEntity.GeometricExtents()
                            If FirstBound Then
                                ofpt(0) = pointExt.MinPoint.X
                                ofpt(1) = pointExt.MinPoint.Y
                                opt(0) = pointExt.MaxPoint.X
                                opt(1) = pointExt.MaxPoint.Y
                                FirstBound = False
                            Else
                                If pointExt.MinPoint.X <= ofpt(0) Then
                                    ofpt(0) = pointExt.MinPoint.X
                                End If
                                If pointExt.MinPoint.Y <= ofpt(1) Then
                                    ofpt(1) = pointExt.MinPoint.Y
                                End If
                                If pointExt.MaxPoint.X >= opt(0) Then
                                    opt(0) = pointExt.MaxPoint.X
                                End If
                                If pointExt.MaxPoint.Y >= opt(1) Then
                                    opt(1) = pointExt.MaxPoint.Y
                                End If
                            End If
                        End If
                    End If
                End While

                acTrans.Commit()
            Catch ex As System.Exception
                acTrans.Abort()
            Finally
                DocLock.Dispose()
            End Try
        End Using
        MModifySymbol.ChangeSymbolToNonColor(acTempDoc)


        Dim Width As UInt32 = CUInt(Math.Abs(opt(0) - ofpt(0)))
        Dim Height As UInt32 = CUInt(Math.Abs(opt(1) - ofpt(1)))

        Width = CUInt(Width * 3.9)
        Height = CUInt(Height * 3.9)
        If Width > 256 Then
            Height = CUInt(Height * Width / 256)
            Width = 256
        ElseIf Width < 116 Then
            Width = 116
        End If
        If Height < 40 Then
            Height = 40
        End If
        Dim logoBackgroundColor As UInt32
        Try
            logoBackgroundColor = Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor

            Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor = Convert.ToUInt32(ColorTranslator.ToOle(Color.White))
        Catch ex As System.Exception

        End Try
        Dim modelGeoValue = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("HQGEOM")

        If modelGeoValue = 1 Then
            Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("HQGEOM", 0)

        End If

        Dim LineSmoothingValue = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("LINESMOOTHING")
        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("LINESMOOTHING", 0)

        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("LINESMOOTHING", LineSmoothingValue)
        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("HQGEOM", modelGeoValue)
        Try
            Autodesk.AutoCAD.ApplicationServices.Application.Preferences.Display.GraphicsWinModelBackgrndColor = logoBackgroundColor
        Catch ex As System.Exception

        End Try

        acTempDoc.CloseAndDiscard()

    End Sub
    ''' <summary>
    ''' Inserts the ItemID drawing from the symbol library's Miscellaneous Symbols folder into
    ''' acDoc's model space at Point and explodes it. This leaves its entities in model space,
    ''' including the ITEM# attribute definition the caller looks for. Returns False when the file
    ''' is missing, with a message, or when any step throws, since a Function that ends without
    ''' Return yields the default False.
    ''' </summary>
    Private Function InsertItemID(ByVal acTrans As Transaction, ByVal acDoc As Document, ByVal Point As Point3d) As Boolean
        Dim utility As CUtility = New CUtility
        Dim FileName As String

        FileName = utility.SymbolLibraryPath + "\Miscellaneous Symbols\dwg\ItemID.dwg"
        If IO.File.Exists(FileName) = False Then

            MsgBox(resManager.GetString("ItemIDNotExistInLibrary"), , Me.Text)
            Return False
        End If
        Dim acBlkTblRec As BlockTableRecord
        Dim oBlkRef As BlockReference
        Try
            Dim acBlkTbl As BlockTable = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)

            ' BlockTableRecord represents a block definition in a drawing
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim blkId As ObjectId = New ObjectId
            ' The drawing is read into a side database and inserted as a new block definition,
            ' which is then renamed ItemID. The side database is disposed when the Using block
            ' ends.
            Using newDB As New Database(False, True)

                newDB.ReadDwgFile(FileName, System.IO.FileShare.Read, True, "")

                blkId = acDoc.Database.Insert(String.Empty, newDB, True)

                Dim btrTemp As BlockTableRecord = acTrans.GetObject(blkId, OpenMode.ForWrite)
                btrTemp.Name = "ItemID"
                btrTemp.Dispose()
            End Using
            ' The reference exists only to be exploded: its entities are copied into model space
            ' and the reference itself is erased.
            oBlkRef = New BlockReference(Point, blkId)

            acBlkTblRec.AppendEntity(oBlkRef)
            acTrans.AddNewlyCreatedDBObject(oBlkRef, True)
            oBlkRef.ExplodeToOwnerSpace()
            oBlkRef.Erase()
            acBlkTblRec.DowngradeOpen()
            Return True
        Catch ex As System.Exception
        End Try
    End Function
    Private Function InsertSolenoid(ByVal acTrans As Transaction, ByVal acDoc As Document, ByVal Propvalue As String, ByVal oTag As String) As Boolean

        Dim acBlkTblRec As BlockTableRecord
        Try
            Dim acBlkTbl As BlockTable = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim blkId As ObjectId = New ObjectId
            Dim acAttDef As AttributeDefinition
            acAttDef = New AttributeDefinition
            acAttDef.Tag = oTag
            acAttDef.Visible = True
            acAttDef.TextString = Propvalue
            acAttDef.Position = New Point3d()
            acAttDef.Height = 5
            acAttDef.Preset = False
            Dim oBlkRef As BlockReference = New BlockReference(New Point3d(0, 0, 0), blkId)
            acBlkTblRec.AppendEntity(oBlkRef)
            acTrans.AddNewlyCreatedDBObject(oBlkRef, True)

            oBlkRef.ExplodeToOwnerSpace()
            oBlkRef.Erase()
            acBlkTblRec.DowngradeOpen()
            Return True
        Catch ex As System.Exception
        End Try
    End Function


    ''' <summary>
    ''' Refreshes the minBoundryExt and maxBoundryExt fields from every visible model-space entity
    ''' of acDoc, attribute definitions and text included. An entity whose extents cannot be
    ''' computed throws, aborting the read-only transaction and leaving the bounds taken from the
    ''' entities before it.
    ''' </summary>
    Private Sub GetBoundingBox(ByVal acDoc As Document)
        Dim FirstBound As Boolean = True
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Dim DocLock As DocumentLock = acDoc.LockDocument()

            Try
                ' Get the block table from the drawing
                Dim acBlkTbl As BlockTable = acTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim oBlockTableEnumerator As BlockTableRecordEnumerator = acBlkTblRec.GetEnumerator()
                FirstBound = True
                While oBlockTableEnumerator.MoveNext()
                    Dim oEntity As Entity = CType(acTrans.GetObject(oBlockTableEnumerator.Current, OpenMode.ForRead), Entity)

                    If oEntity.Visible = True Then
                        Dim pointExt As Extents3d = oEntity.GeometricExtents()
                        If FirstBound Then
                            minBoundryExt(0) = pointExt.MinPoint.X
                            minBoundryExt(1) = pointExt.MinPoint.Y
                            maxBoundryExt(0) = pointExt.MaxPoint.X
                            maxBoundryExt(1) = pointExt.MaxPoint.Y
                            FirstBound = False
                        Else
                            If pointExt.MinPoint.X <= minBoundryExt(0) Then
                                minBoundryExt(0) = pointExt.MinPoint.X
                            End If
                            If pointExt.MinPoint.Y <= minBoundryExt(1) Then
                                minBoundryExt(1) = pointExt.MinPoint.Y
                            End If
                            If pointExt.MaxPoint.X >= maxBoundryExt(0) Then
                                maxBoundryExt(0) = pointExt.MaxPoint.X
                            End If
                            If pointExt.MaxPoint.Y >= maxBoundryExt(1) Then
                                maxBoundryExt(1) = pointExt.MaxPoint.Y
                            End If

                        End If
                    End If
                End While
                acTrans.Commit()
            Catch ex As System.Exception
                acTrans.Abort()
            Finally
                DocLock.Dispose()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Adds a new DBText of height 2.5 with colour index 2, holding Propvalue at oExistingPosition.
    ''' The text is tagged with XData under the application name oTag: two fixed strings, then 1 or
    ''' 0 for show. oTag is registered first if missing. It always adds and never updates, runs
    ''' inside any transaction the caller has open, and swallows failures.
    ''' </summary>
    Private Function AddOrUpdateSolenoidID(ByVal acTempDoc As Document, ByVal oTag As String, ByVal Propvalue As String, ByVal show As Boolean, ByVal alignment As String, ByVal oExistingPosition As Point3d) As Object
        Dim sd As Entity = Nothing
        Try
            Dim HeightValue As Double = 2.5

            Dim ValueStatus As Boolean = False
            Dim DocLock As DocumentLock = acTempDoc.LockDocument()

            Using DocLock
                Using oTrans As Transaction = acTempDoc.Database.TransactionManager.StartTransaction()
                    Try
                        Dim ItemIsIdCollection As New Boolean
                        Dim oDbtext As DBText = Nothing
                        Dim acBlkTbl As BlockTable = oTrans.GetObject(acTempDoc.Database.BlockTableId, OpenMode.ForRead)
                        Dim oBlkTblRcd As BlockTableRecord = oTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                        Dim oBlockTableEnumerator As BlockTableRecordEnumerator = oBlkTblRcd.GetEnumerator()

                        oDbtext = New DBText
                        oDbtext.SetDatabaseDefaults()
                        oDbtext.Height = HeightValue
                        oDbtext.Rotation = 0.0
                        oDbtext.TextString = Propvalue
                        oDbtext.ColorIndex = 2

                        ' The position was recorded by ReadSolenoidIDForComponent and mapped by
                        ' the caller through the same scaling as the component.
                        oDbtext.Position = oExistingPosition

                        Dim XDataBuffer As New ResultBuffer
                        XDataBuffer.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, oTag))
                        XDataBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "a"))
                        XDataBuffer.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, "b"))
                        ' Convert.ToInt32 turns True into 1 and False into 0.
                        XDataBuffer.Add(New TypedValue(DxfCode.ExtendedDataInteger32, Convert.ToInt32(show)))
                        Dim acRegAppTbl As RegAppTable = acTempDoc.Database.RegAppTableId.GetObject(OpenMode.ForWrite)


                        If Not acRegAppTbl.Has(oTag) Then
                            Dim acRegAppTblRec As New RegAppTableRecord
                            acRegAppTblRec.Name = oTag
                            acRegAppTbl.Add(acRegAppTblRec)
                            oTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                        End If
                        oDbtext.XData = XDataBuffer
                        oBlkTblRcd.AppendEntity(oDbtext)
                        oTrans.AddNewlyCreatedDBObject(oDbtext, True)
                        oTrans.Commit()
                    Catch ex As System.Exception
                        oTrans.Abort()
                    Finally
                        ' The screen is refreshed whether the addition committed or aborted.
                        acTempDoc.Editor.UpdateScreen()
                    End Try
                End Using
            End Using
        Catch ex As System.Exception
        End Try
        Return sd
    End Function

    ''' <summary>
    ''' Turns an alignment string such as RIGHT|TOP into a corner of the field bounds: LEFT or RIGHT
    ''' picks the min or max X, TOP or BOTTOM the max or min Y. Nothing or blank counts as
    ''' LEFT|BOTTOM, and a part naming neither side leaves that coordinate unchanged. Example:
    ''' RIGHT|TOP with bounds of 0 to 50 by 10 to 30 gives 50, 30.
    ''' </summary>
    Private Sub GetTextLocationForSol(ByVal TextAlignmentPosition As String, ByRef xpt As Double, ByRef ypt As Double)
        If IsNothing(TextAlignmentPosition) = True Then
            TextAlignmentPosition = "LEFT|BOTTOM"
        ElseIf TextAlignmentPosition.Trim = String.Empty Then
            TextAlignmentPosition = "LEFT|BOTTOM"
        End If

        If TextAlignmentPosition.Contains("LEFT") = True Then
            xpt = minBoundryExt(0)
        ElseIf TextAlignmentPosition.Contains("RIGHT") = True Then
            xpt = maxBoundryExt(0)
        End If

        If TextAlignmentPosition.Contains("TOP") = True Then
            ypt = maxBoundryExt(1)
        ElseIf TextAlignmentPosition.Contains("BOTTOM") = True Then
            ypt = minBoundryExt(1)
        End If
    End Sub

    ''' <summary>
    ''' Repositions the form with CUtility.GetFormLocationAsPerScreen when it is first displayed.
    ''' </summary>
    Private Sub FAddSymbol_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        CUtility.GetFormLocationAsPerScreen(Me)
    End Sub
End Class
