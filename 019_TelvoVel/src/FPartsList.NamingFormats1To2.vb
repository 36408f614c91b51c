' Builds the parts-list table for the form and then merges its rows into grouped entries.
' LoadPartslistFormats deserializes the list settings into oPartsList and fills cmbFormats,
' selecting the default format. ReadPartsListSettings then looks up the chosen format and creates
' a fresh partsListTable with one column per named format column plus a trailing Name column,
' recording per-column alignments and widths. Once rows are filled, NamingFormatOption1 or
' NamingFormatOption2 walks the table and folds each later row with the same parent handle and
' equal grouped values into the first such row, raising its Quantity, appending its Name and
' marking the absorbed row "NA". GetChildEntitiesXdata and isChildEntity turn a Name key back into
' a drawing handle, and CheckGroupingForPartsList decides whether two rows hold equal values.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices

Partial Public Class FPartsList
    Inherits System.Windows.Forms.Form

#Region " PARTS LIST CREATION FUNCTIONS "

    ''' <summary>
    ''' Needs oPartsList loaded by LoadPartslistFormats and cmbFormats filled, because the format is
    ''' looked up by the combo's text. Every call replaces partsListTable, AlignmentHashTable and
    ''' oArrayofWidth, so any earlier rows are dropped.
    ''' </summary>
    Private Sub ReadPartsListSettings(ByVal oSettings As HyDrawCAD2021_Utility.Settings)

        Dim oDetailsDialogTable As DataTable
        Dim strCurrentFormat As String
        Dim ListFormats() As Formats
        Dim Item As Columns
        Dim Col As DataColumn
        Dim Counter As Integer

        ' Only AutoCAD runtime exceptions are caught while the combo text is read.
        Try
            strCurrentFormat = cmbFormats.Text
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try

        ListFormats = oPartsList.Lists.Item("PartsList").Format
        ' The name match ignores surrounding spaces but is case-sensitive, and the first matching
        ' format wins.
        For Counter = 0 To ListFormats.Length - 1
            If ListFormats(Counter).Name.Trim() = strCurrentFormat.Trim() Then
                selectedColumns = ListFormats(Counter).Columns
                CurrentFormat = ListFormats(Counter)
                Exit For
            End If
        Next
        ' The fallback to the first format applies only while these fields are still Nothing, so a
        ' format kept from an earlier call survives when no name matches. The fallback needs at
        ' least one format in the list.
        If CurrentFormat Is Nothing Then
            CurrentFormat = ListFormats(0)
        End If

        If selectedColumns Is Nothing Then
            selectedColumns = ListFormats(0).Columns
        End If
        oDetailsDialogTable = New System.Data.DataTable
        partsListTable = oDetailsDialogTable
        AlignmentHashTable = New Hashtable
        Col = Nothing
        ' Widths are stored by table column, as DrawPartsList reads them. Columns with a blank
        ' InternalName get no table column and no width.
        ReDim oArrayofWidth(selectedColumns.Length - 1)
        ' Each non-blank InternalName must be unique and must not be "Name", because
        ' DataColumnCollection.Add throws on a duplicate column name and Hashtable.Add throws on a
        ' duplicate key. isQuantityIncluded is only ever set to True here and is never cleared.
        For Each Item In selectedColumns
            If Item.InternalName <> String.Empty Then
                If Item.InternalName.ToUpperInvariant = "QUANTITY" Then
                    isQuantityIncluded = True
                End If
                Col = oDetailsDialogTable.Columns.Add(Item.InternalName)
                ' The UpperCase flag changes only the caption shown; the column name keeps the
                ' InternalName as written.
                If CurrentFormat.UpperCase Then
                    Col.Caption = Item.Name.ToUpperInvariant
                Else
                    Col.Caption = Item.Name
                End If
                ' Alignment keys are "Key" plus the column name upper-cased in the resource
                ' manager's culture, so column "ItemID" is stored under "KeyITEMID".
                AlignmentHashTable.Add("Key" & Col.ColumnName.ToUpper(resManager.GetEnCurrentCulture), Item.IntColAlignment)
                ' Kept columns get consecutive ordinals from 0, so when any column is skipped the
                ' last slots of oArrayofWidth stay unused.
                oArrayofWidth(Col.Ordinal) = Item.GetWidthinCurrentUnit(oSettings.DrawingUnit)
                ' For feet-inches drawings the converted width is replaced by the raw Width
                ' divided by 8, so a stored width of 24 gives 3. This test reads the DrawingUnit
                ' field rather than oSettings.DrawingUnit.
                If DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumDrawingLengthUnit.FEETINCHES Then
                    oArrayofWidth(Col.Ordinal) = Item.Width / 8
                End If
            End If
            Col = Nothing
        Next
        Col = Nothing
        ' Name is always added after the format's columns, so it has no width entry and no
        ' alignment key. The grouping routines read handle keys from it and append to it.
        Col = oDetailsDialogTable.Columns.Add("Name")
        Col.Caption = resManager.GetString("Name")

        oSettings = Nothing

    End Sub

    ''' <summary>
    ''' Reads the list settings file through XmlSerializer into oPartsList, then adds every
    ''' PartsList format name to cmbFormats and selects the default one. Names are appended without
    ''' clearing the combo first.
    ''' </summary>
    Private Sub LoadPartslistFormats()
        Dim Path As String
        Dim DefaultFormat As String
        Dim ListFormats() As Formats
        Dim FormatCounter As Integer
        Dim Counter As Integer
        Dim UserListSerailizer As New XmlSerializer(GetType(ListSettings))
        Dim oUtility As HyDrawCAD2021_Utility.CUtility
        oUtility = New HyDrawCAD2021_Utility.CUtility
        Path = oUtility.ListsSettingsFile
        oUtility = Nothing
        ' The reader is created before the Try, so only failures during deserialization reach the
        ' message below. Finally closes the reader both on success and on the early Exit Sub.
        Dim ReadStream As New StreamReader(Path)
        Try
            oPartsList = UserListSerailizer.Deserialize(ReadStream)
        Catch ex As System.Exception
            MsgBox(resManager.GetString("NoPartsListFormatExistsCreateAPartsListFormatAndTryAgain"))
            Exit Sub
        Finally
            ReadStream.Close()
        End Try

        ' A PartsList entry with no formats stops here with the same message and leaves cmbFormats
        ' empty.
        If oPartsList.Lists.Item("PartsList").Format Is Nothing Then
            MsgBox(resManager.GetString("NoPartsListFormatExistsCreateAPartsListFormatAndTryAgain"))
            Exit Sub
        End If

        ' If no name matches DefaultFormat, index 0 is selected. If several names match, the last
        ' one wins because the loop never exits early: with names "A", "B", "A " and default "A",
        ' index 2 is selected.
        FormatCounter = 0
        DefaultFormat = oPartsList.Lists.Item("PartsList").DefaultFormat
        ListFormats = oPartsList.Lists.Item("PartsList").Format
        For Counter = 0 To ListFormats.Length - 1
            cmbFormats.Items.Add(ListFormats(Counter).Name)
            If ListFormats(Counter).Name.Trim = DefaultFormat.Trim Then
                FormatCounter = Counter
            End If
        Next
        cmbFormats.SelectedIndex = FormatCounter
    End Sub

