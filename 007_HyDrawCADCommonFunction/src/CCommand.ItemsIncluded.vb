' Supplies the shared prompts and helpers behind the CCommand drawing commands. Two helpers find
' every entity carrying xdata under TerminatorXdataAppName and act on those whose stored symbol id
' equals a given handle: one rotates them, the other erases them, both inside the caller's
' transaction. Three keyword prompts fill ByRef Boolean flags that say which items to include, and
' return False when the user cancels. The Env command runs a jig, styles and commits the envelope
' polyline in one transaction, then in a second transaction erases the polylines held in
' ErasedConn and refreshes the entries of oConnCompletedCollection.
Imports RenneRo
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports HyDrawControlItems
Imports HyDrawConstants
Imports HyDrawDrawingManipulation
Imports HyDrawNumEdit
Imports HyDrawCAD2021_Utility
Imports GartaLix
Imports HyDrawUnitConverter
Imports HyDrawCAD_ObjectsManager
Imports HyDrawCAD_InserthySymbol
Imports HyDrawCAD_Connections
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime

Partial Public Class CCommand
    ''' <summary>
    ''' Scans the whole drawing, not just the current selection. A match sets Rotation to
    ''' RotationAngle as an absolute value, not an added offset. The change persists only if the
    ''' caller commits acTrans. Any exception ends the scan silently, and entities already rotated
    ''' stay changed within acTrans.
    ''' </summary>
    Public Shared Sub RotateSymbolTerminators(ByVal acDocument As Document, ByVal acTrans As Transaction, ByVal SymbolHandle As Handle, ByVal RotationAngle As Double)
        Try

            'Step 1 
            'filter all objects having xdata attached with HyDraw app name
            Dim oSelectionFilter As Autodesk.AutoCAD.EditorInput.SelectionFilter
            ' A one-element filter on the xdata application name matches only entities that carry
            ' xdata registered under that name.
            Dim oFilterType(0) As TypedValue
            oFilterType.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, TerminatorXdataAppName), 0)
            oSelectionFilter = New Autodesk.AutoCAD.EditorInput.SelectionFilter(oFilterType)

            Dim oSelectionResult As Autodesk.AutoCAD.EditorInput.PromptSelectionResult
            ' If nothing matches, or the selection otherwise fails, Status is not OK and the loop
            ' is skipped, so the method does nothing.
            oSelectionResult = acDocument.Editor.SelectAll(oSelectionFilter)

            Dim oSelectionSet As Autodesk.AutoCAD.EditorInput.SelectionSet = oSelectionResult.Value
            Dim oIDList() As ObjectId = Nothing
            Dim SelList() As String = Nothing
            If oSelectionResult.Status = PromptStatus.OK Then
                oSelectionSet = oSelectionResult.Value
                If Not oSelectionSet Is Nothing Then
                    oIDList = oSelectionSet.GetObjectIds()

                    For Each oId As ObjectId In oIDList
                        ' Entities are opened for read and upgraded only when they match, so
                        ' non-matching entities are never opened for write.
                        Dim oEntity As Entity = acTrans.GetObject(oId, OpenMode.ForRead)

                        'Step 2 
                        'If Handle of symbol is found inside the xdata for terminator all rotate it to the current rotation angle
                        Dim oXdata As ResultBuffer = oEntity.GetXDataForApplication(TerminatorXdataAppName)
                        If Not oXdata Is Nothing Then
                            ' Every entity carrying this xdata is expected to be a block
                            ' reference. Any other type throws here, and the outer Catch then ends
                            ' the whole scan.
                            Dim oTerminatorObj As BlockReference = oEntity
                            ' Handle.Value is a Long, so ToString gives its decimal form. For
                            ' example, the handle 4D2 has Value 1234, so the id read from the
                            ' xdata must be the string "1234" to match.
                            If GetTerminatorSymbolID(oXdata) = SymbolHandle.Value.ToString Then
                                oTerminatorObj.UpgradeOpen()
                                oTerminatorObj.Rotation = RotationAngle
                            End If
                        End If
                    Next
                End If
            End If
        Catch Ex As System.Exception

        End Try
    End Sub
    ''' <summary>
    ''' Uses the same filtered scan and handle comparison as RotateSymbolTerminators, but erases
    ''' matching entities of any type because there is no cast to BlockReference. The erasures take
    ''' effect only when the caller commits acTrans. Exceptions are swallowed.
    ''' </summary>
    Public Shared Sub DeleteSymbolTerminators(ByVal acDocument As Document, ByVal acTrans As Transaction, ByVal SymbolHandle As Handle)
        Try

            'Step 1 
            'filter all objects having xdata attached with HyDraw app name
            Dim oSelectionFilter As Autodesk.AutoCAD.EditorInput.SelectionFilter
            Dim oFilterType(0) As TypedValue
            oFilterType.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, TerminatorXdataAppName), 0)
            oSelectionFilter = New Autodesk.AutoCAD.EditorInput.SelectionFilter(oFilterType)

            Dim oSelectionResult As Autodesk.AutoCAD.EditorInput.PromptSelectionResult
            oSelectionResult = acDocument.Editor.SelectAll(oSelectionFilter)

            Dim oSelectionSet As Autodesk.AutoCAD.EditorInput.SelectionSet = oSelectionResult.Value
            Dim oIDList() As ObjectId = Nothing
            Dim SelList() As String = Nothing
            If oSelectionResult.Status = PromptStatus.OK Then
                oSelectionSet = oSelectionResult.Value
                If Not oSelectionSet Is Nothing Then
                    oIDList = oSelectionSet.GetObjectIds()

                    For Each oId As ObjectId In oIDList
                        Dim oEntity As Entity = acTrans.GetObject(oId, OpenMode.ForRead)

                        'Step 2 
                        'If Handle of symbol is found inside the xdata for terminator all delete
                        Dim oXdata As ResultBuffer = oEntity.GetXDataForApplication(TerminatorXdataAppName)
                        If Not oXdata Is Nothing Then
                            If GetTerminatorSymbolID(oXdata) = SymbolHandle.Value.ToString Then
                                ' UpgradeOpen is required because the entity was opened ForRead,
                                ' and Erase on a read-only object throws.
                                oEntity.UpgradeOpen()
                                oEntity.Erase()
                            End If
                        End If
                    Next
                End If
            End If
        Catch Ex As System.Exception

        End Try
    End Sub
    ''' <summary>
    ''' Asks one keyword question with IncludeAll as the default and maps the answer onto four ByRef
    ''' flags. MoreOptions instead asks a yes/no question for each flag. Returns True only when the
    ''' flags were set. On a cancelled prompt, or an answer no branch recognises, it returns False
    ''' with the untouched flags still holding the caller's values.
    ''' </summary>
    Public Shared Function GetItemsIncludedForColate(ByVal acDoc As Document, ByRef IncludeComponents As Boolean, ByRef IncludePorts As Boolean, ByRef IncludeComponentAccessories As Boolean, ByRef IncludeSystemAccessories As Boolean) As Boolean
        Dim oResManager As ResManager = New ResManager
        Dim oResult As PromptResult
        Dim oOptionsGetPoint As PromptKeywordOptions

        oOptionsGetPoint = New PromptKeywordOptions(oResManager.GetString("SpecifyItemsIncluded"))
        oOptionsGetPoint.Keywords.Add(oResManager.GetString("PromptoptionComponents"))
        oOptionsGetPoint.Keywords.Add(oResManager.GetString("PromptoptionExternalports_DispName"))
        oOptionsGetPoint.Keywords.Add(oResManager.GetString("PromptoptionAccessories"))
        oOptionsGetPoint.Keywords.Add(oResManager.GetString("PromptoptionIncludeAll"))
        oOptionsGetPoint.Keywords.Add(oResManager.GetString("PromptoptionMoreOptions"))
        oOptionsGetPoint.Keywords.Default = oResManager.GetString("PromptoptionIncludeAll")
        oOptionsGetPoint.AllowNone = False

        oResult = acDoc.Editor.GetKeywords(oOptionsGetPoint)

        If oResult.Status = PromptStatus.OK Then
            ' Each test checks whether the resource text contains the returned keyword, so the
            ' order of this ElseIf chain matters. A keyword that is a substring of an
            ' earlier-tested resource string goes to that earlier branch. PromptoptionInclude is
            ' tested as well, although it is not one of the offered keywords.
            If oResManager.GetString("PromptoptionInclude").Contains(oResult.StringResult) Or oResManager.GetString("PromptoptionIncludeAll").Contains(oResult.StringResult) Then
                IncludeComponents = True
                IncludePorts = True
                IncludeComponentAccessories = True
                IncludeSystemAccessories = True
                Return True
            ElseIf oResManager.GetString("PromptoptionComponents").Contains(oResult.StringResult) Then
                ' Only components are chosen, so ports are cleared.
                IncludeComponents = True
                IncludePorts = False
                IncludeComponentAccessories = False
                IncludeSystemAccessories = False
                Return True
            ElseIf oResManager.GetString("PromptoptionExternalports_DispName").Contains(oResult.StringResult) Then
                ' Choosing external ports selects ports alone and clears all other flags.
                IncludeComponents = False
                IncludePorts = True
                IncludeComponentAccessories = False
                IncludeSystemAccessories = False
                Return True
            ElseIf oResManager.GetString("PromptoptionAccessories").Contains(oResult.StringResult) Then
                ' Accessories sets both accessory flags together. Only MoreOptions can set them
                ' separately.
                IncludeComponents = False
                IncludePorts = False
                IncludeComponentAccessories = True
                IncludeSystemAccessories = True
                Return True
            ElseIf oResManager.GetString("PromptoptionMoreOptions").Contains(oResult.StringResult) Then
                'Special processing of more items 
                'Comp  OK 
                'Port  OK
                'CompAcc  OK
                'Sysacc  OK
                Dim oOptions As PromptKeywordOptions = New PromptKeywordOptions("")
                ' A single options object is reused for the four questions, which come in a fixed
                ' order: components, ports, component accessories, system accessories. Only
                ' Message changes between them, so the Yes/No keywords and the Yes default carry
                ' over.
                oOptions.Message = oResManager.GetString("PromptOptionIncludeComponents")
                oOptions.Keywords.Add(oResManager.GetString("PromptDoptionYes"))
                oOptions.Keywords.Add(oResManager.GetString("PromptDoptionNo"))
                oOptions.Keywords.Default = oResManager.GetString("PromptDoptionYes")

                Dim oRes As PromptResult = acDoc.Editor.GetKeywords(oOptions)

                If oRes.Status = PromptStatus.OK Then
                    ' The comparison is exact, unlike the Contains tests above, so any answer
                    ' other than the Yes text counts as No.
                    If oRes.StringResult = oResManager.GetString("PromptDoptionYes") Then
                        IncludeComponents = True
                    Else
                        IncludeComponents = False
                    End If

                Else
                    ' Cancelling here returns False before any flag is assigned. Cancelling a
                    ' later question leaves the flags already answered set to their new values.
                    Return False
                End If

                'Port
                oOptions.Message = oResManager.GetString("PromptoptionPort")
                ' The ports question reuses the same keywords. Only the prompt text differs.
                oRes = acDoc.Editor.GetKeywords(oOptions)
                If oRes.Status = PromptStatus.OK Then
                    If oRes.StringResult = oResManager.GetString("PromptDoptionYes") Then
                        IncludePorts = True
                    Else
                        IncludePorts = False
                    End If

                Else
                    Return False
                End If
                'Component Acc
                oOptions.Message = oResManager.GetString("PromptMIncludeComponentAccessories")
                oRes = acDoc.Editor.GetKeywords(oOptions)
                If oRes.Status = PromptStatus.OK Then
                    If oRes.StringResult = oResManager.GetString("PromptDoptionYes") Then
                        IncludeComponentAccessories = True
                    Else
                        IncludeComponentAccessories = False
                    End If

                Else
                    Return False
                End If
                'System Acc
                oOptions.Message = oResManager.GetString("PromptMIncludeSystemAccessories")
                oRes = acDoc.Editor.GetKeywords(oOptions)
                If oRes.Status = PromptStatus.OK Then
                    If oRes.StringResult = oResManager.GetString("PromptDoptionYes") Then
                        IncludeSystemAccessories = True
                    Else
                        IncludeSystemAccessories = False
                    End If

                Else
                    Return False
                End If
                ' True is returned only after all four questions were answered.
                Return True
            End If
        End If
        ' Reached when the first prompt is cancelled, or when the returned keyword matches none of
        ' the tested resource strings.
        Return False
    End Function
    ''' <summary>
    ''' Follows the same pattern as GetItemsIncludedForColate, but has no ports flag and adds
    ''' IncludeSubItems. The IncludeChildItems resource serves both as a first-level keyword and as
    ''' the message of the last MoreOptions question. Returns False on any cancel, leaving later
    ''' flags unchanged.
    ''' </summary>
    Public Shared Function GetItemsIncluded(ByVal acDoc As Document, ByRef IncludeComponents As Boolean, ByRef IncludeComponentAccessories As Boolean, ByRef IncludeSystemAccessories As Boolean, ByRef IncludeSubItems As Boolean) As Boolean
        Dim oResManager As ResManager = New ResManager
        Dim oResult As PromptResult
        Dim oOptionsGetPoint As PromptKeywordOptions

        oOptionsGetPoint = New PromptKeywordOptions(oResManager.GetString("SpecifyItemsIncluded"))
        oOptionsGetPoint.Keywords.Add(oResManager.GetString("PromptoptionComponents"))
        oOptionsGetPoint.Keywords.Add(oResManager.GetString("PromptoptionAccessories"))
        oOptionsGetPoint.Keywords.Add(oResManager.GetString("IncludeChildItems"))
        oOptionsGetPoint.Keywords.Add(oResManager.GetString("PromptoptionIncludeAll"))
        oOptionsGetPoint.Keywords.Add(oResManager.GetString("PromptoptionMoreOptions"))
        oOptionsGetPoint.Keywords.Default = oResManager.GetString("PromptoptionIncludeAll")
        oOptionsGetPoint.AllowNone = False

        oResult = acDoc.Editor.GetKeywords(oOptionsGetPoint)

        If oResult.Status = PromptStatus.OK Then
            'Description of these keywords
            ' *****************************************************************************************
            'Include all - means all sub itemIDs under given parent inclduding accessories and components
            'include components -mean  'keyword  "Components" the immediate child components 
            'Include components accesstories
            'Include system accessotires 
            'Include Child item- Means only child components and no accessories at all
            ' *****************************************************************************************

            If oResManager.GetString("PromptoptionInclude").Contains(oResult.StringResult) Or oResManager.GetString("PromptoptionIncludeAll").Contains(oResult.StringResult) Then
                IncludeComponents = True
                IncludeComponentAccessories = True
                IncludeSystemAccessories = True
                IncludeSubItems = True
                Return True
            ElseIf oResManager.GetString("PromptoptionComponents").Contains(oResult.StringResult) Then
                ' Components alone excludes sub items, while IncludeChildItems below includes
                ' them. This pair is the only difference between those two choices.
                IncludeComponents = True
                IncludeComponentAccessories = False
                IncludeSystemAccessories = False
                IncludeSubItems = False
                Return True
            ElseIf oResManager.GetString("PromptoptionAccessories").Contains(oResult.StringResult) Then
                IncludeComponents = False
                IncludeComponentAccessories = True
                IncludeSystemAccessories = True
                IncludeSubItems = False
                Return True
            ElseIf oResManager.GetString("IncludeChildItems").Contains(oResult.StringResult) Then
                ' Child items sets components and sub items and clears both accessory flags.
                IncludeComponents = True
                IncludeSubItems = True
                IncludeComponentAccessories = False
                IncludeSystemAccessories = False
                Return True
            ElseIf oResManager.GetString("PromptoptionMoreOptions").Contains(oResult.StringResult) Then
                'Special processing of more items 
                'Comp  OK 
                'Port  No
                'CompAcc  OK
                'Sysacc  OK
                Dim oOptions As PromptKeywordOptions = New PromptKeywordOptions("")
                ' The order here is components, component accessories, system accessories, then
                ' sub items. There is no ports question.
                oOptions.Message = oResManager.GetString("PromptOptionIncludeComponents")
                oOptions.Keywords.Add(oResManager.GetString("PromptDoptionYes"))
                oOptions.Keywords.Add(oResManager.GetString("PromptDoptionNo"))
                oOptions.Keywords.Default = oResManager.GetString("PromptDoptionYes")

                Dim oRes As PromptResult = acDoc.Editor.GetKeywords(oOptions)

                If oRes.Status = PromptStatus.OK Then
                    If oRes.StringResult = oResManager.GetString("PromptDoptionYes") Then
                        IncludeComponents = True
                    Else
                        IncludeComponents = False
                    End If

                Else
                    Return False
                End If
                'Component Acc
                oOptions.Message = oResManager.GetString("PromptMIncludeComponentAccessories")
                oRes = acDoc.Editor.GetKeywords(oOptions)
                If oRes.Status = PromptStatus.OK Then
                    If oRes.StringResult = oResManager.GetString("PromptDoptionYes") Then
                        IncludeComponentAccessories = True
                    Else
                        IncludeComponentAccessories = False
                    End If

                Else
                    Return False
                End If
                'System Acc
                oOptions.Message = oResManager.GetString("PromptMIncludeSystemAccessories")
                oRes = acDoc.Editor.GetKeywords(oOptions)
                If oRes.Status = PromptStatus.OK Then
                    If oRes.StringResult = oResManager.GetString("PromptDoptionYes") Then
                        IncludeSystemAccessories = True
                    Else
                        IncludeSystemAccessories = False
                    End If

                Else
                    Return False
                End If

                'Sub items 
                oOptions.Message = oResManager.GetString("IncludeChildItems")
                ' The IncludeChildItems text is reused as the question text for the sub-items
                ' yes/no answer.
                oRes = acDoc.Editor.GetKeywords(oOptions)
                If oRes.Status = PromptStatus.OK Then
                    If oRes.StringResult = oResManager.GetString("PromptDoptionYes") Then
                        IncludeSubItems = True
                    Else
                        IncludeSubItems = False
                    End If

                Else
                    Return False
                End If

                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Asks one yes/no question with Yes as the default. UseItemID is written only when the prompt
    ''' returns OK. On cancel the method returns False and leaves UseItemID unchanged.
    ''' </summary>
    Public Shared Function GetItemIDIncluded(ByVal acDoc As Document, ByRef UseItemID As Boolean) As Boolean
        Dim oResManager As ResManager = New ResManager
        Dim oResult As PromptResult
        Dim oOptionsGetPoint As PromptKeywordOptions

        oOptionsGetPoint = New PromptKeywordOptions(oResManager.GetString("PromptoptionUseItemID"))
        oOptionsGetPoint.Keywords.Add(oResManager.GetString("PromptDoptionYes"))
        oOptionsGetPoint.Keywords.Add(oResManager.GetString("PromptDoptionNo"))
        oOptionsGetPoint.Keywords.Default = oResManager.GetString("PromptDoptionYes")

        oResult = acDoc.Editor.GetKeywords(oOptionsGetPoint)

        If oResult.Status = PromptStatus.OK Then
            If oResult.StringResult = oResManager.GetString("PromptDoptionYes") Then
                UseItemID = True
            Else
                UseItemID = False
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Runs the Env command on the class's acDoc and uses the shared members oUtility, acEnvColor,
    ''' ErasedConn and oConnCompletedCollection. The steps are: pick a first corner, read the
    ''' envelope style settings, run the CEnvelopeJig, add a text style, then commit the styled
    ''' polyline in one transaction. A second transaction then erases the connections collected in
    ''' ErasedConn and marks the completed connections for redraw.
    ''' </summary>
    <CommandMethod("Env")> _
    Public Sub DrawSmartEnvelope()
        Dim oEnvelope As CEnvelopeJig
        Dim oLayerName As String
        Dim ed As Editor = acDoc.Editor
        Dim oPromptforPoint As New PromptPointOptions(vbLf + GetResManagerObject.GetString("SpecifyFirstCornerPoint"))

        Dim oPointResult As PromptPointResult = ed.GetPoint(oPromptforPoint)

        ' A cancelled or failed point pick exits before any setting is read or any drawing change
        ' is made.
        If oPointResult.Status <> PromptStatus.OK Then Exit Sub

        'Change the point being picked to WCS before adding to drawing
        Dim oStartiongPoint As Point3d = TransformPointUCStoWCS(oPointResult.Value)

        'Retrieve envelope settings
        Dim oLinetype As String
        Dim oLtpeScale As Double
        Dim oColor As Integer
        'get settings for line color, line type,linescale and layer 
        oLinetype = oUtility.EnvelopeLineType
        oLtpeScale = oUtility.EnvelopeLineTypeScale
        oColor = oUtility.EnvelopeLineColor
        oLayerName = oUtility.EnvelopeLineLayer
        ' A blank or whitespace-only layer name falls back to layer "0", which exists in every
        ' drawing.
        If oLayerName.Trim = String.Empty Then
            oLayerName = "0"
        End If

        ' A stored colour of 0 produces a colour with ColorMethod.None. Any other value is split
        ' by GetRGB with parts 1, 2 and 3 into the red, green and blue arguments of FromRgb.
        If oColor = 0 Then
            acEnvColor = Color.FromColorIndex(ColorMethod.None, 0)
        Else
            acEnvColor = Color.FromRgb(GetRGB(oColor, 1), GetRGB(oColor, 2), GetRGB(oColor, 3))
        End If

        Dim oLineweight As LineWeight = SelectLineWeight(oUtility.EnvelopeLineWeight)
        oEnvelope = New CEnvelopeJig(oStartiongPoint)

        ' Only Cancel stops the command. Any other jig status continues with whatever polyline
        ' oEnvelope.Envelope holds.
        If oEnvelope.Run() = PromptStatus.Cancel Then
            oEnvelope = Nothing
            Exit Sub
        End If
        ' ErasedConn is reset before the main transaction so that the second transaction below
        ' sees only entries from this run.
        ErasedConn = New List(Of Polyline)
        Dim oTrans As Transaction
        ' Add extra layer for attributes on envelope
        AddAttributeLayer(acDoc)

        ' The transaction is started first and the document is locked after it. The Finally block
        ' releases the lock before disposing the transaction.
        oTrans = acDoc.Database.TransactionManager.StartTransaction
        Dim oDocLock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)

        Try
            ' The block table is opened for write, though only the model space record is changed
            ' below.
            Dim oBt As BlockTable = oTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForWrite)
            Dim oBtr As BlockTableRecord = oTrans.GetObject(oBt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            'Draw a polyline to represent the smart envelope
            'Load and update line type and scale for drawing
            MiscMethods.LoadLinetype(acDoc, oLinetype, oTrans)

            ' GetLayer receives oTrans, so the layer id it returns belongs to the same transaction
            ' that commits the envelope.
            Dim oLayerId As ObjectId = GetLayer(acDoc, oTrans, oLayerName)
            Dim oEnvelopePolyLine As Polyline = oEnvelope.Envelope
            oEnvelopePolyLine.Color = acEnvColor
            ' If the linetype cannot be assigned, the AutoCAD exception is swallowed and the
            ' polyline keeps its current linetype, so the command still completes.
            Try
                oEnvelopePolyLine.Linetype = oLinetype
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
            End Try

            oEnvelopePolyLine.LinetypeScale = oLtpeScale
            oEnvelopePolyLine.LayerId = oLayerId
            oEnvelopePolyLine.LineWeight = oLineweight
            ' The xdata is attached while the polyline is still outside the database, before
            ' AppendEntity.
            AddXdataToEnvelope(acDoc, oTrans, oEnvelopePolyLine)

            oBtr.AppendEntity(oEnvelopePolyLine)
            ' The polyline must be appended and registered with the transaction before its
            ' ObjectId is valid, which the property, connection and selection steps below depend
            ' on.
            oTrans.AddNewlyCreatedDBObject(oEnvelopePolyLine, True)

            'Add property values for envelope
            AddEnvelopeProperties(oEnvelopePolyLine)
            ' Runs before Commit, so an AutoCAD exception in these steps aborts the whole
            ' transaction and the envelope is discarded.
            UpdateConnectionOnEnvelope(oEnvelopePolyLine)
            'set current selection to the newly created envelope 
            SelectSymbol(oEnvelopePolyLine.ObjectId)
            oTrans.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            ' Only AutoCAD runtime exceptions are reported and aborted here. Other exceptions pass
            ' out after the Finally block has disposed the lock and the transaction.
            MsgBox(ex.Message)
            oTrans.Abort()
        Finally
            oDocLock.Dispose()
            oTrans.Dispose()
        End Try

        Dim oTrans2 As Transaction
        ' The second transaction starts after the first has committed, so it works on the
        ' committed envelope and connection state. No document lock is taken for it.
        oTrans2 = acDoc.Database.TransactionManager.StartTransaction

        Try
            CopyDispText(oConnCompletedCollection, oTrans2)
            For Each oPoly As Polyline In ErasedConn

                ' Each collected polyline is reopened by its ObjectId for write in this
                ' transaction before being erased.
                Dim oPlYobj As Polyline = oTrans2.GetObject(oPoly.ObjectId, OpenMode.ForWrite)
                oPlYobj.Erase()
            Next
            For Each acConnCompleted As Object In oConnCompletedCollection
                ' The call is late-bound on Object. Passing True marks each completed connection's
                ' graphics as modified so the display is regenerated on commit.
                acConnCompleted.RecordGraphicsModified(True)
            Next

            ' Clearing the collection before Commit leaves it empty for the next command. If an
            ' exception occurs earlier in this block, the clear is skipped.
            oConnCompletedCollection.Clear()
            oTrans2.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message)
            oTrans2.Abort()
        Finally


            oTrans2.Dispose()

        End Try
        ' ErasedConn is released whether or not the second transaction succeeded.
        ErasedConn = Nothing
    End Sub
    ''' <summary>
    ''' Opens its own transaction and adds a text style named EnvLineType with the ISOCPEUR font
    ''' only when it is missing. No layer is added. Because it commits before DrawSmartEnvelope
    ''' starts its main transaction, the style already exists there. AutoCAD exceptions abort this
    ''' transaction without a message.
    ''' </summary>
    Private Sub AddAttributeLayer(ByVal acDoc As Autodesk.AutoCAD.ApplicationServices.Document)
        'Add attribute layer for envelope 
        Dim oTrans As Transaction
        oTrans = acDoc.Database.TransactionManager.StartTransaction
        Dim oLayerTable As LayerTable
        Dim oTxtStyleTable As TextStyleTable
        Dim oTxtStyleTableRecord As TextStyleTableRecord
        Try
            oLayerTable = oTrans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)
            oTxtStyleTable = oTrans.GetObject(acDoc.Database.TextStyleTableId, OpenMode.ForRead)
            If oTxtStyleTable.Has("EnvLineType") = False Then
                oTxtStyleTableRecord = New TextStyleTableRecord
                oTxtStyleTableRecord.Name = "EnvLineType"
                ' The FontDescriptor arguments are the typeface, bold off, italic off, character
                ' set 0 and pitch-and-family 0.
                oTxtStyleTableRecord.Font = New Autodesk.AutoCAD.GraphicsInterface.FontDescriptor("ISOCPEUR", False, False, 0, 0)
                ' The style table is upgraded to write only when a style is added, so drawings
                ' that already have the style are not written.
                oTxtStyleTable.UpgradeOpen()
                oTxtStyleTable.Add(oTxtStyleTableRecord)
                oTrans.AddNewlyCreatedDBObject(oTxtStyleTableRecord, True)
            End If
            oTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oTrans.Abort()
        Finally
            oTrans.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' A null id is ignored. Otherwise the entity becomes the implied selection of the active
    ''' document, which may differ from the acDoc passed elsewhere. The screen is then refreshed and
    ''' the property display is updated for that id. DrawSmartEnvelope calls this before its
    ''' transaction commits.
    ''' </summary>
    Private Shared Sub SelectSymbol(ByVal SymbolID As ObjectId)
        If SymbolID.IsNull = False Then
            Dim SymId(0) As ObjectId
            SymId(0) = SymbolID
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SetImpliedSelection(SymId)
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.UpdateScreen()
            ' Display Symobl Properties
            HyDrawPropertyManager.ShowSymbolProperty(SymbolID)
        End If
    End Sub


End Class
