' Keeps a CAD entity's drawing annotations in step with its system object. One handler reacts to
' display-state changes and the other to item ID changes, updating display text, balloons and
' accessory labels. Both handlers return early while certain commands run. Otherwise they lock the
' document, find the entity from the symbol's shape ID handle and reload drawing settings. They
' end by refreshing the screen and calling UpdateActiveHyDrawSystem for that entity. A helper
' joins the binary chunks of a result buffer into one byte array and turns it into a string.
#Region " Imports "
Imports System.Collections.Generic
Imports System.Windows.Forms

Imports Vol = Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.Windows
Imports System.Drawing
Imports System.ComponentModel

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Imports Autodesk.AutoCAD.Runtime

Imports org.mariuszgromada.math.mxparser
Imports Autodesk.AutoCAD.ApplicationServices.Core

Imports System.Math

Imports HyDrawSystem
Imports HyDrawSystem.HyDrawSystem
Imports HyDrawSystem.Enumeration
Imports System.Runtime.InteropServices.Marshal
Imports HyDrawCAD2021_Utility

Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_ObjectsManager
Imports HyDrawCAD_ObjectsManager.HyDrawObjectsManager
Imports HyDrawCAD2021_UnitConverter
Imports HyDrawCAD2021_UnitConverter.CUnitConversion
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports Microsoft.WindowsAPICodePack.Dialogs.Controls
Imports HyDrawCAD2021_SymbolLib_DataInterface.InsertSymbolLibDeclaration
Imports HyDrawCAD_Connections
Imports VestCommonDialog
Imports RenneRo
Imports Microsoft.WindowsAPICodePack
Imports HyDrawCAD_DataInterface.DataInterface
#End Region

Partial Public Class PropertyManager
    Inherits System.Windows.Forms.UserControl

