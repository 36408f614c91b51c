' Helpers for the FGenerateItem form that number drawing symbols and their accessories.
' ArrComponentAccessories is the shared state: a list of ModelInfo entries that
' RemoveComponentAccessories rebuilds, SortComponentAccessory orders, AddPrefix labels and
' IsAccessoryPresent searches, all matching entries by SymbolObjID. Sorting and removal treat slot
' 0 as unused and work from index 1. The AutoCAD helpers each open their own transaction to read a
' symbol's parent item ID, its XRecord medium code, or to rewrite its ITEM# attribute.
' GetSuffixChar and GetNextString turn sequence numbers and strings into letter suffixes.
Imports System.Text

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry

Imports RenneRo
Imports HyDrawCAD2021_Utility.ComUtilities
Imports Autodesk.AutoCAD.Runtime
Imports System.Windows.Forms
Imports HyDrawCAD_InsertSymbol
Imports System.ComponentModel
Imports HyDrawCAD2021_Utility.Settings
Imports HyDrawCAD2021_Utility.XDataUtilities
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class FGenerateItem
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps the balloon enum to its localized resource name and stores that text on the component's
    ''' symbol, not the enum value itself.
    ''' </summary>
    Private Sub UpdateBalloonTypeInActiveSystem(comp As Object, balloontype As EnumBalloonType)
        ' Preset to the "None" text so an enum value not listed in the Select keeps that text.
        Dim str_balloontype As String = resManager.GetString("None")

        Select Case balloontype
            Case EnumBalloonType.kNone
                str_balloontype = resManager.GetString("None")
            Case EnumBalloonType.kCircle
                str_balloontype = resManager.GetString("Circle")
            Case EnumBalloonType.kOval
                str_balloontype = resManager.GetString("Oval")
            Case EnumBalloonType.kRectangle
                str_balloontype = resManager.GetString("Rectangle")
            Case EnumBalloonType.kRoundedRectangle
                str_balloontype = resManager.GetString("RoundedRectangle")
            Case EnumBalloonType.kHexagon
                str_balloontype = resManager.GetString("Hexagon")
        End Select

        ' comp is typed Object, so this member chain is late-bound and a wrong member name only
        ' shows up at run time.
        comp.Symbol.BalloonType.Value = str_balloontype
    End Sub
    ''' <summary>
    ''' Finds the item ID of the block reference that contains the symbol: the symbol's owner is a
    ''' block definition, and the first reference to that definition is treated as the parent.
    ''' </summary>
    Private Function GetParentID(symbolObjID As ObjectId) As String
        Using Trans As Transaction = acDoc.Database.TransactionManager.StartTransaction
            Dim entInsert As Entity = Trans.GetObject(symbolObjID, OpenMode.ForRead)
            Dim Blockrecords As BlockTableRecord = Trans.GetObject(entInsert.OwnerId, OpenMode.ForRead)
            ' True asks for direct references only; when several exist, only brefIds(0) is used.
            Dim brefIds As ObjectIdCollection = Blockrecords.GetBlockReferenceIds(True, False)
            If brefIds.Count > 0 Then
                Dim ent As BlockReference = Trans.GetObject(brefIds(0), OpenMode.ForRead)

                Return oSymbolProperty.GetItemID(brefIds(0))
            End If
            Trans.Commit()
        End Using


        ' Reached when the owning block definition has no references, for example when the symbol
        ' sits directly in model space.
        Return String.Empty
    End Function

    ''' <summary>
    ''' Writes strng into the symbol's ITEM# attribute under a document lock, so the change is saved
    ''' to the drawing.
    ''' </summary>
    Private Sub ChangeItemIdDispType(symbolObjID As ObjectId, strng As String)


        Using doclock As DocumentLock = acDoc.LockDocument(DocumentLockMode.ProtectedAutoWrite, Nothing, Nothing, False)
            Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
                Try
                    Dim acBlkRef As BlockReference = acTrans.GetObject(symbolObjID, OpenMode.ForRead)
                    Dim attCol As Autodesk.AutoCAD.DatabaseServices.AttributeCollection = acBlkRef.AttributeCollection
                    If attCol.Count > 0 Then
                        For Each anAttRefId As ObjectId In attCol
                            Dim acAttRef As AttributeReference = acTrans.GetObject(anAttRefId, OpenMode.ForWrite)
                            ' The tag test ignores case, so "Item#" also matches; the loop stops
                            ' at the first match, and a block without the tag is left unchanged
                            ' but still committed.
                            If acAttRef.Tag.ToUpperInvariant() = "ITEM#" Then
                                acAttRef.TextString = strng
                                acAttRef.Dispose()
                                Exit For
                            End If
                        Next

                    End If
                    acTrans.Commit()

                Catch ex As System.Exception
                    ' Any failure rolls back the attribute edit and rethrows, so the caller sees
                    ' the error.
                    acTrans.Abort()
                    Throw
                End Try
            End Using
        End Using

    End Sub

    ''' <summary>
    ''' Returns the text before the first hyphen in the medium code combo, e.g. "W01-Water" gives
    ''' "W01"; text without a hyphen is returned whole.
    ''' </summary>
    Private Function GetMediumCode() As String

        Dim s As String = CmbMediumCode.Text
        Dim A() As String = s.Split("-")

        If A(0) <> "" Then
            Return A(0)
        Else
            Return String.Empty
        End If

    End Function

    ''' <summary>
    ''' Reads the "MediumCode" value stored in the symbol's XRecord; any exception is swallowed and
    ''' String.Empty is returned instead.
    ''' </summary>
    Private Function GetMediumCodeFromXRecord(oSymID As ObjectId) As Object
        Dim sMediumCode As String = String.Empty
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
            Try

                Dim acEnt As Entity = acTrans.GetObject(oSymID, OpenMode.ForRead)
                sMediumCode = oSymbolProperty.GetPropertyStoredInXRecord(acEnt, "MediumCode")
                acTrans.Commit()
            Catch ex As System.Exception
                acTrans.Abort()
            End Try
        End Using
        Return sMediumCode
    End Function

    ''' <summary>
    ''' Orders ArrComponentAccessories in place by a composite key using repeated exchange sorts.
    ''' With GroupByComponentCode the key is ComponentType, ModelCode, CompID, AccessoryID;
    ''' otherwise it is ModelCode, CompID, AccessoryID.
    ''' </summary>
    Public Sub SortComponentAccessory()
        ' Only element 1 is used, as the temporary slot for each swap.
        Dim arr_ComponentAccessory(1) As ModelInfo
        Dim i As Int32
        Dim j As Integer
        Dim bIsGreater As Boolean

        If ArrComponentAccessories Is Nothing Then Exit Sub

        If oHyDwSetting.GroupByComponentCode Then
            ' Loops start at 1 because slot 0 is unused. Each pair (i, j>i) is swapped when i is
            ' greater, which leaves the range in ascending order after O(n²) comparisons.
            For i = 1 To ArrComponentAccessories.Length - 1
                For j = i + 1 To ArrComponentAccessories.Length - 1
                    bIsGreater = (ArrComponentAccessories(i).ComponentType > ArrComponentAccessories(j).ComponentType)
                    If bIsGreater Then
                        arr_ComponentAccessory(1) = ArrComponentAccessories(i)
                        ArrComponentAccessories(i) = ArrComponentAccessories(j)
                        ArrComponentAccessories(j) = arr_ComponentAccessory(1)
                    End If
                Next
            Next

            ' Later passes swap only entries whose earlier keys are equal. Those entries are
            ' already contiguous, so each pass sorts within groups without disturbing the order
            ' set before. Example: types B,A,A with models 2,9,1 become A1,A9,B2.
            For i = 1 To ArrComponentAccessories.Length - 1
                For j = i + 1 To ArrComponentAccessories.Length - 1
                    bIsGreater = (ArrComponentAccessories(i).ComponentType = ArrComponentAccessories(j).ComponentType)
                    bIsGreater = bIsGreater And (ArrComponentAccessories(i).ModelCode > ArrComponentAccessories(j).ModelCode)
                    If bIsGreater Then
                        arr_ComponentAccessory(1) = ArrComponentAccessories(i)
                        ArrComponentAccessories(i) = ArrComponentAccessories(j)
                        ArrComponentAccessories(j) = arr_ComponentAccessory(1)
                    End If
                Next
            Next

            For i = 1 To ArrComponentAccessories.Length - 1
                For j = i + 1 To ArrComponentAccessories.Length - 1
                    bIsGreater = (ArrComponentAccessories(i).ComponentType = ArrComponentAccessories(j).ComponentType)
                    bIsGreater = bIsGreater And (ArrComponentAccessories(i).ModelCode = ArrComponentAccessories(j).ModelCode)
                    bIsGreater = bIsGreater And (ArrComponentAccessories(i).CompID > ArrComponentAccessories(j).CompID)
                    If bIsGreater Then
                        arr_ComponentAccessory(1) = ArrComponentAccessories(i)
                        ArrComponentAccessories(i) = ArrComponentAccessories(j)
                        ArrComponentAccessories(j) = arr_ComponentAccessory(1)
                    End If
                Next
            Next

            For i = 1 To ArrComponentAccessories.Length - 1
                For j = i + 1 To ArrComponentAccessories.Length - 1
                    bIsGreater = (ArrComponentAccessories(i).ComponentType = ArrComponentAccessories(j).ComponentType)
                    bIsGreater = bIsGreater And (ArrComponentAccessories(i).ModelCode = ArrComponentAccessories(j).ModelCode)
                    bIsGreater = bIsGreater And (ArrComponentAccessories(i).CompID = ArrComponentAccessories(j).CompID)
                    bIsGreater = bIsGreater And (ArrComponentAccessories(i).AccessoryID > ArrComponentAccessories(j).AccessoryID)
                    If bIsGreater Then
                        arr_ComponentAccessory(1) = ArrComponentAccessories(i)
                        ArrComponentAccessories(i) = ArrComponentAccessories(j)
                        ArrComponentAccessories(j) = arr_ComponentAccessory(1)
                    End If
                Next
            Next

        Else
            ' Same tie-break scheme as above, but without grouping by ComponentType.
            For i = 1 To ArrComponentAccessories.Length - 1
                For j = i + 1 To ArrComponentAccessories.Length - 1
                    bIsGreater = (ArrComponentAccessories(i).ModelCode > ArrComponentAccessories(j).ModelCode)
                    If bIsGreater Then
                        arr_ComponentAccessory(1) = ArrComponentAccessories(i)
                        ArrComponentAccessories(i) = ArrComponentAccessories(j)
                        ArrComponentAccessories(j) = arr_ComponentAccessory(1)
                    End If
                Next
            Next

            For i = 1 To ArrComponentAccessories.Length - 1
                For j = i + 1 To ArrComponentAccessories.Length - 1
                    bIsGreater = (ArrComponentAccessories(i).ModelCode = ArrComponentAccessories(j).ModelCode)
                    bIsGreater = bIsGreater And (ArrComponentAccessories(i).CompID > ArrComponentAccessories(j).CompID)
                    If bIsGreater Then
                        arr_ComponentAccessory(1) = ArrComponentAccessories(i)
                        ArrComponentAccessories(i) = ArrComponentAccessories(j)
                        ArrComponentAccessories(j) = arr_ComponentAccessory(1)
                    End If
                Next
            Next

            For i = 1 To ArrComponentAccessories.Length - 1
                For j = i + 1 To ArrComponentAccessories.Length - 1
                    bIsGreater = (ArrComponentAccessories(i).ModelCode = ArrComponentAccessories(j).ModelCode)
                    bIsGreater = bIsGreater And (ArrComponentAccessories(i).CompID = ArrComponentAccessories(j).CompID)
                    bIsGreater = bIsGreater And (ArrComponentAccessories(i).AccessoryID > ArrComponentAccessories(j).AccessoryID)
                    If bIsGreater Then
                        arr_ComponentAccessory(1) = ArrComponentAccessories(i)
                        ArrComponentAccessories(i) = ArrComponentAccessories(j)
                        ArrComponentAccessories(j) = arr_ComponentAccessory(1)
                    End If
                Next
            Next

        End If


    End Sub

    ''' <summary>
    ''' Linear search by SymbolObjID; unlike the sort it also checks slot 0, and it returns False
    ''' when the array is Nothing.
    ''' </summary>
    Private Function IsAccessoryPresent(ByVal SymbolId As ObjectId) As Boolean
        Dim i As Integer

        If ArrComponentAccessories IsNot Nothing Then
            For i = 0 To ArrComponentAccessories.Length - 1
                If ArrComponentAccessories(i).SymbolObjID = SymbolId Then
                    Return True
                End If
            Next
        End If

        Return False
    End Function

    ''' <summary>
    ''' Sets CompID and the display prefix on every entry for the symbol, not just the first.
    ''' Sequential naming uses CompID and other styles use the number, e.g. CompID "P3", separator
    ''' "-", DisplayItemIDAsNo1 True gives "P3-1", or Prefix 5 gives "5-1".
    ''' </summary>
    Private Sub AddPrefix(ByVal SymbolId As ObjectId, ByVal CompID As String, ByVal Prefix As Integer, _
                                                ByVal ItemIdSeparator As String, ByVal DisplayItemIDAsNo1 As Boolean)
        Dim i As Integer

        If ArrComponentAccessories IsNot Nothing Then
            For i = 0 To ArrComponentAccessories.Length - 1
                If ArrComponentAccessories(i).SymbolObjID = SymbolId Then
                    ArrComponentAccessories(i).CompID = CompID
                    If OnamingStyle = EnumNamingStyle.kOptionSequential Then
                        If DisplayItemIDAsNo1 Then ArrComponentAccessories(i).Prefix = CompID & ItemIdSeparator & "1" Else ArrComponentAccessories(i).Prefix = CompID
                    Else
                        If DisplayItemIDAsNo1 Then ArrComponentAccessories(i).Prefix = Prefix & ItemIdSeparator & "1" Else ArrComponentAccessories(i).Prefix = Prefix
                    End If
                End If
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Same as the other overload, except that with GroupByComponentCode in non-sequential naming
    ''' PrefixCode goes before the number: "V", 12, "." and DisplayItemIDAsNo1 True give "V12.1".
    ''' </summary>
    Private Sub AddPrefix(ByVal SymbolId As ObjectId, ByVal CompID As String, ByVal Prefix As Integer, _
                                            ByVal ItemIdSeparator As String, ByVal DisplayItemIDAsNo1 As Boolean, ByVal PrefixCode As String)
        Dim i As Integer

        If ArrComponentAccessories IsNot Nothing Then
            For i = 0 To ArrComponentAccessories.Length - 1
                If ArrComponentAccessories(i).SymbolObjID = SymbolId Then
                    ArrComponentAccessories(i).CompID = CompID
                    If OnamingStyle = EnumNamingStyle.kOptionSequential Then
                        If DisplayItemIDAsNo1 Then ArrComponentAccessories(i).Prefix = CompID & ItemIdSeparator & "1" Else ArrComponentAccessories(i).Prefix = CompID
                    Else
                        If oHyDwSetting.GroupByComponentCode Then
                            If DisplayItemIDAsNo1 Then ArrComponentAccessories(i).Prefix = PrefixCode & CStr(Prefix) & ItemIdSeparator & "1" Else ArrComponentAccessories(i).Prefix = PrefixCode & CStr(Prefix)
                        Else
                            If DisplayItemIDAsNo1 Then ArrComponentAccessories(i).Prefix = CStr(Prefix) & ItemIdSeparator & "1" Else ArrComponentAccessories(i).Prefix = CStr(Prefix)
                        End If
                    End If
                End If
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Converts a 1-based number to letters in spreadsheet-column style: 1 gives "A", 26 gives "Z",
    ''' 27 gives "AA", 53 gives "BA", 703 gives "AAA". Letters are produced for 1 through 18278
    ''' ("ZZZ").
    ''' </summary>
    Private Function GetSuffixChar(SeqNumber As Integer) As String
        Dim Number As Integer
        Dim str_FirstChar As String

        If SeqNumber > 26 Then
            Number = SeqNumber
            ' Reduces to the last letter's value in 1..26 rather than 0..25, so 52 gives "Z" and
            ' leaves 26, and the result is "AZ".
            While Number > 26
                Number = Number - 26
            End While
            str_FirstChar = Chr(Number + 64)
            SeqNumber = SeqNumber - Number
            If SeqNumber > 676 Then
                Number = SeqNumber
                While Number > 676
                    Number = Number - 676
                End While
                ' SeqNumber is now a multiple of 26, so the "/" divisions here and below are
                ' exact. Example, 703: last letter "A", 702 left; 702-676=26 gives middle "A";
                ' 676/676 gives first "A".
                str_FirstChar = Chr((Number / 26) + 64) & str_FirstChar
                SeqNumber = SeqNumber - Number
                Return Chr((SeqNumber / 676) + 64) & str_FirstChar
            Else
                Return Chr((SeqNumber / 26) + 64) & str_FirstChar
            End If
        Else
            Return Chr(64 + SeqNumber).ToString
        End If

    End Function

    ''' <summary>
    ''' Returns the first character followed by the last character raised by one code point, e.g.
    ''' "A1" gives "A2". Characters in between are dropped, and a one-character "A" gives "AB".
    ''' </summary>
    Private Function GetNextString(ByVal Index As String) As String
        Dim cArray() As Char
        Dim iCharacter As Integer

        cArray = Index.ToCharArray
        iCharacter = AscW(cArray(cArray.Length - 1))
        Return cArray(0) & Chr(iCharacter + 1).ToString
    End Function

    ''' <summary>
    ''' Rebuilds ArrComponentAccessories without any entry whose SymbolObjID also appears in
    ''' ArrComponents, keeping the 1-based layout, and refreshes CompAccryCount.
    ''' </summary>
    Public Sub RemoveComponentAccessories()
        Dim arr_AllocatedComponentAccessories() As ModelInfo
        Dim i As Integer
        Dim j As Integer
        Dim ArrCount As Integer
        Dim IsPresent As Boolean
        If ArrComponentAccessories Is Nothing Then Exit Sub
        ArrCount = 0

        For i = 1 To ArrComponentAccessories.Length - 1
            IsPresent = False
            If ArrComponents IsNot Nothing Then
                For j = 0 To ArrComponents.Length - 1
                    If ArrComponentAccessories(i).SymbolObjID = ArrComponents(j).SymbolObjID Then IsPresent = True
                Next
            End If
            If IsPresent = False Then
                ArrCount = ArrCount + 1
                ' The first kept entry lands at index 1, so slot 0 of the new array stays at its
                ' default value.
                ReDim Preserve arr_AllocatedComponentAccessories(ArrCount)
                arr_AllocatedComponentAccessories(ArrCount) = ArrComponentAccessories(i)
            End If
        Next
        ArrComponentAccessories = arr_AllocatedComponentAccessories
        ' If nothing was kept, the array stays Nothing and the count is 0. Otherwise Length-1
        ' equals the number of kept entries.
        If ArrComponentAccessories Is Nothing Then CompAccryCount = 0 Else CompAccryCount = ArrComponentAccessories.Length - 1
    End Sub

End Class
