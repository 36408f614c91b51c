' Builds parts-list groups by merging rows of the form's shared partsListTable, one method per
' item-number naming format, with string helpers that split an item number into a prefix and a
' suffix. Each NamingFormatOption method treats the first row of a group as its carrier. It raises
' that row's Quantity, marks every absorbed later row with Quantity "NA", sets the carrier's
' ItemID and appends the absorbed row names to its Name, separated by ";". Rows already set to
' "NA" are skipped both as carriers and as candidates, so a row joins at most one group. A
' separate helper points a table style's data, title and header cells at the drawing's "Standard"
' text style.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports HyDrawCAD_DataInterface
Imports Microsoft.VisualBasic.ApplicationServices
Imports Exception = System.Exception
Imports Matrix3d = Autodesk.AutoCAD.Geometry.Matrix3d

Partial Public Class FPartsList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Groups rows whose item numbers split on a single "-" into the same prefix, compared
    ''' case-insensitively, and whose child-entity xdata IDs match, as long as
    ''' CheckGroupingForPartsList also accepts the pair. For example, "A1-1" and "a1-2" merge into
    ''' the first row with Quantity 2 and ItemID "A1". Rows whose item number does not fit the
    ''' format fall back to grouping child entities by xdata ID alone.
    ''' </summary>
    Public Sub NamingFormatOption3()
        Dim i, j As Short
        Dim Part1 As String = String.Empty
        Dim Part2 As String = String.Empty
        For i = 0 To partsListTable.Rows.Count - 1 Step 1
            If partsListTable.Rows(i).Item("Quantity") <> "NA" Then
                ' The carrier's count is reset to 1 before later rows are added to it, so the
                ' final Quantity counts only the rows absorbed in this pass.
                partsListTable.Rows(i).Item("Quantity") = 1
                Dim Assembly1ID As String = partsListTable.Rows(i).Item("AssemblyID")
                ' The xdata ID from the row's entity name is the identity key; both branches
                ' compare it without regard to case.
                Dim Child1XdataID As String = GetChildEntitiesXdata(partsListTable.Rows(i).Item("Name"))
                Dim ItemNo1 As String = partsListTable.Rows(i)(0)
                If Assembly1ID.Trim <> "" Then
                    ' The assembly ID is removed only when the item number starts with it, so the
                    ' prefix check compares the bare item numbers. For example, "AS" with "ASA1-1"
                    ' gives "A1-1". Replace removes every occurrence of the ID, not only the
                    ' leading one.
                    If partsListTable.Rows(i)(0).Trim.StartsWith(Assembly1ID) Then ItemNo1 = partsListTable.Rows(i)(0).ToString.Replace(Assembly1ID, "")
                End If
                ' Part1 and Part2 are reused ByRef by the later parse of row j, so the prefix is
                ' copied into ItemNoPrefix first; otherwise each comparison would test row j's
                ' prefix against itself.
                If isItemNoInNamingFormat3(ItemNo1, Part1, Part2) Then
                    Dim ItemNoPrefix As String = Part1
                    For j = i + 1 To partsListTable.Rows.Count - 1 Step 1
                        If partsListTable.Rows(j).Item("Quantity").ToString <> "NA" Then
                            Dim Assembly2ID As String = partsListTable.Rows(j).Item("AssemblyID")
                            Dim Child2XdataID As String = GetChildEntitiesXdata(partsListTable.Rows(j).Item("Name"))
                            If Child1XdataID.ToUpperInvariant = Child2XdataID.ToUpperInvariant Then
                                Dim ItemNo2 As String = partsListTable.Rows(j)(0)
                                If Assembly2ID.Trim <> "" Then
                                    If partsListTable.Rows(j)(0).Trim.StartsWith(Assembly2ID) Then ItemNo2 = partsListTable.Rows(j)(0).ToString.Replace(Assembly2ID, "")
                                End If
                                If isItemNoInNamingFormat3(ItemNo2, Part1, Part2) Then
                                    If UCase(ItemNoPrefix) = UCase(Part1) Then 'item no's prefixes are same
                                        If CheckGroupingForPartsList(partsListTable, partsListTable.Rows(i), partsListTable.Rows(j)) = True Then
                                            partsListTable.Rows(i).Item("Quantity") = partsListTable.Rows(i).Item("Quantity") + 1
                                            partsListTable.Rows(j).Item("Quantity") = "NA"
                                            If Assembly1ID.Trim <> "" Then
                                                ' The group keeps only the shared prefix as its
                                                ' ItemID, with the assembly ID put back in front
                                                ' when the row has one.
                                                partsListTable.Rows(i).Item("ItemID") = Assembly1ID & ItemNoPrefix
                                            Else
                                                partsListTable.Rows(i).Item("ItemID") = ItemNoPrefix
                                            End If
                                            ' Absorbed entity names build up on the carrier as a
                                            ' ";"-separated list.
                                            partsListTable.Rows(i).Item("Name") &= ";" & partsListTable.Rows(j).Item("Name")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                Else
                    ' Only child entities take part in this fallback, and both rows of a pair must
                    ' pass isChildEntity.
                    If isChildEntity(partsListTable.Rows(i).Item("Name")) Then
                        For j = i + 1 To partsListTable.Rows.Count - 1 Step 1
                            If partsListTable.Rows(j).Item("Quantity").ToString <> "NA" Then
                                Dim Assembly2ID As String = partsListTable.Rows(j).Item("AssemblyID")
                                If isChildEntity(partsListTable.Rows(j).Item("Name")) Then
                                    Dim Child2XdataID As String = GetChildEntitiesXdata(partsListTable.Rows(j).Item("Name"))
                                    If Child1XdataID.ToUpperInvariant = Child2XdataID.ToUpperInvariant Then
                                        If CheckGroupingForPartsList(partsListTable, partsListTable.Rows(i), partsListTable.Rows(j)) = True Then
                                            partsListTable.Rows(i).Item("Quantity") = partsListTable.Rows(i).Item("Quantity") + 1
                                            partsListTable.Rows(j).Item("Quantity") = "NA"
                                            If Assembly1ID.Trim <> "" Then
                                                ' Here the whole stripped item number is the ItemID,
                                                ' since no prefix could be parsed.
                                                partsListTable.Rows(i).Item("ItemID") = Assembly1ID & ItemNo1
                                            Else
                                                partsListTable.Rows(i).Item("ItemID") = ItemNo1
                                            End If
                                            partsListTable.Rows(i).Item("Name") &= ";" & partsListTable.Rows(j).Item("Name")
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
    ''' Groups rows whose first column values are equal and which CheckGroupingForPartsList accepts,
    ''' then sets ItemID to that shared first-column value.
    ''' </summary>
    Public Sub NamingFormatOption4()
        Dim i, j As Short
        For i = 0 To partsListTable.Rows.Count - 1 Step 1
            If partsListTable.Rows(i).Item("Quantity") <> "NA" Then
                partsListTable.Rows(i).Item("Quantity") = 1
                For j = i + 1 To partsListTable.Rows.Count - 1 Step 1
                    If partsListTable.Rows(j).Item("Quantity").ToString <> "NA" Then
                        If partsListTable.Rows(i)(0) = partsListTable.Rows(j)(0) Then
                            If CheckGroupingForPartsList(partsListTable, partsListTable.Rows(i), partsListTable.Rows(j)) = True Then
                                partsListTable.Rows(i).Item("Quantity") = partsListTable.Rows(i).Item("Quantity") + 1
                                partsListTable.Rows(j).Item("Quantity") = "NA"
                                partsListTable.Rows(i).Item("ItemID") = partsListTable.Rows(i)(0)
                                partsListTable.Rows(i).Item("Name") &= ";" & partsListTable.Rows(j).Item("Name")
                            End If
                        End If
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Works like NamingFormatOption3 but parses item numbers with isItemIdInOption5Format. It
    ''' matches on a shared, non-empty ComponentType instead of xdata IDs and
    ''' CheckGroupingForPartsList.
    ''' </summary>
    Public Sub NamingFormatOption5()
        Dim Part1 As String = String.Empty
        Dim Part2 As String = String.Empty
        Dim ComponentId1 As New ComponentData
        For i As Short = 0 To partsListTable.Rows.Count - 1
            If partsListTable.Rows(i).Item("Quantity") <> "NA" Then
                partsListTable.Rows(i).Item("Quantity") = 1
                Dim Assembly1ID As String = partsListTable.Rows(i).Item("AssemblyID")
                Dim ItemNo1 As String = partsListTable.Rows(i)(0)
                If Assembly1ID.Trim <> "" Then
                    If partsListTable.Rows(i)(0).Trim.StartsWith(Assembly1ID) Then ItemNo1 = partsListTable.Rows(i)(0).ToString.Replace(Assembly1ID, "")
                End If

                ' As in option 3, rows whose item number cannot be split are left as single rows
                ' with Quantity 1.
                If isItemIdInOption5Format(ItemNo1, Part1, Part2) = True Then
                    Dim ItemNoPrefix As String = Part1
                    For j As Short = i + 1 To partsListTable.Rows.Count - 1
                        If partsListTable.Rows(j).Item("Quantity").ToString <> "NA" Then
                            Dim Assembly2ID As String = partsListTable.Rows(j).Item("AssemblyID")
                            Dim ItemNo2 As String = partsListTable.Rows(j)(0)
                            If Assembly2ID.Trim <> "" Then
                                If partsListTable.Rows(j)(0).Trim.StartsWith(Assembly2ID) Then ItemNo2 = partsListTable.Rows(j)(0).ToString.Replace(Assembly2ID, "")
                            End If
                            If isItemIdInOption5Format(ItemNo2, Part1, Part2) = True Then
                                If UCase(ItemNoPrefix) = UCase(Part1) Then 'item no's prefixes are same
                                    ' An empty ComponentType never groups, even when two rows have
                                    ' the same prefix.
                                    If partsListTable.Rows(i).Item("ComponentType") = partsListTable.Rows(j).Item("ComponentType") And partsListTable.Rows(i).Item("ComponentType") <> String.Empty Then 'component type of item is same
                                        partsListTable.Rows(i).Item("Quantity") = partsListTable.Rows(i).Item("Quantity") + 1
                                        partsListTable.Rows(j).Item("Quantity") = "NA"
                                        If Assembly1ID.Trim <> "" Then
                                            partsListTable.Rows(i).Item("ItemID") = Assembly1ID & ItemNoPrefix
                                        Else
                                            partsListTable.Rows(i).Item("ItemID") = ItemNoPrefix
                                        End If
                                        partsListTable.Rows(i).Item("Name") &= ";" & partsListTable.Rows(j).Item("Name")
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Splits an item number into a prefix and a suffix and returns True only when neither part is
    ''' blank after trimming. When both "." and "-" are present, it splits at whichever of them
    ''' comes last, and the suffix keeps that separator: "A-1.2" gives "A-1" and ".2", while "A.1-2"
    ''' gives "A.1" and "-2".
    ''' </summary>
    Private Function isItemIdInOption5Format(ByVal ItemNo As String, ByRef Part1 As String, ByRef Part2 As String) As Boolean
        If ItemNo.Contains(".") And ItemNo.Contains("-") Then
            If ItemNo.LastIndexOf(".") > ItemNo.LastIndexOf("-") Then
                Part2 = ItemNo.Substring(ItemNo.LastIndexOf("."))
                Part1 = ItemNo.Substring(0, ItemNo.LastIndexOf("."))
            Else
                Part2 = ItemNo.Substring(ItemNo.LastIndexOf("-"))
                Part1 = ItemNo.Substring(0, ItemNo.LastIndexOf("-"))
            End If
        Else
            Dim firstAlphabet As Short
            Dim m As Short = 0
            ' Otherwise it scans back from the end for the last character that IsNumeric rejects.
            ' Its 1-based position m is used as the Substring length, so that character stays in
            ' Part1: "AB12" gives "AB" and "12". "123" and "12A" leave Part2 empty and return
            ' False.
            For m = Len(ItemNo) To 1 Step -1
                If IsAlphabet(Mid(ItemNo, m, 1)) Then
                    firstAlphabet = m
                    Exit For
                End If
            Next
            If firstAlphabet = 0 Then
                Part1 = ItemNo
                Part2 = ""
            Else
                Part1 = ItemNo.Substring(0, firstAlphabet)
                Part2 = ItemNo.Substring(firstAlphabet)
            End If
        End If
        If Trim(Part1) = "" Or Trim(Part2) = "" Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Accepts an item number that splits on "." into exactly two pieces and returns the trimmed
    ''' pieces. "1.2.3" returns False.
    ''' </summary>
    Private Function isItemNoInNamingFormat2(ByVal ItemNo As String, ByRef Part1 As String, ByRef Part2 As String) As Boolean
        isItemNoInNamingFormat2 = False
        If Trim(ItemNo) = "" Then Exit Function
        Dim SplittedString As Object
        SplittedString = Split(Trim(ItemNo), ".")
        ' Only the piece count is checked, so "12." returns True with an empty Part2.
        If UBound(SplittedString) <> 1 Then Exit Function
        Part1 = Trim(SplittedString(0))
        Part2 = Trim(SplittedString(1))
        isItemNoInNamingFormat2 = True
    End Function
    ''' <summary>
    ''' Same as the "." parser but splits on "-". On False, Part1 and Part2 keep whatever values
    ''' they had, which is why callers read them only after a True result.
    ''' </summary>
    Private Function isItemNoInNamingFormat3(ByVal ItemNo As String, ByRef Part1 As String, ByRef Part2 As String) As Boolean
        isItemNoInNamingFormat3 = False
        If Trim(ItemNo) = "" Then Exit Function
        Dim SplittedString As Object
        SplittedString = Split(Trim(ItemNo), "-")
        If UBound(SplittedString) <> 1 Then Exit Function
        Part1 = Trim(SplittedString(0))
        Part2 = Trim(SplittedString(1))
        isItemNoInNamingFormat3 = True
    End Function

    ''' <summary>
    ''' Mirror of the alphabet split in isItemIdInOption5Format: it finds the last numeric character
    ''' and ends Part1 there, so "12AB" gives "12" and "AB". A string with no digit, or one that
    ''' ends in a digit, returns False.
    ''' </summary>
    Private Function isItemNoInNumberAlphabetForm(ByVal ItemNo As String, ByRef Part1 As String, ByRef Part2 As String) As Boolean
        Dim FirstChar As Short
        Dim m As Short = 0
        For m = Len(ItemNo) To 1 Step -1
            If IsNumeric(Mid(ItemNo, m, 1)) Then
                FirstChar = m
                Exit For
            End If
        Next
        If FirstChar = 0 Then
            Part1 = ItemNo
            Part2 = ""
        Else
            Part1 = ItemNo.Substring(0, FirstChar)
            Part2 = ItemNo.Substring(FirstChar)
        End If
        If Trim(Part1) = "" Or Trim(Part2) = "" Then Return False
        Return True
    End Function

    ''' <summary>
    ''' True when no character is numeric by IsNumeric, so punctuation and spaces count as letters
    ''' here, and an empty string returns True.
    ''' </summary>
    Private Function IsAlphabet(ByVal expression As String) As Boolean
        Dim i As Short
        For i = 1 To Len(expression)
            If IsNumeric(Mid(expression, i, 1)) Then Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' The table style must already be open for write in the caller's transaction, because
    ''' SetTextStyle modifies it; the text style table itself is only read.
    ''' </summary>
    Private Sub SetTableTextStyle(ByVal acDoc As Document, ByVal acTrans As Transaction, ByVal acTableStyle As TableStyle)
        Dim acTextStyleTable As TextStyleTable
        acTextStyleTable = acTrans.GetObject(acDoc.Database.TextStyleTableId, OpenMode.ForRead)
        Dim acObjIdNormal As ObjectId
        acObjIdNormal = acTextStyleTable("Standard")
        ' The same Standard style ID is applied to each of the three cell styles a table style
        ' defines by default.
        acTableStyle.SetTextStyle(acObjIdNormal, "_DATA")
        acTableStyle.SetTextStyle(acObjIdNormal, "_TITLE")
        acTableStyle.SetTextStyle(acObjIdNormal, "_HEADER")
    End Sub
End Class
