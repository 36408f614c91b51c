' Lets the user pick which external port symbol shapes are offered, using a set of shape
' checkboxes. Each checkbox change rebuilds an owner-drawn combo box of 48x48 previews and the
' list of symbol file paths handed to ExternalPortUserControl. LoadPortSettings reads the saved
' semicolon-separated shape list from CommonFunc.oConfig and ticks the matching boxes, and each
' tick triggers a rebuild through its CheckedChanged handler. It then restores the default port
' and rescales the heading image for the screen DPI. Each rebuild tries to keep the previously
' selected port and raises PortChanged so the owner can react.
Imports HyDrawCAD2021_Utility
Imports System.Text

Partial Public Class ExtrnalPortCtl

    ''' <summary>
    ''' Created in the constructor; it fills control texts and tooltips from the resource file and
    ''' supplies the message caption.
    ''' </summary>
    Private resManager As RenneRo.ResManager

    Friend Const SelectedBackColor As Integer = 6936057

    Private msgCaption As String
    ''' <summary>
    ''' Raised after every shape checkbox change, once the combo box and the port list have been
    ''' rebuilt.
    ''' </summary>
    Public Event PortChanged()

    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' InitializeComponent must run first so Me.Controls and ToolTipSettings exist, and
        ' resManager must be created before the two update calls use it.
        Me.resManager = New RenneRo.ResManager
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTipSettings)
        ' Add any initialization after the InitializeComponent() call.
        msgCaption = resManager.GetString("HyDrawOption")
    End Sub

    ''' <summary>
    ''' Shrinks an image by the ratio of the screen's horizontal DPI to 96; at 120 dpi the scale is
    ''' 1.25, so a 48x48 image becomes 38x38. A new Bitmap is returned and the input image is not
    ''' disposed. Any exception is swallowed, and the function then returns Nothing.
    ''' </summary>
    Private Function ScaleImageDown(ByVal image As Image) As Image
        Try
            Dim objGraphics As Graphics = Me.CreateGraphics()
            ' Calculate scaling factor for our monitor - my screen is 120 dpi.
            Dim scale As Single = objGraphics.DpiX / 96.0F
            ' This Graphics object is only needed to read DpiX, so it is released before
            ' resampling starts.
            objGraphics.Dispose()
            ' Evaluate new scaling factor for our resized image.
            Dim newSize As Size = Me.ScaleSizeDown(image.Size, scale)
            Dim resizedImage As Bitmap = New Bitmap(newSize.Width, newSize.Height)
            Using objResampler As Graphics = Graphics.FromImage(resizedImage)
                Dim interMode As Drawing2D.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                ' At a scale of 2 or more (192 dpi and up), nearest-neighbour sampling replaces
                ' bicubic, which keeps hard pixel edges.
                If (scale >= 2.0) Then
                    interMode = Drawing2D.InterpolationMode.NearestNeighbor
                End If
                objResampler.InterpolationMode = interMode
                objResampler.DrawImage(image, New Rectangle(New Point(0, 0), newSize))
            End Using
            Return resizedImage
        Catch ex As Exception
        End Try
    End Function


    Private Function ScaleSizeDown(ByVal size As Size, ByVal scale As Single) As Size
        ' Each side is divided separately, and CInt rounds to nearest with ties to even, so 48 /
        ' 1.25 = 38.4 gives 38. A scale of 1 (96 dpi) returns the same size.
        Return New Size(CInt(CSng(size.Width / scale)), CInt(CSng(size.Height / scale)))
    End Function

    'Populate PortImage in combo box
    Public Sub PopulateDefaultPortImage()
        Dim bm As Bitmap
        Dim arrExternalPort As List(Of String) = New List(Of String)()
        Dim sPort As String = String.Empty
        ' The selected port is read from BtnHeading.Tag before the rebuild, so it can be restored
        ' at the end. This only happens when ExternalPortUserControl already has child controls;
        ' otherwise sPort stays empty.
        If ExternalPortUserControl.Controls.Count > 0 Then
            sPort = ExternalPortUserControl.BtnHeading.Tag
        End If
        ' The previous build's bitmaps belong to the old data source. It is detached first and
        ' then every bitmap is disposed, so repeated rebuilds release their GDI images.
        If CmbDefaultExtPort.DataSource IsNot Nothing Then
            Dim oldImages As List(Of ComboImage) = CType(CmbDefaultExtPort.DataSource, List(Of ComboImage))
            CmbDefaultExtPort.DataSource = Nothing
            For Each oldImage As ComboImage In oldImages
                oldImage.Image.Dispose()
            Next
        End If
        Dim utils As CUtility = New CUtility()
        Dim lstDefaultPortImage As List(Of ComboImage) = New List(Of ComboImage)()
        Dim width As Integer = 48
        Dim height As Integer = 48
        lstDefaultPortImage = New List(Of ComboImage)()
        With CmbDefaultExtPort
            ' Owner-draw mode hands item painting to CmbDefaultExtPort_DrawItem, and the 50-pixel
            ' item height leaves room for the 48-pixel previews.
            .DrawMode = DrawMode.OwnerDrawVariable
            .ItemHeight = 50
            'Circle
            If chkCircle.Checked Then
                ' The GIF on disk only decides whether the shape is offered. The preview is drawn
                ' from the embedded resource, and the file path is what ExternalPortUserControl
                ' receives. The same pattern repeats for each built-in shape below.
                If System.IO.File.Exists(utils.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148Circle.gif") Then
                    Dim myImage As Image = My.Resources._00148Circle_modify
                    bm = New Bitmap(width, height)
                    Dim g As Graphics = Graphics.FromImage(bm)
                    g.DrawImage(myImage, New Point(0, 0))
                    g.Dispose()
                    bm.MakeTransparent()
                    ' The text is the symbol's base name and serves as the combo's ValueMember.
                    Dim comboImage As ComboImage = New ComboImage("00148Circle", bm)
                    .Items.Add(comboImage)
                    lstDefaultPortImage.Add(comboImage)
                    arrExternalPort.Add(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148Circle.gif")
                End If
            End If
            'Oval
            If chkOval.Checked Then
                If System.IO.File.Exists(utils.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148Elipse.gif") Then
                    Dim myImage As Image = My.Resources._00148DElipse_modify
                    bm = New Bitmap(width, height)
                    Dim g As Graphics = Graphics.FromImage(bm)
                    g.DrawImage(myImage, New Point(0, 0))
                    g.Dispose()
                    bm.MakeTransparent()
                    Dim comboImage As ComboImage = New ComboImage("00148Elipse", bm)
                    .Items.Add(comboImage)
                    lstDefaultPortImage.Add(comboImage)
                    arrExternalPort.Add(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148Elipse.gif")
                End If
            End If
            'Rectangle
            If ChkRectangle.Checked Then
                If System.IO.File.Exists(utils.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148Rectangle.gif") Then
                    Dim myImage As Image = My.Resources._00148Rectangle_modify
                    bm = New Bitmap(width, height)
                    Dim g As Graphics = Graphics.FromImage(bm)
                    g.DrawImage(myImage, New Point(0, 0))
                    g.Dispose()
                    bm.MakeTransparent()
                    Dim comboImage As ComboImage = New ComboImage("00148Rectangle", bm)
                    .Items.Add(comboImage)
                    lstDefaultPortImage.Add(comboImage)
                    arrExternalPort.Add(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148Rectangle.gif")
                End If
            End If
            'Square
            If ChkSquare.Checked Then
                If System.IO.File.Exists(utils.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148Square.gif") Then
                    Dim myImage As Image = My.Resources._00148Square_modify
                    bm = New Bitmap(width, height)
                    Dim g As Graphics = Graphics.FromImage(bm)
                    g.DrawImage(myImage, New Point(0, 0))
                    g.Dispose()
                    bm.MakeTransparent()
                    Dim comboImage As ComboImage = New ComboImage("00148Square", bm)
                    .Items.Add(comboImage)
                    lstDefaultPortImage.Add(comboImage)
                    arrExternalPort.Add(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148Square.gif")
                End If
            End If
            'Dline
            If ChkDline.Checked Then
                If System.IO.File.Exists(utils.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148D Line.gif") Then
                    Dim myImage As Image = My.Resources._00148D_Line_modify
                    bm = New Bitmap(width, height)
                    Dim g As Graphics = Graphics.FromImage(bm)
                    g.DrawImage(myImage, New Point(0, 0))
                    g.Dispose()
                    bm.MakeTransparent()
                    Dim comboImage As ComboImage = New ComboImage("00148D Line", bm)
                    .Items.Add(comboImage)
                    lstDefaultPortImage.Add(comboImage)
                    arrExternalPort.Add(CommonFunc.oUtility.SymbolLibraryPath & "\Miscellaneous Symbols\gif\00148D Line.gif")
                End If
            End If
            'Custom
            If ChkCustom.Checked Then
                ' Custom symbols are every *.gif in the Custom\gif folder, in the order GetFiles
                ' returns them. A missing folder adds nothing.
                If System.IO.Directory.Exists(utils.SymbolLibraryPath & "\Miscellaneous Symbols\Custom\gif") Then
                    Dim di As IO.DirectoryInfo = New IO.DirectoryInfo(utils.SymbolLibraryPath & "\Miscellaneous Symbols\Custom\gif")
                    Dim aryFi As IO.FileInfo() = di.GetFiles("*.gif")
                    For i = 0 To aryFi.Length - 1
                        ' Custom images are loaded from disk and disposed right after being copied
                        ' onto the 48x48 bitmap, so the file is not held open.
                        Dim myImage As Image = Image.FromFile(aryFi(i).FullName)
                        bm = New Bitmap(width, height)
                        Dim g As Graphics = Graphics.FromImage(bm)
                        g.DrawImage(myImage, New Point(0, 0))
                        g.Dispose()
                        myImage.Dispose()
                        bm.MakeTransparent()
                        ' Replace is case-sensitive and removes every ".gif" occurrence; for
                        ' example "Valve.gif" gives "Valve", while "Valve.GIF" keeps its
                        ' extension.
                        Dim comboImage As ComboImage = New ComboImage(aryFi(i).Name.Replace(".gif", ""), bm)
                        .Items.Add(comboImage)
                        lstDefaultPortImage.Add(comboImage)
                        arrExternalPort.Add(aryFi(i).FullName)
                    Next
                End If
            End If
            ' Binding replaces the combo's items with this list, and the next rebuild reads the
            ' same list back as DataSource to dispose its bitmaps.
            .DataSource = lstDefaultPortImage
            .DisplayMember = "Image"
            .ValueMember = "Text"
        End With
        ' The paths follow the same order as the combo entries; PopulatePorts then rebuilds the
        ' ports from them.
        Me.ExternalPortUserControl.ImageList = arrExternalPort
        Me.ExternalPortUserControl.PopulatePorts()

        ' The panel takes the combo's height before docking, so Fill only stretches the combo's
        ' width.
        Me.PanelDefaultExtPort.Height = CmbDefaultExtPort.Height
        CmbDefaultExtPort.Dock = DockStyle.Fill

        ' Restores the port saved at the start. If StateChanged throws, it falls back to
        ' StateChanged(0), but only when the user control has child controls.
        Try
            Me.ExternalPortUserControl.StateChanged(sPort)
        Catch
            If Me.ExternalPortUserControl.Controls.Count > 0 Then
                Me.ExternalPortUserControl.StateChanged(0)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Each item is drawn as its preview, offset 10 px right and 13 px down inside the item bounds.
    ''' An index of -1 means there is no item to paint.
    ''' </summary>
    Private Sub CmbDefaultExtPort_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles CmbDefaultExtPort.DrawItem
        If e.Index = -1 Then
            Return
        End If
        Dim comboImage As ComboImage = CType(CmbDefaultExtPort.Items(e.Index), ComboImage)
        e.DrawBackground()
        e.Graphics.DrawImage(comboImage.Image, e.Bounds.Left + 10, e.Bounds.Top + 13)
    End Sub

    Private Sub CmbDefaultExtPort_MouseLeave(sender As Object, e As System.EventArgs) Handles CmbDefaultExtPort.MouseLeave
        ' Moving focus to the panel takes it off the combo box, so wheel and keyboard input stop
        ' reaching the combo.
        Me.PanelDefaultExtPort.Focus()
    End Sub

    ''' <summary>
    ''' This handles SelectionChangeCommitted, so it runs only for selections the user commits, not
    ''' for programmatic changes.
    ''' </summary>
    Private Sub CmbDefaultExtPort_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles CmbDefaultExtPort.SelectionChangeCommitted
        Me.PanelDefaultExtPort.Focus()
    End Sub

    ''' <summary>
    ''' Each shape checkbox rebuilds the whole list first and then notifies listeners. The other
    ''' five checkbox handlers below work the same way.
    ''' </summary>
    Private Sub chkCircle_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkCircle.CheckedChanged
        PopulateDefaultPortImage()
        RaiseEvent PortChanged()
    End Sub

    Private Sub chkOval_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkOval.CheckedChanged
        PopulateDefaultPortImage()
        RaiseEvent PortChanged()
    End Sub

    Private Sub ChkRectangle_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ChkRectangle.CheckedChanged
        PopulateDefaultPortImage()
        RaiseEvent PortChanged()
    End Sub

    Private Sub ChkSquare_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ChkSquare.CheckedChanged
        PopulateDefaultPortImage()
        RaiseEvent PortChanged()
    End Sub

    Private Sub ChkDline_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ChkDline.CheckedChanged
        PopulateDefaultPortImage()
        RaiseEvent PortChanged()
    End Sub

    Private Sub ChkCustom_CheckedChanged(sender As Object, e As EventArgs) Handles ChkCustom.CheckedChanged
        PopulateDefaultPortImage()
        RaiseEvent PortChanged()
    End Sub

    Public Sub LoadPortSettings()
        Try
            ' PortSymbol is a semicolon-separated list of shape names; for example
            ' "Circle;DoubleLine" ticks chkCircle and ChkDline. Unknown names are ignored, and no
            ' box is ever unticked here.
            Dim Port() As String = CommonFunc.oConfig.PortSymbol.Split(";"c)
            For i = 0 To Port.Length - 1
                If Port(i).ToString = "Circle" Then
                    ' Ticking a box that was clear fires its CheckedChanged handler, so each newly
                    ' ticked shape causes a full rebuild and a PortChanged event.
                    chkCircle.Checked = True
                ElseIf Port(i).ToString = "Oval" Then
                    chkOval.Checked = True
                ElseIf Port(i).ToString = "Rectangle" Then
                    ChkRectangle.Checked = True
                ElseIf Port(i).ToString = "Square" Then
                    ChkSquare.Checked = True
                ElseIf Port(i).ToString = "DoubleLine" Then
                    ChkDline.Checked = True
                ElseIf Port(i).ToString = "Custom" Then
                    ChkCustom.Checked = True
                End If
            Next
            ' This runs after all boxes are ticked, so the saved default shape is chosen from the
            ' finished list. An exception earlier in the method ends it silently and skips this
            ' step and the image scaling.
            Me.ExternalPortUserControl.StateChanged(CommonFunc.oConfig.DefaultPortShapeName)
            ' The heading image is replaced by a DPI-scaled copy, and each further call shrinks
            ' the current image again.
            Me.ExternalPortUserControl.BtnHeading.Image = ScaleImageDown(Me.ExternalPortUserControl.BtnHeading.Image)

        Catch ex As Exception
        End Try

    End Sub
End Class
