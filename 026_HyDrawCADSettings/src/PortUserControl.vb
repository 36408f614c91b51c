' A drop-down image picker: a heading button shows the current choice, and clicking it or the
' arrow label opens a panel of image radio buttons built from a list of image file paths. Opening
' and closing the panel switches the control between its MinimumSize and MaximumSize. Picking a
' button copies that button's image, text and file-name tag into the heading and closes the panel.
' ImageList and SelectedValue should be set before Load, and StateChanged lets callers select a
' button by panel index or by file name. Button sizes, positions and images are scaled by the
' screen DPI relative to 96.
Imports System.IO

Public Class PortUserControl
    Inherits System.Windows.Forms.UserControl
    Dim LblLocation As Point
    Private oResManager As New RenneRo.ResManager
    ''' <summary>
    ''' The collapsed and expanded sizes come from the control's own MinimumSize and MaximumSize, so
    ''' those must be set to the heading-only and heading-plus-panel sizes.
    ''' </summary>
    Sub ChangeSize()

        If Me.PortPanel.Visible = False Then
            Me.Size = Me.MinimumSize
        Else
            Me.Size = Me.MaximumSize
        End If
    End Sub
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private oPortPath As String = ""
    Public WriteOnly Property ImageList() As List(Of String)
        Set(ByVal Value As List(Of String))
            imgList = Value
        End Set
    End Property
    Public WriteOnly Property PortPath() As String
        Set(ByVal Value As String)
            oPortPath = Value
        End Set

    End Property

    ''' <summary>
    ''' Compared with each button's Tag, which holds a file name with extension, so a match needs
    ''' the extension included.
    ''' </summary>
    Dim oSelectedValue As String = "None"
    Public WriteOnly Property SelectedValue() As String
        Set(ByVal Value As String)
            oSelectedValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Losing focus closes the panel the same way a selection does, so the control never stays
    ''' expanded once the user moves elsewhere.
    ''' </summary>
    Private Sub SearchResults_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        Me.PortPanel.Visible = False
        Me.ChangeSize()
        Me.BtnHeading.FlatStyle = FlatStyle.Standard
    End Sub
    Dim imgList As List(Of String)
    ''' <summary>
    ''' ImageList must already be assigned at this point, because PopulatePorts reads imgList.Count.
    ''' </summary>
    Private Sub PortUserControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not oPortPath.Trim Is String.Empty Then
            PopulatePorts()
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds every radio button from imgList, laying them out in a two-row grid, and puts the
    ''' image of the button whose tag equals SelectedValue on the heading.
    ''' </summary>
    Public Sub PopulatePorts()
        Dim ValidExt As String = ".jpg.jpeg.png.bmp.tiff.gif"
        Me.PortPanel.Controls.Clear()

        ' The panel was just cleared, so this count is zero and the loop below starts from the
        ' first path.
        Dim cnt As Integer = 0
        For Each ctrl As Object In PortPanel.Controls
            If TypeOf ctrl Is RadioButton Then cnt += 1

        Next
        For num As Integer = cnt To imgList.Count - 1

            Dim RadBtn As New RadioButton
            RadBtn.Name = "RadioButton" & num
            ' Each cell is 55 by 40 units scaled by DPI; at 192 DPI the factor is 2, giving 110 by
            ' 80 pixels.
            RadBtn.Width = ChangeDimValueAccordingToDPI(55, BtnHeading)
            RadBtn.Height = ChangeDimValueAccordingToDPI(40, BtnHeading)
            RadBtn.AutoSize = False
            RadBtn.Appearance = Appearance.Button
            RadBtn.BackColor = Color.Transparent
            RadBtn.Checked = False
            RadBtn.Enabled = True
            RadBtn.FlatStyle = FlatStyle.Flat
            RadBtn.ImageAlign = ContentAlignment.MiddleCenter
            RadBtn.TabStop = True

            If num <> imgList.Count Then
                ' The Using disposes the loaded file image once ScaleImage has drawn a copy, so
                ' the file is not kept open by the button.
                Using srcImg As Image = Image.FromFile(imgList.Item(num))
                    RadBtn.BackgroundImage = ScaleImage(srcImg)
                End Using

                RadBtn.BackgroundImageLayout = ImageLayout.Center

                RadBtn.Text = ""
                Dim Name As String = System.IO.Path.GetFileName(imgList.Item(num).ToString)
                ' The tag keeps the file name with its extension; GetIndexFromTag later strips the
                ' extension before comparing.
                RadBtn.Tag = Name
                RadBtn.TextImageRelation = TextImageRelation.Overlay


            End If

            RadBtn.FlatAppearance.BorderSize = 0
            RadBtn.Visible = True
            RadBtn.Enabled = True
            ' Even indices fill the top row and odd indices the bottom row, so each column holds
            ' two buttons. At factor 2, index 4 goes to (220, 0) and index 5 to (220, 82).
            If num Mod 2 = 0 Then
                RadBtn.Location = New Point(ChangeDimValueAccordingToDPI(55, BtnHeading) * (num / 2), 0)
            Else
                If num = 1 Then
                    RadBtn.Location = New Point(0, ChangeDimValueAccordingToDPI(41, BtnHeading))
                Else
                    RadBtn.Location = New Point(ChangeDimValueAccordingToDPI(55, BtnHeading) * ((num - 1) / 2), ChangeDimValueAccordingToDPI(41, BtnHeading))
                End If
            End If
            Me.PortPanel.Controls.Add(RadBtn)
            AddHandler RadBtn.MouseEnter, AddressOf RadioButton_MouseEnter
            AddHandler RadBtn.CheckedChanged, AddressOf RadioButton_CheckedChanged
            AddHandler RadBtn.MouseLeave, AddressOf RadioButton_MouseLeave
            If oSelectedValue = RadBtn.Tag Then
                BtnHeading.Image = RadBtn.BackgroundImage
                BtnHeading.Text = oSelectedValue
                BtnHeading.Tag = oSelectedValue
            End If
        Next
        ' AutoScroll lets extra columns scroll sideways while the vertical bar stays hidden, since
        ' the grid is only two rows tall.
        PortPanel.AutoScroll = True
        PortPanel.VerticalScroll.Visible = False
    End Sub
    Public Sub ScaleControls()
        For Each Ctrl As Control In Me.PortPanel.Controls

            ' Rescales each button's current image, so calling this more than once scales an
            ' already scaled image again.
            Ctrl.BackgroundImage = ScaleImage(Ctrl.BackgroundImage)

        Next
    End Sub

    ''' <summary>
    ''' Draws the image onto a new bitmap enlarged by DpiX/96. For example, a 32 by 32 icon at 144
    ''' DPI becomes 48 by 48. If any step throws, the function returns Nothing.
    ''' </summary>
    Private Function ScaleImage(ByVal image As Image) As Image
        Try
            Dim g As Graphics = Me.CreateGraphics
            Dim dx As Single = g.DpiX / 96
            g.Dispose()
            Dim sz = ScaleSize(image.Size, dx)
            Dim bmp As New Bitmap(sz.Width, sz.Height)
            Using bmpGraphics = Graphics.FromImage(bmp)
                Dim mode = Drawing2D.InterpolationMode.HighQualityBicubic
                ' At a factor of two or more, nearest-neighbour sampling keeps pixel edges sharp
                ' instead of blurring them.
                If dx >= 2.0F Then mode = Drawing2D.InterpolationMode.NearestNeighbor
                bmpGraphics.InterpolationMode = mode
                bmpGraphics.DrawImage(image, New Rectangle(New Point(), sz))
            End Using
            Return bmp
        Catch ex As Exception

        End Try

    End Function

    Private Function ScaleSize(ByVal size As Size, ByVal scale As Single) As Size
        Return New Size(size.Width * scale, size.Height * scale)
    End Function

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDropDown.Click
        ExpandPanel()

    End Sub
    ''' <summary>
    ''' Toggles the panel; the popup style on the heading marks the open state and the standard
    ''' style the closed one.
    ''' </summary>
    Private Sub ExpandPanel()

        If PortPanel.Visible = False Then
            BtnHeading.FlatStyle = FlatStyle.Popup
            PortPanel.Visible = True
            Me.ChangeSize()
        Else
            PortPanel.Visible = False
            Me.ChangeSize()
            BtnHeading.FlatStyle = FlatStyle.Standard
        End If
    End Sub

    ''' <summary>
    ''' Runs for both the newly checked and the newly unchecked button, so the heading is set twice
    ''' and ends showing whichever button fired last.
    ''' </summary>
    Private Sub RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        BtnHeading.Image = sender.BackgroundImage
        BtnHeading.Text = sender.Text
        BtnHeading.Tag = sender.Tag.ToString
        PortPanel.Visible = False

        Me.ChangeSize()
        BtnHeading.FlatStyle = FlatStyle.Standard
        ' Only the checked button keeps the popup style; every other panel control is set back to
        ' flat.
        If sender.Checked = True Then
            sender.FlatStyle = FlatStyle.Popup
            For Each ctrl As Object In PortPanel.Controls
                If ctrl IsNot sender Then
                    ctrl.flatstyle = FlatStyle.Flat
                End If
            Next

        End If

    End Sub
    ''' <summary>
    ''' A checked button keeps its highlighted style after the mouse leaves; unchecked ones return
    ''' to flat.
    ''' </summary>
    Private Sub RadioButton_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If sender.Checked = False Then
            sender.FlatStyle = FlatStyle.Flat
        End If
    End Sub

    Private Sub RadioButton_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs)

        sender.FlatStyle = FlatStyle.Standard

    End Sub


    ''' <summary>
    ''' Index is a position in PortPanel.Controls; checking the button fires CheckedChanged, which
    ''' updates the heading and closes the panel.
    ''' </summary>
    Public Sub StateChanged(ByVal Index As Integer)
        If Me.PortPanel.Controls.Count > 0 Then

            Dim Ctrl As Object = Me.PortPanel.Controls(Index)
            If TypeOf Ctrl Is RadioButton Then
                Ctrl.Checked = True
            End If

        End If
    End Sub

    Public Sub StateChanged(ByVal Name As String)
        Dim Tip As Integer = GetIndexFromTag(Name)

        StateChanged(Tip)

    End Sub

    ''' <summary>
    ''' Compares Name with each tag's file name minus extension and returns the matching control's
    ''' panel index.
    ''' </summary>
    Private Function GetIndexFromTag(ByVal Name As String) As Integer
        Dim FileName As String = ""

        For Each Ctrl As Object In Me.PortPanel.Controls
            If TypeOf Ctrl Is RadioButton Then

                FileName = System.IO.Path.GetFileNameWithoutExtension(Ctrl.tag)
                If FileName = Name Then
                    Return Me.PortPanel.Controls.IndexOf(Ctrl)
                End If

            End If
        Next
        ' Nothing converts to 0 for an Integer, so a name with no match leads StateChanged to
        ' select the first control.
        Return Nothing
    End Function
    ''' <summary>
    ''' Multiplies Value by the control's DpiX/96, or returns Value unchanged when no control is
    ''' given; any exception makes it return 0.
    ''' </summary>
    Public Shared Function ChangeDimValueAccordingToDPI(ByVal Value As Double, ByVal CurrentControl As System.Windows.Forms.Control) As Double
        Try
            If CurrentControl IsNot Nothing Then
                Dim g As Graphics = CurrentControl.CreateGraphics
                Dim dx As Double = g.DpiX / 96F
                ChangeDimValueAccordingToDPI = Value * dx
                g.Dispose()
            Else
                ChangeDimValueAccordingToDPI = Value
            End If
        Catch ex As Exception

        End Try

    End Function

    Private Sub BtnHeadingSize()
        ' The heading is made wider when it shows this text than for any other value.
        If BtnHeading.Text.Equals("Nessuno") Then
            BtnHeading.Size = New Size(ChangeDimValueAccordingToDPI(65, BtnHeading), ChangeDimValueAccordingToDPI(45, BtnHeading))
        Else
            BtnHeading.Size = New Size(ChangeDimValueAccordingToDPI(50, BtnHeading), ChangeDimValueAccordingToDPI(45, BtnHeading))

        End If
    End Sub

    ''' <summary>
    ''' Hovering the heading or the arrow gives the heading focus, so a later Leave event is raised
    ''' when focus moves away and closes the panel.
    ''' </summary>
    Private Sub SearchResults_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDropDown.MouseEnter, BtnHeading.MouseEnter
        Me.BtnHeading.Focus()
    End Sub

    Private Sub BtnHeading_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnHeading.Click
        ExpandPanel()
    End Sub
End Class
