' Implements an AutoCAD command that changes the height of annotation text on selected symbols,
' hoses, envelopes and connection polylines. The command checks a license and collects a
' selection. It then gathers which kinds of text to change, whether to go into subsystem contents,
' and the new height, either through command-line keyword and number prompts or through a modal
' form, depending on a settings flag. The private overload walks every selected id inside one
' locked transaction and dispatches by entity type to helpers that resize matching attribute
' references, solenoid attributes, port attributes in block definitions, or polyline display text,
' and that redraw balloons. Heights are passed around as strings, and port and child text heights
' are first divided by the reference's X scale.
Imports System.Windows.Forms

''' <summary>
''' Command class; the public command method drives the prompts, and the private members perform the
''' edits inside a transaction that the command's overload opens.
''' </summary>
Public Class ChangeTextHeight

    ''' <summary>
    ''' Created fresh on each command run after the license and document checks, then used for every
    ''' prompt string and handed to the dialog form.
    ''' </summary>
    Private oResManager As RenneRo.ResManager
    ''' <summary>
    ''' Captured once in the constructor from the document that is active when AutoCAD creates this
    ''' command instance, and used for selection, prompts and the edit.
    ''' </summary>
    Private ReadOnly acDoc As Autodesk.AutoCAD.ApplicationServices.Document
    ''' <summary>
    ''' Backing field that the settings property overwrites on every read; it is not a cache.
    ''' </summary>
    Private mvarutility As HyDrawCAD2021_Utility.Settings

    Public Sub New()
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
    End Sub

    ''' <summary>
    ''' Calls ReadData on the document each time it is read, so every use (command-line flag,
    ''' default sizes, drawing unit) gets a fresh settings object rather than one captured at
    ''' command start.
    ''' </summary>
    Public ReadOnly Property oHydwUtility() As HyDrawCAD2021_Utility.Settings
        Get
            mvarutility = HyDrawCAD2021_Utility.CUtility.ReadData(acDoc)

            Return mvarutility
        End Get
    End Property

    ''' <summary>
    ''' Entry point for the command: it returns silently on a failed license check, a missing active
    ''' document, a Nothing selection, or an empty selection.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("HyDrawChangeTextHeight")>
    Public Sub ChangeSymbolTextHeight()

        Dim ErrorMsg As String = String.Empty
        ' ErrorMsg is passed to the license check by reference; the command never shows it and
        ' simply exits on failure.
        Dim oLicenseCheck As New RenneRen.CLicenseCheck

        If Not oLicenseCheck.CheckLicenseOnCommandRun(ErrorMsg) Then
            oLicenseCheck = Nothing
            Exit Sub
        End If

        ' The license check runs before the document test, so the license is checked even when no
        ' drawing is open.
        If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument Is Nothing Then Exit Sub

        oResManager = New RenneRo.ResManager

        Dim DoubleValue As Autodesk.AutoCAD.EditorInput.PromptDoubleResult
        Dim acSSIdsColl As New Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection
        Dim IncludeChildItems As Boolean = False

        '[2/2/2024] Moved the code below from changetext to common command function
        acSSIdsColl = HyDrawCAD_CommonFunction.CCommand.SelectSymbolsPortConnectionLinesWithActiveSelection(acDoc, True, True, True, True, True, "")

        ' The shared selection helper can return Nothing (for example when the user cancels),
        ' which ends the command before any prompt.
        If acSSIdsColl Is Nothing Then Exit Sub

        ' An empty collection skips every prompt and leaves the drawing untouched.
        If acSSIdsColl.Count > 0 Then
            ' Settings decide the input style: command-line keyword and number prompts here, and
            ' the modal form in the Else branch.
            If (oHydwUtility.UseCommandLine = True) Then

                ' All five flags start True, so the default "All" keyword, or any answer that
                ' matches none of the comparisons below, updates every text kind.
                Dim UpdateItemID As Boolean = True
                Dim UpdatePropertyText As Boolean = True
                Dim UpdateSolenoidText As Boolean = True
                Dim UpdateHoseID As Boolean = True
                Dim UpdatePortName As Boolean = True


                '[1/22/2024] Add Support to change all text when clicking any of item id, hose, property text etc.
                Dim oKeywordOptions As New Autodesk.AutoCAD.EditorInput.PromptKeywordOptions(oResManager.GetString("PromptoptionSpecifyItemsToUpdate"))
                ' Keywords are added from localized resource strings, so the offered options and
                ' the values compared below depend on the active resource set.
                oKeywordOptions.Keywords.Add(oResManager.GetString("PromptoptionItemID"))
                oKeywordOptions.Keywords.Add(oResManager.GetString("PromptoptionPropertyText"))
                oKeywordOptions.Keywords.Add(oResManager.GetString("PromptSolenoidText"))
                oKeywordOptions.Keywords.Add(oResManager.GetString("PromptoptionHoseID"))
                oKeywordOptions.Keywords.Add(oResManager.GetString("PromptoptionPortName"))
                oKeywordOptions.Keywords.Add(oResManager.GetString("PromptoptionAll"))
                ' The default keyword makes a plain Enter return the "All" text, which leaves
                ' every flag True.
                oKeywordOptions.Keywords.Default = oResManager.GetString("PromptoptionAll")
                ' A cancel or any non-OK status skips the remaining prompts and the edit.
                Dim oResult As Autodesk.AutoCAD.EditorInput.PromptResult = acDoc.Editor.GetKeywords(oKeywordOptions)

                If oResult.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                    Dim strselected As String = oResult.StringResult
                    ' Each branch keeps exactly one flag on; for example, if the answer equals the
                    ' "Hose" resource string, only UpdateHoseID stays True, and the overload then
                    ' updates hose text only.
                    If strselected = oResManager.GetString("Property") Then
                        UpdateItemID = False
                        UpdateSolenoidText = False
                        UpdateHoseID = False
                        UpdatePortName = False
                    ElseIf strselected = oResManager.GetString("Item") Then
                        UpdatePropertyText = False
                        UpdateSolenoidText = False
                        UpdateHoseID = False
                        UpdatePortName = False
                    ElseIf strselected = oResManager.GetString("Solenoid") Then
                        UpdateItemID = False
                        UpdatePropertyText = False
                        UpdateHoseID = False
                        UpdatePortName = False
                    ElseIf strselected = oResManager.GetString("Hose") Then
                        UpdateItemID = False
                        UpdatePropertyText = False
                        UpdateSolenoidText = False
                        UpdatePortName = False
                    Else
                        ' Contains is checked against the full port-name keyword, so a selection
                        ' that appears anywhere inside that keyword string keeps only
                        ' UpdatePortName on.
                        If oResManager.GetString("PromptoptionPortName").Contains(strselected) Then
                            UpdateItemID = False
                            UpdatePropertyText = False
                            UpdateSolenoidText = False
                            UpdateHoseID = False
                        End If
                    End If

                    Dim oInComingresult As Autodesk.AutoCAD.EditorInput.PromptResult
                    ' The second prompt defaults to Yes; IncludeChildItems stays False unless the
                    ' answer equals the Yes resource string, and a cancelled prompt still lets the
                    ' height prompt run with children excluded.
                    Dim oInComingKeywordOptions As New Autodesk.AutoCAD.EditorInput.PromptKeywordOptions(oResManager.GetString("IncludeChildItems"))
                    oInComingKeywordOptions.Keywords.Add(oResManager.GetString("PromptOptionYes"))
                    oInComingKeywordOptions.Keywords.Add(oResManager.GetString("PromptOptionNo"))
                    oInComingKeywordOptions.Keywords.Default = oResManager.GetString("PromptOptionYes")
                    oInComingresult = acDoc.Editor.GetKeywords(oInComingKeywordOptions)

                    If oInComingresult.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                        Dim strIncludeChild As String = oInComingresult.StringResult
                        If strIncludeChild = oResManager.GetString("PromptOptionYes") Then
                            IncludeChildItems = True
                        End If
                    End If

                    ' The line feed puts the height prompt on a new command-line line.
                    Dim oDoubleOptions As New Autodesk.AutoCAD.EditorInput.PromptDoubleOptions(vbLf & oResManager.GetString("PromptoptionMChangeTextHeightTo"))

                    ' The default offered is the configured item-ID size when item IDs are being
                    ' changed, and the display-text size otherwise.
                    If UpdateItemID Then
                        oDoubleOptions.DefaultValue = oHydwUtility.ItemIDTextSize
                    Else
                        oDoubleOptions.DefaultValue = oHydwUtility.DisplayTextSize
                    End If

                    ' Zero and negative entries are rejected by the prompt itself, so only
                    ' positive heights reach the edit.
                    oDoubleOptions.AllowZero = False
                    oDoubleOptions.AllowNegative = False
                    DoubleValue = acDoc.Editor.GetDouble(oDoubleOptions)

                    ' The Double value goes into the overload's String parameter, so it is
                    ' converted to text here and back to Double wherever a helper needs a number.
                    If DoubleValue.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                        ChangeSymbolTextHeight(acDoc, acSSIdsColl, UpdateItemID, UpdatePropertyText, UpdateSolenoidText, UpdateHoseID, DoubleValue.Value, IncludeChildItems, UpdatePortName)
                    End If
                End If
            Else

                ' The height of the first selected object's ITEM# attribute seeds the form;
                ' GetTextHeight returns an empty string when that object has no such attribute or
                ' is not a block reference.
                Dim itemID As String = GetTextHeight(acSSIdsColl(0))

                '[7/11/2022]
                If itemID = String.Empty Then
                    ' The fallback uses the configured item-ID size, converted to the string type
                    ' of itemID.
                    itemID = oHydwUtility.ItemIDTextSize
                End If

                'Show modal dialog
                'Send text height of 508code to show in the form
                FChangeTextHeight.SetResourceManager(oResManager)
                ' The resource manager is set on the form type before construction, so the form
                ' can resolve its strings while it is being built.
                Dim oFrm As New FChangeTextHeight(itemID)
                ' ShowModalDialog hosts the form as an AutoCAD modal window, and the command waits
                ' here until it closes.
                Dim oResult As DialogResult = Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(oFrm)
                If oResult = DialogResult.OK Then
                    ' The checkbox states map to the same flags, in the same argument order, as
                    ' the command-line path; the height is passed as the raw text-box string.
                    ChangeSymbolTextHeight(acDoc, acSSIdsColl, oFrm.chkItemID.Checked, oFrm.ChkDisplay.Checked, oFrm.chkSolenoidText.Checked, oFrm.ChkHoseID.Checked, oFrm.TxtHeight.Text, oFrm.chkChildItems.Checked, oFrm.ChkPortName.Checked)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Applies the chosen height to every selected object in one transaction. Block references get
    ''' attribute, solenoid, port and optional child updates; polylines are handled only when they
    ''' are envelopes or connectors, and other entity types are skipped.
    ''' </summary>
    Private Sub ChangeSymbolTextHeight(ByVal acdoc As Autodesk.AutoCAD.ApplicationServices.Document,
                                       ByVal SymbolIdsCol As Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection,
                                       UpdateItemID As Boolean,
                                       UpdatePropertyText As Boolean,
                                       UpdateSolenoidText As Boolean,
                                       UpdateHoseID As Boolean,
                                       ByVal rsltTextHeight As String,
                                       ByVal IncludeChildItems As Boolean,
                                       UpdatePortName As Boolean)

        ' Helper objects for symbol and connection queries are created once and reused for every
        ' selected id.
        Dim oSymbolProperty As New HyDrawCAD_InsertSymbol.SymbolProperty(acdoc)
        Dim oConnectionProperties As New HyDrawCAD_Connections.ConnectionProperties(acdoc)
        Dim ProgressiCounter As Integer = 0
        ' The document lock is held for the whole loop, so every database write below takes place
        ' under it.
        Using acdoc.LockDocument(Autodesk.AutoCAD.ApplicationServices.DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            ' A single transaction covers all objects, so the work is committed together at the
            ' end or aborted together.
            Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acdoc.Database.TransactionManager.StartTransaction
                Try
                    ' ProgressiCounter counts the ids visited but is not read anywhere below.
                    For Each objId As Autodesk.AutoCAD.DatabaseServices.ObjectId In SymbolIdsCol
                        Dim blkRef As Autodesk.AutoCAD.DatabaseServices.Entity
                        Dim blkRefID As Autodesk.AutoCAD.DatabaseServices.ObjectId

                        ProgressiCounter += 1
                        blkRefID = objId
                        ' Each object is opened for read and upgraded only around the writes that
                        ' need it.
                        blkRef = acTrans.GetObject(blkRefID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                        If TypeOf blkRef Is Autodesk.AutoCAD.DatabaseServices.BlockReference Then
                            Dim oSubsys As Autodesk.AutoCAD.DatabaseServices.BlockReference
                            oSubsys = CType(blkRef, Autodesk.AutoCAD.DatabaseServices.BlockReference)


                            Dim HyDSymbol As Object = New Object
                            ' The system model is looked up by the handle's numeric value as a
                            ' decimal string; the result is typed Object, so later member access
                            ' is late-bound, and a Nothing result skips the model-based steps.
                            HyDSymbol = HyDrawCAD_ObjectsManager.HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(oSubsys.Handle.Value.ToString)

                            ' Port names live in the block definition, so the definition may be
                            ' copied first; otherwise the edit would change every reference that
                            ' shares it.
                            If UpdatePortName Then
                                ' Write access on the reference is needed to repoint its
                                ' BlockTableRecord below.
                                oSubsys.UpgradeOpen()
                                Dim btrecord As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = acTrans.GetObject(oSubsys.BlockTableRecord, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                                Dim ExtractedPortBtrecordId As Autodesk.AutoCAD.DatabaseServices.ObjectId
                                ' Valid subsystems are always given a private copy of their
                                ' definition when any direct reference exists (count > 0); other
                                ' blocks are copied only when more than one reference shares the
                                ' definition (count > 1).
                                If oSymbolProperty.IsValidSubSystem(oSubsys) Then
                                    '[8/23/2021]
                                    '[8/25/2021]
                                    If btrecord.GetBlockReferenceIds(True, False).Count > 0 Then
                                        ' Wblock builds a separate database from the definition,
                                        ' and Insert brings it back as a new definition whose id
                                        ' the reference is then pointed at.
                                        Dim newtempDB As Autodesk.AutoCAD.DatabaseServices.Database = acdoc.Database.Wblock(btrecord.ObjectId)
                                        ExtractedPortBtrecordId = acdoc.Database.Insert(String.Empty, newtempDB, True)
                                        oSubsys.BlockTableRecord = ExtractedPortBtrecordId
                                        btrecord = acTrans.GetObject(ExtractedPortBtrecordId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                                        ' A new GUID name keeps the copied definition's name
                                        ' distinct from existing block names.
                                        btrecord.Name = Guid.NewGuid.ToString
                                        newtempDB.Dispose()
                                    End If
                                Else
                                    ' With a single reference, this block owns its definition, so
                                    ' it is edited in place without copying.
                                    If btrecord.GetBlockReferenceIds(True, False).Count > 1 Then
                                        Dim newtempDB1 As Autodesk.AutoCAD.DatabaseServices.Database = acdoc.Database.Wblock(btrecord.ObjectId)
                                        ExtractedPortBtrecordId = acdoc.Database.Insert(String.Empty, newtempDB1, True)
                                        oSubsys.BlockTableRecord = ExtractedPortBtrecordId
                                        btrecord = acTrans.GetObject(ExtractedPortBtrecordId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                                        btrecord.Name = Guid.NewGuid.ToString
                                        newtempDB1.Dispose()
                                    End If
                                End If
                                ' The reference is downgraded again, so the attribute helpers
                                ' below open their own objects for write.
                                oSubsys.DowngradeOpen()
                            End If

                            ' Accessory balloon visibility is read once per object, before any
                            ' edits, and reused for each accessory index.
                            Dim symbolVisibleAccessoryID As Boolean = oSymbolProperty.IsAccessoryIDVisible(objId)

                            ' For hoses, this block runs only when UpdateHoseID is also set; other
                            ' block references get their ITEM# and indexed accessory attributes
                            ' resized and their balloons redrawn.
                            If UpdateItemID Then
                                ' A hose with UpdateItemID on but UpdateHoseID off receives no
                                ' item-ID change, either here or in the hose-only block below.
                                If oSymbolProperty.IsHose(blkRef) Then
                                    If UpdateHoseID Then
                                        '[1/31/2024] Update Item#
                                        ChangeAttributeTextHeight(acTrans, oSubsys, rsltTextHeight, "Item#")
                                        '[1/31/2024]
                                        oSymbolProperty.DrawBalloon(objId, False)
                                        If Not HyDSymbol Is Nothing Then
                                            Dim oAccessories As HyDrawSystem.Accessories = HyDSymbol.Accessories
                                            ' Accessory attributes are addressed by index as
                                            ' "AccessoryID0", "AccessoryID1" and so on, so a model
                                            ' with 3 accessories resizes tags 0 to 2.
                                            For i As Integer = 0 To oAccessories.Count - 1
                                                ChangeAttributeTextHeight(acTrans, oSubsys, rsltTextHeight, "AccessoryID" & i)
                                                If symbolVisibleAccessoryID Then
                                                    oSymbolProperty.DrawAccssryBalloon(objId, True, "AccessoryID" & i, False)
                                                End If
                                            Next
                                        End If
                                    End If
                                Else

                                    '[1/31/2024] Update Item#
                                    ChangeAttributeTextHeight(acTrans, oSubsys, rsltTextHeight, "Item#")
                                    '[1/31/2024]
                                    oSymbolProperty.DrawBalloon(objId, False)

                                    ' Here the accessory collection is also checked for Nothing
                                    ' before it is counted.
                                    If Not HyDSymbol Is Nothing AndAlso Not HyDSymbol.Accessories Is Nothing Then
                                        Dim oAccessories As HyDrawSystem.Accessories = HyDSymbol.Accessories
                                        For i As Integer = 0 To oAccessories.Count - 1
                                            ChangeAttributeTextHeight(acTrans, oSubsys, rsltTextHeight, "AccessoryID" & i)
                                            If symbolVisibleAccessoryID Then
                                                oSymbolProperty.DrawAccssryBalloon(objId, True, "AccessoryID" & i, False)
                                            End If
                                        Next
                                    End If
                                End If
                            End If

                            ' Covers the hose-only selection (UpdateItemID off), which the block
                            ' above skips entirely; for example, the "Hose" keyword reaches only
                            ' this branch.
                            If UpdateHoseID = True And UpdateItemID = False Then
                                '[8/18/2021]
                                If oSymbolProperty.IsHose(blkRef) Then
                                    ChangeAttributeTextHeight(acTrans, oSubsys, rsltTextHeight, "Item#")
                                    oSymbolProperty.DrawBalloon(objId, False)

                                    If Not HyDSymbol Is Nothing Then
                                        Dim oAccessories As HyDrawSystem.Accessories = HyDSymbol.Accessories
                                        For i As Integer = 0 To oAccessories.Count - 1
                                            ChangeAttributeTextHeight(acTrans, oSubsys, rsltTextHeight, "AccessoryID" & i)
                                            If symbolVisibleAccessoryID Then
                                                oSymbolProperty.DrawAccssryBalloon(objId, True, "AccessoryID" & i, False)
                                            End If
                                        Next
                                    End If
                                End If
                            End If


                            ' Display properties come from the system model, so symbols that are
                            ' not found in the model get no property-text change.
                            If UpdatePropertyText Then
                                ''[1/31/2024]
                                ''Update Property Text
                                If HyDSymbol IsNot Nothing Then
                                    ' AccessoryID is excluded because accessory tags are resized
                                    ' through the indexed item-ID loops above.
                                    For Each propitem As HyDrawSystem.DisplayPropertySpec In HyDSymbol.Symbol.DisplayProperties
                                        If propitem.InternalName <> "AccessoryID" Then
                                            ChangeAttributeTextHeight(acTrans, oSubsys, rsltTextHeight, propitem.InternalName)
                                        End If
                                    Next
                                End If

                            End If

                            ' The solenoid helper matches tags by substring, so it can resize
                            ' several attributes on one reference.
                            If UpdateSolenoidText Then
                                ''[1/31/2024]
                                ''Update Solenoid Text
                                ChangeSolenoidTextHeight(acTrans, oSubsys, rsltTextHeight)
                            End If

                            If UpdatePortName Then
                                ' Port text uses the scale-adjusted height, while the attribute
                                ' helpers above receive the raw height.
                                ChangePortTextHeight(acTrans, oSubsys, GetHeightAccordingToUnit(oSubsys, rsltTextHeight))
                            End If


                            ' Children are processed only for valid subsystems and only when the
                            ' user asked to include them; they receive the scale-adjusted height.
                            If oSymbolProperty.IsValidSubSystem(oSubsys) Then
                                If IncludeChildItems Then
                                    ChangeTextHeightForChildItems(acdoc, oSymbolProperty, acTrans, oSubsys, GetHeightAccordingToUnit(oSubsys, rsltTextHeight), IncludeChildItems, UpdateItemID, UpdatePropertyText, UpdateSolenoidText, UpdateHoseID, UpdatePortName)
                                End If
                            End If

                            ' RecordGraphicsModified needs write access; it flags the reference
                            ' for redisplay so changes made inside its definition become visible.
                            oSubsys.UpgradeOpen()
                            oSubsys.RecordGraphicsModified(True)
                            oSubsys.DowngradeOpen()

                        ElseIf TypeOf blkRef Is Autodesk.AutoCAD.DatabaseServices.Polyline Then
                            Dim blkRefPoly As Autodesk.AutoCAD.DatabaseServices.Polyline
                            blkRefPoly = CType(blkRef, Autodesk.AutoCAD.DatabaseServices.Polyline)

                            ' Envelope polylines store their text through the symbol helper,
                            ' addressed by the same "ItemID", "AccessoryIDn" and property names.
                            If oSymbolProperty.IsEnvelope(blkRefPoly) = True Then
                                Dim hyDrawsystemSymbol As HyDrawSystem.Envelope
                                hyDrawsystemSymbol = HyDrawCAD_ObjectsManager.HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(blkRefPoly.Handle.Value.ToString)
                                If UpdateItemID Then
                                    '[2/27/2024] Change Item ID in Envelop -> ChangeTextHeight command support
                                    oSymbolProperty.UpdateEnvelopeDisplayTextHeight(blkRefPoly.ObjectId, "ItemID", rsltTextHeight)

                                    If Not hyDrawsystemSymbol Is Nothing Then
                                        Dim componentAccessories As HyDrawSystem.Accessories = hyDrawsystemSymbol.Accessories
                                        For i As Integer = 0 To componentAccessories.Count - 1
                                            oSymbolProperty.UpdateEnvelopeDisplayTextHeight(blkRefPoly.ObjectId, "AccessoryID" & i, rsltTextHeight)

                                            ' The two Boolean arguments select the envelope
                                            ' balloon type for a top-level item; the child path
                                            ' passes True for the first argument.
                                            Dim balloonType As HyDrawCAD2021_Utility.Settings.EnumBalloonType = oSymbolProperty.GetBalloonType(blkRefPoly.ObjectId, False, True)
                                            ' Accessory balloons are redrawn only for accessories
                                            ' whose model marks ShowItemID.
                                            If componentAccessories.Item(i).ShowItemID Then
                                                oSymbolProperty.DrawEnvelopeAccssryBalloon(acTrans, blkRefPoly, "AccessoryID" & i, balloonType)
                                            End If
                                        Next
                                    End If
                                End If

                                If UpdatePropertyText Then

                                    '' Update Property Text
                                    If Not hyDrawsystemSymbol Is Nothing Then

                                        For Each propitem As HyDrawSystem.DisplayPropertySpec In hyDrawsystemSymbol.Symbol.DisplayProperties
                                            If Not propitem.InternalName = "AccessoryID" Then
                                                '[2/27/2024]
                                                oSymbolProperty.UpdateEnvelopeDisplayTextHeight(blkRefPoly.ObjectId, propitem.InternalName, rsltTextHeight)
                                            End If
                                        Next
                                    End If
                                End If

                            Else
                                ' Polylines that are neither envelopes nor connectors fall through
                                ' without changes.
                                If oSymbolProperty.IsHyDrawConnector(blkRefPoly) Then
                                    Dim hyDrawsystemSymbol As HyDrawSystem.Connection
                                    hyDrawsystemSymbol = HyDrawCAD_ObjectsManager.HyDrawObjectsManager.ActiveHydrawSystem.GetItembyID(blkRefPoly.Handle.Value.ToString)

                                    If UpdateItemID Then
                                        '[2/27/2024] Change Item ID in HydConnection -> ChangeTextHeight command support - HydConnection
                                        oConnectionProperties.UpdateDisplayTextHeight(blkRefPoly, "ItemID", rsltTextHeight)
                                        If Not hyDrawsystemSymbol Is Nothing Then
                                            Dim componentAccessories As HyDrawSystem.Accessories = hyDrawsystemSymbol.Accessories
                                            For i As Integer = 0 To componentAccessories.Count - 1
                                                oConnectionProperties.UpdateDisplayTextHeight(blkRefPoly, "AccessoryID" & i, rsltTextHeight)

                                                ' The connector call passes the opposite Boolean
                                                ' pair to the envelope call, selecting the connector
                                                ' balloon type.
                                                Dim balloonType As HyDrawCAD2021_Utility.Settings.EnumBalloonType = oSymbolProperty.GetBalloonType(blkRefPoly.ObjectId, True, False)
                                                If componentAccessories.Item(i).ShowItemID Then
                                                    oSymbolProperty.DrawAccssryBalloon(blkRefPoly.ObjectId, "AccessoryID" & i, balloonType)
                                                End If
                                            Next
                                        End If
                                    End If

                                    If UpdatePropertyText Then

                                        ''Update Property Text
                                        If Not hyDrawsystemSymbol Is Nothing Then
                                            For Each propitem As HyDrawSystem.DisplayPropertySpec In hyDrawsystemSymbol.Symbol.DisplayProperties
                                                If Not propitem.InternalName = "AccessoryID" Then
                                                    oConnectionProperties.UpdateDisplayTextHeight(blkRefPoly, propitem.InternalName, rsltTextHeight)
                                                End If
                                            Next
                                        End If
                                    End If
                                End If

                            End If

                        End If
                    Next objId
                    ' Commit runs only after every selected id has been processed.
                    acTrans.Commit()

                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' Any AutoCAD runtime exception aborts the whole transaction, discarding
                    ' changes already made to earlier objects in the loop.
                    acTrans.Abort()
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Visits only the entities directly inside the subsystem's definition; it does not call
    ''' itself, so references nested deeper are not reached. Nested block references get the same
    ''' attribute steps as top-level ones, and nested envelope and connector polylines get their
    ''' display text resized.
    ''' </summary>
    Private Sub ChangeTextHeightForChildItems(acDoc As Autodesk.AutoCAD.ApplicationServices.Document,
                                              oSymbolProperty As HyDrawCAD_InsertSymbol.SymbolProperty,
                                              acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction,
                                              oSubSys As Autodesk.AutoCAD.DatabaseServices.BlockReference,
                                              rsltTextHeight As String,
                                              IncludeChildItems As Boolean,
                                              UpdateItemID As Boolean,
                                              UpdatePropertyText As Boolean,
                                              UpdateSolenoidText As Boolean,
                                              UpdateHoseID As Boolean,
                                              updatePortName As Boolean)

        '[4/29/2023][Bug]
        Dim btrecord As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = acTrans.GetObject(oSubSys.BlockTableRecord, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
        ' The enumerator yields entity ids of the definition, which the caller may already have
        ' replaced with a private copy.
        Dim btrecEnum As Autodesk.AutoCAD.DatabaseServices.BlockTableRecordEnumerator = btrecord.GetEnumerator()

        ' Each entity is opened for read, and nested references are upgraded only for the
        ' definition swap.
        While btrecEnum.MoveNext()
            Dim oTempdbObject As Autodesk.AutoCAD.DatabaseServices.DBObject = acTrans.GetObject(btrecEnum.Current, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
            If TypeOf oTempdbObject Is Autodesk.AutoCAD.DatabaseServices.BlockReference Then
                Dim oBlkref As Autodesk.AutoCAD.DatabaseServices.BlockReference = CType(oTempdbObject, Autodesk.AutoCAD.DatabaseServices.BlockReference)

                ' The child's definition is copied under the same rule as the top level, but here
                ' it happens on every call, whichever flags are set.
                oBlkref.UpgradeOpen()
                Dim btrecord1 As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = acTrans.GetObject(oBlkref.BlockTableRecord, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

                ' As at the top level, valid subsystems get a copy whenever any reference exists,
                ' and other blocks only when more than one reference shares the definition.
                If oSymbolProperty.IsValidSubSystem(oBlkref) Then
                    If btrecord1.GetBlockReferenceIds(True, False).Count > 0 Then
                        Dim newtempDB As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database.Wblock(btrecord1.ObjectId)
                        Dim ExtractedbtrecordId As Autodesk.AutoCAD.DatabaseServices.ObjectId = acDoc.Database.Insert(String.Empty, newtempDB, True)
                        oBlkref.BlockTableRecord = ExtractedbtrecordId
                        btrecord1 = acTrans.GetObject(ExtractedbtrecordId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                        btrecord1.Name = Guid.NewGuid.ToString
                        newtempDB.Dispose()
                    End If
                Else
                    If btrecord1.GetBlockReferenceIds(True, False).Count > 1 Then
                        Dim newtempDB As Autodesk.AutoCAD.DatabaseServices.Database = acDoc.Database.Wblock(btrecord1.ObjectId)
                        Dim ExtractedbtrecordId As Autodesk.AutoCAD.DatabaseServices.ObjectId = acDoc.Database.Insert(String.Empty, newtempDB, True)
                        oBlkref.BlockTableRecord = ExtractedbtrecordId
                        btrecord1 = acTrans.GetObject(ExtractedbtrecordId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                        btrecord1.Name = Guid.NewGuid.ToString
                        newtempDB.Dispose()
                    End If
                End If
                oBlkref.DowngradeOpen()

                ' Unlike the top level, children are not split into hoses and non-hoses here: any
                ' child gets its item ID changed when UpdateItemID is set.
                If UpdateItemID Then
                    ChangeAttributeTextHeight(acTrans, oBlkref, rsltTextHeight, "Item#")
                    oSymbolProperty.DrawBalloonForSubsystemChild(oBlkref.ObjectId)

                    ' Accessories are read from the child reference itself rather than from the
                    ' system model, so the loop depends only on what ReadAccessory returns.
                    Dim oAccessories As HyDrawSystem.Accessories = oSymbolProperty.ReadAccessory(oBlkref)
                    For i As Integer = 0 To oAccessories.Count - 1
                        ChangeAttributeTextHeight(acTrans, oBlkref, rsltTextHeight, "AccessoryID" & i)
                        oSymbolProperty.DrawAccssryBalloonForSubsystemChild(oBlkref.ObjectId, "AccessoryID" & i)
                    Next
                End If

                ' A hose child is resized a second time when both UpdateItemID and UpdateHoseID
                ' are set; the result is the same height.
                If UpdateHoseID = True And oSymbolProperty.IsHose(oBlkref) Then
                    ChangeAttributeTextHeight(acTrans, oBlkref, rsltTextHeight, "Item#")
                    oSymbolProperty.DrawBalloonForSubsystemChild(oBlkref.ObjectId)
                    Dim oAccessories As HyDrawSystem.Accessories = oSymbolProperty.ReadAccessory(oBlkref)
                    For i As Integer = 0 To oAccessories.Count - 1
                        ChangeAttributeTextHeight(acTrans, oBlkref, rsltTextHeight, "AccessoryID" & i)
                        oSymbolProperty.DrawAccssryBalloonForSubsystemChild(oBlkref.ObjectId, "AccessoryID" & i)
                    Next
                End If

                If UpdatePropertyText Then

                    ' A fresh Component is filled by ReadData from the child reference and
                    ' supplies the display property list.
                    Dim objSymb As New HyDrawSystem.Component
                    oSymbolProperty.ReadData(oBlkref, objSymb)

                    For Each propitem As HyDrawSystem.DisplayPropertySpec In objSymb.Symbol.DisplayProperties
                        If Not propitem.InternalName = "AccessoryID" Then
                            ChangeAttributeTextHeight(acTrans, oBlkref, rsltTextHeight, propitem.InternalName)
                        End If
                    Next
                End If

                If UpdateSolenoidText Then
                    ChangeSolenoidTextHeight(acTrans, oBlkref, rsltTextHeight)
                End If

                If updatePortName Then
                    ' The height here was already scale-adjusted by the caller, and it is not
                    ' adjusted again for the child's own scale.
                    ChangePortTextHeight(acTrans, oBlkref, rsltTextHeight)
                End If
            ElseIf TypeOf oTempdbObject Is Autodesk.AutoCAD.DatabaseServices.Polyline Then
                ' The Polyline assignment relies on an implicit narrowing conversion, which the
                ' preceding TypeOf check makes valid.
                Dim oTempPoly As Autodesk.AutoCAD.DatabaseServices.Polyline = oTempdbObject

                If oSymbolProperty.IsEnvelope(oTempPoly) = True Then
                    If UpdateItemID Then
                        '[2/27/2024]
                        oSymbolProperty.UpdateEnvelopeDisplayTextHeightForChild(oTempPoly.ObjectId, "ItemID", rsltTextHeight)
                        ' Child envelopes read accessories from the entity and redraw every
                        ' accessory balloon, without checking ShowItemID as the top level does.
                        Dim oAccessories As HyDrawSystem.Accessories = oSymbolProperty.ReadAccessory(oTempPoly)
                        For i As Integer = 0 To oAccessories.Count - 1
                            '[2/27/2024]
                            oSymbolProperty.UpdateEnvelopeDisplayTextHeightForChild(oTempPoly.ObjectId, "AccessoryID" & i, rsltTextHeight)

                            ' The first Boolean is True here, unlike the top-level envelope call,
                            ' which selects the balloon type for a child.
                            Dim balloonType As HyDrawCAD2021_Utility.Settings.EnumBalloonType = oSymbolProperty.GetBalloonType(oTempPoly.ObjectId, True, True)
                            oSymbolProperty.DrawEnvelopeAccssryBalloonForChild(acTrans, oTempPoly, "AccessoryID" & i, balloonType)
                        Next

                    End If

                    ' Property text on a child envelope is written through the top-level envelope
                    ' update method, while its item ID uses the child variant.
                    If UpdatePropertyText Then
                        Dim objSymb As New HyDrawSystem.Envelope
                        oSymbolProperty.ReadData(oTempPoly, objSymb)
                        For Each propitem As HyDrawSystem.DisplayPropertySpec In objSymb.Symbol.DisplayProperties
                            If Not propitem.InternalName = "AccessoryID" Then
                                '[2/27/2024]
                                oSymbolProperty.UpdateEnvelopeDisplayTextHeight(oTempPoly.ObjectId, propitem.InternalName, rsltTextHeight)
                            End If
                        Next

                    End If

                Else
                    '[2/27/2024]
                    If oSymbolProperty.IsHyDrawConnector(oTempPoly) Then
                        ' A connection helper is created for each nested connector and released at
                        ' the end of its branch.
                        Dim oConnectionProperties As New HyDrawCAD_Connections.ConnectionProperties(acDoc)
                        If UpdateItemID Then
                            '[2/27/2024]
                            oConnectionProperties.UpdateDisplayTextHeight(oTempPoly, "ItemID", rsltTextHeight)

                            ' The accessory count comes from the polyline's own data, and each
                            ' indexed tag and its balloon is updated in turn.
                            Dim oAccessories As HyDrawSystem.Accessories = oSymbolProperty.ReadAccessory(oTempPoly)
                            For i As Integer = 0 To oAccessories.Count - 1
                                '[2/27/2024]
                                oConnectionProperties.UpdateDisplayTextHeight(oTempPoly, "AccessoryID" & i, rsltTextHeight)

                                Dim balloonType As HyDrawCAD2021_Utility.Settings.EnumBalloonType = oSymbolProperty.GetBalloonType(oTempPoly.ObjectId, True, False)
                                oSymbolProperty.DrawAccssryBalloonForSubsystemChild(oTempPoly.ObjectId, "AccessoryID" & i, balloonType)
                            Next

                        End If

                        If UpdatePropertyText Then
                            ' Update Property Text
                            Dim oConnection As New HyDrawSystem.Connection
                            ' ReadData fills the new Connection in place, and its display
                            ' properties drive the property-text loop.
                            oConnectionProperties.ReadData(oTempPoly, oConnection)

                            If Not oConnection Is Nothing Then
                                For Each propitem As HyDrawSystem.DisplayPropertySpec In oConnection.Symbol.DisplayProperties
                                    If Not propitem.InternalName = "AccessoryID" Then
                                        '[2/27/2024]
                                        oConnectionProperties.UpdateDisplayTextHeight(oTempPoly, propitem.InternalName, rsltTextHeight)
                                    End If
                                Next
                            End If

                        End If

                        oConnectionProperties = Nothing
                    End If

                End If
            End If
        End While

        ' After all children are edited, the parent subsystem is flagged for redisplay so its
        ' nested changes show.
        oSubSys.UpgradeOpen()
        oSubSys.RecordGraphicsModified(True)
        oSubSys.DowngradeOpen()
    End Sub

    'If Text height typed with 508 then it needs to change according to Local Drawing unit
    Private Function GetHeightAccordingToUnit(blkRef As Autodesk.AutoCAD.DatabaseServices.BlockReference, rsltTextHeight As String) As String

        ' Returns the height divided by the absolute X scale, rounded to 2 places in metric
        ' drawings; for example, "2.5" on a reference scaled -2 gives 1.25, and "1" at scale 3
        ' gives 0.333..., which metric rounds to 0.33.
        Try
            ' Abs makes a mirrored reference (negative X scale) yield a positive height.
            Dim d_scale As Double = Math.Abs(blkRef.ScaleFactors.X)
            ' Text inside a scaled reference is scaled again on display, so dividing makes the
            ' displayed height match the value the user entered.
            rsltTextHeight = CStr(CDbl(rsltTextHeight) / d_scale)
            If oHydwUtility.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kMetric Then
                ' Decimal rounding keeps exactly two fractional digits; Math.Round on Decimal
                ' rounds a midpoint to the even digit by default.
                rsltTextHeight = Math.Round(Decimal.Parse(rsltTextHeight), 2)
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

        ' If an AutoCAD runtime exception occurs, the value is returned as it stood when the
        ' exception was raised.
        Return rsltTextHeight
    End Function

    ''' <summary>
    ''' Reads the height of the first attribute tagged ITEM# (case-insensitive) on the given
    ''' reference and returns it as a string, or String.Empty when none is found or the object
    ''' cannot be read as a block reference.
    ''' </summary>
    Private Function GetTextHeight(objid As Autodesk.AutoCAD.DatabaseServices.ObjectId) As String
        Dim acdoc As Autodesk.AutoCAD.ApplicationServices.Document =
        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = acdoc.Database.TransactionManager.StartTransaction
            Try
                Dim blkRef As Autodesk.AutoCAD.DatabaseServices.BlockReference =
                acTrans.GetObject(objid, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim attRefColl As Autodesk.AutoCAD.DatabaseServices.AttributeCollection = blkRef.AttributeCollection
                ' Attributes are checked in collection order, and the first match wins.
                For Each attrId As Autodesk.AutoCAD.DatabaseServices.ObjectId In attRefColl
                    Dim attRef As Autodesk.AutoCAD.DatabaseServices.AttributeReference =
                acTrans.GetObject(attrId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    If attRef.Tag.ToUpperInvariant = "ITEM#" Then
                        ' The Double height is converted to String on return; leaving the Using
                        ' block disposes the transaction.
                        Return attRef.Height
                    End If
                Next
                acTrans.Commit()
            Catch ex As Exception
                acTrans.Abort()
            End Try
        End Using
        ' Reached when no ITEM# attribute exists or when the catch aborted the transaction.
        Return String.Empty
    End Function


    ''' <summary>
    ''' Sets the height of the first attribute whose tag matches ItemName, ignoring case; a string
    ''' height from the callers is converted to Double here, and a reference with no matching tag is
    ''' left unchanged.
    ''' </summary>
    Private Sub ChangeAttributeTextHeight(acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction,
                                                     blkRef As Autodesk.AutoCAD.DatabaseServices.BlockReference,
                                                     TextHeight As Double,
                                                     ItemName As String)
        Dim attRefColl As Autodesk.AutoCAD.DatabaseServices.AttributeCollection = blkRef.AttributeCollection
        For Each attrId As Autodesk.AutoCAD.DatabaseServices.ObjectId In attRefColl
            Dim attRef As Autodesk.AutoCAD.DatabaseServices.AttributeReference =
            acTrans.GetObject(attrId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            ' Every attribute is opened for write while it is searched, including ones that do not
            ' match.
            If attRef.Tag.ToUpperInvariant = ItemName.ToUpperInvariant Then
                attRef.Height = TextHeight
                ' AdjustAlignment recomputes the text position for the working database, so
                ' non-left-justified text stays anchored after the height changes.
                attRef.AdjustAlignment(Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase)
                ' Only the first matching tag is changed; duplicate tags after it keep their
                ' height.
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Resizes every attribute whose upper-cased tag contains "ID" or "FUNCTION" but not
    ''' "ACCESSORY"; for example, "SOL_ID" and "FUNCTION1" change, while "ACCESSORYID0" does not.
    ''' </summary>
    Private Sub ChangeSolenoidTextHeight(acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction,
                                                 blkRef As Autodesk.AutoCAD.DatabaseServices.BlockReference,
                                                 TextHeight As Double)
        Dim attRefColl As Autodesk.AutoCAD.DatabaseServices.AttributeCollection = blkRef.AttributeCollection
        For Each attrId As Autodesk.AutoCAD.DatabaseServices.ObjectId In attRefColl
            Dim attRef As Autodesk.AutoCAD.DatabaseServices.AttributeReference =
            acTrans.GetObject(attrId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            ' Or evaluates both Contains calls; the match is a substring match, so any tag
            ' containing ID, such as an item-ID-style tag, is also resized.
            If attRef.Tag.ToUpperInvariant.Contains("ID".ToUpperInvariant) Or attRef.Tag.ToUpperInvariant.Contains("Function".ToUpperInvariant) Then
                If Not attRef.Tag.ToUpperInvariant.Contains("Accessory".ToUpperInvariant) Then
                    attRef.Height = TextHeight
                    attRef.AdjustAlignment(Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Edits the reference's block definition: for each nested reference named exactly "Port",
    ''' attributes with non-blank text get the new height, so every reference sharing that
    ''' definition shows the change.
    ''' </summary>
    Private Sub ChangePortTextHeight(acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction,
                                                blkRef As Autodesk.AutoCAD.DatabaseServices.BlockReference,
                                                TextHeight As String)
        ' The definition and its entities are opened for write even when nothing in them is a
        ' port.
        Dim btrecord As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = acTrans.GetObject(blkRef.BlockTableRecord, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
        Dim btrecEnum As Autodesk.AutoCAD.DatabaseServices.BlockTableRecordEnumerator = btrecord.GetEnumerator
        While btrecEnum.MoveNext
            Dim oTempdbObject As Autodesk.AutoCAD.DatabaseServices.Entity = acTrans.GetObject(btrecEnum.Current, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            If TypeOf oTempdbObject Is Autodesk.AutoCAD.DatabaseServices.BlockReference Then
                Dim HiosBlock As Autodesk.AutoCAD.DatabaseServices.BlockReference = CType(oTempdbObject, Autodesk.AutoCAD.DatabaseServices.BlockReference)
                ' The name comparison is case-sensitive, so only a nested block named exactly
                ' "Port" qualifies.
                If HiosBlock.Name.Equals("Port") Then
                    Dim attRefColl As Autodesk.AutoCAD.DatabaseServices.AttributeCollection = HiosBlock.AttributeCollection
                    For Each attrId As Autodesk.AutoCAD.DatabaseServices.ObjectId In attRefColl
                        Dim attRef As Autodesk.AutoCAD.DatabaseServices.AttributeReference =
                        acTrans.GetObject(attrId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                        ' Blank or whitespace-only port labels keep their height.
                        If attRef.TextString.Trim <> String.Empty Then
                            ' The string height is converted to Double when it is assigned.
                            attRef.Height = TextHeight
                            attRef.AdjustAlignment(Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase)
                        End If
                    Next
                End If
            End If
        End While
    End Sub

End Class
