' Inserts a symbol drawing file into the active drawing as a new block reference, then decorates
' it with attributes, display properties, item IDs and layer settings. A caller fills the public
' properties (library, drawing folder and name, component and symbol type, insertion point or
' AskInsertionPoint) and calls one of the InsertSymbol overloads, which forward to the private
' insert routines. InsertSymbolIntoDrawing reads the symbol file into a side database, copies it
' in as a block definition under a fresh GUID name, and picks a scale factor from the drawing's
' unit and the symbol's own unit. ReadSymbolDrawingUnit and ReadDocumentXData supply that symbol
' unit. ScaleSubSystemEntites scales subsystem geometry inside the definition rather than on the
' reference.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawSystem
Imports HyDrawCAD_CommonFunction
Imports HyDrawCAD_DataInterface
Imports HyDrawCAD_ObjectsManager
Imports System.IO
Imports HyDrawConnectionLib
Imports System.Drawing
Imports HyDrawCAD2021_Utility
Imports System.Runtime.InteropServices
Imports System.Windows
Imports HyDrawUnitConverter
Imports HyDrawCAD_Settings
Imports ValnoNex
Imports RenneRo

<ProgId("CInsertSymbol_NET.CInsertSymbol")>
Partial Public Class CInsertSymbol

#Region "Event"
    Public Event PromptedForEntity As PromptEntityResultEventHandler

#End Region

