' Fills the solenoid grid and the display-property list of this form from the open drawing and
' from the symbol library data. Solenoid data is read from DBText entities in model space: their
' XData application names are counted, their XData values give the tag and the US and EU names,
' and text on the ISO_TEX_DES_US and ISO_TEX_DES_EU layers is paired by distance. LoadSolenoidInfo
' drives this by calling SolenoidIdNum, then ReadSolenoidID for each index, and ReadSolenoidName
' for rows whose tag cell stays blank. Each read opens its own document lock and read-only
' transaction. LocadDisplayProperty fills listProps and oDisplayPropTable, which GetInternalName
' and BtnAdd_Click later use.
Imports RenneRo
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Partial Friend Class FModifyMasterSubSys
    Inherits System.Windows.Forms.Form

#Region "Attach Text"

    ''' <summary>
    ''' Sets the insertion point from the shape's boundary extents, using index 0 of minBoundryExt
    ''' and maxBoundryExt as X and index 1 as Y. For example, "RIGHT|TOP" gives xpt =
    ''' maxBoundryExt(0) and ypt = maxBoundryExt(1). If the string holds neither keyword for an
    ''' axis, that ByRef coordinate keeps the caller's value.
    ''' </summary>
    Private Sub GetTextLocationForSol(ByVal SolIndex As Integer, ByVal TextAlignmentPosition As String, ByRef xpt As Double, ByRef ypt As Double)
        ' A Nothing or blank alignment defaults to the right side for solenoid index 2 and to the
        ' left side for any other index, both at the bottom.
        If SolIndex = 2 Then
            If TextAlignmentPosition Is Nothing Then
                TextAlignmentPosition = "RIGHT|BOTTOM"
            ElseIf TextAlignmentPosition.Trim = String.Empty Then
                TextAlignmentPosition = "RIGHT|BOTTOM"
            End If
        Else
            If TextAlignmentPosition Is Nothing Then
                TextAlignmentPosition = "LEFT|BOTTOM"
            ElseIf TextAlignmentPosition.Trim = String.Empty Then
                TextAlignmentPosition = "LEFT|BOTTOM"
            End If
        End If

        ' LEFT is tested before RIGHT, and TOP before BOTTOM, so a string holding both words of a
        ' pair takes the first one.
        If TextAlignmentPosition.Contains("LEFT") Then
            xpt = minBoundryExt(0)
        ElseIf TextAlignmentPosition.Contains("RIGHT") Then
            xpt = maxBoundryExt(0)
        End If

        If TextAlignmentPosition.Contains("TOP") Then
            ypt = maxBoundryExt(1)
        ElseIf TextAlignmentPosition.Contains("BOTTOM") Then
            ypt = minBoundryExt(1)
        End If
    End Sub

#End Region

