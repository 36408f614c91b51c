' Drives a CAD property panel. Given a drawing object id, it opens the entity in a transaction and
' sorts it into a symbol, a connection line or something else. It then binds the matching item
' from the per-drawing system to the symbol grid or the system grid, and sets whether the
' accessory grid and the model fetch button are visible. RefreshPropertyManager rebuilds a
' connection line's item before showing it, while PopulateSymbolProperty reuses the cached item
' and refreshes only its net data. Only RefreshPropertyManager resolves oHydrwSystem when it is
' empty, so it must run before PopulateSymbolProperty can find items. Load scales the grid
' splitters for screen DPI and records licence and version data, and the delete handler removes a
' linked file from the selected item and saves the change to its entity under a document lock.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Partial Public Class PropertyManager
    Inherits System.Windows.Forms.UserControl

#Region "DATA"
    '  Declarations

#End Region

    Public Sub RefreshPropertyManager(objectID As ObjectId, ByVal ShowSymbolProperties As Boolean)
        LastPopultedTime = Now().TimeOfDay
        lblHelp.Text = ""
        If oHydrwSystem Is Nothing Then
            ' The system collection is keyed by the document window handle, so each open drawing
            ' has its own system; the result is cached in the field and looked up only while it is
            ' Nothing.
            oHydrwSystem = HyDrawCAD_ObjectsManager.HyDrawObjectsManager.HyDSystemCol.Item(oDocument.Window.Handle)
        End If
        Dim objSymbol As Object
        Dim objSystemSymbol As String
        ' One transaction covers every read below: it is committed on success, aborted on any
        ' exception (whose message is shown to the user) and disposed in Finally in every case.
        Dim tm As Autodesk.AutoCAD.DatabaseServices.Transaction = oTransactionManager.StartTransaction()
        Try
            '<<  Highlight ISO according to selected symbol >>
            Dim oEnt As Entity = DirectCast(tm.GetObject(objectID, OpenMode.ForRead), Entity)
            If oSymbolProperty.IsValidSymbol(oEnt) = True Then
                HyDrawPropertyGrid.AcessoryGridVisible = True
                ' BlockId is the owner block of the entity; when that record is erased, the symbol
                ' grid is cleared rather than bound to an item that may no longer exist.
                If oEnt.BlockId.IsErased = False Then
                    ' The symbol grid is bound only on the first tab when the caller asks for
                    ' symbol properties; in every other case the system grid is shown with this
                    ' symbol's entry highlighted.
                    If TabControl1.SelectedIndex = 0 And ShowSymbolProperties = True Then
                        objSymbol = oHydrwSystem.GetItembyID(oEnt.Handle.Value)
                        ' Envelopes hide the fetch button on both grids; other symbols turn it on
                        ' for the symbol grid only, and the system grid's button keeps its earlier
                        ' state.
                        If oSymbolProperty.IsEnvelope(oEnt) = True Then
                            HyDrawPropertyGrid.ModelFetchButtonVisible = False
                            HyDrawPropertyGridSystem.ModelFetchButtonVisible = False
                        Else
                            HyDrawPropertyGrid.ModelFetchButtonVisible = True


                        End If
                        HyDrawPropertyGrid.SelectedObject = objSymbol
                        HyDrawPropertyGridSystem.SelectedObject = oHydrwSystem
                    Else
                        HyDrawPropertyGridSystem.SelectedObject = oHydrwSystem
                        ' The highlight has its own Try so that an entity with no system item, or
                        ' an item with no symbol, still leaves the system grid bound and the
                        ' transaction committed.
                        Try

                            objSystemSymbol = oHydrwSystem.GetItembyID(oEnt.Handle.Value).symbol.ItemID.value
                            HyDrawPropertyGridSystem.HighLightItem(objSystemSymbol)
                        Catch ex As Exception

                        End Try
                        ' Clearing the symbol grid stops it from showing the previous selection
                        ' while the system tab is in use.
                        If HyDrawPropertyGrid.SelectedObject IsNot Nothing Then
                            HyDrawPropertyGrid.SelectedObject = Nothing
                        End If
                    End If
                Else
                    HyDrawPropertyGrid.SelectedObject = Nothing
                End If
            ElseIf oConnectionProperty.IsValidConnectionLine(oEnt) = True Then
                ' Removing the item and then reading it again from the entity makes the grid show
                ' current drawing data rather than a cached copy.
                oHydrwSystem.RemoveItembyID(oEnt.Handle.Value)
                ReadSymbolProperties(oEnt)
                objSymbol = oHydrwSystem.GetItembyID(oEnt.Handle.Value)
                HyDrawPropertyGrid.AcessoryGridVisible = False
                HyDrawPropertyGrid.ModelFetchButtonVisible = True

                ' Both values come from the "InternalProperties" group. The fetch button is hidden
                ' when Application matches the "Electrical" resource, ignoring case. It is also
                ' hidden when Version is non-empty and the physical connection matches
                ' "DrillHole". With an empty Version the drill-hole test is skipped and the button
                ' stays visible.
                Dim strHyconnectionVesrion As String = oConnectionProperty.GetPropValue(tm, oEnt, "Version", "InternalProperties")
                Dim strApplication As String = oConnectionProperty.GetPropValue(tm, oEnt, "Application", "InternalProperties")
                If strApplication.ToUpperInvariant <> resManager.GetString("Electrical").ToUpperInvariant Then
                    If strHyconnectionVesrion <> "" Then
                        If objSymbol.Symbol.PhysicalConnection.Value.ToString.ToUpperInvariant = resManager.GetString("DrillHole").ToUpperInvariant Then ' Drill Hole Symbol
                            HyDrawPropertyGrid.ModelFetchButtonVisible = False

                        End If
                    End If
                Else
                    HyDrawPropertyGrid.ModelFetchButtonVisible = False

                End If
                HyDrawPropertyGrid.SelectedObject = objSymbol
                ' Only the connection-line branch sets this flag; symbol and other entities leave
                ' it unchanged.
                SystemPropGridPopulated = True
            Else
                ' An envelope that is not a valid symbol leaves the grid as it was; any other
                ' entity clears it.
                If oSymbolProperty.IsEnvelope(oEnt) = True Then
                Else
                    HyDrawPropertyGrid.SelectedObject = Nothing
                End If
            End If


            tm.Commit()
        Catch ex As Exception
            tm.Abort()
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Caption)
        Finally
            tm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same sorting as RefreshPropertyManager, but with oHydrwSystem already set and with
    ''' cached connection-line items. In the symbol branch it does not bind the system grid. In the
    ''' system branch, envelopes also hide the system grid's fetch button.
    ''' </summary>
    Friend Sub PopulateSymbolProperty(objectID As ObjectId, ByVal ShowSymbolProperties As Boolean)
        LastPopultedTime = Now().TimeOfDay
        lblHelp.Text = ""
        ' objective is to get the object and its symbol or connectionline
        Dim tm As Autodesk.AutoCAD.DatabaseServices.Transaction = oTransactionManager.StartTransaction()
        Dim objSymbol As Object
        Dim objSystemSymbol As String
        Try
            '<<  Highlight ISO according to selected symbol >>
            Dim oEnt As Entity = DirectCast(tm.GetObject(objectID, OpenMode.ForRead), Entity)
            If oSymbolProperty.IsValidSymbol(oEnt) = True Then
                HyDrawPropertyGrid.AcessoryGridVisible = True
                If oEnt.BlockId.IsErased = False Then
                    If TabControl1.SelectedIndex = 0 And ShowSymbolProperties = True Then
                        objSymbol = oHydrwSystem.GetItembyID(oEnt.Handle.Value)
                        If oSymbolProperty.IsEnvelope(oEnt) = True Then
                            HyDrawPropertyGrid.ModelFetchButtonVisible = False
                            HyDrawPropertyGridSystem.ModelFetchButtonVisible = False
                        Else
                            HyDrawPropertyGrid.ModelFetchButtonVisible = True
                        End If
                        HyDrawPropertyGrid.SelectedObject = objSymbol
                    Else
                        If oSymbolProperty.IsEnvelope(oEnt) = True Then
                            HyDrawPropertyGridSystem.ModelFetchButtonVisible = False
                        End If
                        HyDrawPropertyGridSystem.SelectedObject = oHydrwSystem

                        Try

                            objSystemSymbol = oHydrwSystem.GetItembyID(oEnt.Handle.Value).symbol.ItemID.value
                            HyDrawPropertyGridSystem.HighLightItem(objSystemSymbol)
                        Catch ex As Exception

                        End Try
                        If HyDrawPropertyGrid.SelectedObject IsNot Nothing Then
                            HyDrawPropertyGrid.SelectedObject = Nothing
                        End If
                    End If
                Else
                    HyDrawPropertyGrid.SelectedObject = Nothing
                End If
            ElseIf oConnectionProperty.IsValidConnectionLine(oEnt) = True Then
                objSymbol = oHydrwSystem.GetItembyID(oEnt.Handle.Value)
                HyDrawPropertyGrid.AcessoryGridVisible = False
                HyDrawPropertyGrid.ModelFetchButtonVisible = True
                Dim strHyconnectionVesrion As String = oConnectionProperty.GetPropValue(tm, oEnt, "Version", "InternalProperties")
                ' Only ConnectionNet is re-read from the entity, so connectivity is current while
                ' the item's other values stay as cached.
                objSymbol.Symbol.ConnectionNet = oConnectionProperty.ReadNetInfoData(oEnt)

                Dim strApplication As String = oConnectionProperty.GetPropValue(tm, oEnt, "Application", "InternalProperties")
                If strApplication.ToUpperInvariant <> resManager.GetString("Electrical").ToUpperInvariant Then
                    If strHyconnectionVesrion <> "" Then
                        If objSymbol.Symbol.PhysicalConnection.Value.ToString.ToUpperInvariant = resManager.GetString("DrillHole").ToUpperInvariant Then ' Drill Hole Symbol
                            HyDrawPropertyGrid.ModelFetchButtonVisible = False
                        End If
                    End If
                Else
                    HyDrawPropertyGrid.ModelFetchButtonVisible = False
                End If
                HyDrawPropertyGrid.SelectedObject = objSymbol
                SystemPropGridPopulated = True
            Else
                If oSymbolProperty.IsEnvelope(oEnt) = True Then
                Else
                    HyDrawPropertyGrid.SelectedObject = Nothing

                End If
            End If


            tm.Commit()
        Catch ex As Exception
            tm.Abort()
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Caption)
        Finally
            tm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' References are dropped before a forced collection; waiting for finalizers first lets objects
    ''' they release be reclaimed by the Collect that follows. Any error here is ignored.
    ''' </summary>
    Private Sub PropertyManager_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        Try
            oHydrwSystem = Nothing
            oSymbolProperty = Nothing
            oConnectionProperty = Nothing
            GC.WaitForPendingFinalizers()
            GC.Collect()
        Catch ex As Exception

        End Try

    End Sub
    Private Sub PropertyManager_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Splitter widths are given at 96 DPI and scaled. At 144 DPI, 150 becomes 225; at 120 DPI
        ' it becomes 187.5, which CInt rounds to 188.
        HyDrawPropertyGrid.SetSpliterDistance(CInt(ChangeDimValueAccordingToDPI(150, Me.ParentForm)))
        HyDrawPropertyGridSystem.SetSpliterDistance(CInt(ChangeDimValueAccordingToDPI(150, Me.ParentForm)))
        SetToolTips()

        Try

            Dim objLicenseCheck As New RenneRen.CLicenseCheck
            ' VB compares a string with Nothing as if it were empty, so an empty serial number is
            ' never stored.
            If objLicenseCheck.LicenseSerialNumber <> Nothing Then
                If objLicenseCheck.LicenseSerialNumber <> String.Empty Then
                    HyDrawLicenceSerialNo = objLicenseCheck.LicenseSerialNumber
                End If
            End If
            If objLicenseCheck.IsTrialLicense = True Then
                IsEvalVersion = True
            End If
            objLicenseCheck = Nothing
        Catch ex As Exception
            ' A failed licence check clears the serial number, but IsEvalVersion keeps whatever
            ' value it had before.
            HyDrawLicenceSerialNo = String.Empty
        End Try
        Dim objUtility As New HyDrawCAD2021_Utility.CUtility
        ' The version lookup sits outside the Try, so an error here propagates from Load.
        HyDrawVersionNo = objUtility.ProductVersion
        objUtility = Nothing
    End Sub
    '''' <summary>
    ''''This function gets the Changed value of Dimensions.
    ''''Also called as DPI awarness.
    '''' </summary>
    '''' <param name="Value"></param>
    '''' <returns></returns>
    Public Shared Function ChangeDimValueAccordingToDPI(Value As Double, CurrentForm As Form) As Double

        ' The factor is the form's horizontal DPI over 96, so 96 DPI returns Value unchanged. With
        ' no form, such as a control that is not yet on a parent form, Value is returned unscaled.
        ' An exception leaves the result at the default of 0.
        Try

            If (CurrentForm IsNot Nothing) Then
                'Get Graphics and DPI of the Form
                Dim graphics As Graphics = CurrentForm.CreateGraphics()
                Dim DpiScale As Single = graphics.DpiX / 96

                ChangeDimValueAccordingToDPI = Value * DpiScale
                graphics.Dispose()
            Else
                ChangeDimValueAccordingToDPI = Value
            End If
        Catch ex As Exception

        End Try

    End Function


    Private Sub HyDrawPropertyGrid_CADFilesDeleteButtonClick(sender As Object, e As EventArgs, SelectedItem As Object) Handles HyDrawPropertyGrid.CADFilesDeleteButtonClick
        Dim changeflag As Boolean = False
        ' Any answer other than Yes leaves the item and the drawing unchanged.
        If MsgBox(resManager.GetString("AreYouSureYouWantToDeleteTheFile"), MsgBoxStyle.YesNo, Caption) <> MsgBoxResult.Yes Then
            Exit Sub
        Else
            ' The lock is needed to write to the entity from a grid event; Finally releases it
            ' even when a later step throws, because there is no Catch here.
            Dim oDocumentLock As DocumentLock = oDocument.LockDocument(DocumentLockMode.ProtectedAutoWrite, "DeleteCAD", "DeleteCAD", False)
            Try
                Dim myEntities As Object = HyDrawPropertyGrid.SelectedObject
                ' Only LinkedDocument items are handled; for other item types changeflag stays
                ' False and nothing is saved.
                If (TypeOf SelectedItem Is HyDrawSystem.LinkedDocument) Then
                    If myEntities.LinkedData.LinkedGeometries IsNot Nothing Then
                        If (myEntities.LinkedData.LinkedGeometries.count > 0) Then
                            Dim i As Integer
                            ' Leaving the loop right after RemoveAt keeps the index valid and
                            ' removes only the first entry whose FileName matches; later
                            ' duplicates remain.
                            For i = 0 To myEntities.LinkedData.LinkedGeometries.count - 1
                                If (myEntities.LinkedData.LinkedGeometries(i).FileName = SelectedItem.FileName) Then
                                    myEntities.LinkedData.LinkedGeometries.RemoveAt(i)
                                    changeflag = True
                                    Exit For
                                End If
                            Next


                        End If
                    End If


                End If
                If changeflag = True Then
                    ' The entity is found from the symbol's ShapeID, and the whole linked-data
                    ' object is written back to it. Rebinding the grid then shows the shortened
                    ' list.
                    Dim oEnt As Entity = GetEntityFromHandle(myEntities.Symbol.ShapeID)
                    oSymbolProperty.SavelinkedData(oEnt, myEntities.LinkedData)
                    HyDrawPropertyGrid.SelectedObject = myEntities

                End If



            Finally
                If (Not oDocumentLock Is Nothing) Then
                    oDocumentLock.Dispose()
                End If
            End Try
        End If
    End Sub

End Class
