' Drives a gauge-port settings panel. It fills port type and size combo boxes from an
' ExternalPortData source and builds open-port and closed-port shape lists from embedded images
' and a custom GIF folder. It also loads and checks the two distance fields and the prefix from
' CommonFunc.oConfig. LoadGaugePortSettings is the entry point: it assigns oSettings before
' anything fills the port-type list, because the type-change handler reads oSettings.DrawingUnit
' to choose sizes. The single ExternalPortData instance is created on first use and released when
' the control is disposed.
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_DataInterface
Imports RenneRo

Public Class GaugePortCtl
    ''' <summary>
    ''' Used twice: it sets control captions at construction, and it supplies the non-numeric
    ''' warning text for the distance boxes.
    ''' </summary>
    Private resManager As ResManager
    ''' <summary>
    ''' Created lazily by GetExternalPortDataObject and disposed in GaugePortCtl_Disposed; access it
    ''' only through that function so it is never Nothing when used.
    ''' </summary>
    Private oPortData As ExternalPortData
    ''' <summary>
    ''' Stays Nothing until LoadGaugePortSettings or a caller assigns it;
    ''' cmbGaugePortType_SelectedIndexChanged dereferences it on every type change.
    ''' </summary>
    Public oSettings As Settings

    Public Sub New()

        InitializeComponent()

        'Set the text of all of the controls on this form
        resManager = New ResManager
        ' Must follow InitializeComponent, since the controls whose text is replaced are only
        ' created there.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)

    End Sub

    Private Function GetExternalPortDataObject() As ExternalPortData
        ' Both list-filling methods share this one instance; after disposal resets the field, a
        ' later call would create a new one.
        If oPortData Is Nothing Then oPortData = New ExternalPortData
        Return oPortData
    End Function

    Public Sub PopulatePortTypeList()
        cmbGaugePortType.Items.Clear()
        ' Only the first column of each row is used as the item, so column order in the returned
        ' table matters; a Nothing table leaves the list empty.
        Dim PortType As DataTable = GetExternalPortDataObject.GetPortType
        If PortType IsNot Nothing Then
            For i As Integer = 0 To PortType.Rows.Count - 1
                cmbGaugePortType.Items.Add(PortType.Rows(i)(0))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Every type change rebuilds the size list from scratch for the newly chosen type and the
    ''' current drawing unit.
    ''' </summary>
    Private Sub cmbGaugePortType_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbGaugePortType.SelectedIndexChanged
        cmbGaugePortSize.Items.Clear()
        Dim dtPortSize As DataTable = GetExternalPortDataObject.GetPortSizeForPortType(cmbGaugePortType.Text, oSettings.DrawingUnit)
        ' Unlike PopulatePortTypeList, the table is used without a Nothing check, and the
        ' SelectedIndex = 0 below needs at least one row.
        For index As Integer = 0 To dtPortSize.Rows.Count - 1
            ' Items are stored as strings, which is what lets LoadGaugePortSettings find a saved
            ' GaugePortSize with Items.Contains.
            cmbGaugePortSize.Items.Add(dtPortSize.Rows(index).Item("PortSize").ToString)
        Next
        cmbGaugePortSize.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Builds parallel entries: each shape keyword found in CheckedPorts adds a combo item and a
    ''' matching file path, but only when that GIF exists in the symbol library. The picture itself
    ''' comes from embedded resources, not the file. For example, "Circle,Square" with both files
    ''' present gives two items in each combo and two paths per user control.
    ''' </summary>
    Public Sub PopulateGaugePortImage(ByVal CheckedPorts As String)
        Dim u As New CUtility
        Dim FullPaths As New List(Of String)
        Dim bmp As Bitmap
        ' Each shape is drawn at its own size onto a 48 by 48 canvas anchored top-left, so
        ' anything larger is cut off at 48 pixels.
        Dim ImageHeight As Integer = 48
        Dim ImageWidth As Integer = 48

        Dim img As Image
        Dim myCombo As ComboImage
        Dim myGraphics As Graphics
        Dim gr As Graphics
        With CmbOpenPort
            .DrawMode = DrawMode.OwnerDrawVariable
            .ItemHeight = 50
            ' Old items are captured before Clear so their bitmaps can still be disposed; the Cast
            ' needs every existing item to be a ComboImage.
            Dim oldImages As List(Of ComboImage) = .Items.Cast(Of ComboImage).ToList()
            .Items.Clear()
            For Each oldImage As ComboImage In oldImages
                oldImage.Image.Dispose()
            Next
            ' Substring match on the upper-cased text. Any CheckedPorts value containing CIRCLE
            ' matches, and CheckedPorts must not be Nothing. Items is cleared first, so each
            ' call starts from an empty list.
            If CheckedPorts.ToUpperInvariant.Contains("CIRCLE") Then
                ' The file check keeps the combo items and FullPaths equal in count and order,
                ' since an item is added only when its path is added too.
                If System.IO.File.Exists(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148Circle.gif") Then
                    img = My.Resources._00148Circle_modify
                    bmp = New Bitmap(ImageWidth, ImageHeight)
                    myGraphics = Graphics.FromImage(bmp)
                    myGraphics.DrawImage(img, New Point(0, 0))
                    myGraphics.Dispose()
                    bmp.MakeTransparent()
                    ' The name given here becomes the item's Text, which ValueMember below exposes
                    ' as the value.
                    myCombo = New ComboImage("00148Circle", bmp)
                    .Items.Add(myCombo)
                    FullPaths.Add(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148Circle.gif")
                End If
            End If
            If CheckedPorts.ToUpperInvariant.Contains("OVAL") Then
                If System.IO.File.Exists(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148Elipse.gif") Then
                    img = My.Resources._00148DElipse_modify
                    bmp = New Bitmap(ImageWidth, ImageHeight)
                    gr = Graphics.FromImage(bmp)
                    gr.DrawImage(img, New Point(0, 0))
                    gr.Dispose()
                    bmp.MakeTransparent()
                    myCombo = New ComboImage("00148Elipse", bmp)
                    .Items.Add(myCombo)
                    FullPaths.Add(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148Elipse.gif")
                End If
            End If
            If CheckedPorts.ToUpperInvariant.Contains("RECTANGLE") Then
                If System.IO.File.Exists(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148Rectangle.gif") Then
                    img = My.Resources._00148Rectangle_modify
                    bmp = New Bitmap(ImageWidth, ImageHeight)
                    gr = Graphics.FromImage(bmp)
                    gr.DrawImage(img, New Point(0, 0))
                    gr.Dispose()
                    bmp.MakeTransparent()
                    myCombo = New ComboImage("00148Rectangle", bmp)
                    .Items.Add(myCombo)
                    FullPaths.Add(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148Rectangle.gif")
                End If
            End If
            If CheckedPorts.ToUpperInvariant.Contains("SQUARE") Then
                If System.IO.File.Exists(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148Square.gif") Then
                    img = My.Resources._00148Square_modify
                    bmp = New Bitmap(ImageWidth, ImageHeight)
                    gr = Graphics.FromImage(bmp)
                    gr.DrawImage(img, New Point(0, 0))
                    gr.Dispose()
                    bmp.MakeTransparent()
                    myCombo = New ComboImage("00148Square", bmp)
                    .Items.Add(myCombo)
                    FullPaths.Add(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148Square.gif")
                End If
            End If
            If CheckedPorts.ToUpperInvariant.Contains("LINE") Then
                If System.IO.File.Exists(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148D Line.gif") Then
                    img = My.Resources._00148D_Line_modify
                    bmp = New Bitmap(ImageWidth, ImageHeight)
                    gr = Graphics.FromImage(bmp)
                    gr.DrawImage(img, New Point(0, 0))
                    gr.Dispose()
                    bmp.MakeTransparent()
                    myCombo = New ComboImage("00148D Line", bmp)
                    .Items.Add(myCombo)
                    FullPaths.Add(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148D Line.gif")
                End If
            End If
            If CheckedPorts.ToUpperInvariant.Contains("CUSTOM") Then
                ' Custom shapes are the only ones read from disk. Each .gif in the folder is
                ' copied onto a 48 by 48 bitmap, and the source image is disposed right after so
                ' the file is not held open.
                If System.IO.Directory.Exists(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\Custom\gif") Then
                    Dim DirInfo As New IO.DirectoryInfo(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\Custom\gif")
                    Dim FileInfos() = DirInfo.GetFiles("*.gif")
                    For i As Integer = 0 To FileInfos.Length - 1
                        img = Image.FromFile(FileInfos(i).FullName)
                        bmp = New Bitmap(ImageWidth, ImageHeight)
                        gr = Graphics.FromImage(bmp)
                        gr.DrawImage(img, New Point(0, 0))
                        gr.Dispose()
                        img.Dispose()
                        bmp.MakeTransparent()
                        ' Every ".gif" occurrence is removed, case-sensitively: "Valve.gif" gives
                        ' "Valve", but "Valve.GIF" keeps its extension.
                        myCombo = New ComboImage(FileInfos(i).Name.Replace(".gif", ""), bmp)
                        .Items.Add(myCombo)
                        FullPaths.Add(FileInfos(i).FullName)
                    Next
                End If
            End If
            .DisplayMember = "Image"
            .ValueMember = "Text"
        End With
        ' The panel is sized to the combo's height before docking, so Fill does not stretch the
        ' combo to a taller panel.
        PanelOpen.Height = CmbOpenPort.Height
        CmbOpenPort.Dock = DockStyle.Fill
        ' The path list is handed over before PopulatePorts runs, so the user control builds from
        ' the same ordered set of shapes as CmbOpenPort.
        OpenPortUserControl.ImageList = FullPaths
        OpenPortUserControl.PopulatePorts()

        'Close Port
        FullPaths = New List(Of String)
        ' Mirrors the open-port list but uses the "1"-suffixed files and resources. The custom
        ' folder is shared, so custom entries appear identically in both lists.
        With CmbClosePort
            .DrawMode = DrawMode.OwnerDrawVariable
            .ItemHeight = 50
            Dim oldImages As List(Of ComboImage) = .Items.Cast(Of ComboImage).ToList()
            .Items.Clear()
            For Each oldImage As ComboImage In oldImages
                oldImage.Image.Dispose()
            Next
            If CheckedPorts.ToUpperInvariant.Contains("CIRCLE") Then
                If System.IO.File.Exists(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148Circle1.gif") Then
                    img = My.Resources._00148Circle1_modify
                    bmp = New Bitmap(ImageWidth, ImageHeight)
                    myGraphics = Graphics.FromImage(bmp)
                    myGraphics.DrawImage(img, New Point(0, 0))
                    myGraphics.Dispose()
                    bmp.MakeTransparent()
                    myCombo = New ComboImage("00148Circle1", bmp)
                    .Items.Add(myCombo)
                    FullPaths.Add(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148Circle1.gif")
                End If
            End If
            If CheckedPorts.ToUpperInvariant.Contains("OVAL") Then
                If System.IO.File.Exists(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148Elipse1.gif") Then
                    img = My.Resources._00148Elipse1_modify
                    bmp = New Bitmap(ImageWidth, ImageHeight)
                    gr = Graphics.FromImage(bmp)
                    gr.DrawImage(img, New Point(0, 0))
                    gr.Dispose()
                    bmp.MakeTransparent()
                    myCombo = New ComboImage("00148Elipse1", bmp)
                    .Items.Add(myCombo)
                    FullPaths.Add(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148Elipse1.gif")
                End If
            End If
            If CheckedPorts.ToUpperInvariant.Contains("RECTANGLE") Then
                If System.IO.File.Exists(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148Rectangle1.gif") Then
                    img = My.Resources._00148Rectangle1_modify
                    bmp = New Bitmap(ImageWidth, ImageHeight)
                    gr = Graphics.FromImage(bmp)
                    gr.DrawImage(img, New Point(0, 0))
                    gr.Dispose()
                    bmp.MakeTransparent()
                    myCombo = New ComboImage("00148Rectangle1", bmp)
                    .Items.Add(myCombo)
                    FullPaths.Add(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148Rectangle1.gif")
                End If
            End If
            If CheckedPorts.ToUpperInvariant.Contains("SQUARE") Then
                If System.IO.File.Exists(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148Square1.gif") Then
                    img = My.Resources._00148Square1_modify
                    bmp = New Bitmap(ImageWidth, ImageHeight)
                    gr = Graphics.FromImage(bmp)
                    gr.DrawImage(img, New Point(0, 0))
                    gr.Dispose()
                    bmp.MakeTransparent()
                    myCombo = New ComboImage("00148Square1", bmp)
                    .Items.Add(myCombo)
                    FullPaths.Add(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148Square1.gif")
                End If
            End If
            If CheckedPorts.ToUpperInvariant.Contains("LINE") Then
                If System.IO.File.Exists(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148D Line1.gif") Then
                    img = My.Resources._00148D_Line1_modify
                    bmp = New Bitmap(ImageWidth, ImageHeight)
                    gr = Graphics.FromImage(bmp)
                    gr.DrawImage(img, New Point(0, 0))
                    gr.Dispose()
                    bmp.MakeTransparent()
                    myCombo = New ComboImage("00148D Line1", bmp)
                    .Items.Add(myCombo)
                    FullPaths.Add(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148D Line1.gif")
                End If
            End If
            If CheckedPorts.ToUpperInvariant.Contains("CUSTOM") Then
                If System.IO.Directory.Exists(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\Custom\gif") Then
                    Dim DirInfo As New IO.DirectoryInfo(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\Custom\gif")
                    Dim FileInfos() = DirInfo.GetFiles("*.gif")
                    For i As Integer = 0 To FileInfos.Length - 1
                        img = Image.FromFile(FileInfos(i).FullName)
                        bmp = New Bitmap(ImageWidth, ImageHeight)
                        gr = Graphics.FromImage(bmp)
                        gr.DrawImage(img, New Point(0, 0))
                        gr.Dispose()
                        img.Dispose()
                        bmp.MakeTransparent()
                        myCombo = New ComboImage(FileInfos(i).Name.Replace(".gif", ""), bmp)
                        .Items.Add(myCombo)
                        FullPaths.Add(FileInfos(i).FullName)
                    Next
                End If
            End If
            .DisplayMember = "Image"
            .ValueMember = "Text"
        End With
        PanelClose.Height = CmbClosePort.Height
        CmbClosePort.Dock = DockStyle.Fill
        ClosePortUserControl.ImageList = FullPaths
        ClosePortUserControl.PopulatePorts()
    End Sub

    Private Sub CmbOpenPort_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles CmbOpenPort.DrawItem
        ' An index of -1 arrives when there is no item to paint, such as an empty list, so nothing
        ' is drawn.
        If e.Index > -1 Then
            Dim myIcon As ComboImage = CType(CmbOpenPort.Items(e.Index), ComboImage)
            e.DrawBackground()
            ' The icon is painted at its own size, offset 10 pixels right and 13 down inside the
            ' item bounds.
            e.Graphics.DrawImage(myIcon.Image, e.Bounds.Left + 10, e.Bounds.Top + 13)
        End If
    End Sub

    Private Sub CmbClosePort_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles CmbClosePort.DrawItem
        If e.Index > -1 Then
            Dim myIcon As ComboImage = CType(CmbClosePort.Items(e.Index), ComboImage)
            e.DrawBackground()
            e.Graphics.DrawImage(myIcon.Image, e.Bounds.Left + 10, e.Bounds.Top + 13)
        End If
    End Sub

    Private Sub CmbOpenPort_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbOpenPort.MouseLeave
        ' Leaving the combo with the pointer moves focus to its panel, so the combo no longer
        ' holds keyboard focus.
        PanelOpen.Focus()
    End Sub

    Private Sub CmbClosePort_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbClosePort.MouseLeave
        PanelClose.Focus()
    End Sub

    ''' <summary>
    ''' Although named for SelectedIndexChanged, this handles SelectionChangeCommitted, which fires
    ''' only for user choices and not when code sets the selection.
    ''' </summary>
    Private Sub CmbOpenPort_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbOpenPort.SelectionChangeCommitted
        PanelOpen.Focus()
    End Sub

    Private Sub CmbClosePort_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbClosePort.SelectionChangeCommitted
        PanelClose.Focus()
    End Sub

    Private Sub GaugePortCtl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Resetting the field to Nothing keeps GetExternalPortDataObject from returning the
        ' disposed instance.
        If oPortData IsNot Nothing Then oPortData.Dispose()
        oPortData = Nothing
    End Sub

    Private Sub TxtDstfrmPort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtDstfrmPort.TextChanged
        ' An empty box is accepted. Any other text is checked on every change, including changes
        ' made by LoadGaugePortSettings, so a partial entry that is not yet numeric shows the
        ' warning at that keystroke.
        If TxtDstfrmPort.Text <> String.Empty Then
            If Not IsNumeric(TxtDstfrmPort.Text) Then
                MsgBox(resManager.GetString("EnterNumericValue"), MsgBoxStyle.OkOnly, CommonFunc.msgCaption)
                TxtDstfrmPort.SelectAll()
                TxtDstfrmPort.Focus()
            End If
        End If
    End Sub

    Private Sub TxtConnDist_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtConnDist.TextChanged
        ' Same rule as the port distance box: empty is allowed, anything non-numeric shows the
        ' warning and reselects the text.
        If TxtConnDist.Text <> String.Empty Then
            If Not IsNumeric(TxtConnDist.Text) Then
                MsgBox(resManager.GetString("EnterNumericValue"), MsgBoxStyle.OkOnly, CommonFunc.msgCaption)
                TxtConnDist.SelectAll()
                TxtConnDist.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shrinks an image by the screen's DPI factor relative to 96. At 144 DPI the scale is 1.5, so
    ''' 48 by 48 becomes 32 by 32; at 192 DPI it is 2 and nearest-neighbour sampling is used. If
    ''' anything throws, the function returns Nothing.
    ''' </summary>
    Private Function ScaleImageDown(ByVal image As Image) As Image
        Try
            ' CreateGraphics needs the control's window handle; the Graphics is only read for DpiX
            ' and then released.
            Dim g As Graphics = CreateGraphics()
            Dim scale As Single = g.DpiX / 96
            g.Dispose()

            ' Scale the size.
            Dim size As Size = ScaleSizeDown(image.Size, scale)

            Dim bmp As New Bitmap(size.Width, size.Height)
            Using g2 As Graphics = Graphics.FromImage(bmp)
                Dim mode As System.Drawing.Drawing2D.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                If scale >= 2 Then
                    ' If the image is at least 2 times larger in each dimension,
                    ' the NearestNeighbor method seems to produce nicer results.
                    mode = Drawing2D.InterpolationMode.NearestNeighbor
                End If
                g2.InterpolationMode = mode

                ' Draw the image on the bitmap.
                Dim destRect As New Rectangle(New Point(0, 0), size)
                g2.DrawImage(image, destRect)
            End Using
            Return bmp
        Catch ex As Exception
        End Try
    End Function 'ScaleImageDown

    ''' <summary>
    ''' CInt rounds half to even, so a width of 45 at scale 2 gives 22, and 50 at scale 1.5 gives
    ''' 33.
    ''' </summary>
    Private Function ScaleSizeDown(ByVal size As Size, ByVal scale As Single) As Size
        Return New Size( _
            CInt(size.Width / scale), _
            CInt(size.Height / scale))
    End Function

    ''' <summary>
    ''' Order matters here. oSettings is set before the type list is refilled, the user controls
    ''' receive their selected shape names before PopulateGaugePortImage hands them paths, and
    ''' StateChanged runs after both.
    ''' </summary>
    Public Sub LoadGaugePortSettings(ByVal CheckedPorts As String, ByVal FirstTimeLoad As Boolean)
        Try
            oSettings = CommonFunc.oConfig
            PopulatePortTypeList()
            OpenPortUserControl.SelectedValue = CommonFunc.oConfig.GaugeOpenPortShapeName
            ClosePortUserControl.SelectedValue = CommonFunc.oConfig.GaugeClosePortShapeName
            PopulateGaugePortImage(CheckedPorts)
            ' Any unit other than kImperial is treated as metric, both for the stored distances
            ' and for the unit labels.
            If CommonFunc.oConfig.DrawingUnit = Settings.EnumUnitType.kImperial Then
                TxtDstfrmPort.Text = CommonFunc.oConfig.PortDistanceIN
                TxtConnDist.Text = CommonFunc.oConfig.ConnectionDistanceIN
                LblUnitDstFrmPort.Text = "inch"
                LblUnitConnDst.Text = "inch"
            Else
                TxtDstfrmPort.Text = CommonFunc.oConfig.PortDistanceMM
                TxtConnDist.Text = CommonFunc.oConfig.ConnectionDistanceMM
                LblUnitDstFrmPort.Text = "mm"
                LblUnitConnDst.Text = "mm"
            End If
            TxtGaugePrefix.Text = CommonFunc.oConfig.GaugePortPrefix
            ' The saved port type is restored only if the rebuilt list contains it; otherwise the
            ' first type is chosen. Either choice fires the size handler, which rebuilds the size
            ' list, so sizes are restored only after this step.
            If CommonFunc.oConfig.GaugePortType <> String.Empty Then
                If cmbGaugePortType.Items.Contains(CommonFunc.oConfig.GaugePortType) Then
                    cmbGaugePortType.SelectedItem = CommonFunc.oConfig.GaugePortType
                Else
                    cmbGaugePortType.SelectedIndex = 0
                End If
            Else
                cmbGaugePortType.SelectedIndex = 0
            End If
            ' Same fallback for size: an empty or no-longer-offered saved size selects the first
            ' size for the chosen type.
            If CommonFunc.oConfig.GaugePortSize <> String.Empty Then
                If cmbGaugePortSize.Items.Contains(CommonFunc.oConfig.GaugePortSize) Then
                    cmbGaugePortSize.SelectedItem = CommonFunc.oConfig.GaugePortSize
                Else
                    cmbGaugePortSize.SelectedIndex = 0
                End If
            Else
                cmbGaugePortSize.SelectedIndex = 0
            End If
            OpenPortUserControl.StateChanged(CommonFunc.oConfig.GaugeOpenPortShapeName)
            ClosePortUserControl.StateChanged(CommonFunc.oConfig.GaugeClosePortShapeName)
            ' Scaling is limited to the first load because each call shrinks the current heading
            ' image again. At 144 DPI a second call would turn 32 pixels into 21.
            If FirstTimeLoad Then
                OpenPortUserControl.BtnHeading.Image = ScaleImageDown(OpenPortUserControl.BtnHeading.Image)
                ClosePortUserControl.BtnHeading.Image = ScaleImageDown(ClosePortUserControl.BtnHeading.Image)
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