#Region "Variables"
    Private oHyDrawData As HyDrawGenData
    Private oCompData As ComponentData
    Private oPortData As ExternalPortData

    Private oTransactionManager As Autodesk.AutoCAD.DatabaseServices.TransactionManager

    'chg in running number
    Private mvarDrawingName As String
    Private mvarDrawingFolderPath As String
    Private mvarComponentType As String
    Private mvarDataLibrary As String
    Private mvarInsertedBlockName As String
    Private mvarAccessCode As String
    Private mvarShowComponentDataDialog As Boolean

    Private mvarSymbolType As String
    Private mvarModelCode As String
    'chg in running number
    Private mvarPartNumber As String
    Private mvarDescription As String
    Private mvarMaufacturer As String
    Private mvarCavityName As String

    Private mvarScaleX As Double
    Private mvarScaleY As Double
    Private mvarScaleZ As Double
    Private mvarSymbolWidth As Double
    Private mvarSymbolHeight As Double
    Private mvarInsertPointX As Double
    Private mvarInsertPointY As Double
    Private mvarInsertPointZ As Double
    ''' <summary>
    ''' Scale chosen for the current insertion: 1 by default, 0.03937 (1/25.4 rounded to six
    ''' decimals) for metric content going into an imperial drawing, or 25.4 for an imperial
    ''' subsystem going into a metric drawing.
    ''' </summary>
    Private ScaleFactor As Double

    Private mvarCalculateBoundingBox As Boolean
    Private mvarIsInsertCancelled As Boolean

    Private oResManager As ResManager
    Private StrMsgInsert As String
    Private FlagInsert As Boolean

    Private Caption As String

    Private displayPropCol As DisplayProperties
    ''' <summary>
    ''' Attribute tag to the position the attribute first received from its definition; only the
    ''' first occurrence of a tag is kept.
    ''' </summary>
    Private AttribOldLocation As Dictionary(Of String, Point3d)

    ''' <summary>
    ''' Attribute tag to whether AttrefPosIn reported that tag's initial position as inside the
    ''' block reference; the first result per tag wins.
    ''' </summary>
    Private IsInsideDict As Dictionary(Of String, Boolean)
    ''' <summary>
    ''' InsertSymbolIntoDrawing declares a local of the same name, so that routine does not set this
    ''' field.
    ''' </summary>
    Private oSymbolProperty As SymbolProperty
#End Region

#Region "PostCommandPrompt"
    ''' <summary>
    ''' External declaration with no body, bound to the host executable's acedPostCommandPrompt
    ''' entry point; calling it asks the host to show its command prompt again.
    ''' </summary>
    <DllImport("hydraw.exe", EntryPoint:="acedPostCommandPrompt")>
    Public Shared Sub acedPostCommandPrompt()

    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Set at the end of each InsertSymbolIntoDrawing call: True when the user cancelled the point
    ''' pick, False when the symbol was placed.
    ''' </summary>
    Public Property IsInsertCancelled() As Boolean
        Get
            IsInsertCancelled = mvarIsInsertCancelled
        End Get
        Set(ByVal Value As Boolean)
            mvarIsInsertCancelled = Value
        End Set
    End Property

    ''' <summary>
    ''' The shown insertion builds its point from InsertPointX and InsertPointY with Z fixed at 0,
    ''' so this value does not move the symbol.
    ''' </summary>
    Public Property InsertPointZ() As Double
        Get
            InsertPointZ = mvarInsertPointZ
        End Get
        Set(ByVal Value As Double)
            mvarInsertPointZ = Value
        End Set
    End Property

    Public Property InsertPointY() As Double
        Get
            InsertPointY = mvarInsertPointY
        End Get
        Set(ByVal Value As Double)
            mvarInsertPointY = Value
        End Set
    End Property

    ''' <summary>
    ''' Used as the insertion X only when AskInsertionPoint is False; otherwise the point picked in
    ''' the preview replaces it.
    ''' </summary>
    Public Property InsertPointX() As Double
        Get
            InsertPointX = mvarInsertPointX
        End Get
        Set(ByVal Value As Double)
            mvarInsertPointX = Value
        End Set
    End Property

    Public Property CalculateBoundingBox() As Boolean
        Get
            CalculateBoundingBox = mvarCalculateBoundingBox
        End Get
        Set(ByVal Value As Boolean)
            mvarCalculateBoundingBox = Value
        End Set
    End Property

    Public Property ScaleZ() As Double
        Get
            ScaleZ = mvarScaleZ
        End Get
        Set(ByVal Value As Double)
            mvarScaleZ = Value
        End Set
    End Property

    Public Property ScaleY() As Double
        Get
            ScaleY = mvarScaleY
        End Get
        Set(ByVal Value As Double)
            mvarScaleY = Value
        End Set
    End Property

    Public Property ScaleX() As Double
        Get
            ScaleX = mvarScaleX
        End Get
        Set(ByVal Value As Double)
            mvarScaleX = Value
        End Set
    End Property

    Public Property CavityName() As String
        Get
            CavityName = mvarCavityName
        End Get
        Set(ByVal Value As String)
            mvarCavityName = Value
        End Set
    End Property

    Public Property Maufacturer() As String
        Get
            Maufacturer = mvarMaufacturer
        End Get
        Set(ByVal Value As String)
            mvarMaufacturer = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Description = mvarDescription
        End Get
        Set(ByVal Value As String)
            mvarDescription = Value
        End Set
    End Property

    Public Property PartNumber() As String
        Get
            PartNumber = mvarPartNumber
        End Get
        Set(ByVal Value As String)
            mvarPartNumber = Value
        End Set
    End Property

    Public Property ModelCode() As String
        Get
            ModelCode = mvarModelCode
        End Get
        Set(ByVal Value As String)
            mvarModelCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Backed by mvrItemID; for port symbols a non-empty value is written into the inserted block's
    ''' item ID.
    ''' </summary>
    Public Property ItemID() As String
        Get
            ItemID = mvrItemID
        End Get
        Set(ByVal Value As String)
            mvrItemID = Value
        End Set
    End Property

    'chg in running number
    Public Property AssemblyID() As String
        Get
            AssemblyID = mvrAssemblyID
        End Get
        Set(ByVal Value As String)
            mvrAssemblyID = Value
        End Set
    End Property

    Public Property SymbolType() As String
        Get
            SymbolType = mvarSymbolType
        End Get
        Set(ByVal Value As String)
            mvarSymbolType = Value
        End Set
    End Property

    ''' <summary>
    ''' Selects the subsystem path: the scale depends on the symbol file's own unit, and scaling is
    ''' applied to the definition's entities instead of the reference.
    ''' </summary>
    Public Property IsSubSystem() As Boolean
        Get
            IsSubSystem = mvarIsSubSystem
        End Get
        Set(ByVal Value As Boolean)
            mvarIsSubSystem = Value
        End Set
    End Property


    Public Property ShowComponentDataDialog() As Boolean
        Get
            ShowComponentDataDialog = mvarShowComponentDataDialog
        End Get
        Set(ByVal Value As Boolean)
            mvarShowComponentDataDialog = Value
        End Set
    End Property


    ''' <summary>
    ''' Write-only; the value is stored and cannot be read back through this class's interface.
    ''' </summary>
    Public WriteOnly Property AccessCode() As String
        Set(ByVal Value As String)
            mvarAccessCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Replaced by a new GUID string on every insert, so after a call it holds the name given to
    ''' that insertion's block definition.
    ''' </summary>
    Public Property InsertedBlockName() As String
        Get
            InsertedBlockName = mvarInsertedBlockName
        End Get
        Set(ByVal Value As String)
            mvarInsertedBlockName = Value
        End Set
    End Property

    Public Property DataLibrary() As String
        Get
            DataLibrary = mvarDataLibrary
        End Get
        Set(ByVal Value As String)
            mvarDataLibrary = Value
        End Set
    End Property

    Public Property ComponentType() As String
        Get
            ComponentType = mvarComponentType
        End Get
        Set(ByVal Value As String)
            mvarComponentType = Value
        End Set
    End Property

    ''' <summary>
    ''' InsertSymbolIntoDrawing passes this value through oUtility.UnqualifyPath and writes the
    ''' result back, so it can change after an insert.
    ''' </summary>
    Public Property DrawingFolderPath() As String
        Get
            DrawingFolderPath = mvarDrawingFolderPath
        End Get
        Set(ByVal Value As String)
            mvarDrawingFolderPath = Value
        End Set
    End Property

    ''' <summary>
    ''' True shows a preview for the user to place, rotate and flip the symbol; False inserts at
    ''' InsertPointX/InsertPointY without prompting.
    ''' </summary>
    Public Property AskInsertionPoint() As Boolean
        Get
            AskInsertionPoint = mvarAskInsertionPoint
        End Get
        Set(ByVal Value As Boolean)
            mvarAskInsertionPoint = Value
        End Set
    End Property

    Public Property DrawingName() As String
        Get
            DrawingName = mvarDrawingName
        End Get
        Set(ByVal Value As String)
            mvarDrawingName = Value
        End Set
    End Property

    Public Property IsInsertAfterBuildSymbol() As Boolean
        Get
            IsInsertAfterBuildSymbol = mvarInsertAfterBuildSymbol
        End Get
        Set(ByVal Value As Boolean)
            mvarInsertAfterBuildSymbol = Value
        End Set
    End Property

#End Region

#Region "Function"

    ''' <summary>
    ''' Convenience overload for callers that do not need the new block's ObjectId; the id is filled
    ''' into a local and discarded.
    ''' </summary>
    Public Function InsertSymbol(ByRef strMsg As String, Optional ByVal isFPT As Boolean = False) As Boolean
        Dim SymbolID As ObjectId

        Return InsertSymbolIntoDrawing(SymbolID, strMsg, isFPT)
    End Function

    Public Function InsertSymbol(ByRef SymbolID As ObjectId, ByRef strMsg As String, Optional ByVal isFPT As Boolean = False) As Boolean

        Return InsertSymbolIntoDrawing(SymbolID, strMsg, isFPT)

    End Function

    ''' <summary>
    ''' Forwards to the exploded-insert routine, passing IsSymbol through unchanged.
    ''' </summary>
    Public Function InsertExplodedSymbol(ByRef SymbolID As ObjectId, ByRef strMsg As String, Optional ByVal IsSymbol As Boolean = False) As Boolean

        Return InsertExplodedSymbolIntoDrawing(SymbolID, strMsg, IsSymbol)

    End Function


    ''' <summary>
    ''' Forwards the replace check and the block to replace; the replace target defaults to a null
    ''' ObjectId.
    ''' </summary>
    Public Function InsertSymbol(ByRef SymbolID As ObjectId, ByRef strMsg As String, ByVal isCheckReplace As Boolean, Optional ByVal ReplaceSymbolObjId As ObjectId = Nothing) As Boolean
        Return InsertSymbolIntoDrawing(SymbolID, strMsg, isCheckReplace, ReplaceSymbolObjId)
    End Function

    'for convert symbol using
    Public Function InsertSymbol(ByRef SymbolID As ObjectId, ByRef strMsg As String, id As ObjectId) As Boolean
        ' Forwards to the convert routine with the id of the existing object being converted.
        Return InsertSymbolIntoDrawingforConvert(SymbolID, strMsg, id)
    End Function

    ''' <summary>
    ''' Returns True and sets SymbolID only when a block reference was created and committed.
    ''' Validation failures return False with a localized message in strMsg. A cancelled pick
    ''' returns False with IsInsertCancelled set. isFPT skips flip/rotate and automatic item ID
    ''' assignment.
    ''' </summary>
    Private Function InsertSymbolIntoDrawing(ByRef SymbolID As ObjectId, ByRef strMsg As String, ByVal isFPT As Boolean) As Boolean
        Dim oEditor As Editor = oDocument.Editor
        Dim NewSymbolID As ObjectId
        Dim strSymbolPath As String
        Dim oSettings As Settings
        Dim IsTDPCS As Boolean = False
        Dim Bltr As BlockTableRecord
        Dim IDs As ObjectIdCollection

        ' VB Trim treats Nothing as an empty string, so null, empty and whitespace-only values all
        ' fail here; the first failing check sets strMsg and stops.
        If Trim(mvarDataLibrary) = "" Then
            strMsg = oResManager.GetString("DataLibraryNameNotBeEmpty")
            Return False
        End If

        If Trim(mvarDrawingName) = "" Then
            strMsg = oResManager.GetString("DrawingNameNotBeEmpty")
            Return False
        End If

        If Trim(mvarDrawingFolderPath) = "" Then
            strMsg = oResManager.GetString("DrawingFolderNotExist")
            Return False
        End If

        mvarDrawingFolderPath = oUtility.UnqualifyPath(mvarDrawingFolderPath)

        ' The symbol file path is the normalized folder plus a backslash plus the drawing name,
        ' e.g. folder "C:\Lib" and name "Valve.dwg" give "C:\Lib\Valve.dwg".
        strSymbolPath = mvarDrawingFolderPath & "\" & mvarDrawingName

        If Not oUtility.IsFileExist(strSymbolPath) Then
            strMsg = oResManager.GetString("DrawingFileNotExistOrUsingDemoVersion")
            Return False
        End If

        ' Drawing settings supply the unit, text sizes, numbering mode and solenoid naming style
        ' used throughout the insert.
        oSettings = HyDrawCAD2021_Utility.CUtility.ReadData(oDocument)

        ' Passed to AddItemIDTextForExistingSubSystem so the fallback item ID text is sized for
        ' imperial drawings.
        IsTDPCS = False
        If oSettings.DrawingUnit = Settings.EnumUnitType.kImperial Then
            IsTDPCS = True
        End If

        'chg default to 1
        ScaleFactor = 1
        ' Non-subsystem symbols are assumed to be metric, so only an imperial drawing changes
        ' their scale. Subsystems are decided further down, once the symbol's own unit is known.
        If Not IsSubSystem Then
            If oSettings.DrawingUnit = Settings.EnumUnitType.kImperial Then
                ' Example: a metric symbol 100 units wide inserted into an imperial drawing
                ' becomes 100 × 0.03937 = 3.937 units wide.
                ScaleFactor = Math.Round(0.03937007874015748, 6)
            End If
        End If

        Dim oDatabase As Database = oDocument.Database

        ' Stays metric when the symbol file carries no readable unit record.
        Dim SymbolDrawingUnits As Settings.EnumUnitType = Settings.EnumUnitType.kMetric

        ' The lock lets this routine write to the document even when called from outside a command
        ' context, such as a dialog.
        Using acLckDoc As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Using acTrans As Transaction = oDatabase.TransactionManager.StartTransaction()

                'chg in running number
                mvarInsertedBlockName = Guid.NewGuid().ToString()

                ' Open the Block table for read
                Dim acBlkTbl As BlockTable
                ' Read access is enough here; only the model space record is opened for write
                ' below.
                acBlkTbl = acTrans.GetObject(oDatabase.BlockTableId, OpenMode.ForRead)

                IDs = New ObjectIdCollection()
                'This part will add the symbol if it was not insert to the drawing (as new block define)
                Using oSymbolDB As New Database(False, True)
                    ' The symbol file is opened read-only into a separate database that is
                    ' disposed right after its contents are copied in.
                    oSymbolDB.ReadDwgFile(strSymbolPath, FileShare.Read, True, Nothing)

                    ' Copies the entire symbol database into the active drawing as a new block
                    ' definition and returns that definition's id, which the preview and the block
                    ' reference use.
                    NewSymbolID = oDatabase.Insert(String.Empty, oSymbolDB, True)
                    ' The unit has to be read before the Using block disposes the symbol database.
                    SymbolDrawingUnits = ReadSymbolDrawingUnit(oSymbolDB)
                End Using

                ' Subsystem scale by case: imperial drawing with metric symbol gives 0.03937,
                ' metric drawing with imperial symbol gives 25.4, matching units keep 1.
                If IsSubSystem Then
                    If oSettings.DrawingUnit = Settings.EnumUnitType.kImperial Then
                        If SymbolDrawingUnits = Settings.EnumUnitType.kMetric Then
                            ScaleFactor = Math.Round(0.03937007874015748, 6)
                        End If
                    Else
                        If SymbolDrawingUnits = Settings.EnumUnitType.kImperial Then
                            ScaleFactor = 25.4
                        End If
                    End If
                End If

                ' Open the Block table record Model space for write
                Bltr = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                         OpenMode.ForWrite, True, True)

                Dim oBlockRef As BlockReference
                Dim oBlockId As ObjectId

                Dim IsCancelled As Boolean = False
                'chg : IF ASK FOR INSERTION POINT PLEASE TURN ON THIS....
                Dim oInsertPoint As New Point3d
                Dim IsFilpHorizontalSymbol As Boolean = False

                'Add for run number
                Dim IsSelectEntity As Boolean = False
                ' The preview receives the definition's id, the scale and the subsystem flag so it
                ' can draw the symbol while the user positions it.
                If AskInsertionPoint Then
                    Dim sp As SymbolPreview
                    sp = New SymbolPreview(mvarInsertedBlockName, ScaleFactor, False, False, IsSubSystem, False)
                    ' Port symbols are flagged so the preview treats them as ports.
                    If ComponentType.ToUpperInvariant = "PORT" Then
                        sp.IsPortSymnol = True
                    End If
                    ' DoGetPoint returns False when the user cancels. Everything up to the commit
                    ' is then skipped, the block definition added at 440 is dropped with the
                    ' aborted transaction, False is returned with IsInsertCancelled set and
                    ' SymbolID is left unchanged.
                    IsCancelled = Not sp.DoGetPoint(NewSymbolID)
                    ' IsSelectEntity carries the cancel forward; it gates creating the reference
                    ' and chooses abort over commit.
                    If IsCancelled = True Then
                        IsSelectEntity = True
                    End If

                    'Add insert point (of com) to item id text insert point.
                    oInsertPoint = sp.InSertionPoint
                    angleR = sp.GetAngle
                    flipVert = sp.GetFlipVertical
                    flipHorz = sp.GetFlipHorrizontal
                    sp = Nothing


                Else
                    ' Without a prompt the point comes from the properties, with Z forced to 0.
                    oInsertPoint = New Point3d(InsertPointX, InsertPointY, 0)
                End If

                If Not IsSelectEntity Then
                    ' The reference is appended to model space and registered with the transaction
                    ' before any attributes are added to it.
                    oBlockRef = New BlockReference(oInsertPoint, NewSymbolID)

                    oBlockId = Bltr.AppendEntity(oBlockRef)
                    acTrans.AddNewlyCreatedDBObject(oBlockRef, True)

                    ' Subsystems scale the definition's geometry about the origin and keep the
                    ' reference at scale 1; other symbols scale the reference uniformly.
                    If Me.IsSubSystem Then
                        ScaleSubSystemEntites(oBlockRef, acTrans, ScaleFactor)
                    Else

                        oBlockRef.ScaleFactors = New Scale3d(ScaleFactor)
                    End If
                    Dim oBlockTableRecord As BlockTableRecord
                    oBlockTableRecord = acTrans.GetObject(oBlockRef.BlockTableRecord,
                                     OpenMode.ForWrite)
                    ' Renaming to the GUID gives each insertion its own definition, so scaling a
                    ' subsystem's definition touches only this reference.
                    oBlockTableRecord.Name = mvarInsertedBlockName

                    AttribOldLocation = New Dictionary(Of String, Point3d)
                    IsInsideDict = New Dictionary(Of String, Boolean)
                    ' Records whether the definition held any attribute definitions; this decides
                    ' whether a fallback item ID text is added.
                    AttDefAdded = False

                    ' Every attribute definition in the block gets a matching attribute reference
                    ' on the new block reference.
                    Using arecs As BlockTableRecordEnumerator = oBlockTableRecord.GetEnumerator()
                        While arecs.MoveNext()

                            Dim idd As ObjectId = arecs.Current

                            Dim ent As Entity = acTrans.GetObject(idd, OpenMode.ForRead)

                            ' Check to see if the retrieved object is an attribute   
                            ' definition and, if so, set its properties on the attribute   
                            Dim attDef As AttributeDefinition = TryCast(ent, AttributeDefinition)
                            If attDef IsNot Nothing Then

                                AttDefAdded = True
                                ' Create a new attribute based on the 
                                ' attribute definition   
                                Dim attRef = New AttributeReference()
                                ' The block transform places each attribute relative to the
                                ' reference's insertion point and scale; rotation and flips are
                                ' applied later.
                                attRef.SetAttributeFromBlock(attDef, oBlockRef.BlockTransform)
                                If AttrefPosIn(oBlockRef, attRef.Position) Then
                                    If Not IsInsideDict.ContainsKey(attRef.Tag) Then
                                        IsInsideDict.Add(attRef.Tag, True)
                                    End If
                                Else
                                    If Not IsInsideDict.ContainsKey(attRef.Tag) Then
                                        IsInsideDict.Add(attRef.Tag, False)
                                    End If
                                End If

                                ' The initial positions are kept per tag so later steps can
                                ' compare where attributes started.
                                If Not AttribOldLocation.ContainsKey(attRef.Tag) Then
                                    AttribOldLocation.Add(attRef.Tag, attRef.Position)
                                End If

                                ' Add the attribute to the symbol  
                                Dim attId = oBlockRef.AttributeCollection.AppendAttribute(attRef)
                                acTrans.AddNewlyCreatedDBObject(attRef, True)
                            End If
                        End While
                    End Using


                    ' With no attribute definitions in the symbol, and none reported by model
                    ' space, an item ID text of "?" is added at the configured item ID size.
                    If Not AttDefAdded Then
                        If Not Bltr.HasAttributeDefinitions Then
                            Dim itemidtextsize As Double = oSettings.ItemIDTextSize
                            AddItemIDTextForExistingSubSystem(oBlockRef, "?", itemidtextsize, IsTDPCS)
                        End If
                    End If

                    ' These data objects are created fresh for each insertion and disposed at the
                    ' end of the successful path.
                    oHyDrawData = New HyDrawGenData

                    oCompData = New ComponentData
                    If ComponentType.ToUpperInvariant = "PORT" Then
                        oPortData = New ExternalPortData
                    End If

                    Dim atributesDefaultProperties As HyDrawSystem.Properties = Nothing
                    Dim displayDefaultProperties As HyDrawSystem.Properties = Nothing
                    Dim oSymbolProperty As SymbolProperty = New SymbolProperty(oDocument)

                    ' The application ID derived from SymbolType selects which property sets apply
                    ' to this component.
                    Dim appID As Integer = oHyDrawData.GetApplicationID(SymbolType)

                    AddProperties(strMsg, oBlockRef, displayDefaultProperties, atributesDefaultProperties, oSymbolProperty, appID)

                    Dim IsArchiEng As Boolean = False
                    If ComponentType.ToUpperInvariant <> "PORT" Then

                        ' Solenoid information is added only for non-port components and uses the
                        ' horizontal flip and angle from the preview.
                        AddSolenoidInformation(oBlockRef, IsArchiEng, flipHorz, IsFilpHorizontalSymbol, angleR)


                    End If

                    Dim IsPort As Boolean = False
                    Dim symbolTextHeight As Double = oSettings.DisplayTextSize
                    Dim ItemIDTextHeight As Double = (symbolTextHeight * 1.5) + symbolTextHeight

                    Dim oPropertyDataTable As DataTable = Nothing
                    ' yscl is the vertical spacing handed to AddDisplayProperties for each display
                    ' property row.
                    Dim yscl = 5.0
                    If ComponentType.ToUpperInvariant = "PORT" Then
                        IsPort = True
                        oPropertyDataTable = oPortData.GetDisplayProperties()

                    Else
                        IsPort = False
                        oPropertyDataTable = oCompData.GetComponentDisplayProperties(ComponentType, appID)
                    End If

                    If Not oPropertyDataTable Is Nothing Then
                        Dim isVisible As Boolean = False
                        Dim yindx As Integer = 0
                        ' Column 1 of each row holds the property name. Visible properties are
                        ' always added; hidden ones only when the block already has an attribute
                        ' reference with that name. yindx counts only rows actually added: the
                        ' first gets spacing 6.75 and later ones 5, or 6.75 × 0.03937 ≈ 0.2657 and
                        ' 5 × 0.03937 ≈ 0.1969 in an imperial drawing.
                        For indx = 0 To oPropertyDataTable.Rows.Count - 1
                            isVisible = CheckVisiblity(oPropertyDataTable.Rows(indx).Item(1), IsPort)
                            If isVisible Then
                                If yindx = 0 Then
                                    yscl = 6.75
                                Else
                                    yscl = 5
                                End If

                                If oSettings.DrawingUnit = Settings.EnumUnitType.kImperial Then
                                    yscl = yscl * 0.03937007874015748
                                End If
                                oSymbolProperty.AddDisplayProperties(oBlockRef.ObjectId, oPropertyDataTable.Rows(indx).Item(1), appID, Me.ComponentType, symbolTextHeight, yscl, isVisible, "", False, IsArchiEng, False)
                                yindx = yindx + 1
                            Else 'False
                                If CheckIfAttributeReferenceExist(acTrans, oBlockRef, oPropertyDataTable.Rows(indx).Item(1)) Then
                                    If yindx = 0 Then
                                        yscl = 6.75
                                    Else
                                        yscl = 5
                                    End If

                                    If oSettings.DrawingUnit = Settings.EnumUnitType.kImperial Then
                                        yscl = yscl * 0.03937007874015748
                                    End If
                                    oSymbolProperty.AddDisplayProperties(oBlockRef.ObjectId, oPropertyDataTable.Rows(indx).Item(1), appID, Me.ComponentType, symbolTextHeight, yscl, isVisible, "", False, IsArchiEng, False)
                                    yindx = yindx + 1
                                End If
                            End If
                        Next

                        ' SaveDisplayProperties is given the reference through an Entity variable,
                        ' and that variable is then read back into oBlockRef.
                        Dim ent1 As Entity = oBlockRef
                        'SAVE DISPLAY PROP
                        oSymbolProperty.SaveDisplayProperties(ent1, SymbolType, appID, ComponentType, 1)
                        oBlockRef = ent1

                    End If

                    ' Ports skip flip/rotate and numbering and only receive the item ID text
                    ' height and value, and only when ItemID is not empty.
                    If IsPort Then
                        If Not mvrItemID = String.Empty Then
                            oSymbolProperty.ChangeItemIDTextHeight(oBlockRef.ObjectId, oSettings.ItemIDTextSize)
                            oSymbolProperty.UpadateItemID(oBlockRef, mvrItemID)
                        End If
                    Else

                        ' FPT inserts skip the flip and rotation chosen in the preview.
                        If Not isFPT Then
                            CAD2021FlipRotate(flipHorz, flipVert, angleR, acTrans, oBlockRef, oBlockId)
                        End If

                        ' With automatic numbering off, the item ID and accessory item IDs are
                        ' assigned from settings; with it on, the objects manager assigns them,
                        ' except for FPT inserts.
                        If Not oSettings.AutomaticNumbering Then
                            'update new tag of item id
                            AssignItemID(oBlockRef, oSymbolProperty, oSettings)
                            AssignAccessoryItemID(acTrans, oBlockRef, oSettings, oSymbolProperty)
                        Else
                            If Not isFPT Then
                                HyDrawObjectsManager.AssignItemID(oBlockRef.ObjectId, "", "")
                            End If
                        End If

                        Dim accessoryArry() As ObjectId = Nothing
                        Dim idcolAccessory As New ObjectIdCollection
                        ' Looks for ports on the new symbol that are already connected;
                        ' connections near the symbol are updated only when both results are
                        ' non-empty.
                        CCommand.IsSymbolPortConnected(oBlockRef.ObjectId, accessoryArry, idcolAccessory)

                        If Not accessoryArry Is Nothing Then
                            If idcolAccessory.Count > 0 Then
                                CCommand.UpdateConnectionNearSymbol(oDocument, oBlockRef.ObjectId, accessoryArry, idcolAccessory)
                            End If
                        End If
                    End If

                    ' Subsystems also resize the item ID texts of their child symbols to the
                    ' configured size.
                    If IsSubSystem Then
                        oSymbolProperty.ChangeItemIDTextHeightChild(acTrans, oBlockRef, oSettings.ItemIDTextSize)
                    End If

                    ' Naming style 1 turns on the EU solenoid text layer and turns off the US one;
                    ' any other style does the reverse.
                    If oSettings.SolinoidNamingStyle = 1 Then
                        ChangeSolinoidLayer("ISO_TEX_DES_EU", True)
                        ChangeSolinoidLayer("ISO_TEX_DES_US", False)
                    Else
                        ChangeSolinoidLayer("ISO_TEX_DES_EU", False)
                        ChangeSolinoidLayer("ISO_TEX_DES_US", True)
                    End If

                    ' SymbolID is written only here, so a cancelled insert leaves the caller's
                    ' value unchanged.
                    SymbolID = oBlockRef.ObjectId

                    oSettings = Nothing

                    If Not oCompData Is Nothing Then
                        oCompData.Dispose()
                    End If

                    If Not oHyDrawData Is Nothing Then
                        oHyDrawData.Dispose()
                    End If

                    ' Port data is also set to Nothing so a later non-port insert does not reuse
                    ' it.
                    If Not oPortData Is Nothing Then
                        oPortData.Dispose()
                        oPortData = Nothing
                    End If

                End If

                ' A cancelled pick aborts instead, so the unplaced block definition is not kept.
                If IsSelectEntity Then
                    acTrans.Abort()
                Else
                    acTrans.Commit()
                End If
                ' Both the cancel flag and the return value come from the same IsSelectEntity
                ' result.
                IsInsertCancelled = IsSelectEntity
                InsertSymbolIntoDrawing = Not IsSelectEntity

            End Using
        End Using

    End Function

    ''' <summary>
    ''' Scales every entity in the reference's block definition about the origin by ScaleFactor,
    ''' e.g. 25.4 turns a 1-unit line into a 25.4-unit line. Each entity is opened for read,
    ''' upgraded for the transform and downgraded again.
    ''' </summary>
    Private Sub ScaleSubSystemEntites(BlkRef As BlockReference, acTrans As Transaction, ScaleFactor As Double)
        Dim oMatrix As Matrix3d = Matrix3d.Scaling(ScaleFactor, New Point3d)
        Dim Bltr As BlockTableRecord

        Bltr = acTrans.GetObject(BlkRef.BlockTableRecord, OpenMode.ForRead)

        Dim arecs As BlockTableRecordEnumerator = Bltr.GetEnumerator()
        While arecs.MoveNext()
            Dim idd As ObjectId
            idd = arecs.Current
            Dim ent As Entity = acTrans.GetObject(idd, OpenMode.ForRead)

            ent.UpgradeOpen()

            ent.TransformBy(oMatrix)

            ent.DowngradeOpen()
        End While

    End Sub

    ''' <summary>
    ''' Returns the unit stored in the symbol database's "DrawingUnit" record, read as the integer
    ''' form of its first value. When the record is absent or unreadable, or conversion throws, the
    ''' result stays metric.
    ''' </summary>
    Private Function ReadSymbolDrawingUnit(oDB As Database) As Settings.EnumUnitType
        Dim oUnit As Settings.EnumUnitType = Settings.EnumUnitType.kMetric

        Try

            Dim xRec As ResultBuffer = ReadDocumentXData(oDB, "DrawingUnit")

            If Not xRec Is Nothing Then
                oUnit = CInt((xRec.AsArray(0).Value).ToString)
            End If

        Catch ex As System.Exception

        End Try

        Return oUnit

    End Function

    ''' <summary>
    ''' Reads the named xrecord from the extension dictionary of the database's named objects
    ''' dictionary and returns its data. Returns Nothing when the database is Nothing or has no
    ''' extension dictionary. A missing entry makes GetAt throw, which is caught, so that case also
    ''' returns Nothing.
    ''' </summary>
    Private Function ReadDocumentXData(ByVal oDB As Database, ByVal XRecordName As String) As ResultBuffer
        Dim xrec As ResultBuffer = Nothing
        If Not oDB Is Nothing Then
            Using oTrans As OpenCloseTransaction = oDB.TransactionManager.StartOpenCloseTransaction()
                Try
                    Dim oNamedDict As DBDictionary = oTrans.GetObject(oDB.NamedObjectsDictionaryId, OpenMode.ForRead)
                    Dim xdictId As ObjectId = oNamedDict.ExtensionDictionary
                    If Not xdictId.IsNull Then
                        Dim oExtensionDict As DBDictionary = oTrans.GetObject(xdictId, OpenMode.ForRead)
                        Dim oxrecord As Xrecord = oTrans.GetObject(oExtensionDict.GetAt(XRecordName), OpenMode.ForRead)
                        xrec = oxrecord.Data
                    End If
                    ' Nothing was changed, so committing just closes the objects opened through
                    ' this open-close transaction.
                    oTrans.Commit()
                Catch
                    oTrans.Abort()
                End Try
            End Using
        End If

        Return xrec
    End Function


#End Region

End Class