#Region "--------------- Events ---------------------"

    ''' <summary>
    ''' Shows or hides one property's text on the entity, chosen by the property's internal name.
    ''' Accessory IDs, the ferrule number and all other properties each follow their own path, split
    ''' further by connector, envelope or other entity.
    ''' </summary>
    Private Sub oHydrwSystem_ObjectDisplayStateChanged(sender As Object, e As ObjectDiaplayStateChangedEventArgs) Handles oHydrwSystem.ObjectDisplayStateChanged
        ' The upper-cased comparison makes the command name check case-insensitive, so no drawing
        ' change is made from this event while SHOWHIDEPROPS is running.
        If oDocument.CommandInProgress.ToUpper.Equals("SHOWHIDEPROPS") Then
            Exit Sub
        End If

        ' Drawing edits made from an event need a document lock; the Using block releases it even
        ' when a call inside throws.
        Using l As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite,
                                                         "EditProperty",
                                                         "EditProperty",
                                                         False)
            Dim strShapeID As String = e.ObjectChanged.Symbol.ShapeID
            Dim oEntity As Entity = GetEntityFromHandle(strShapeID)
            DrgSetting = CUtility.ReadData(oDocument)
            Dim dTextSize As Double = DrgSetting.DisplayTextSize
            ' The gap is 5 unless the drawing unit is metric, where the smaller value is used. It
            ' only reaches AddDisplayProperties in the last branch.
            Dim dTextGap As Double = 5
            If DrgSetting.DrawingUnit = Settings.EnumUnitType.kMetric Then
                dTextGap = 0.19685039370078738
            End If

            ' Each accessory gets its own label keyed by internal name plus index. With two
            ' accessories the keys are "AccessoryID0" and "AccessoryID1". With no accessories the
            ' loop body never runs.
            If e.PropertyChanged.InternalName = "AccessoryID" Then
                For i As Integer = 0 To e.ObjectChanged.Accessories.count - 1
                    ' For connectors, work happens only when the state is Visible. Existing text
                    ' is shown; missing text is created from the accessory's ItemID with offset
                    ' 0.25. Hiding a connector's accessory text reaches only the balloon deletion
                    ' below.
                    If oSymbolProperty.IsHyDrawConnector(oEntity) Then
                        If e.PropertyChanged.Visible = DisplayState.Visible Then
                            If oSymbolProperty.DisplayTextExist(oEntity.Id, e.PropertyChanged.InternalName + CStr(i)) Then
                                oSymbolProperty.ShowHideDisplayText(oEntity.Id, e.PropertyChanged.InternalName + CStr(i), e.PropertyChanged.Visible)
                            Else
                                oSymbolProperty.AddOtherDisplayPropertyText(oEntity.Id, e.PropertyChanged.DispalyName + CStr(i), e.PropertyChanged.InternalName + CStr(i),
                                                                             CStr(e.ObjectChanged.Accessories.Item(i).ItemID.Value),
                                                                             dTextSize, True, 0.25)
                            End If
                        End If
                    ElseIf oSymbolProperty.IsEnvelope(oEntity) Then
                        ' For envelopes, existing text is shown or hidden, and missing text is
                        ' created only when the state is Visible.
                        If e.PropertyChanged.Visible = DisplayState.Visible Then
                            If oSymbolProperty.EnvelopeDisplayTextExist(oEntity.Id, e.PropertyChanged.InternalName + CStr(i)) Then
                                oSymbolProperty.ShowHideEnvelopeDisplayText(oEntity.Id, e.PropertyChanged.InternalName + CStr(i), True)
                            Else
                                oSymbolProperty.AddEnvelopeAcessoryItemID(oEntity.Id, i, CStr(e.ObjectChanged.Accessories.Item(i).ItemID.Value),
                                                                              dTextSize, True)
                            End If
                        Else
                            If oSymbolProperty.EnvelopeDisplayTextExist(oEntity.Id, e.PropertyChanged.InternalName + CStr(i)) Then
                                oSymbolProperty.ShowHideEnvelopeDisplayText(oEntity.Id, e.PropertyChanged.InternalName + CStr(i), False)
                            End If
                        End If
                    Else
                        ' For other entities, existing text takes the requested state; otherwise
                        ' AddAccessoryItemIDText places the accessory's ItemID.
                        If oSymbolProperty.DisplayTextExist(oEntity.Id, e.PropertyChanged.InternalName + CStr(i)) Then
                            oSymbolProperty.ShowHideDisplayText(oEntity.Id, e.PropertyChanged.InternalName + CStr(i), e.PropertyChanged.Visible)
                        Else
                            oSymbolProperty.AddAccessoryItemIDText(oEntity.Id, i, CStr(e.ObjectChanged.Accessories.Item(i).ItemID.Value), dTextSize, True)
                        End If
                    End If

                    ' Balloons follow the same index keys for every entity type: drawn in the
                    ' drawing's accessory balloon style when visible, deleted otherwise.
                    If e.PropertyChanged.Visible = DisplayState.Visible Then
                        oSymbolProperty.DrawAccssryBalloon(oEntity.Id, "AccessoryID" + CStr(i), DrgSetting.AccessoryBalloonType)
                    Else
                        oSymbolProperty.DeleteAccssryBalloon(oEntity.Id, "AccessoryID" + CStr(i))
                    End If
                Next
            ElseIf e.PropertyChanged.InternalName = "ItemID" Then
            ElseIf e.PropertyChanged.InternalName = "FerruleNumber" Then
                ' The ferrule number is a single, unindexed text. When it does not exist yet it is
                ' created from the symbol's FerruleID with offset 0.2.
                If oSymbolProperty.DisplayTextExist(oEntity.Id, e.PropertyChanged.InternalName) Then
                    oSymbolProperty.ShowHideDisplayText(oEntity.Id, e.PropertyChanged.InternalName, e.PropertyChanged.Visible)
                Else
                    Dim sFerruleID As String = String.Empty
                    sFerruleID = e.ObjectChanged.Symbol.FerruleID.Value
                    oSymbolProperty.AddOtherDisplayPropertyText(oEntity.Id, e.PropertyChanged.DispalyName, e.PropertyChanged.InternalName, sFerruleID, dTextSize, True, 0.2)
                End If
            Else
                ' The style ID stays empty and is passed as is to AddDisplayProperties.
                Dim sStyleID As String = String.Empty
                If oSymbolProperty.IsHyDrawConnector(oEntity) Then
                    ' The assignment converts the changed object to a Connection at run time, so
                    ' in this branch ObjectChanged must be a Connection.
                    Dim oConnection As HyDrawSystem.Connection = e.ObjectChanged
                    ' ModelData is checked before DesignData, so a property in both is refreshed
                    ' from ModelData. A property in neither gets no value refresh, but its text is
                    ' still shown or hidden below.
                    If oConnection.ModelData.PropertyExists(e.PropertyChanged.InternalName) Then
                        Dim oProperty As PropertySpec = oConnection.ModelData.Item(e.PropertyChanged.InternalName)

                        oConnectionProperty.UpdateDisplayPropertyValue(oConnection, oEntity.ObjectId, oProperty)

                    ElseIf oConnection.DesignData.PropertyExists(e.PropertyChanged.InternalName) Then
                        Dim oProperty As PropertySpec = oConnection.DesignData.Item(e.PropertyChanged.InternalName)

                        oConnectionProperty.UpdateDisplayPropertyValue(oConnection, oEntity.ObjectId, oProperty)
                    End If
                    oConnectionProperty.ShowHideDisplayText(oEntity, e.PropertyChanged, e.PropertyChanged.Visible)
                ElseIf oSymbolProperty.IsEnvelope(oEntity) Then
                    Dim oChildEntity As Entity
                    ' In reference edit mode the child entity found from the parent's origin
                    ' carries the text. Otherwise oChildEntity stays Nothing and the envelope
                    ' itself is used.
                    Dim IsRefEdit As Boolean = oSymbolProperty.IsRefEditMode(oDocument)
                    If IsRefEdit = True Then
                        oChildEntity = oSymbolProperty.ReadChildDataUsingParentOrigin(oEntity, oDocument)
                    End If
                    If e.PropertyChanged.Visible = DisplayState.Visible Then
                        If Not oChildEntity Is Nothing Then
                            oSymbolProperty.ShowHideEnvelopeDisplayTextNew(oChildEntity, e.PropertyChanged, True, e.PropertyChanged.InternalName)
                        Else
                            oSymbolProperty.ShowHideEnvelopeDisplayText(oEntity, e.PropertyChanged, True)
                        End If
                    Else
                        If Not oChildEntity Is Nothing Then
                            oSymbolProperty.ShowHideEnvelopeDisplayTextNew(oChildEntity, e.PropertyChanged, False, e.PropertyChanged.InternalName)
                        Else
                            oSymbolProperty.ShowHideEnvelopeDisplayText(oEntity, e.PropertyChanged, False)
                        End If
                    End If
                Else
                    ' Existing text has its value refreshed before being shown or hidden, so it
                    ' shows the current value. Missing text is created from the entity's component
                    ' type and application type ID.
                    If oSymbolProperty.DisplayTextExist(oEntity.Id, e.PropertyChanged.InternalName) Then

                        oSymbolProperty.UpdateDisplayPropertyValue(e.ObjectChanged, oEntity.ObjectId, e.PropertyChanged.InternalName)

                        oSymbolProperty.ShowHideDisplayText(oEntity.Id, e.PropertyChanged.InternalName, e.PropertyChanged.Visible)
                    Else
                        Dim strType As String = oSymbolProperty.GetComponentType(oEntity)
                        Dim intAppID As Integer = oSymbolProperty.GetApplicationTypeID(oEntity)
                        oSymbolProperty.AddDisplayProperties(oEntity.Id, e.PropertyChanged.InternalName, intAppID, strType, dTextSize, dTextGap, True, sStyleID, False, False, False)
                    End If
                End If
            End If

            ' The screen is redrawn before the active system is updated from the entity's
            ' ObjectId.
            oDocument.Editor.UpdateScreen()
            HyDrawObjectsManager.UpdateActiveHyDrawSystem(oEntity.ObjectId)
        End Using
    End Sub

    ''' <summary>
    ''' Applies a new item ID to the entity's text, balloon, accessory labels and saved last-used
    ''' ID, depending on whether the entity is a block reference or a polyline.
    ''' </summary>
    Private Sub oHydrwSystem_ObjectItemIDChanged(sender As Object, e As ObjectPropertyChangedEventArgs) Handles oHydrwSystem.ObjectItemIDChanged
        ' Nothing is done while ASSIGNITEMID or ASSIGNHOSEID runs.
        If oDocument.CommandInProgress.ToUpper.Equals("ASSIGNITEMID") Then
            Exit Sub
        ElseIf oDocument.CommandInProgress.ToUpper.Equals("ASSIGNHOSEID") Then
            Exit Sub
        End If

        Using l As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite,
                                                       "EditProperty",
                                                       "EditProperty",
                                                       False)
            ' A fresh SymbolProperty is built for each event and given the current
            ' CommandInProgress, which is cleared near the end of this handler.
            oSymbolProperty = New SymbolProperty(oDocument)
            oSymbolProperty.CommandInProgress = CommandInProgress
            Dim strShapeID As String = e.ObjectChanged.Symbol.ShapeID
            Dim oEntity As Entity = GetEntityFromHandle(strShapeID)
            DrgSetting = CUtility.ReadData(oDocument)
            Dim strNewValue As String = e.PropertyChanged.Value
            ' The changed object is kept untyped for UpdateAccessoryIDOnItemIDUpdate, which gets
            ' it together with the old and new values.
            Dim objTemp As Object = e.ObjectChanged
            ' Only block references and polylines are updated; any other entity type gets just the
            ' final refresh.
            If TypeOf oEntity Is BlockReference Then
                Dim sAssemblyID As String = oSymbolProperty.GetAssemblyID(oEntity.ObjectId)
                ' When the entity has a non-blank assembly ID and the settings display assembly
                ' IDs, the item ID goes through the assembly ID path. Otherwise it is written
                ' directly. Both routes then update the accessory IDs from the old value to the
                ' new one.
                If sAssemblyID.Trim <> "" And DrgSetting.DisplayAssemblyID Then
                    UpdateDrawingItemIDAsperAssemblyID(oEntity, sAssemblyID, sAssemblyID, strNewValue)
                    UpdateAccessoryIDOnItemIDUpdate(oEntity, objTemp, e.OldValue, strNewValue)
                Else
                    oSymbolProperty.UpadateItemID(oEntity, strNewValue)
                    UpdateAccessoryIDOnItemIDUpdate(oEntity, objTemp, e.OldValue, strNewValue)
                End If

                ' Port symbols and blank values are not saved as the last item ID used. The
                ' assembly route saves without the entity's Id.
                If Not (oSymbolProperty.IsPortSymbol(oEntity)) And Not strNewValue.Trim = String.Empty Then
                    If sAssemblyID.Trim <> "" And DrgSetting.DisplayAssemblyID Then
                        CUtility.SaveLastItemIDUsed(strNewValue, oDocument)
                    Else
                        CUtility.SaveLastItemIDUsed(oEntity.Id, strNewValue, oDocument)
                    End If

                    ' Settings are read again after the save, so the naming style check sees the
                    ' stored data.
                    DrgSetting = CUtility.ReadData(oDocument)

                    ' Under ISO naming the prefix is the text before the last dot: "A.B.12" gives
                    ' "A.B", "12" gives an empty prefix, and ".5" also gives an empty prefix
                    ' because the index must be above 0.
                    If DrgSetting.NamingStyle = Settings.EnumNamingStyle.kISOStyle Then
                        Dim strPrefix As String = String.Empty
                        Dim intDotIndex As Integer = strNewValue.LastIndexOf(".")
                        If intDotIndex > 0 Then
                            strPrefix = strNewValue.Substring(0, intDotIndex)
                        End If
                        CUtility.SaveISOPrefix(strPrefix, oDocument)
                    End If
                End If


                ' In reference edit mode the balloon type is read from the child entity and passed
                ' explicitly. Otherwise the DrawBalloon overload without a type is used.
                If oSymbolProperty.IsRefEditMode(oDocument) = True Then
                    Dim enBal As Entity = oSymbolProperty.ReadChildDataUsingParentOrigin(oEntity, oDocument)
                    Dim enumBallonType As Settings.EnumBalloonType = oSymbolProperty.GetBalloonType(enBal.Id, False, False)
                    oSymbolProperty.DrawBalloon(oEntity.Id, enumBallonType, False)
                Else
                    oSymbolProperty.DrawBalloon(oEntity.Id, False)
                End If

                ' For a valid subsystem, child assembly IDs are updated and the entity is flagged
                ' as graphically modified so it redraws. The entity is upgraded only if not
                ' already writable, and any exception in this step is ignored.
                If oSymbolProperty.IsValidSubSystem(oEntity) Then
                    oSymbolProperty.UpadateSubSystemChildAssemblyID(oEntity.Id)
                    Try
                        If oEntity.IsWriteEnabled = False Then
                            oEntity.UpgradeOpen()
                        End If
                        oEntity.RecordGraphicsModified(True)
                        oEntity.DowngradeOpen()
                    Catch

                    End Try
                End If


            ElseIf TypeOf oEntity Is Polyline Then
                ' Polylines have their item ID text forced visible before updating.
                e.PropertyChanged.Visible = True
                If oSymbolProperty.IsEnvelope(oEntity) Then

                    ' In reference edit mode the child primitive gets the text, the internal value
                    ' and the accessory update; otherwise the envelope itself does. In both cases
                    ' the text is shown only when the new value is non-empty.
                    If oSymbolProperty.IsRefEditMode(oDocument) = True Then
                        Dim enVlpPrimitve As Entity = oSymbolProperty.ReadChildDataUsingParentOrigin(oEntity, oDocument)
                        oSymbolProperty.UpdateEnvelopeDisplayTextNew(enVlpPrimitve.ObjectId, e.PropertyChanged.InternalName, e.PropertyChanged.Value)
                        If Not e.PropertyChanged.Value = String.Empty Then
                            oSymbolProperty.ShowHideEnvelopeDisplayText(enVlpPrimitve, e.PropertyChanged, True)
                        End If

                        oSymbolProperty.UpadateInternalPropertyValue(enVlpPrimitve, e.PropertyChanged)

                        UpdateAccessoryIDOnItemIDUpdate(enVlpPrimitve, objTemp, e.OldValue, strNewValue)
                    Else
                        oSymbolProperty.UpdateEnvelopeDisplayText(oEntity.ObjectId, e.PropertyChanged.InternalName, e.PropertyChanged.Value)
                        If Not e.PropertyChanged.Value = String.Empty Then
                            oSymbolProperty.ShowHideEnvelopeDisplayText(oEntity, e.PropertyChanged, True)
                        End If
                        oSymbolProperty.UpadateInternalPropertyValue(oEntity, e.PropertyChanged)

                        UpdateAccessoryIDOnItemIDUpdate(oEntity, objTemp, e.OldValue, strNewValue)
                    End If


                    ' For envelopes the last item ID is saved without an entity Id and without a
                    ' blank check, unlike the block reference path.
                    CUtility.SaveLastItemIDUsed(strNewValue, oDocument)
                Else
                    ' A polyline that is not an envelope is handled as a connection: its internal
                    ' value is updated, and its text is shown for a non-empty value and hidden for
                    ' a blank one.
                    oConnectionProperty.UpadateInternalPropertyValue(oEntity, e.PropertyChanged)

                    If Not e.PropertyChanged.Value = String.Empty Then
                        oConnectionProperty.ShowHideDisplayText(oEntity, e.PropertyChanged, True)
                    Else
                        oConnectionProperty.ShowHideDisplayText(oEntity, e.PropertyChanged, False)
                    End If
                End If
            End If


            ' Clearing the field here means the next event starts with no command recorded.
            CommandInProgress = ""
            oDocument.Editor.UpdateScreen()
            HyDrawObjectsManager.UpdateActiveHyDrawSystem(oEntity.ObjectId)
            Try
                ' When the grid has no selection, the changed object is selected; any error doing
                ' so is ignored.
                If HyDrawPropertyGrid.SelectedObjects Is Nothing Then
                    HyDrawPropertyGrid.SelectedObject = e.ObjectChanged
                End If
            Catch

            End Try
        End Using

    End Sub

#End Region

    ''' <summary>
    ''' Joins the values of every ExtendedDataBinaryChunk entry, in buffer order, into one byte
    ''' array and converts it with ByteArrayToStr. Other type codes are skipped. A Nothing buffer or
    ''' a buffer without chunks returns an empty string.
    ''' </summary>
    Function GetStrFromBuffer(ByVal myResBuffer As ResultBuffer) As String
        GetStrFromBuffer = String.Empty
        If myResBuffer Is Nothing Then Exit Function
        Dim ByteStream() As Byte
        Dim LenStream, i, StartElm As Integer
        Dim elmArray() As Byte
        Dim myErr As Exception
        Dim ressBufferEnumerator As ResultBufferEnumerator = myResBuffer.GetEnumerator()
        ' The flag tells the first chunk, which starts at 0, apart from later ones, which append
        ' after the existing bytes.
        i = 1 ' need to know when use the 1st element of array 
        While ressBufferEnumerator.MoveNext
            Dim acResBuffTV As TypedValue = ressBufferEnumerator.Current
            ' An exception while reading one value skips that value, and the loop continues with
            ' the next.
            Try
                If acResBuffTV.TypeCode = DxfCode.ExtendedDataBinaryChunk Then
                    elmArray = acResBuffTV.Value
                    If i = 1 Then
                        StartElm = 0
                        i = 2
                    Else
                        ' Later chunks start at the current array length. For chunks of 3 and 2
                        ' bytes: first StartElm=0, LenStream=2 (three slots); then StartElm=3,
                        ' LenStream=4, giving five bytes.
                        StartElm = ByteStream.Length
                        i += 1
                    End If
                    ' ReDim takes the upper bound, not the length, hence the minus one.
                    LenStream = StartElm + elmArray.Length - 1
                    ' redim array to new length 
                    ReDim Preserve ByteStream(LenStream)
                    elmArray.CopyTo(ByteStream, StartElm)
                End If
            Catch myErr
            End Try
        End While
        ' ByteStream stays Nothing when no chunk was found, so the empty string set at the start
        ' is returned.
        If Not IsNothing(ByteStream) Then
            GetStrFromBuffer = ByteArrayToStr(ByteStream)
        End If
    End Function
End Class