#End Region

#Region " NAMING FORMAT OPTION 1 SORTING FUNCTION "

    ''' <summary>
    ''' Groups rows greedily: each remaining row absorbs every later matching row, so the earliest
    ''' row of a group keeps the data and all others end with Quantity "NA". partsListTable needs
    ''' Quantity, AssemblyID, Name and ItemID columns, with the item number in column 0. Indexes are
    ''' Short, so the CShort conversions overflow past 32,767 rows.
    ''' </summary>
    Sub NamingFormatOption1()
        Dim NamingFormatPrefix As String = String.Empty
        Dim NamingFormatSuffix As String = String.Empty
        Dim CurrentItemNo As String
        Dim currentIndex As Short
        Dim SearchIndex As Short
        Dim AsmPrefixString As String
        Dim AsmPrefixSearchRow As String
        Dim AsmPrefixInLevel1 As String
        Dim CurrLvlChild As String
        Dim AsmPrefixSearchRowLvl2 As String
        Dim CurrLvlChildSearchRowL2 As String
        Dim levelOneVal As String
        For currentIndex = 0 To partsListTable.Rows.Count - 1
            ' Rows already absorbed into an earlier row carry "NA" and are skipped. Every other
            ' row restarts at Quantity 1 before counting.
            If partsListTable.Rows(currentIndex).Item("Quantity") <> "NA" Then
                partsListTable.Rows(currentIndex).Item("Quantity") = 1
                AsmPrefixString = partsListTable.Rows(currentIndex)("AssemblyID")
                ' CurrLvlChild is read before any merge, so appending to this row's Name later
                ' does not change the parent handle compared below.
                CurrLvlChild = GetChildEntitiesXdata(partsListTable.Rows(currentIndex)("Name"))
                CurrentItemNo = partsListTable.Rows(currentIndex).Item(0)
                ' The assembly prefix is stripped only when the trimmed item number starts with
                ' it; AssemblyID "A1-" and item "A1-5" give "5". Otherwise the whole cell value is
                ' used.
                If AsmPrefixString.Trim <> "" Then
                    If partsListTable.Rows(currentIndex).Item(0).Trim.StartsWith(AsmPrefixString) Then
                        CurrentItemNo = partsListTable.Rows(currentIndex).Item(0).ToString.TrimStart.Substring(AsmPrefixString.Length)
                    End If
                End If
                If isItemNoInNumberAlphabetForm(CurrentItemNo, NamingFormatPrefix, NamingFormatSuffix) Then
                    ' levelOneVal keeps the current row's prefix, because the search-row check
                    ' below reuses and overwrites NamingFormatPrefix and NamingFormatSuffix.
                    levelOneVal = NamingFormatPrefix
                    For SearchIndex = CShort(currentIndex + 1) To CShort(partsListTable.Rows.Count - 1)
                        If partsListTable.Rows(SearchIndex).Item("Quantity").ToString <> "NA" Then
                            AsmPrefixSearchRow = partsListTable.Rows(SearchIndex)("AssemblyID")
                            AsmPrefixSearchRowLvl2 = GetChildEntitiesXdata(partsListTable.Rows(SearchIndex)("Name"))
                            ' Both rows must report the same ParentHandle, ignoring case. Rows
                            ' without ParentHandle XData both yield an empty string and so count
                            ' as matching here.
                            If CurrLvlChild.ToUpperInvariant = AsmPrefixSearchRowLvl2.ToUpperInvariant Then
                                CurrLvlChildSearchRowL2 = partsListTable.Rows(SearchIndex)(0)
                                If AsmPrefixSearchRow.Trim <> "" Then
                                    If partsListTable.Rows(SearchIndex).Item(0).Trim.StartsWith(AsmPrefixSearchRow) Then
                                        CurrLvlChildSearchRowL2 = partsListTable.Rows(SearchIndex).Item(0).ToString.TrimStart.Substring(AsmPrefixSearchRow.Length)
                                    End If
                                End If
                                If isItemNoInNumberAlphabetForm(CurrLvlChildSearchRowL2, NamingFormatPrefix, NamingFormatSuffix) Then
                                    ' A later row merges only if its recognised prefix equals the
                                    ' current row's, ignoring case; prefix "12" merges with a
                                    ' later "12" but not with "13".
                                    If UCase(levelOneVal) = UCase(NamingFormatPrefix) Then
                                        If CheckGroupingForPartsList(partsListTable, partsListTable.Rows(currentIndex), partsListTable.Rows(SearchIndex)) Then
                                            ' On a merge the current row's ItemID becomes the
                                            ' assembly prefix plus the shared prefix alone,
                                            ' dropping the suffix, so "A1-" and "12" give "A1-12".
                                            ' The absorbed row's Name is appended after a
                                            ' semicolon.
                                            partsListTable.Rows(currentIndex)("Quantity") += 1
                                            partsListTable.Rows(SearchIndex)("Quantity") = "NA"
                                            If AsmPrefixString.Trim <> "" Then
                                                partsListTable.Rows(currentIndex).Item("ItemID") = AsmPrefixString & levelOneVal
                                            Else
                                                partsListTable.Rows(currentIndex).Item("ItemID") = levelOneVal
                                            End If
                                            partsListTable.Rows(currentIndex)("Name") &= ";" & partsListTable.Rows(SearchIndex)("Name")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                Else
                    ' Item numbers not in the recognised form group only when both rows are child
                    ' entities with the same parent handle. Here the ItemID keeps the whole
                    ' stripped item number.
                    If isChildEntity((partsListTable.Rows(currentIndex)("Name"))) Then
                        For SearchIndex = CShort(currentIndex + 1) To CShort(partsListTable.Rows.Count - 1)
                            If partsListTable.Rows(SearchIndex).Item("Quantity").ToString <> "NA" Then
                                AsmPrefixInLevel1 = partsListTable.Rows(SearchIndex)("AssemblyID")
                                If isChildEntity((partsListTable.Rows(SearchIndex)("Name"))) Then
                                    CurrLvlChildSearchRowL2 = GetChildEntitiesXdata(partsListTable.Rows(SearchIndex)("Name"))
                                    If CurrLvlChild.ToUpperInvariant = CurrLvlChildSearchRowL2.ToUpperInvariant Then
                                        If CheckGroupingForPartsList(partsListTable, partsListTable.Rows(currentIndex), partsListTable.Rows(SearchIndex)) Then
                                            partsListTable.Rows(currentIndex)("Quantity") += 1
                                            partsListTable.Rows(SearchIndex)("Quantity") = "NA"
                                            If AsmPrefixString.Trim <> "" Then
                                                partsListTable.Rows(currentIndex).Item("ItemID") = AsmPrefixString & CurrentItemNo
                                            Else
                                                partsListTable.Rows(currentIndex).Item("ItemID") = CurrentItemNo
                                            End If
                                            partsListTable.Rows(currentIndex)("Name") &= ";" & partsListTable.Rows(SearchIndex)("Name")
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' This function will get childentty handle current item.
    ''' It will readthe array of xdata of current entity handle
    ''' and return the instance handle.
    ''' </summary>
    Function GetChildEntitiesXdata(ByVal EntityHandleValue As String) As String
        ' Returns an empty string when the key is empty, when the entity has no ParentHandle
        ' XData, or when AutoCAD raises a runtime error.
        Dim olddb As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ParentHandle As String = String.Empty

        ' Name keys are normalized by removing every "Key" and cutting at the last underscore, so
        ' "Key1234_2" becomes "1234".
        If EntityHandleValue.Contains("Key") Then
            EntityHandleValue = EntityHandleValue.Replace("Key", "")
        End If

        If EntityHandleValue.Contains("_") Then
            EntityHandleValue = EntityHandleValue.Remove(EntityHandleValue.LastIndexOf("_"))
        End If

        If EntityHandleValue <> String.Empty Then
            Dim acentId As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim acentobj As Autodesk.AutoCAD.DatabaseServices.Entity
            Dim rb1 As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
            Dim AcadEntHandle As Autodesk.AutoCAD.DatabaseServices.Handle
            ' CLng parses the remaining text as a number, so "1234" becomes handle 1234.
            ' Non-numeric text throws here, before the transaction starts and outside the Try.
            AcadEntHandle = New Autodesk.AutoCAD.DatabaseServices.Handle(CLng(EntityHandleValue))
            acentId = olddb.Database.GetObjectId(False, AcadEntHandle, 0)
            Dim trObjDbTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = olddb.Database.TransactionManager.StartTransaction()
            Try
                acentobj = CType(trObjDbTrans.GetObject(acentId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
                ' An object that is not an Entity raises an InvalidCastException, which the Catch
                ' does not handle. The value taken is the second item of the "ParentHandle" XData,
                ' after the registered application name.
                rb1 = CType(acentobj, Autodesk.AutoCAD.DatabaseServices.DBObject).GetXDataForApplication("ParentHandle")
                If Not rb1 Is Nothing Then
                    ParentHandle = CStr(rb1.AsArray(1).Value)
                End If
                trObjDbTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' On an AutoCAD runtime error the transaction is aborted and ParentHandle stays
                ' empty.
                trObjDbTrans.Abort()
            Finally
                trObjDbTrans.Dispose()
            End Try
        End If
        GetChildEntitiesXdata = ParentHandle
    End Function

    ''' <summary>
    ''' This function will check grouping of partslist items
    ''' grouping of partslist
    ''' </summary>
    Private Function CheckGroupingForPartsList(ByVal partsListTable As DataTable, ByVal oRow1 As DataRow, ByVal oRow2 As DataRow) As Boolean
        ' Compares the rows column by column as case-insensitive strings, skipping ItemID,
        ' Quantity and Name, and also ComponentType unless oSettings.GroupByComponentCode is set.
        ' The first difference returns False. Returns True only if at least one column was
        ' compared and matched, so a table holding only skipped columns never groups. Both rows
        ' are read by ordinal, so they must share this table's schema; the parameter shadows the
        ' partsListTable field.
        Dim ColumnsMatched As Integer = 0
        If Not partsListTable Is Nothing Then
            For cnt As Integer = 0 To partsListTable.Columns.Count - 1
                If oSettings.GroupByComponentCode Then
                    If (partsListTable.Columns(cnt).ColumnName.ToUpperInvariant <> "ItemID".ToUpperInvariant) And (partsListTable.Columns(cnt).ColumnName.ToUpperInvariant <> "Quantity".ToUpperInvariant) And (partsListTable.Columns(cnt).ColumnName.ToUpperInvariant <> "Name".ToUpperInvariant) Then
                        ' Equal AssemblyID and Description "bolt" against "BOLT" count as two
                        ' matches and give True.
                        If oRow1(cnt).ToString.ToUpperInvariant = oRow2(cnt).ToString.ToUpperInvariant Then
                            ColumnsMatched += 1
                        Else
                            Return False
                        End If
                    End If
                Else
                    If (partsListTable.Columns(cnt).ColumnName.ToUpperInvariant <> "ItemID".ToUpperInvariant) And (partsListTable.Columns(cnt).ColumnName.ToUpperInvariant <> "Quantity".ToUpperInvariant) And (partsListTable.Columns(cnt).ColumnName.ToUpperInvariant <> "Name".ToUpperInvariant) And (partsListTable.Columns(cnt).ColumnName.ToUpperInvariant <> "ComponentType".ToUpperInvariant) Then
                        If oRow1(cnt).ToString.ToUpperInvariant = oRow2(cnt).ToString.ToUpperInvariant Then
                            ColumnsMatched += 1
                        Else
                            Return False
                        End If
                    End If
                End If
            Next
        End If
        If ColumnsMatched > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region " NAMING FORMAT OPTION 2 SORTING FUNCTION "
    ''' <summary>
    ''' This Method will sort the Partslist table based on naming format option 2
    ''' </summary>
    Sub NamingFormatOption2()
        ' Performs the same grouping walk as NamingFormatOption1, except that item numbers are
        ' recognised by isItemNoInNamingFormat2. The prefix comparison, parent-handle check and
        ' merge updates are identical.
        Dim NamingFormatPrefix As String = String.Empty
        Dim NamingFormatSuffix As String = String.Empty
        Dim CurrentItemNo As String
        Dim currentIndex As Short
        Dim SearchIndex As Short
        Dim AsmPrefixString As String
        Dim AsmPrefixSearchRow As String
        Dim AsmPrefixInLevel1 As String
        Dim CurrLvlChild As String
        Dim AsmPrefixSearchRowLvl2 As String
        Dim CurrLvlChildSearchRowL2 As String
        Dim levelOneVal As String

        For currentIndex = 0 To partsListTable.Rows.Count - 1
            ' Rows marked "NA" were absorbed earlier and are skipped; the others restart their
            ' count at 1.
            If partsListTable.Rows(currentIndex).Item("Quantity") <> "NA" Then
                partsListTable.Rows(currentIndex).Item("Quantity") = 1
                AsmPrefixString = partsListTable.Rows(currentIndex)("AssemblyID")
                CurrLvlChild = GetChildEntitiesXdata(partsListTable.Rows(currentIndex)("Name"))
                CurrentItemNo = partsListTable.Rows(currentIndex).Item(0)
                If AsmPrefixString.Trim <> "" Then
                    If partsListTable.Rows(currentIndex).Item(0).Trim.StartsWith(AsmPrefixString) Then
                        CurrentItemNo = partsListTable.Rows(currentIndex).Item(0).ToString.TrimStart.Substring(AsmPrefixString.Length)
                    End If
                End If
                ' levelOneVal captures the prefix left by isItemNoInNamingFormat2 before the
                ' search loop reuses the same variables.
                If isItemNoInNamingFormat2(CurrentItemNo, NamingFormatPrefix, NamingFormatSuffix) Then
                    levelOneVal = NamingFormatPrefix
                    For SearchIndex = CShort(currentIndex + 1) To CShort(partsListTable.Rows.Count - 1)
                        If partsListTable.Rows(SearchIndex).Item("Quantity").ToString <> "NA" Then
                            AsmPrefixSearchRow = partsListTable.Rows(SearchIndex)("AssemblyID")
                            AsmPrefixSearchRowLvl2 = GetChildEntitiesXdata(partsListTable.Rows(SearchIndex)("Name"))
                            ' Rows with no ParentHandle XData compare equal here, because both
                            ' sides are empty strings.
                            If CurrLvlChild.ToUpperInvariant = AsmPrefixSearchRowLvl2.ToUpperInvariant Then
                                CurrLvlChildSearchRowL2 = partsListTable.Rows(SearchIndex)(0)
                                If AsmPrefixSearchRow.Trim <> "" Then
                                    If partsListTable.Rows(SearchIndex).Item(0).Trim.StartsWith(AsmPrefixSearchRow) Then
                                        CurrLvlChildSearchRowL2 = partsListTable.Rows(SearchIndex).Item(0).ToString.TrimStart.Substring(AsmPrefixSearchRow.Length)
                                    End If
                                End If
                                If isItemNoInNamingFormat2(CurrLvlChildSearchRowL2, NamingFormatPrefix, NamingFormatSuffix) Then
                                    If UCase(levelOneVal) = UCase(NamingFormatPrefix) Then
                                        If CheckGroupingForPartsList(partsListTable, partsListTable.Rows(currentIndex), partsListTable.Rows(SearchIndex)) Then
                                            ' The current row's ItemID becomes the assembly prefix
                                            ' plus the shared prefix, dropping the suffix.
                                            partsListTable.Rows(currentIndex)("Quantity") += 1
                                            partsListTable.Rows(SearchIndex)("Quantity") = "NA"
                                            If AsmPrefixString.Trim <> "" Then
                                                partsListTable.Rows(currentIndex).Item("ItemID") = AsmPrefixString & levelOneVal
                                            Else
                                                partsListTable.Rows(currentIndex).Item("ItemID") = levelOneVal
                                            End If
                                            partsListTable.Rows(currentIndex)("Name") &= ";" & partsListTable.Rows(SearchIndex)("Name")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                Else
                    ' Unrecognised item numbers group only between child entities with the same
                    ' parent handle, and the ItemID keeps the whole stripped item number.
                    If isChildEntity((partsListTable.Rows(currentIndex)("Name"))) Then
                        For SearchIndex = CShort(currentIndex + 1) To CShort(partsListTable.Rows.Count - 1)
                            If partsListTable.Rows(SearchIndex).Item("Quantity").ToString <> "NA" Then
                                AsmPrefixInLevel1 = partsListTable.Rows(SearchIndex)("AssemblyID")
                                If isChildEntity((partsListTable.Rows(SearchIndex)("Name"))) Then
                                    CurrLvlChildSearchRowL2 = GetChildEntitiesXdata(partsListTable.Rows(SearchIndex)("Name"))
                                    If CurrLvlChild.ToUpperInvariant = CurrLvlChildSearchRowL2.ToUpperInvariant Then
                                        If CheckGroupingForPartsList(partsListTable, partsListTable.Rows(currentIndex), partsListTable.Rows(SearchIndex)) Then
                                            partsListTable.Rows(currentIndex)("Quantity") += 1
                                            partsListTable.Rows(SearchIndex)("Quantity") = "NA"
                                            If AsmPrefixString.Trim <> "" Then
                                                partsListTable.Rows(currentIndex).Item("ItemID") = AsmPrefixString & CurrentItemNo
                                            Else
                                                partsListTable.Rows(currentIndex).Item("ItemID") = CurrentItemNo
                                            End If
                                            partsListTable.Rows(currentIndex)("Name") &= ";" & partsListTable.Rows(SearchIndex)("Name")
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' If the entity of the specified handle is a child entity then it
    ''' returns true otherwise false
    ''' </summary>
    Private Function isChildEntity(ByVal EntityHandleValue As String) As Boolean
        ' Normalizes the key the same way as GetChildEntitiesXdata, then resolves the handle in
        ' the active document and returns whatever oSymbolProperty.IsChildEntity reports. An empty
        ' key returns False without touching the database. OutErr is passed as GetObjectId's third
        ' argument and is never assigned, so it stays 0.
        Dim OutErr As Integer

        If EntityHandleValue.Contains("Key") Then
            EntityHandleValue = EntityHandleValue.Replace("Key", "")
        End If

        If EntityHandleValue.Contains("_") Then
            EntityHandleValue = EntityHandleValue.Remove(EntityHandleValue.LastIndexOf("_"))
        End If

        If EntityHandleValue <> String.Empty Then
            Return oSymbolProperty.IsChildEntity(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.GetObjectId(False, New Autodesk.AutoCAD.DatabaseServices.Handle(CLng(EntityHandleValue)), OutErr))
        Else
            Return False
        End If

    End Function

#End Region

End Class
