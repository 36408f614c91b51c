' Places and reads solenoid labels in the active drawing's model space for the FModifyMaster form.
' Each label is a DBText carrying extended data under an application name built from the solenoid
' number, such as Solenoid3ID or Solenoid3Function, and that name is how an existing label is
' found again and updated instead of duplicated. GetBoundingBox fills the shared minBoundryExt and
' maxBoundryExt arrays from the visible entities, and GetTextLocationForSol reads them, so new
' labels sit at a drawing corner only if the bounding box was gathered first. SolenoidIdNum counts
' tagged labels, LoadSolenoidInfo uses that count to fill the solenoid grid, and ReadSolenoidIDs
' collects solenoid attribute values from one block reference.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports System.Windows
Imports HyDrawCAD2021_CommonFunction

Partial Class FModifyMaster
    Inherits System.Windows.Forms.Form




    ''' <summary>
    ''' Finds the model-space text tagged with this solenoid's ID application name and replaces its
    ''' text, or creates a new tagged text below the chosen corner. Returns the text object, or
    ''' Nothing when an AutoCAD exception occurs anywhere in the work.
    ''' </summary>
    Private Function AddOrUpdateSolenoidID(ByVal SolIndex As Integer, ByVal Propvalue As String, ByVal show As Boolean, ByVal TextAlignmentPosition As String, _
                                       ByVal SolUSName As String, ByVal SolEUName As String)
        Dim oDBText As DBText = Nothing
        If TextAlignmentPosition Is Nothing Then TextAlignmentPosition = String.Empty
        Dim textH As Double = 2.5
        ' Each solenoid sits one and a half text heights lower than the one before, plus one
        ' height of clearance: for SolIndex 2 this is 2.5 * 1.5 * 2 + 2.5 = 10 drawing units below
        ' the corner.
        Dim spaceBetween As Double = textH * 1.5 * SolIndex + textH
        Try
            ' The application name doubles as the lookup key, so each solenoid number owns exactly
            ' one name, for example Solenoid2ID.
            Dim SolenoidXData As String = "Solenoid" & SolIndex & "ID"
            Dim RegAppName As String = SolenoidXData
            Dim ptx, pty As Double

            ' Starts from the corner picked from the stored bounding box; the resulting point is
            ' used only when a new text has to be created.
            GetTextLocationForSol(SolIndex, TextAlignmentPosition, ptx, pty)
            pty -= spaceBetween

            Dim bIsFoundSolXData As Boolean = False
            Using acDocLock As DocumentLock = acDoc.LockDocument()
                Using acTransM As Autodesk.AutoCAD.DatabaseServices.Transaction = acDoc.Database.TransactionManager.StartTransaction()
                    Try
                        Dim found As Boolean = False
                        Dim oSolDbText As DBText = Nothing

                        Dim acBlk_TblM As BlockTable
                        acBlk_TblM = acTransM.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
                        Dim acBlkTblRecM As BlockTableRecord
                        acBlkTblRecM = acTransM.GetObject(acBlk_TblM(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                        Dim oSolDbTextEnum As Autodesk.AutoCAD.DatabaseServices.BlockTableRecordEnumerator = acBlkTblRecM.GetEnumerator()
                        oSolDbTextEnum.Dispose()
                        ' Stops at the first text holding extended data for this application name;
                        ' any later text with the same name is left as it is.
                        Using acObj As BlockTableRecordEnumerator = acBlkTblRecM.GetEnumerator
                            While acObj.MoveNext
                                Dim oEntity As Entity = acTransM.GetObject(acObj.Current, OpenMode.ForRead)
                                If TypeOf oEntity Is DBText Then
                                    oSolDbText = CType(oEntity, DBText)
                                    Dim resBuf As ResultBuffer = CType(oSolDbText, DBObject).GetXDataForApplication(RegAppName)
                                    If Not resBuf Is Nothing Then
                                        ' The entity was opened for reading during the scan and
                                        ' must be upgraded before its text can be changed.
                                        CType(oSolDbText, DBObject).UpgradeOpen()
                                        ' Only the displayed string changes here; the stored US
                                        ' name, EU name, show flag and the position of the
                                        ' existing text stay as they were.
                                        oSolDbText.TextString = Propvalue
                                        found = True
                                        Exit While
                                    End If
                                End If
                            End While
                        End Using

                        If Not found Then
                            oSolDbText = New DBText()
                            oSolDbText.SetDatabaseDefaults()
                            oSolDbText.Height = textH
                            oSolDbText.Rotation = 0.0
                            oSolDbText.TextString = Propvalue
                            ' Color index 2 is yellow in the AutoCAD color index.
                            oSolDbText.ColorIndex = 2
                            oSolDbText.Position = New Point3d(ptx, pty, 0)
                            Dim resBuf As New ResultBuffer()
                            ' Extended data layout: application name, US name, EU name, then the
                            ' show flag as an integer (Convert.ToInt32 gives 1 for True and 0 for
                            ' False).
                            resBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, RegAppName))
                            resBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, SolUSName))
                            resBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, SolEUName))
                            resBuf.Add(New TypedValue(DxfCode.ExtendedDataInteger32, Convert.ToInt32(show)))
                            Dim acRegAppTbl As RegAppTable = acDoc.Database.RegAppTableId.GetObject(OpenMode.ForWrite)
                            ' The application name has to be registered in the RegApp table before
                            ' extended data naming it can be attached to an object.
                            If Not acRegAppTbl.Has(RegAppName) Then
                                Dim acRegAppTblRec As New RegAppTableRecord()
                                acRegAppTblRec.Name = RegAppName
                                acRegAppTbl.Add(acRegAppTblRec)
                                acTransM.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                            End If
                            CType(oSolDbText, DBObject).XData = resBuf
                            acBlkTblRecM.AppendEntity(oSolDbText)
                            acTransM.AddNewlyCreatedDBObject(oSolDbText, True)

                        End If
                        acTransM.Commit()
                        oDBText = oSolDbText
                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                        acTransM.Abort()
                        Throw
                    Finally
                        ' Runs whether the transaction committed or aborted, so the display
                        ' reflects the current state either way.
                        acDoc.Editor.UpdateScreen()
                    End Try
                End Using
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            oDBText = Nothing
            acDoc.Editor.WriteMessage(vbLf & ex.Message)
        End Try


        Return oDBText

    End Function


    ''' <summary>
    ''' Scans every visible model-space entity and widens the stored minimum and maximum X and Y to
    ''' enclose their extents. The first entity that reports extents sets the starting values, so
    ''' earlier contents of the arrays are discarded; if no visible entity reports extents, the
    ''' arrays keep their previous values.
    ''' </summary>
    Private Sub GetBoundingBox()

        Using acTransM As Autodesk.AutoCAD.DatabaseServices.Transaction = acDoc.Database.TransactionManager.StartTransaction
            Using acDocLock As DocumentLock = acDoc.LockDocument()

                Try

                    Dim oBTbl As BlockTable = acTransM.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
                    Dim oBlockTableRecord As BlockTableRecord = acTransM.GetObject(oBTbl.Item(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    Dim oEntity As Entity
                    Using iEnum As BlockTableRecordEnumerator = oBlockTableRecord.GetEnumerator
                    Dim isFirst As Boolean = True
                    While iEnum.MoveNext
                        oEntity = acTransM.GetObject(iEnum.Current, OpenMode.ForRead)
                        ' Invisible entities are ignored, so hidden geometry does not stretch the
                        ' box.
                        If oEntity.Visible Then
                            ' Some entities cannot report extents, such as an empty text. They
                            ' are skipped and the scan goes on.
                            Dim extent As Extents3d
                            Try
                                extent = oEntity.GeometricExtents
                            Catch exExt As Autodesk.AutoCAD.Runtime.Exception
                                Continue While
                            End Try
                            If isFirst Then
                                minBoundryExt(0) = extent.MinPoint.X
                                minBoundryExt(1) = extent.MinPoint.Y

                                maxBoundryExt(0) = extent.MaxPoint.X
                                maxBoundryExt(1) = extent.MaxPoint.Y
                                isFirst = False
                            Else
                                ' Only X and Y are tracked; Z extents are ignored because labels
                                ' are placed in the XY plane.
                                If (extent.MinPoint.X <= minBoundryExt(0)) Then minBoundryExt(0) = extent.MinPoint.X
                                If (extent.MinPoint.Y <= minBoundryExt(1)) Then minBoundryExt(1) = extent.MinPoint.Y
                                If (extent.MaxPoint.X >= maxBoundryExt(0)) Then maxBoundryExt(0) = extent.MaxPoint.X
                                If (extent.MaxPoint.Y >= maxBoundryExt(1)) Then maxBoundryExt(1) = extent.MaxPoint.Y
                            End If
                        End If
                    End While
                    End Using

                    acTransM.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' An exception aborts the transaction but the arrays may already hold values
                    ' from the entities read before it.
                    acTransM.Abort()
                Finally
                    acDoc.Editor.UpdateScreen()
                End Try
            End Using
        End Using
    End Sub



    ''' <summary>
    ''' Works like AddOrUpdateSolenoidID for the solenoid's function label: it updates the text
    ''' tagged with SolenoidNFunction or creates it at the same vertical spacing. Errors are
    ''' reported on the command line and nothing is rethrown.
    ''' </summary>
    Private Sub AddOrUpdateSolenoidFunction(ByVal SolIndex As Integer, ByVal TextAlignmentPosition As String)
        Dim oDBText As DBText
        If TextAlignmentPosition Is Nothing Then TextAlignmentPosition = String.Empty
        Dim textH As Double = 2.5
        Dim spaceBetween As Double = textH * 1.5 * SolIndex + textH

        Dim SolenoidXData As String = "Solenoid" & SolIndex & "Function"
        Dim RegAppName As String = SolenoidXData
        Dim ptx, pty As Double

        GetTextLocationForSol(SolIndex, TextAlignmentPosition, ptx, pty)
        pty -= spaceBetween

        Dim SolIndexValue As Integer = 1
        Dim Propvalue As Boolean = False
        ' The label shows a placeholder in angle brackets, for example <Solenoid2Function>, and
        ' every update rewrites it to that same placeholder.
        Dim FunctionText As String = "<" & SolenoidXData & ">"

        Using acDocLock As DocumentLock = acDoc.LockDocument()
            Using acTransM As Autodesk.AutoCAD.DatabaseServices.Transaction = acDoc.Database.TransactionManager.StartTransaction()
                Try
                    Dim found As Boolean = False
                    Dim oSolDbText As DBText = Nothing

                    Dim acBlk_TblM As BlockTable
                    acBlk_TblM = acTransM.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
                    Dim acBlkTblRecM As BlockTableRecord
                    acBlkTblRecM = acTransM.GetObject(acBlk_TblM(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    Dim oSolDbTextEnum As Autodesk.AutoCAD.DatabaseServices.BlockTableRecordEnumerator = acBlkTblRecM.GetEnumerator()
                    oSolDbTextEnum.Dispose()
                    Using acObj As BlockTableRecordEnumerator = acBlkTblRecM.GetEnumerator
                        While acObj.MoveNext
                            Dim oEntity As Entity = acTransM.GetObject(acObj.Current, OpenMode.ForRead)
                            If TypeOf oEntity Is DBText Then
                                oSolDbText = CType(oEntity, DBText)
                                ' Looks up the Function application name, so the ID text of the
                                ' same solenoid is never matched here.
                                Dim resBuf As ResultBuffer = CType(oSolDbText, DBObject).GetXDataForApplication(SolenoidXData)
                                If Not resBuf Is Nothing Then
                                    CType(oSolDbText, DBObject).UpgradeOpen()
                                    oSolDbText.TextString = FunctionText
                                    found = True
                                    Exit While
                                End If
                            End If
                        End While
                    End Using

                    If Not found Then
                        oSolDbText = New DBText()
                        oSolDbText.SetDatabaseDefaults()
                        ' The X coordinate from the alignment is discarded and replaced with a
                        ' fixed 6.875, so only the vertical position depends on the corner and
                        ' solenoid number.
                        ptx = 6.875
                        oSolDbText.Position = New Point3d(ptx, pty, 0)
                        oSolDbText.Height = textH
                        oSolDbText.Rotation = 0.0
                        oSolDbText.TextString = FunctionText
                        oSolDbText.ColorIndex = 2

                        Dim resBuf As New ResultBuffer()
                        resBuf.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, SolenoidXData))
                        ' Stores the placeholder text itself as the single string after the
                        ' application name.
                        resBuf.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, FunctionText))
                        Dim acRegAppTbl As RegAppTable = acDoc.Database.RegAppTableId.GetObject(OpenMode.ForWrite)
                        If Not acRegAppTbl.Has(RegAppName) Then
                            Dim acRegAppTblRec As New RegAppTableRecord()
                            acRegAppTblRec.Name = RegAppName
                            acRegAppTbl.Add(acRegAppTblRec)
                            acTransM.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                        End If
                        CType(oSolDbText, DBObject).XData = resBuf
                        acBlkTblRecM.AppendEntity(oSolDbText)
                        acTransM.AddNewlyCreatedDBObject(oSolDbText, True)

                    End If
                    acTransM.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    acTransM.Abort()
                    acDoc.Editor.WriteMessage(vbLf & ex.Message)
                Finally
                    acDoc.Editor.UpdateScreen()
                End Try
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Turns an alignment such as "RIGHT|TOP" into a corner of the stored bounding box: RIGHT takes
    ''' maxBoundryExt(0) and TOP takes maxBoundryExt(1). SolIndex is not used in the calculation.
    ''' </summary>
    Private Sub GetTextLocationForSol(ByVal SolIndex As Integer, ByVal TextAlignmentPosition As String, ByRef xpt As Double, ByRef ypt As Double)
        ' Nothing, an empty string or all blanks fall back to the lower left corner.
        If TextAlignmentPosition Is Nothing Then
            TextAlignmentPosition = "LEFT|BOTTOM"
        Else
            If TextAlignmentPosition.Trim = String.Empty Then TextAlignmentPosition = "LEFT|BOTTOM"
        End If

        ' LEFT is tested first, so a string holding both LEFT and RIGHT resolves to the left edge.
        ' The match is case-sensitive; when neither word is found, xpt keeps the caller's value.
        If TextAlignmentPosition.Contains("LEFT") Then
            xpt = minBoundryExt(0)
        ElseIf TextAlignmentPosition.Contains("RIGHT") Then
            xpt = maxBoundryExt(0)
        End If
        ' TOP wins over BOTTOM when both appear, and ypt keeps the caller's value when neither is
        ' present.
        If TextAlignmentPosition.Contains("TOP") Then
            ypt = maxBoundryExt(1)
        ElseIf TextAlignmentPosition.Contains("BOTTOM") Then
            ypt = minBoundryExt(1)
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the solenoid grid with one row per counted solenoid, reading each SolenoidNID label
    ''' in number order. Column 0 shows the localized word plus the US or EU name, and column 1
    ''' holds the solenoid ID.
    ''' </summary>
    Private Sub LoadSolenoidInfo()
        Dim SolenoidID As String = String.Empty
        Dim bSolenoidByUserDefinedName As Boolean = True
        Dim usname As String = String.Empty
        Dim eusname As String = String.Empty
        ' The row count comes from SolenoidIdNum, so it counts extended-data application names on
        ' texts, not distinct solenoid numbers.
        Dim SolNumber As Integer = SolenoidIdNum()
        DataGridViewSolenoid.Rows.Clear()

        If SolNumber > 0 Then
            Dim tb_row As Integer
            Dim solID As ObjectId
            Dim solName As String
            For tb_row = 0 To SolNumber - 1
                solName = "Solenoid" & (tb_row + 1) & "ID"
                ' Fills SolenoidID, the naming flag and both names through its ByRef arguments; a
                ' null ObjectId means no label was found for this number.
                solID = ReadSolenoidID(solName, SolenoidID, bSolenoidByUserDefinedName, usname, eusname)
                If Not solID.IsNull Then
                    ' Because the grid was just cleared and each pass adds exactly one row, the
                    ' index returned by Add equals the loop counter, so reassigning tb_row does
                    ' not skip or repeat a pass.
                    tb_row = DataGridViewSolenoid.Rows.Add()
                    ' The naming style setting picks which of the two stored names is shown.
                    If oHydSettings.SolinoidNamingStyle = HyDrawCAD2021_Utility.Settings.EnumSolenoidNamingStyle.kEurope Then
                        DataGridViewSolenoid.Rows.Item(tb_row).Cells(0).Value = resManager.GetString("Solenoid") & " " & eusname
                    Else
                        DataGridViewSolenoid.Rows.Item(tb_row).Cells(0).Value = resManager.GetString("Solenoid") & " " & usname
                    End If

                    ' Both names are kept in the cell tag as "US|EU" so either can be recovered
                    ' later without reading the drawing again.
                    DataGridViewSolenoid.Rows.Item(tb_row).Cells(0).Tag = usname & "|" & eusname
                    ' The value is the editable ID, while the tag keeps the ID as it was loaded.
                    DataGridViewSolenoid.Rows.Item(tb_row).Cells(1).Value = SolenoidID
                    DataGridViewSolenoid.Rows.Item(tb_row).Cells(1).Tag = SolenoidID
                Else
                    tb_row = DataGridViewSolenoid.Rows.Add()
                    DataGridViewSolenoid.Rows.Item(tb_row).Cells(1).Value = ""
                    DataGridViewSolenoid.Rows.Item(tb_row).Cells(1).Tag = ""
                End If
                ' A row with an empty ID, whether missing or empty in the drawing, gets its name
                ' through ReadSolenoidName instead.
                If DataGridViewSolenoid.Rows.Item(tb_row).Cells(1).Value = "" Then ReadSolenoidName(tb_row)

                ' The row tag stores the solenoid number less one, its position at load time.
                DataGridViewSolenoid.Rows.Item(tb_row).Tag = tb_row

            Next
            ' After a load there are no pending edits, so the update button starts disabled.
            butAddUpdateSolInfo.Enabled = False
            BtnAddSol.Enabled = True
            butDeleteSol.Enabled = True
        Else
            ' With no solenoids, delete is disabled as well; the add button's state is not changed
            ' here.
            butAddUpdateSolInfo.Enabled = False
            butDeleteSol.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Counts extended-data application names on model-space texts, skipping names that contain
    ''' "Function". A text carrying extended data for several applications adds one per name, and
    ''' names from any other application are counted too.
    ''' </summary>
    Public Function SolenoidIdNum() As Integer
        Dim solenoidNum As Integer = 0
        Dim vValue As String
        Using acDocLock As DocumentLock = acDoc.LockDocument()
            Using TransM As Autodesk.AutoCAD.DatabaseServices.Transaction = acDoc.Database.TransactionManager.StartTransaction()
                Try
                    Dim BlkTbl As BlockTable = TransM.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
                    Dim BlkTblRecM As BlockTableRecord = TransM.GetObject(BlkTbl.Item(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                    Dim oEntity As Entity

                    Dim oTextEnum As BlockTableRecordEnumerator = BlkTblRecM.GetEnumerator()
                    oTextEnum.Dispose()
                    Using acObj As BlockTableRecordEnumerator = BlkTblRecM.GetEnumerator
                        While acObj.MoveNext
                            oEntity = TransM.GetObject(acObj.Current, OpenMode.ForRead)
                            If TypeOf oEntity Is DBText Then
                                Dim oText As DBText = CType(oEntity, DBText)
                                If Not oText.TextString Is Nothing Then
                                    ' Texts without extended data are skipped before the entries
                                    ' are walked.
                                    If Not CType(oText, DBObject).XData Is Nothing Then
                                        Dim rBuffers As ResultBuffer
                                        rBuffers = CType(oText, DBObject).XData

                                        For Each rb As TypedValue In rBuffers
                                            If rb.TypeCode = DxfCode.ExtendedDataRegAppName Then
                                                vValue = rb.Value

                                                ' Example: texts tagged Solenoid1ID,
                                                ' Solenoid1Function and Solenoid2ID give a count of
                                                ' 2.
                                                If vValue.Contains("Function") = False Then solenoidNum = solenoidNum + 1
                                            End If
                                        Next
                                    End If
                                End If

                            End If

                        End While
                    End Using

                    TransM.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    ' On an AutoCAD exception the count reached so far is returned.
                    TransM.Abort()
                End Try
            End Using
        End Using
        Return solenoidNum

    End Function



    ''' <summary>
    ''' Returns the trimmed text of each attribute of a block reference whose tag contains SOLENOID
    ''' but not FUNCTION, ignoring case. Keys are SOLENOID1, SOLENOID2 and so on in attribute order;
    ''' any other entity type yields an empty dictionary.
    ''' </summary>
    Public Function ReadSolenoidIDs(acDoc As Document, oEntity As Entity) As Dictionary(Of String, String)
        Dim oObjectId As ObjectId = Nothing
        Dim oEnt As Entity = Nothing
        Dim attributeRef As BlockReference = Nothing
        Dim solenoidIDinfos As New Dictionary(Of String, String)
        Using acDocLock As DocumentLock = acDoc.LockDocument()
            Using acTransM As Transaction = acDoc.Database.TransactionManager.StartTransaction()
                Try
                    If TypeOf oEntity Is BlockReference Then
                        Dim oBlkRef As BlockReference = acTransM.GetObject(oEntity.ObjectId, OpenMode.ForRead)
                        Dim oAttrs As AttributeCollection = oBlkRef.AttributeCollection
                        Dim oAttrId As ObjectId
                        Dim oAtt As AttributeReference
                        For Each oAttrId In oAttrs
                            oAtt = acTransM.GetObject(oAttrId, OpenMode.ForRead)
                            ' ToUpper makes the tag test case-insensitive, so a tag such as
                            ' Solenoid_A matches.
                            If oAtt.Tag.ToUpper.Contains("SOLENOID") And (Not oAtt.Tag.ToUpper.Contains("FUNCTION")) Then
                                ' Duplicate values are dropped after trimming, and keys are
                                ' numbered by the count kept so far: values "Y1", " Y1 " and "Y2"
                                ' give SOLENOID1 = Y1 and SOLENOID2 = Y2.
                                If Not solenoidIDinfos.ContainsValue(CType(oAtt, DBText).TextString.Trim) Then solenoidIDinfos.Add("SOLENOID" & (solenoidIDinfos.Count + 1).ToString, CType(oAtt, DBText).TextString.Trim)
                            End If
                        Next
                    End If

                    acTransM.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    acTransM.Abort()
                End Try
            End Using
        End Using
        ' On an AutoCAD exception the entries collected before it are still returned.
        Return solenoidIDinfos
    End Function


End Class
