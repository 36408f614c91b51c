' Lets the user re-pick catalogue data for the object shown in the property grid and writes the
' result back to the drawing. A component, port or connection is sent to a matching dialog while
' the active document is locked. For components, the returned model data is merged into the
' existing properties. When the pick requires it, the accessory list is rebuilt, saved onto the
' symbol entity and renumbered. The class-level fields oInitialAccessories and oAccessoriesItem
' are filled just before the accessory save and item-ID assignment and set to Nothing right after
' them.
Option Explicit On
Imports System.Text
Imports HyDrawCAD_CommonFunction.Module1
Imports HyDrawCAD_ObjectsManager.HyDrawObjectsManager
Imports HyDrawCAD_DataInterface
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD2021_Utility
Imports Autodesk.AutoCAD
Imports HyDrawCAD_Connections
Imports RenneRo
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports System.Reflection.Emit
Imports Autodesk.AutoCAD.Colors
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

Partial Public Class PropertyManager
    Inherits UserControl



    ''' <summary>
    ''' Does nothing when SelectedComp is Nothing. Any type other than the three handled ones only
    ''' reads the settings and takes and releases the lock.
    ''' </summary>
    Public Sub ModelDataFetch(ByVal SelectedComp As Object)
        If Not SelectedComp Is Nothing Then
            ' Drawing settings are re-read on each call, so the drawing unit and application
            ' passed to the dialogs match the current document.
            DrgSetting = CUtility.ReadData(oDocument)
            ' The Using block releases the document lock on every path out, including the Exit Sub
            ' after a failed pump/motor check.
            Using lock1 As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, "EditProperty", "EditProperty", False)

                If TypeOf (SelectedComp) Is HyDrawSystem.Component Then
                    Dim ShapeID As String = SelectedComp.Symbol.ShapeID
                    ' The symbol entity is found through the handle string stored as ShapeID. That
                    ' entity drives the type check, the saves and the final refresh.
                    Dim oEntity As Entity = GetEntityFromHandle(ShapeID)
                    ' The type group is trimmed and upper-cased before the comparison, so
                    ' differences in case or surrounding spaces still match.
                    If oSymbolProperty.GetComponentTypeGroup(oEntity).Trim.ToUpperInvariant = "MOTORPUMPADAPTER" Then
                        Dim PumpCode As String = String.Empty
                        Dim MotorCode As String = String.Empty
                        Dim MotorX As Double
                        Dim MotorY As Double
                        ' CheckPumpANDMotor fills the pump code, motor code and motor position
                        ' through ByRef arguments. On False the user gets a message and nothing is
                        ' edited.
                        If CheckPumpANDMotor(oEntity, PumpCode, MotorCode, MotorX, MotorY) = False Then
                            MsgBox(resManager.GetString("MotorOrPumpIsEitherNotOverlapingWithinProxomityOfTheMotorPumpAdaptorSymbolOrTheExpectedComponentTypeOfMotorPumpOrAdaptorAreNotDefined"))
                            Exit Sub
                        End If
                        ' The resource manager is set on the dialog class before the dialog is
                        ' built, so its texts come from the same resources as this control.
                        PumpMotorAdaptor.SetResourceManager(resManager)
                        Dim oModeldata As HyDrawSystem.ModelData = SelectedComp.ModelData
                        Dim FPortFromLibrary As PumpMotorAdaptor = New PumpMotorAdaptor(oModeldata, DrgSetting.DrawingUnit, DrgSetting.Application, PumpCode, MotorCode, MotorX, MotorY)
                        AcApp.ShowModalDialog(FPortFromLibrary)
                        FPortFromLibrary = Nothing
                        ' Each property returned by the dialog either overwrites the value of a
                        ' same-named property or is appended. The inner loop never uses its
                        ' counter, and every branch except the skipped MODELCODEID one leaves on
                        ' the first pass, so each spec is handled once. When the model data is
                        ' empty, the body never runs and nothing is appended.
                        For Each PropSpec As HyDrawSystem.PropertySpec In oModeldata
                            For index As Integer = 0 To SelectedComp.modeldata.count - 1
                                If SelectedComp.modeldata.PropertyExists(PropSpec.InternalName) = False Then
                                    If PropSpec.InternalName.ToUpperInvariant <> "MODELCODEID" Then
                                        ' The new property sorts after all existing ones: with 5
                                        ' properties it gets SortKey 5, and the count then becomes
                                        ' 6.
                                        PropSpec.SortKey = SelectedComp.modeldata.count
                                        SelectedComp.modeldata.AddProperty(PropSpec)
                                        Exit For
                                    End If
                                Else
                                    SelectedComp.modeldata.Item(PropSpec.InternalName).Value = PropSpec.Value
                                    Exit For
                                End If
                            Next
                        Next
                        ' Reassigning the grid's selected object makes the grid redisplay the
                        ' merged values.
                        Me.HyDrawPropertyGrid.SelectedObject = SelectedComp
                    Else
                        FComponentSelect.SetResourceManager(resManager)
                        Dim SubLineForChange As Boolean
                        Dim AccessoriesFound As Boolean
                        Dim frmC_Select As New FComponentSelect
                        Dim IsCustomSelected As Boolean = False
                        Dim CustomData As HyDrawSystem.LinkedDocument = Nothing
                        Dim IsCustomMode As Boolean = False
                        ' Sub-system symbols open the selection dialog in custom mode.
                        If oSymbolProperty.IsValidSubSystem(oEntity) Then
                            IsCustomMode = True
                        End If
                        ' SelectComponent returns the chosen model data, or Nothing, in which case
                        ' the component is left unchanged. The ByRef flags report whether the
                        ' sub-line changed, whether accessories were found, and whether a custom
                        ' linked document was chosen instead of a catalogue model code.
                        Dim selDrowsys As HyDrawSystem.ModelData = frmC_Select.SelectComponent(SelectedComp, DrgSetting.DrawingUnit, SubLineForChange, AccessoriesFound, IsCustomSelected, CustomData, HyDrawLicenceSerialNo, HyDrawVersionNo, IsCustomMode, IsEvalVersion)
                        If Not selDrowsys Is Nothing Then
                            ' Collects the names of all properties set from the new selection, so
                            ' the remaining ones can be blanked below.
                            Dim ModelPropInName As New List(Of String)
                            For Each PropSpec As HyDrawSystem.PropertySpec In selDrowsys
                                For index As Integer = 0 To SelectedComp.modeldata.count - 1
                                    If SelectedComp.modeldata.PropertyExists(PropSpec.InternalName) = False Then
                                        If PropSpec.InternalName.ToUpperInvariant <> "MODELCODEID" Then
                                            PropSpec.SortKey = SelectedComp.modeldata.count
                                            SelectedComp.modeldata.AddProperty(PropSpec)
                                            ModelPropInName.Add(PropSpec.InternalName)
                                            Exit For
                                        End If
                                    Else
                                        SelectedComp.modeldata.Item(PropSpec.InternalName).Value = PropSpec.Value
                                        ModelPropInName.Add(PropSpec.InternalName)
                                        Exit For
                                    End If
                                Next
                            Next
                            ' Properties the new model does not supply are cleared, so no values
                            ' from the previous model survive. Properties that are already empty
                            ' are not written.
                            For index As Integer = 0 To SelectedComp.modeldata.count - 1
                                If ModelPropInName.Contains(SelectedComp.modeldata.Item(index).InternalName) = False Then
                                    If SelectedComp.modeldata.Item(index).Value <> "" Then
                                        SelectedComp.modeldata.Item(index).Value = ""
                                    End If
                                End If
                            Next
                            If SubLineForChange Then
                                Dim YesForAccessoryProperty As Boolean = False
                                Dim DbComponent As New ComponentData()
                                ' Linked accessory rows are looked up by the model code id of the
                                ' newly selected ModelCode. The data access object is disposed
                                ' straight after.
                                Dim DBAccessoryPropertyTable As DataTable = DbComponent.GetLinkAccessoryData(DbComponent.getModelCodeIDbyModelCode(selDrowsys.Item("ModelCode").Value))
                                If Not DbComponent Is Nothing Then
                                    DbComponent.Dispose()
                                    DbComponent = Nothing
                                End If

                                '--------Delete Previous Drawing Information and then Add Link Data Accessory
                                Dim NewAccessories As New HyDrawSystem.Accessories
                                NewAccessories = AddAccessory(DBAccessoryPropertyTable)
                                ' The linked accessories dialog is shown only when the lookup
                                ' produced at least one accessory.
                                If NewAccessories.Count > 0 Then
                                    Dim frmAccessory As New FLinkedAccessories
                                    frmAccessory.SelectLinkedAccessories(NewAccessories, selDrowsys.Item("ModelCode").Value, SelectedComp.Application, DrgSetting.DrawingUnit, False)
                                    frmAccessory = Nothing

                                End If
                                ' Fresh collections are created for this edit. Existing
                                ' accessories are keyed by NameID, so two accessories sharing a
                                ' NameID would make Collection.Add throw.
                                oInitialAccessories = New Collection
                                oAccessoriesItem = New Collection
                                'oAccessoriesItem initiated. Till here accessory value has been filled and user can continue editing
                                For Each oAccessory As HyDrawSystem.Accessory In SelectedComp.Accessories
                                    oInitialAccessories.Add(oAccessory, oAccessory.NameID)
                                Next
                                ' When accessories were found, the new ones are appended and
                                ' numbered on from the current count: with 3 existing, they become
                                ' AccessoryID3, AccessoryID4 and so on.
                                If SubLineForChange And AccessoriesFound Then
                                    Dim index1 As Integer = SelectedComp.Accessories.count
                                    For index As Integer = 0 To NewAccessories.Count - 1
                                        NewAccessories(index).NameID = "AccessoryID" & index1 + index

                                        SelectedComp.Accessories.add(NewAccessories.Item(index))
                                    Next
                                ElseIf SubLineForChange And AccessoriesFound = False Then
                                    YesForAccessoryProperty = True
                                    For Each existingComp As HyDrawSystem.Accessory In SelectedComp.Accessories
                                        Dim oObjID As ObjectId = oEntity.ObjectId
                                        Dim entHandle As Handle = oObjID.Handle
                                        UpdatePartListTableForErased(entHandle.Value, existingComp.NameID)
                                    Next

                                    SelectedComp.Accessories.RemoveAll()
                                    For index As Integer = 0 To NewAccessories.Count - 1
                                        NewAccessories(index).NameID = "AccessoryID" & index
                                        SelectedComp.Accessories.add(NewAccessories.Item(index))
                                    Next
                                    '---- below assigning oInitialAccessories = New Collection added on 28-Sep-2014
                                    oInitialAccessories = New Collection

                                End If

                                ' The accessory list is written to the entity before item IDs are
                                ' assigned. The last argument of the assignment call is True only
                                ' when the accessory set was replaced.
                                oSymbolProperty.SaveAccessories(oEntity, SelectedComp.Accessories)
                                AssignItemIDToCompAccessory(oEntity.ObjectId, SelectedComp, True, True, YesForAccessoryProperty)
                                ' Both fields are released, so a later edit starts without
                                ' leftover accessory state.
                                oAccessoriesItem = Nothing
                                oInitialAccessories = Nothing
                            End If
                            ' A catalogue pick stores its ModelCode as linked data. A custom pick
                            ' instead wraps the single chosen document in a LinkedDocuments
                            ' collection, and nothing is saved if no document came back.
                            If IsCustomSelected = False Then
                                oSymbolProperty.SavelinkedData(oEntity, CStr(selDrowsys.Item("ModelCode").Value))
                            Else
                                If Not CustomData Is Nothing Then
                                    Dim ldata As New HyDrawSystem.LinkedData
                                    Dim ldoctcol As New HyDrawSystem.LinkedDocuments
                                    ldoctcol.Add(CustomData)
                                    ldata.LinkedDocuments = ldoctcol

                                    oSymbolProperty.SavelinkedData(oEntity, ldata)
                                End If
                            End If

                            ' Linked data is read back from the entity, so the component shows
                            ' exactly what was stored before the grid refresh and the balloon
                            ' clean-up.
                            SelectedComp.LinkedData = oSymbolProperty.ReadLinkedData(oEntity)

                            Me.HyDrawPropertyGrid.SelectedObject = SelectedComp

                            '--- Code added for Tag Update Based on OverLines -- Accessories Based above
                            oSymbolProperty.DeleteUnusedAccessoryIDAndBalloon(oEntity.Id, SelectedComp.Accessories.count)
                        End If

                    End If
                    ' Runs for every component once its branch finishes, even when the selection
                    ' dialog was cancelled. Only the failed pump/motor check skips it.
                    UpdateActiveHyDrawSystem(oEntity.ObjectId)
                ElseIf TypeOf (SelectedComp) Is HyDrawSystem.Port Then
                    ' Ports get a library dialog that receives the property grid along with the
                    ' port.
                    FetchPortFromLibrary.SetResourceManager(resManager)
                    Dim FPortFromLibrary As FetchPortFromLibrary = New FetchPortFromLibrary(SelectedComp, Me.HyDrawPropertyGrid, DrgSetting.DrawingUnit)
                    AcApp.ShowModalDialog(FPortFromLibrary)
                    FPortFromLibrary = Nothing
                ElseIf TypeOf (SelectedComp) Is HyDrawSystem.Connection Then

                    ' Connections are handled entirely by ConnectionLineSizeForm.
                    Me.ConnectionLineSizeForm(SelectedComp)
                End If
            End Using
        End If
    End Sub


End Class
