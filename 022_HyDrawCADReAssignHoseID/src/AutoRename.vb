' Implements the HyDrawAssignHoseID AutoCAD command. It passes a license check and a naming-style
' check, collects the hoses the user selects, keeps only the valid parts-list symbols, and hands
' them with the drawing settings to the modal FHoseID dialog. A private helper redraws the main
' and accessory balloons of given symbols under one transaction and document lock. It then deletes
' unused balloons and refreshes the active HyDraw system for those symbols.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports RenneRen
Imports RenneRo
Imports CommonFunctions
Imports CommonSetting
Imports HyDrawSystem
Imports HyDrawCAD_InsertSymbol
Imports Autodesk.AutoCAD.EditorInput
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ExtensionDictionary

Public Class AutoRename

    Private oResManager As ResManager
    Public Sub New()
        oResManager = New ResManager
    End Sub


    <CommandMethod("HyDrawAssignHoseID")> Public Sub ReAssignHoseID()

        Dim ObjLicenseCheck As RenneRen.CLicenseCheck
        Dim strErrorMessage As String
        ObjLicenseCheck = New RenneRen.CLicenseCheck
        strErrorMessage = String.Empty
        ' A failed license check ends the command with no message from this code.
        If Not ObjLicenseCheck.CheckLicenseOnCommandRun(strErrorMessage) Then
            ObjLicenseCheck = Nothing
            Exit Sub
        End If
        ObjLicenseCheck = Nothing

        ' Replaces the shared resource manager in ModGrabInfo on every run, apart from this
        ' instance's oResManager.
        ModGrabInfo.oResManager = New ResManager

        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        If acDoc Is Nothing Then Return

        Dim Settings As HyDrawCAD2021_Utility.Settings
        Settings = HyDrawCAD2021_Utility.CUtility.ReadData(acDoc)
        ' Custom numbering blocks reassignment entirely, so the command stops before any selection
        ' is made.
        If Settings.NamingStyle = HyDrawCAD2021_Utility.Settings.EnumNamingStyle.kCustomStyle Then
            MsgBox(oResManager.GetString("CustomNumberingIsSelectedInHydrawOptionYouCanNotReassignItemsInCaseOfCustomNumbering"))
            Exit Sub
        End If

        '+++ 09-13-2024
        Dim m_SymbolObjIds As ObjectIdCollection
        m_SymbolObjIds = New ObjectIdCollection
        HyDrawCAD_CommonFunction.CCommand.SelectHoses(acDoc, m_SymbolObjIds)

        ' SelectHoses fills the collection passed in; a Nothing collection and an empty one both
        ' end the command, the empty case with a message.
        If m_SymbolObjIds Is Nothing Then Exit Sub

        If m_SymbolObjIds.Count = 0 Then
            MsgBox(oResManager.GetString("NoSymbolSelected") + ".", , oResManager.GetString("ReassignHoseID"))
            Exit Sub
        End If


        Dim NewObjIds As New ObjectIdCollection
        Dim oSymPro As SymbolProperty
        oSymPro = New SymbolProperty(acDoc)
        '+++ Remove all the symbols which includes attached Cable Marker. 07-31-2024 "VH-2926"
        For i = 0 To m_SymbolObjIds.Count - 1
            Dim objectid As ObjectId
            objectid = m_SymbolObjIds.Item(i)
            ' Only ids that pass the check go into NewObjIds, so the dialog may get fewer ids than
            ' were selected, or none.
            If FunctionsAndVariables.IsValidSymbolAndIncludedInPartsList(oSymPro, objectid, acDoc) Then
                NewObjIds.Add(objectid)
            End If
        Next

        FHoseID.SetResourceManager(oResManager)
        Dim frm As New FHoseID(NewObjIds, Settings)
        Application.ShowModalDialog(frm)

        frm = Nothing

    End Sub
    Private Sub ModifyBalloons(acDoc As Document, SymbolObjIds As ObjectIdCollection, BalloonStyle As HyDrawCAD2021_Utility.Settings.EnumBalloonType, UseCurntBalloonType As Boolean)
        Dim myT As Transaction = acDoc.Database.TransactionManager.StartTransaction()
        Dim acLckDoc As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
        Try

            Dim ent As Entity

            Dim oSymPro As New SymbolProperty(acDoc)
            For Each SymbolObjId As ObjectId In SymbolObjIds
                ' Each symbol has its own Try, so an AutoCAD exception skips only that symbol and
                ' the loop goes on.
                Try
                    If UseCurntBalloonType = False Then
                        ' CBool maps the style enum to a Boolean: a nonzero value gives True, zero
                        ' gives False; with UseCurntBalloonType set, False is always passed.
                        oSymPro.DrawBalloon(SymbolObjId, CBool(BalloonStyle))
                    Else
                        oSymPro.DrawBalloon(SymbolObjId, False)
                    End If

                    '+++ Get SymbolObjIds to moved
                    ent = myT.GetObject(SymbolObjId, OpenMode.ForRead)
                    Dim oAccessories As New Accessories
                    oAccessories = FunctionsAndVariables.ReadSymbolAccessories(oSymPro, SymbolObjId, acDoc)

                    If oAccessories IsNot Nothing Then
                        ' The index builds the tag, so three accessories give AccessoryID0,
                        ' AccessoryID1 and AccessoryID2; when UseCurntBalloonType is True no
                        ' accessory balloon is redrawn.
                        For i = 0 To oAccessories.Count - 1
                            If TypeOf ent Is BlockReference Then
                                If oSymPro.IsAccessoryIDVisible(SymbolObjId) Then
                                    If UseCurntBalloonType = False Then
                                        oSymPro.DrawAccssryBalloon(SymbolObjId, "AccessoryID" & i, BalloonStyle)
                                    Else
                                    End If

                                End If
                            ElseIf TypeOf ent Is Polyline And oSymPro.IsEnvelope(ent) Then
                                ' For envelopes, visibility is judged from AccessoryID0 alone and
                                ' applies to every accessory index.
                                If oSymPro.IsEnvelopeAccessoryVisible(SymbolObjId, "AccessoryID0") Then
                                    If UseCurntBalloonType = False Then
                                        oSymPro.DrawAccssryBalloon(SymbolObjId, "AccessoryID" & i, BalloonStyle)
                                    Else
                                    End If
                                End If
                            End If
                        Next
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception

                End Try
            Next
            ' Cleanup and the system update run once after all symbols, and the commit happens
            ' only if none of them throws an AutoCAD exception.
            oSymPro.DeleteAllUnUsedBalloons()
            oSymPro = Nothing
            HyDrawCAD_ObjectsManager.HyDrawObjectsManager.UpdateActiveHyDrawSystem(SymbolObjIds, False)
            myT.Commit()

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myT.Abort()
        Finally
            ' The lock is released before the transaction is disposed, on both commit and abort.
            acLckDoc.Dispose()
            myT.Dispose()
        End Try
    End Sub

End Class
