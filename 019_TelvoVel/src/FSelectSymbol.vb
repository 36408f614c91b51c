' Shows a dialog of symbol thumbnails linked to a model code or part number and returns the symbol
' name the user picks. The caller passes in a table of SymbolName/LibraryID rows. On Load, each
' row is resolved to a library, that library's symbol database gives the symbol's folder, and the
' name-to-folder map drives two passes over the GIF files: one sizes the ImageList and one fills
' it with tiles and list items. Both passes crop white borders through RemoveWhiteSpaceFromImage,
' which calls GetNonWhitePixel once per edge. SetResourceManager must run before construction, and
' CustomComparator orders strings so that digit runs compare by numeric value.
Imports System.Collections.Generic
Imports HyDrawCAD_DataInterface
Imports System.IO
Imports HyDrawCAD2021_Utility

Public Class FSelectSymbol

#Region "Variables"

    ''' <summary>
    ''' Set only by the Insert and Cancel buttons. PopulateLinkedSumbols declares a local of the
    ''' same name, so filling the list never changes it.
    ''' </summary>
    Private DrawingName As String
    Private oUtility As New HyDrawCAD2021_Utility.CUtility
    ''' <summary>
    ''' The constructor stores these two values, and Load reads them when the form first loads.
    ''' </summary>
    Private allSymbolTable As DataTable
    Private modelCode As String
#End Region

#Region "Resource Manager"
    Private Shared resManager As RenneRo.ResManager

    ''' <summary>
    ''' Returns the picked symbol name. It is Empty after Cancel, and it stays Nothing if Insert was
    ''' pressed with no selection or the form closed before any button was used.
    ''' </summary>
    Public Overloads Function SelectedDrawingName() As String
        Return DrawingName

    End Function


    Public Overloads Shared Sub SetResourceManager(ByVal oResourceManager As RenneRo.ResManager)
        resManager = oResourceManager
    End Sub

#End Region

#Region "Form Events"


    ''' <summary>
    ''' resManager is shared and is used on the first line after InitializeComponent, so
    ''' SetResourceManager must have been called before any instance is created.
    ''' </summary>
    Public Sub New(ByVal tempTable As DataTable, ByVal mCode As String, ByVal IsSearchByModelCode As Boolean)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        allSymbolTable = tempTable
        modelCode = mCode
        If IsSearchByModelCode = False Then
            ' Only the caption prefix changes here; Load later appends modelCode to whichever
            ' caption is in place.
            GroupLineModelCode.Caption = resManager.GetString("LinkedSymbolsForPartNumber")
        End If
    End Sub


    Private Sub ButInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButInsert.Click
        If ListViewSymbol.SelectedItems.Count > 0 Then
            ' The Tag holds the symbol name that FillImageList stored. The item's text is left
            ' empty.
            DrawingName = ListViewSymbol.SelectedItems(0).Tag.ToString()
        End If
        ' The result is OK even when nothing is selected, so callers should also check
        ' SelectedDrawingName.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ButCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCancel.Click
        DrawingName = String.Empty
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub FSelectSymbol_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs after the constructor, so the prefix chosen there comes before the code.
        GroupLineModelCode.Caption = GroupLineModelCode.Caption + modelCode

        PopulateLinkedSumbols(allSymbolTable)
    End Sub

    Private Sub PopulateLinkedSumbols(ByVal allLinkedSymbols As DataTable)

        Dim PhysicalPath As String = String.Empty
        Dim LibraryID As Integer
        Dim DrawingPath As String
        Dim LinkedSymbols As New Dictionary(Of String, String)
        Dim DrawingName As String
        ListViewSymbol.Items.Clear()
        Dim imageListAll As New ImageList
        imageListAll.ColorDepth = ColorDepth.Depth32Bit

        Dim oHyDrawSystem As New HyDrawCAD2021_Utility.CUtility

        Dim HyDrawGenData As New HyDrawCAD_DataInterface.HyDrawGenData()
        For iRow As Integer = 0 To allLinkedSymbols.Rows.Count - 1
            ' Each row must hold a SymbolName and a LibraryID whose text parses as an integer.
            ' Otherwise Integer.Parse or CStr throws and the load fails.
            DrawingName = allLinkedSymbols.Rows(iRow)("SymbolName").ToString()
            LibraryID = Integer.Parse(CStr(allLinkedSymbols.Rows(iRow)("LibraryID")))
            If LibraryID = 0 Then
                ' A LibraryID of 0 falls back to the library named "Hydraulic Symbols".
                LibraryID = HyDrawGenData.GetLibraryID("Hydraulic Symbols")
            End If

            ' A library that still cannot be resolved skips only this row.
            If LibraryID = 0 Then
                Continue For
            End If

            Dim OtherDetailsTable As DataTable = HyDrawGenData.GetLibraryDetail(LibraryID)
            ' Only the first row of the library detail is read, so GetLibraryDetail must return at
            ' least one row.
            Dim databaseName As String = CStr(OtherDetailsTable.Rows(0)("DatabaseName"))
            Dim sLibraryPath As String = CStr(OtherDetailsTable.Rows(0)("SymbolLibraryPath"))
            Dim MenuDataPath As String = String.Empty
            Dim SymbolFilePath As String = String.Empty
            ' Subsystem libraries keep their menu data and symbols under the subsystem data path.
            ' Other libraries sit under their own folder inside the symbol library path.
            If OtherDetailsTable.Rows(0)("IsSubSystem") = True Then
                MenuDataPath = oHyDrawSystem.SubSystemDataPath & "\MenuData\" & databaseName
                SymbolFilePath = oHyDrawSystem.SubSystemDataPath & "\Symbols"
            Else
                MenuDataPath = oHyDrawSystem.SymbolLibraryPath & "\" & sLibraryPath & "\MenuData\" & databaseName
                SymbolFilePath = oHyDrawSystem.SymbolLibraryPath & "\" & sLibraryPath & "\Symbols"
            End If
            Dim oSDB As New SymbolLibraryData(MenuDataPath)
            Dim tablegifpath As DataTable = oSDB.GetSymbolDetailsByDrawingName(DrawingName)

            ' The database is disposed right after the single lookup, so a new one is opened for
            ' every row.
            oSDB.Dispose()
            oSDB = Nothing

            If tablegifpath IsNot Nothing Then

                ' PhysicalPath is reset for each symbol, so the last readable Path wins, and
                ' a failed read keeps the value from an earlier row of this symbol.
                PhysicalPath = String.Empty
                For iColumn As Integer = 0 To tablegifpath.Rows.Count - 1
                    Try
                        PhysicalPath = CStr(tablegifpath.Rows(iColumn)("Path"))

                    Catch ex As Exception


                    End Try
                Next
                ' The dictionary value is a folder; both image passes append "\" plus the symbol
                ' name plus ".gif" to it.
                DrawingPath = SymbolFilePath & "\" & PhysicalPath & "\" & PhysicalPath & "gif"
                ' When duplicate symbol names occur, the first row's folder is kept.
                If (Not LinkedSymbols.ContainsKey(DrawingName)) Then
                    LinkedSymbols.Add(DrawingName, DrawingPath)
                End If
            End If
        Next

        ' With nothing to show, the form closes from inside Load and no button handler runs.
        If LinkedSymbols.Count = 0 Then
            Me.Close()
            Exit Sub
        End If
        ' The size must be fixed before FillImageList, because every tile bitmap is created at
        ' ImageListImage.ImageSize.
        SetImageListSize(LinkedSymbols, imageListAll)
        FillImageList(LinkedSymbols, imageListAll)
        ListViewSymbol.LargeImageList = imageListAll
        If ListViewSymbol.Items.Count > 0 Then
            ListViewSymbol.Items(0).Selected = True
            ' Insert is enabled here only after the first item has been preselected.
            ButInsert.Enabled = True
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Finds the largest cropped width and height over all existing GIFs, at least 48 and at most
    ''' 256 per side. For example, cropped images of 30x20 and 300x100 give 256x100. Missing files
    ''' do not affect the size.
    ''' </summary>
    Private Sub SetImageListSize(ByVal linkedSymbols As Dictionary(Of String, String), ByRef ImageListImage As ImageList)
        Dim imageX As Image
        Dim fs As FileStream
        Dim xMaxSize As Integer = 48
        Dim yMaxSize As Integer = 48
        Dim ImageWidth, ImageHeight As Integer
        ImageWidth = 0
        ImageHeight = 0
        For Each lSymbol As KeyValuePair(Of String, String) In linkedSymbols
            If File.Exists(lSymbol.Value & "\" & lSymbol.Key & ".gif") = True Then
                fs = New FileStream((lSymbol.Value & "\" & lSymbol.Key & ".gif"), FileMode.Open, FileAccess.Read)
                Try
                    ' RemoveWhiteSpaceFromImage works on a new Bitmap copy, so the decoded image
                    ' and the stream can be released before its size is read.
                    Using decoded As Image = System.Drawing.Bitmap.FromStream(fs)
                        imageX = RemoveWhiteSpaceFromImage(decoded)
                    End Using
                Finally
                    fs.Close()
                    fs.Dispose()
                End Try
                ImageWidth = imageX.Width
                ImageHeight = imageX.Height
                imageX.Dispose()
                If ImageWidth > 256 Then
                    ImageWidth = 256
                End If
                If ImageHeight > 256 Then
                    ImageHeight = 256
                End If
                If ImageWidth > xMaxSize Then
                    xMaxSize = ImageWidth
                End If
                If ImageHeight > yMaxSize Then
                    yMaxSize = ImageHeight
                End If
            End If
        Next
        ImageListImage.ImageSize = New Size(xMaxSize, yMaxSize)
    End Sub


    ''' <summary>
    ''' Adds one image and one list item per dictionary entry, in the same enumeration order.
    ''' imageKey therefore equals the index of the image just added, and it is advanced in both
    ''' branches to keep items and images aligned.
    ''' </summary>
    Private Sub FillImageList(ByVal linkedSymbols As Dictionary(Of String, String), ByRef ImageListImage As ImageList)
        Dim fs As FileStream
        Dim image2 As Bitmap
        Dim removewhitespacedImage As Image
        Dim graph As Graphics
        Dim imageKey As Integer = 0
        Dim myListViewItem As ListViewItem
        For Each lSymbol As KeyValuePair(Of String, String) In linkedSymbols
            If File.Exists(lSymbol.Value & "\" & lSymbol.Key & ".gif") = True Then
                fs = New FileStream((lSymbol.Value & "\" & lSymbol.Key & ".gif"), FileMode.Open, FileAccess.Read)
                Try
                    Using decoded As Image = System.Drawing.Bitmap.FromStream(fs)
                        removewhitespacedImage = RemoveWhiteSpaceFromImage(decoded)
                    End Using
                Finally
                    fs.Close()
                    fs.Dispose()
                End Try
                image2 = New Bitmap(ImageListImage.ImageSize.Width, ImageListImage.ImageSize.Height)
                graph = Graphics.FromImage(image2)
                Dim scale As Double
                ' Images that fit are drawn unscaled at the top-left. Larger ones are shrunk by
                ' the smaller of the width and height ratios, which keeps the aspect ratio.
                If (removewhitespacedImage.Width <= ImageListImage.ImageSize.Width) And (removewhitespacedImage.Height <= ImageListImage.ImageSize.Height) Then
                    graph.DrawImage(removewhitespacedImage, 0, 0)
                Else
                    scale = ImageListImage.ImageSize.Width / (removewhitespacedImage.Width)
                    If (scale > (ImageListImage.ImageSize.Height / removewhitespacedImage.Height)) Then
                        scale = ImageListImage.ImageSize.Height / (removewhitespacedImage.Height)
                    End If
                    ' Example: a 256x100 tile and a 300x150 image give ratios 0.853 and 0.667. The
                    ' scale becomes 0.667, so the image is drawn 199x99 from the top-left.
                    graph.DrawImage(removewhitespacedImage, 0, 0, CInt(removewhitespacedImage.Width * scale) - 1, CInt(removewhitespacedImage.Height * scale) - 1)
                End If
                graph.Dispose()
                ImageListImage.Images.Add(image2)
                removewhitespacedImage.Dispose()
                myListViewItem = New ListViewItem("", imageKey)
                myListViewItem.Tag = lSymbol.Key
                myListViewItem.Text = String.Empty
                ListViewSymbol.Items.Add(myListViewItem)
            Else
                ' A symbol whose GIF is missing still gets a tile, drawn from the MissingSymbol
                ' resource without scaling, and its name is still returned on Insert.
                removewhitespacedImage = My.Resources.MissingSymbol
                image2 = New Bitmap(ImageListImage.ImageSize.Width, ImageListImage.ImageSize.Height)
                graph = Graphics.FromImage(image2)
                graph.DrawImage(removewhitespacedImage, 0, 0)
                graph.Dispose()
                ImageListImage.Images.Add(image2)
                myListViewItem = New ListViewItem("", imageKey)
                myListViewItem.Tag = lSymbol.Key
                myListViewItem.Text = String.Empty
                ListViewSymbol.Items.Add(myListViewItem)
            End If
            imageKey = imageKey + 1
        Next

    End Sub

    ''' <summary>
    ''' Crops a copy of the image to its non-white content plus a one-pixel margin. Example: a
    ''' 100x50 image with ink in columns 10 to 89 and rows 5 to 44 gives the rectangle (9, 4, 81,
    ''' 41).
    ''' </summary>
    Private Function RemoveWhiteSpaceFromImage(ByVal myImage As Image) As Bitmap

        Dim objBmp As New Bitmap(myImage)

        ' Modes 3, 2, 1 and 4 return the bottom, left, top and right bounds respectively.
        Dim maxY As Integer = GetNonWhitePixel(objBmp, 3)
        Dim minX As Integer = GetNonWhitePixel(objBmp, 2)
        Dim minY As Integer = GetNonWhitePixel(objBmp, 1)
        Dim maxX As Integer = GetNonWhitePixel(objBmp, 4)

        Try
            Dim imageSize As New Rectangle(minX, minY, maxX - minX, maxY - minY)
            Dim retBmp As Bitmap = objBmp.Clone(imageSize, objBmp.PixelFormat)
            objBmp.Dispose()
            Return retBmp
        Catch ex As Exception
            ' If Clone fails, for example on an all-white image where every bound is 0, the
            ' uncropped copy is returned instead.
            Return objBmp
        End Try
    End Function

    ''' <summary>
    ''' Scans from one edge for the first pixel that is not pure white and returns the row or column
    ''' one step outward, clamped to the image. At the bottom and right edges it returns Height or
    ''' Width. An all-white image or an unknown mode returns 0. Alpha is ignored.
    ''' </summary>
    Public Function GetNonWhitePixel(ByVal objBmp As Bitmap, ByVal iPixelType As Integer) As Integer

        Select Case iPixelType
            Case 1                  'top down
                For j As Integer = 0 To objBmp.Height - 1
                    For i As Integer = 0 To objBmp.Width - 1
                        Dim cPixel As System.Drawing.Color = objBmp.GetPixel(i, j)
                        ' Hex gives at most two digits per channel, so the six-character "FFFFFF"
                        ' matches only when R, G and B are all 255.
                        Dim strColor As String = Hex(cPixel.R) & Hex(cPixel.G) & Hex(cPixel.B)
                        If strColor <> "FFFFFF" Then
                            If j = 0 Then
                                Return j
                            Else
                                Return j - 1
                            End If
                        End If
                    Next
                Next


            Case 2                  'left right
                For i As Integer = 0 To objBmp.Width - 1
                    For j As Integer = 0 To objBmp.Height - 1
                        Dim cPixel As System.Drawing.Color = objBmp.GetPixel(i, j)
                        Dim strColor As String = Hex(cPixel.R) & Hex(cPixel.G) & Hex(cPixel.B)
                        If strColor <> "FFFFFF" Then
                            If i = 0 Then
                                Return i
                            Else
                                Return i - 1
                            End If
                        End If
                    Next
                Next


            Case 3            'bottom up
                For j As Integer = objBmp.Height - 1 To 0 Step -1
                    For i As Integer = 0 To objBmp.Width - 1
                        Dim cPixel As System.Drawing.Color = objBmp.GetPixel(i, j)
                        Dim strColor As String = Hex(cPixel.R) & Hex(cPixel.G) & Hex(cPixel.B)
                        If strColor <> "FFFFFF" Then
                            If j = objBmp.Height - 1 Then
                                Return objBmp.Height
                            Else
                                Return j + 1
                            End If
                        End If
                    Next
                Next

            Case 4                  'right left
                For i As Integer = objBmp.Width - 1 To 0 Step -1
                    For j As Integer = 0 To objBmp.Height - 1
                        Dim cPixel As System.Drawing.Color = objBmp.GetPixel(i, j)
                        Dim strColor As String = Hex(cPixel.R) & Hex(cPixel.G) & Hex(cPixel.B)
                        If strColor <> "FFFFFF" Then
                            If i = objBmp.Width - 1 Then
                                Return objBmp.Width
                            Else
                                Return i + 1
                            End If
                        End If
                    Next
                Next


        End Select
        Return 0
    End Function

    Private Sub FSelectSymbol_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        CUtility.GetFormLocationAsPerScreen(Me)
    End Sub
End Class

#Region "Comparator class"
''' <summary>
''' Orders strings so that digit runs compare by numeric value: "a9" comes before "a10".
''' </summary>
Public Class CustomComparator

    Implements System.Collections.IComparer
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
        Implements System.Collections.IComparer.Compare

        Dim firstValue As String = CType(x, String)
        ' In Visual Basic, a string compared with Nothing is also equal when it is empty, so an
        ' empty or Nothing value on either side returns 0.
        If firstValue = Nothing Then
            Return 0
        End If
        Dim secondValue As String = CType(y, String)
        If secondValue = Nothing Then
            Return 0
        End If

        Dim char1 As Char
        Dim char2 As Char
        Dim position1 As Integer = 0
        Dim position2 As Integer = 0
        Dim result As Integer

        Dim length1 As Integer = firstValue.Length
        Dim length2 As Integer = secondValue.Length

        ' Get first character of both strings.
        char1 = firstValue.Chars(position1)
        char2 = secondValue.Chars(position2)

        ' Each pass cuts the next run of all-digit or all-non-digit characters from both strings
        ' and compares the two runs. The first difference decides the result.
        Do While position1 < length1 And position2 < length2

            ' Setup plenty of space for longest string.
            Dim portion1 As Char() = New Char(length1) {}
            Dim portion2 As Char() = New Char(length2) {}

            Dim counter1, counter2 As Integer
            counter1 = 0
            counter2 = 0
            ' "Portion" is a substring of consecutive chars of same type.
            ' Get first "Portion" of each string.

            Do
                portion1(counter1) = char1
                counter1 = counter1 + 1
                position1 = position1 + 1

                If position1 < length1 Then
                    char1 = firstValue.Chars(position1)
                Else
                    ' At the end of the string the loop exits; position then equals the length,
                    ' which also ends the outer loop.
                    Exit Do
                End If

            Loop While Char.IsDigit(char1) = Char.IsDigit(portion1(0))

            Do
                portion2(counter2) = char2
                counter2 = counter2 + 1
                position2 = position2 + 1

                If position2 < length2 Then
                    char2 = secondValue.Chars(position2)
                Else
                    Exit Do
                End If

            Loop While Char.IsDigit(char2) = Char.IsDigit(portion2(0))

            ' Convert substring to string for easier handling.
            Dim string1 As String = New String(portion1)
            Dim string2 As String = New String(portion2)

            If Char.IsDigit(portion1(0)) And Char.IsDigit(portion2(0)) Then
                ' Digit runs compare by value, whatever their length: without leading zeros the
                ' longer run is the larger.
                Dim NumberOne As String = New String(portion1, 0, counter1).TrimStart("0"c)
                Dim NumberTwo As String = New String(portion2, 0, counter2).TrimStart("0"c)
                ' Example: "10" against "9" compares lengths 2 and 1, so it is positive. "007" and
                ' "7" both trim to "7" and count as equal here.
                result = If(NumberOne.Length = NumberTwo.Length, String.CompareOrdinal(NumberOne, NumberTwo), NumberOne.Length.CompareTo(NumberTwo.Length))
            Else
                ' String comparison.
                result = string1.CompareTo(string2)
            End If

            If result <> 0 Then
                Return result
            End If
        Loop
        ' When all compared runs match, the longer string sorts later, so "007" comes after "7".
        Return length1 - length2

    End Function
End Class
#End Region