#Region "Solenoid Property Tab"

    ''' <summary>
    ''' Rebuilds the grid with one row per counted solenoid. Column 0 shows the localized word
    ''' "Solenoid" plus the name in the current naming style, and its Tag holds "US|EU". Column 1
    ''' and its Tag hold the tag text.
    ''' </summary>
    Private Sub LoadSolenoidInfo()
        Dim SolenoidTagName As String = String.Empty
        Dim OmitSolenoidNa As Boolean = True
        Dim SolenoidCount As Integer
        Dim SymbolSolenoidTextEU As String
        Dim SymbolSolenoidTextUS As String = String.Empty

        SymbolSolenoidTextEU = String.Empty
        ' The row count comes from the number of XData application names found, not from how many
        ' solenoid texts actually exist.
        SolenoidCount = SolenoidIdNum()
        DataGridViewSolenoid.Rows.Clear()

        If SolenoidCount > 0 Then
            For cnt As Integer = 0 To SolenoidCount - 1
                Dim ID As String
                Dim SolenoidID As ObjectId

                ' Builds XData application names of the form "Solenoid1ID", "Solenoid2ID" and so
                ' on, one for each index.
                ID = "Solenoid" + (cnt + 1).ToString + "ID"
                ' The name arguments are ByRef and are not cleared by ReadSolenoidID, so when no
                ' text matches, the US and EU names from the previous index stay in these
                ' variables.
                SolenoidID = ReadSolenoidID(ID, SolenoidTagName, OmitSolenoidNa, SymbolSolenoidTextUS, SymbolSolenoidTextEU)
                If Not SolenoidID.IsNull Then
                    cnt = DataGridViewSolenoid.Rows.Add
                    If oHydSettings.SolinoidNamingStyle = HyDrawCAD2021_Utility.Settings.EnumSolenoidNamingStyle.kus Then
                        DataGridViewSolenoid.Rows.Item(cnt).Cells(0).Value = resManager.GetString("Solenoid") + " " + SymbolSolenoidTextUS
                    Else
                        DataGridViewSolenoid.Rows.Item(cnt).Cells(0).Value = resManager.GetString("Solenoid") + " " + SymbolSolenoidTextEU
                    End If
                    DataGridViewSolenoid.Rows.Item(cnt).Cells(0).Tag = SymbolSolenoidTextUS + "|" + SymbolSolenoidTextEU
                    DataGridViewSolenoid.Rows.Item(cnt).Cells(1).Value = SolenoidTagName
                    DataGridViewSolenoid.Rows.Item(cnt).Cells(1).Tag = SolenoidTagName
                Else
                    ' With no tagged text for this index, the row gets a blank tag cell, and its
                    ' name is then filled in from layer text below.
                    cnt = DataGridViewSolenoid.Rows.Add
                    DataGridViewSolenoid.Rows.Item(cnt).Cells(1).Value = ""
                    DataGridViewSolenoid.Rows.Item(cnt).Cells(1).Tag = ""
                End If
                ' Runs whenever the tag cell is blank, including a found text whose TextString is
                ' empty, so column 0 can be overwritten by ReadSolenoidName.
                If DataGridViewSolenoid.Rows(cnt).Cells(1).Value = "" Then
                    ReadSolenoidName(cnt)
                End If
            Next
            ' The add/update button starts disabled whether or not any solenoid rows were loaded.
            butAddUpdateSolInfo.Enabled = False
        Else
            butAddUpdateSolInfo.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Counts the XData application-name entries, on every model-space DBText, whose name does not
    ''' contain "Function". A text that carries several such application names adds one for each of
    ''' them. On an AutoCAD exception the transaction is aborted and the count reached so far is
    ''' returned.
    ''' </summary>
    Public Function SolenoidIdNum() As Integer
        Dim MaxSolnum As Integer = 0
        Using oDocLock As DocumentLock = acDoc.LockDocument
            Dim oEntity As Entity
            Using oTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
                Try
                    Dim oBlkTbl As BlockTable = oTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
                    Dim oBlkTblRec As BlockTableRecord = oTrans.GetObject(oBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                    Using oBlkTblRecEnum As BlockTableRecordEnumerator = oBlkTblRec.GetEnumerator
                        While oBlkTblRecEnum.MoveNext
                            Dim oObjID As ObjectId
                            oObjID = oBlkTblRecEnum.Current
                            oEntity = oTrans.GetObject(oObjID, OpenMode.ForRead)
                            If TypeOf oEntity Is DBText Then
                                Dim DbText As DBText, oResBuf As ResultBuffer
                                DbText = CType(oEntity, DBText)
                                If Not DbText.TextString Is Nothing Then
                                    oResBuf = DbText.XData
                                    If Not oResBuf Is Nothing Then
                                        Dim oTypedValue As TypedValue, strCode As String
                                        For Each oTypedValue In oResBuf
                                            If oTypedValue.TypeCode = DxfCode.ExtendedDataRegAppName Then
                                                strCode = oTypedValue.Value
                                                If Not strCode.Contains("Function") Then
                                                    MaxSolnum = MaxSolnum + 1
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        End While
                    End Using
                    oTrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    oTrans.Abort()
                End Try
            End Using
        End Using
        Return MaxSolnum
    End Function

    ''' <summary>
    ''' Collects the attribute texts of a block reference whose tag contains "SOLENOID" but not
    ''' "FUNCTION", with the case of the tag ignored. Keys are numbered "SOLENOID1", "SOLENOID2" and
    ''' so on in the order found. Trimmed duplicate values are skipped, so a skipped text uses no
    ''' number.
    ''' </summary>
    Public Function ReadSolenoidIDs(ByVal acDoc As Document, ByVal oEntity As Autodesk.AutoCAD.DatabaseServices.Entity) As Dictionary(Of String, String)
        Dim oBlkRef As BlockReference = Nothing
        Dim SolenoidNames As New Dictionary(Of String, String)

        Using oDocLock As DocumentLock = acDoc.LockDocument
            Using oTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
                Try
                    If TypeOf oEntity Is BlockReference Then
                        oBlkRef = oTrans.GetObject(oEntity.ObjectId, OpenMode.ForRead)
                        Dim oAttCol As AttributeCollection = oBlkRef.AttributeCollection
                        For Each oAttRefID As ObjectId In oAttCol
                            Dim oAttRef As AttributeReference = oTrans.GetObject(oAttRefID, OpenMode.ForRead)
                            If oAttRef.Tag.ToUpper.Contains("SOLENOID") And Not oAttRef.Tag.ToUpper.Contains("FUNCTION") Then
                                If Not SolenoidNames.ContainsValue(CType(oAttRef, DBText).TextString.Trim) Then
                                    SolenoidNames.Add(String.Format("SOLENOID{0}", SolenoidNames.Count + 1), CType(oAttRef, DBText).TextString.Trim)
                                End If
                            End If
                        Next
                        ' Commit happens only for block references. For any other entity, the
                        ' transaction is disposed uncommitted and an empty dictionary is returned.
                        oTrans.Commit()
                    End If
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    oTrans.Abort()
                End Try
            End Using
        End Using

        Return SolenoidNames
    End Function

    ''' <summary>
    ''' Scans model-space DBText for XData registered under ShapeName. It returns the ObjectId of
    ''' the last match, or a null ObjectId if there is none. ID receives that text's TextString and
    ''' Visible receives its Int32 XData value. The first two ASCII XData strings go to SolNameUS
    ''' and then SolNameEU.
    ''' </summary>
    Public Function ReadSolenoidID(ByVal ShapeName As String, ByRef ID As String, ByRef Visible As Boolean,
                                   ByRef SolNameUS As String, ByRef SolNameEU As String) As ObjectId

        ID = String.Empty
        Visible = False
        Dim oEntity As Entity = Nothing
        Dim sbNodeObjID As ObjectId = Nothing
        Using oDocLock As DocumentLock = acDoc.LockDocument
            Using oTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
                Try
                    ' SolCount is declared outside the entity loop, so only the first two ASCII
                    ' strings across all matching texts are taken. Any later ones are ignored.
                    Dim SolCount As Integer = 0
                    Dim oBlkTbl As BlockTable = oTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
                    Dim oBlkTblRec As BlockTableRecord = oTrans.GetObject(oBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                    Using oBlkTblRecEnum As BlockTableRecordEnumerator = oBlkTblRec.GetEnumerator
                        While oBlkTblRecEnum.MoveNext
                            Dim oObjID As ObjectId
                            oObjID = oBlkTblRecEnum.Current
                            oEntity = oTrans.GetObject(oObjID, OpenMode.ForRead)
                            If TypeOf oEntity Is DBText Then
                                Dim DbText As DBText, oResBuf As ResultBuffer
                                DbText = CType(oEntity, DBText)
                                oResBuf = DbText.GetXDataForApplication(ShapeName)
                                If Not oResBuf Is Nothing Then
                                    ID = DbText.TextString
                                    sbNodeObjID = DbText.ObjectId
                                    oResBuf = DbText.GetXDataForApplication(ShapeName)
                                    If Not oResBuf Is Nothing Then
                                        Dim oTypedValue As TypedValue
                                        For Each oTypedValue In oResBuf
                                            If oTypedValue.TypeCode = DxfCode.ExtendedDataInteger32 Then
                                                ' Assigning the Int32 value to a Boolean makes zero
                                                ' False and any other value True.
                                                Visible = oTypedValue.Value
                                            End If
                                            If oTypedValue.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                                If SolCount = 0 Then
                                                    SolNameUS = oTypedValue.Value
                                                    SolCount = SolCount + 1
                                                ElseIf SolCount = 1 Then
                                                    SolNameEU = oTypedValue.Value
                                                    SolCount = SolCount + 1
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            End If
                        End While
                    End Using
                    oTrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    oTrans.Abort()
                End Try
            End Using
        End Using

        Return sbNodeObjID
    End Function

    ''' <summary>
    ''' Fills column 0 of row oInt from the text on ISO_TEX_DES_US when the naming style is US, and
    ''' from ISO_TEX_DES_EU otherwise. Every matching text overwrites the cell, so the last one
    ''' enumerated in model space wins. The Tag pairs that text with its nearby counterpart from
    ''' GetEquivalentSolenoidName.
    ''' </summary>
    Private Sub ReadSolenoidName(ByVal oInt As Integer)
        Using oDocLock As DocumentLock = acDoc.LockDocument
            Using oTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
                Try
                    Dim oBlkTbl As BlockTable = oTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
                    Dim oBlkTblRec As BlockTableRecord = oTrans.GetObject(oBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                    Dim oEntity As Entity
                    Using oBlkTblRecEnum As BlockTableRecordEnumerator = oBlkTblRec.GetEnumerator
                        While oBlkTblRecEnum.MoveNext
                            Dim oObjID As ObjectId
                            oObjID = oBlkTblRecEnum.Current
                            oEntity = oTrans.GetObject(oObjID, OpenMode.ForRead)
                            If TypeOf oEntity Is DBText Then
                                Dim DbText As DBText
                                DbText = CType(oEntity, DBText)
                                If oHydSettings.SolinoidNamingStyle = HyDrawCAD2021_Utility.Settings.EnumSolenoidNamingStyle.kus Then
                                    If CType(DbText, Entity).Layer.ToString = "ISO_TEX_DES_US" Then
                                        DataGridViewSolenoid.Rows.Item(oInt).Cells(0).Value = resManager.GetString("Solenoid") + " " + DbText.TextString
                                        DataGridViewSolenoid.Rows.Item(oInt).Cells(0).Tag = DbText.TextString + "|" + GetEquivalentSolenoidName(DbText)
                                    End If
                                Else
                                    If CType(DbText, Entity).Layer.ToString = "ISO_TEX_DES_EU" Then
                                        DataGridViewSolenoid.Rows.Item(oInt).Cells(0).Value = resManager.GetString("Solenoid") + " " + DbText.TextString
                                        DataGridViewSolenoid.Rows.Item(oInt).Cells(0).Tag = DbText.TextString + "|" + GetEquivalentSolenoidName(DbText)
                                    End If
                                End If
                            End If
                        End While
                    End Using
                    oTrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    oTrans.Abort()
                End Try
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Finds the text on the opposite naming layer that lies near ForSolShape. Its own handle is
    ''' excluded from the search. If no such text is found, it falls back to ForSolShape's own text,
    ''' so the Tag then repeats the same name on both sides of "|".
    ''' </summary>
    Private Function GetEquivalentSolenoidName(ByVal ForSolShape As DBText) As String
        Dim atPointX As Double = ForSolShape.Position.X
        Dim atPointX1 As Double
        Dim atPointY As Double = ForSolShape.Position.Y
        Dim atPointY1 As Double
        Dim width As Double = ForSolShape.WidthFactor
        Using oDocLock As DocumentLock = acDoc.LockDocument
            Using oTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
                Try
                    Dim oBlkTbl As BlockTable = oTrans.GetObject(acDoc.Database.BlockTableId, OpenMode.ForRead)
                    Dim oBlkTblRec As BlockTableRecord = oTrans.GetObject(oBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                    Dim oEntity As Entity
                    Using oBlkTblRecEnum As BlockTableRecordEnumerator = oBlkTblRec.GetEnumerator
                        While oBlkTblRecEnum.MoveNext
                            Dim oObjID As ObjectId
                            oObjID = oBlkTblRecEnum.Current
                            oEntity = oTrans.GetObject(oObjID, OpenMode.ForRead)
                            If TypeOf oEntity Is DBText And Not oEntity.Handle.Equals(ForSolShape.Handle) Then
                                Dim DbText As DBText
                                DbText = CType(oEntity, DBText)
                                If oHydSettings.SolinoidNamingStyle = HyDrawCAD2021_Utility.Settings.EnumSolenoidNamingStyle.kus Then
                                    If CType(DbText, Entity).Layer.ToString = "ISO_TEX_DES_EU" Then
                                        atPointX1 = DbText.Position.X
                                        atPointY1 = DbText.Position.Y
                                        ' The search radius is the source text's WidthFactor. For
                                        ' example, positions (10,5) and (10.6,5) with a width
                                        ' factor of 1 give a distance of 0.6, which is below 1, so
                                        ' this text is returned.
                                        If DistanceFromPoint(atPointX, atPointX1, atPointY, atPointY1) < width Then
                                            ' Returning here leaves the Using blocks without a
                                            ' commit, so the read-only transaction is disposed
                                            ' uncommitted.
                                            Return DbText.TextString
                                        End If
                                    End If
                                Else
                                    If CType(DbText, Entity).Layer.ToString = "ISO_TEX_DES_US" Then
                                        atPointX1 = DbText.Position.X
                                        atPointY1 = DbText.Position.Y
                                        If DistanceFromPoint(atPointX, atPointX1, atPointY, atPointY1) < width Then
                                            Return DbText.TextString
                                        End If
                                    End If
                                End If
                            End If
                        End While
                    End Using
                    oTrans.Commit()
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    oTrans.Abort()
                End Try
            End Using
        End Using
        Return ForSolShape.TextString
    End Function

    ''' <summary>
    ''' Parameters are ordered x1, x2, y1, y2, not as point pairs. Callers pass both X values first.
    ''' The result is the Euclidean distance, for example (0,0) to (3,4) gives 5.
    ''' </summary>
    Public Function DistanceFromPoint(ByVal x1 As Double, ByVal x2 As Double, ByVal y1 As Double, ByVal y2 As Double) As Double
        Return Math.Abs(Math.Sqrt((x1 - x2) * (x1 - x2) + (y1 - y2) * (y1 - y2)))
    End Function

#End Region

    ''' <summary>
    ''' Looks up the library row for mvrLibraryID and builds the symbol database path from
    ''' SubSystemDataPath, "\MenuData\" and that row's DataBaseName. It then reads the symbol row
    ''' for strSymbolName and loads the component's display properties and component type. Column 2
    ''' of each property row, the display name, is added to listProps.
    ''' </summary>
    Private Sub LocadDisplayProperty()
        Dim oHyDrawGenData As HyDrawCAD_DataInterface.HyDrawGenData
        Dim oLibraryDetails As System.Data.DataTable
        Dim oSymbolLibraryDetails As System.Data.DataTable = Nothing
        oHyDrawGenData = New HyDrawCAD_DataInterface.HyDrawGenData()
        oLibraryDetails = oHyDrawGenData.GetLibraryDetail(mvrLibraryID)
        oHyDrawGenData.Dispose()
        oHyDrawGenData = Nothing
        Dim oUtility As New HyDrawCAD2021_Utility.CUtility
        Dim sDBPath As String
        ' Only the first library row is used. An empty result table makes Rows(0) fail here.
        sDBPath = oUtility.SubSystemDataPath & "\MenuData\" & oLibraryDetails.Rows(0).Item("DataBaseName")
        Dim oSymLibData As New HyDrawCAD_DataInterface.SymbolLibraryData(sDBPath)
        oSymbolLibraryDetails = oSymLibData.GetSymbolDetailsByDrawingName(strSymbolName)
        oSymLibData.Dispose()
        oSymLibData = Nothing
        oUtility = Nothing
        If Not oSymbolLibraryDetails Is Nothing Then
            If oSymbolLibraryDetails.Rows.Count > 0 Then
                ' Only AutoCAD runtime exceptions are caught here. Other exceptions from the data
                ' layer propagate to the caller.
                Try
                    Dim oCompID As Integer = oSymbolLibraryDetails.Rows(0).Item("ComponentTypeID")
                    Dim obj_ComponentData As New HyDrawCAD_DataInterface.ComponentData()
                    oDisplayPropTable = obj_ComponentData.GetComponentDisplayProperties(oCompID)
                    mvarCompType = obj_ComponentData.GetCompTypeFromCompTypeID(oCompID)
                    obj_ComponentData.Dispose()
                    obj_ComponentData = Nothing
                Catch ex As Autodesk.AutoCAD.Runtime.Exception

                End Try
            End If
        End If

        ' If the lookup above did not run, oDisplayPropTable keeps whatever it held before, and
        ' those rows are listed.
        If Not oDisplayPropTable Is Nothing Then
            For i As Integer = 0 To oDisplayPropTable.Rows.Count - 1
                listProps.Items.Add(oDisplayPropTable.Rows(i).Item(2))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Maps a display name in column 2 to its internal name in column 1, using the first row that
    ''' matches. If no row matches, it returns an empty string.
    ''' </summary>
    Private Function GetInternalName(ByVal DisplayName As String) As String
        For i As Integer = 0 To oDisplayPropTable.Rows.Count - 1
            If oDisplayPropTable.Rows(i).Item(2) = DisplayName Then
                Return oDisplayPropTable.Rows(i).Item(1)
            End If
        Next
        Return String.Empty
    End Function

    ''' <summary>
    ''' Adds a display text for the selected property, with its text string wrapped in angle
    ''' brackets. The Y offset stacks the texts by list position: with a text size of 2.5 and index
    ''' 2, ypt = 3.75 + 5 = 8.75.
    ''' </summary>
    Private Sub BtnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddProp.Click
        Dim ptSize As Double = 2.5
        Dim txtHt As Double = oHydSettings.DisplayTextSizeMM
        Dim ypt As Double = (txtHt * 1.5) + (txtHt * listProps.SelectedIndex)
        Dim internalName As String = GetInternalName(listProps.SelectedItem)
        Dim txtStr As String = "<" & listProps.SelectedItem & ">"
        AddDisplayTextShape(listProps.SelectedItem, internalName, txtStr, ptSize, True, ypt)
        Dim blnBonded As Integer = listProps.SelectedIndex
        ' Clearing and then restoring the selection changes SelectedIndex twice, so
        ' SelectedIndexChanged is raised again while the same item ends up selected.
        listProps.SelectedIndex = -1
        listProps.SelectedIndex = blnBonded
    End Sub

End Class
