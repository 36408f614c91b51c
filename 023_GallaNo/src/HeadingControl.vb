''' <summary>
''' A drop-down shape picker. BtnHeading shows the current choice, and clicking it or lblDropDown
''' toggles Panel2, which holds six shape buttons: circle, oval, rectangle, rounded rectangle,
''' hexagon and none. Picking a shape copies that button's background image onto BtnHeading, stores
''' the shape name in BtnHeading.Tag, hides the panel and collapses the control. Every path that
''' shows or hides Panel2 calls ChangeSize afterwards, because the control's size follows the
''' panel's visibility. FlatStyle marks button state: the selected shape is Popup, the others Flat,
''' and a hovered button Standard.
''' </summary>
Public Class HeadingControl
    ''' <summary>
    ''' Used only by the None handler, to fetch the localized "None" caption for BtnHeading.
    ''' </summary>
    Dim oResManager As New RenneRo.ResManager
    Dim LblLocation As New System.Drawing.Point
    ''' <summary>
    ''' On opening, BtnHeading.Tag decides which shape button to check and highlight. Any Tag other
    ''' than the five shape names, including "None" or an unset Tag, falls through to RbtnNone.
    ''' Panel2 is brought to front so it draws over neighbouring controls.
    ''' </summary>
    Private Sub SearchResults_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnHeading.Click
        If Not Panel2.Visible Then
            BtnHeading.FlatStyle = Windows.Forms.FlatStyle.Standard
            Panel2.Visible = True
            Panel2.BringToFront()
            If (BtnHeading.Tag = "Circle") Then
                RbtnCircle.Checked = True
                RbtnCircle.FlatStyle = Windows.Forms.FlatStyle.Standard
            ElseIf (BtnHeading.Tag = "Oval") Then
                RbtnOval.Checked = True
                RbtnOval.FlatStyle = Windows.Forms.FlatStyle.Standard
            ElseIf (BtnHeading.Tag = "Rectangle") Then
                RbtnRectangle.Checked = True
                RbtnRectangle.FlatStyle = Windows.Forms.FlatStyle.Standard
            ElseIf (BtnHeading.Tag = "RoundedRectangle") Then
                RbtnRoundedRectangle.Checked = True
                RbtnRoundedRectangle.FlatStyle = Windows.Forms.FlatStyle.Standard
            ElseIf (BtnHeading.Tag = "Hexagon") Then
                RbtnHexagon.Checked = True
                RbtnHexagon.FlatStyle = Windows.Forms.FlatStyle.Standard
            Else
                RbtnNone.Checked = True
                RbtnNone.FlatStyle = Windows.Forms.FlatStyle.Standard
            End If
            ' ChangeSize reads Panel2.Visible, so it must run after the visibility is set. Calling
            ' it earlier would size the control for the previous state.
            ChangeSize()
        Else
            Panel2.Visible = False
            ChangeSize()
            BtnHeading.FlatStyle = Windows.Forms.FlatStyle.Standard
        End If
    End Sub

    ''' <summary>
    ''' Lets outside code select a shape by index: 1 Circle, 2 Oval, 3 Rectangle, 4
    ''' RoundedRectangle, 5 Hexagon, 6 None. Any other index does nothing. The handlers are passed
    ''' Nothing for sender and e, which they never read. No Checked value is set here, so button
    ''' styles change only if the target button is already checked.
    ''' </summary>
    Public Function StateChanged(ByVal Index As Integer)
        If Index = 1 Then
            RadioButton1_CheckedChanged(Nothing, Nothing)
        ElseIf Index = 2 Then
            RadioButton2_CheckedChanged(Nothing, Nothing)
        ElseIf Index = 3 Then
            RadioButton3_CheckedChanged(Nothing, Nothing)
        ElseIf Index = 4 Then
            RadioButton4_CheckedChanged(Nothing, Nothing)
        ElseIf Index = 5 Then
            RadioButton5_CheckedChanged(Nothing, Nothing)
        ElseIf Index = 6 Then
            RadioButton6_CheckedChanged(Nothing, Nothing)
        End If
    End Function
    ''' <summary>
    ''' Toggles the panel like a BtnHeading click, but sets Popup on opening. It also does not sync
    ''' the shape buttons to the current Tag.
    ''' </summary>
    Private Sub Label1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblDropDown.Click
        If Not Panel2.Visible Then
            BtnHeading.FlatStyle = Windows.Forms.FlatStyle.Popup
            Panel2.Visible = True
            ChangeSize()
        Else
            Panel2.Visible = False
            ChangeSize()
            BtnHeading.FlatStyle = Windows.Forms.FlatStyle.Standard
        End If
    End Sub
    ''' <summary>
    ''' The scale factor is the screen's horizontal DPI over 96. At 144 DPI the factor is 1.5, so a
    ''' 32x32 image becomes 48x48. If anything throws, for example when the image is Nothing, the
    ''' exception is swallowed and the function returns Nothing.
    ''' </summary>
    Private Function ScaleImage(image As Image) As Image
        Try
            Dim screenGraphics As Graphics = CreateGraphics()
            Dim scaleFactor As Single = screenGraphics.DpiX / 96
            screenGraphics.Dispose()
            Dim newSize As Size = ScaleSize(image.Size, scaleFactor)
            Dim scaledImage As New Bitmap(newSize.Width, newSize.Height)
            Using g As Graphics = Graphics.FromImage(scaledImage)
                Dim interpolationMode As System.Drawing.Drawing2D.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
                ' At a factor of 2 or more, nearest-neighbour sampling keeps pixel edges sharp. At
                ' 192 DPI, for example, a 32x32 image becomes 64x64 with each pixel doubled.
                If scaleFactor >= 2 Then
                    interpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                End If
                g.InterpolationMode = interpolationMode
                g.DrawImage(image, New Rectangle(New System.Drawing.Point(0, 0), newSize))
            End Using
            Return scaledImage
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' CInt rounds to the nearest integer and sends halves to the even neighbour. At a scale of
    ''' 1.25, a width of 25 gives 31.25, which becomes 31.
    ''' </summary>
    Private Function ScaleSize(size As Size, scale As Single) As Size
        Return New Size(CInt(size.Width * scale), CInt(size.Height * scale))
    End Function
    ''' <summary>
    ''' Wired to Click despite its name. The image is copied, the text is cleared so only the image
    ''' shows, and Tag records the choice so reopening the panel re-checks this button. The panel is
    ''' then hidden and the control collapsed. When the button is checked, it alone becomes Popup
    ''' and the other five become Flat.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnCircle.Click
        BtnHeading.Image = RbtnCircle.BackgroundImage
        BtnHeading.Text = ""
        BtnHeading.Tag = "Circle"
        Panel2.Visible = False
        ChangeSize()
        BtnHeading.FlatStyle = Windows.Forms.FlatStyle.Standard
        If RbtnCircle.Checked Then
            RbtnCircle.FlatStyle = Windows.Forms.FlatStyle.Popup
            RbtnOval.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnRectangle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnRoundedRectangle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnHexagon.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnNone.FlatStyle = Windows.Forms.FlatStyle.Flat
        End If
    End Sub

    ''' <summary>
    ''' Same steps as the circle handler, recording "Oval" and making RbtnOval the Popup button.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnOval.Click
        BtnHeading.Image = RbtnOval.BackgroundImage
        BtnHeading.Text = ""
        BtnHeading.Tag = "Oval"
        Panel2.Visible = False
        ChangeSize()
        BtnHeading.FlatStyle = Windows.Forms.FlatStyle.Standard
        If RbtnOval.Checked Then
            RbtnCircle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnOval.FlatStyle = Windows.Forms.FlatStyle.Popup
            RbtnRectangle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnRoundedRectangle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnHexagon.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnNone.FlatStyle = Windows.Forms.FlatStyle.Flat
        End If
    End Sub

    ''' <summary>
    ''' Same steps as the circle handler, recording "Rectangle".
    ''' </summary>
    Private Sub RadioButton3_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnRectangle.Click
        BtnHeading.Image = RbtnRectangle.BackgroundImage
        BtnHeading.Text = ""
        BtnHeading.Tag = "Rectangle"
        Panel2.Visible = False
        ChangeSize()
        BtnHeading.FlatStyle = Windows.Forms.FlatStyle.Standard
        If RbtnRectangle.Checked Then
            RbtnCircle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnOval.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnRectangle.FlatStyle = Windows.Forms.FlatStyle.Popup
            RbtnRoundedRectangle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnHexagon.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnNone.FlatStyle = Windows.Forms.FlatStyle.Flat
        End If
    End Sub

    ''' <summary>
    ''' Same steps as the circle handler. The Tag "RoundedRectangle" must match the string tested
    ''' when the panel opens, or reopening falls through to None.
    ''' </summary>
    Private Sub RadioButton4_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnRoundedRectangle.Click
        BtnHeading.Image = RbtnRoundedRectangle.BackgroundImage
        BtnHeading.Text = ""
        BtnHeading.Tag = "RoundedRectangle"
        Panel2.Visible = False
        ChangeSize()
        BtnHeading.FlatStyle = Windows.Forms.FlatStyle.Standard
        If RbtnRoundedRectangle.Checked Then
            RbtnCircle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnOval.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnRectangle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnRoundedRectangle.FlatStyle = Windows.Forms.FlatStyle.Popup
            RbtnHexagon.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnNone.FlatStyle = Windows.Forms.FlatStyle.Flat
        End If
    End Sub

    ''' <summary>
    ''' Same steps as the circle handler, recording "Hexagon".
    ''' </summary>
    Private Sub RadioButton5_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnHexagon.Click
        BtnHeading.Image = RbtnHexagon.BackgroundImage
        BtnHeading.Text = ""
        BtnHeading.Tag = "Hexagon"
        Panel2.Visible = False
        ChangeSize()
        BtnHeading.FlatStyle = Windows.Forms.FlatStyle.Standard
        If RbtnHexagon.Checked Then
            RbtnCircle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnOval.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnRectangle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnRoundedRectangle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnHexagon.FlatStyle = Windows.Forms.FlatStyle.Popup
            RbtnNone.FlatStyle = Windows.Forms.FlatStyle.Flat
        End If
    End Sub

    ''' <summary>
    ''' Unlike the shape handlers, None also sets a localized caption, so BtnHeading shows text
    ''' alongside RbtnNone's background image.
    ''' </summary>
    Private Sub RadioButton6_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnNone.Click
        BtnHeading.Image = RbtnNone.BackgroundImage
        BtnHeading.Text = oResManager.GetString("None")
        BtnHeading.Tag = "None"
        Panel2.Visible = False
        ChangeSize()
        BtnHeading.FlatStyle = Windows.Forms.FlatStyle.Standard
        If RbtnNone.Checked Then
            RbtnCircle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnOval.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnRectangle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnRoundedRectangle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnHexagon.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnNone.FlatStyle = Windows.Forms.FlatStyle.Popup
        End If
    End Sub

    ''' <summary>
    ''' Only an unchecked button returns to Flat. A checked button keeps the Standard style set on
    ''' mouse enter rather than returning to Popup.
    ''' </summary>
    Private Sub RadioButton1_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnCircle.MouseLeave
        If Not RbtnCircle.Checked Then
            RbtnCircle.FlatStyle = Windows.Forms.FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton2_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnOval.MouseLeave
        If Not RbtnOval.Checked Then
            RbtnOval.FlatStyle = Windows.Forms.FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton3_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnRectangle.MouseLeave
        If Not RbtnRectangle.Checked Then
            RbtnRectangle.FlatStyle = Windows.Forms.FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton4_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnRoundedRectangle.MouseLeave
        If Not RbtnRoundedRectangle.Checked Then
            RbtnRoundedRectangle.FlatStyle = Windows.Forms.FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton5_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnHexagon.MouseLeave
        If Not RbtnHexagon.Checked Then
            RbtnHexagon.FlatStyle = Windows.Forms.FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton6_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnNone.MouseLeave
        If Not RbtnNone.Checked Then
            RbtnNone.FlatStyle = Windows.Forms.FlatStyle.Flat
        End If
    End Sub
    ''' <summary>
    ''' Hover feedback. The matching MouseLeave handler undoes it only for unchecked buttons.
    ''' </summary>
    Private Sub RadioButton1_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnCircle.MouseEnter
        RbtnCircle.FlatStyle = Windows.Forms.FlatStyle.Standard
    End Sub

    Private Sub RadioButton2_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnOval.MouseEnter
        RbtnOval.FlatStyle = Windows.Forms.FlatStyle.Standard
    End Sub
    Private Sub RadioButton3_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnRectangle.MouseEnter
        RbtnRectangle.FlatStyle = Windows.Forms.FlatStyle.Standard
    End Sub
    Private Sub RadioButton4_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnRoundedRectangle.MouseEnter
        RbtnRoundedRectangle.FlatStyle = Windows.Forms.FlatStyle.Standard
    End Sub
    Private Sub RadioButton5_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnHexagon.MouseEnter
        RbtnHexagon.FlatStyle = Windows.Forms.FlatStyle.Standard
    End Sub
    Private Sub RadioButton6_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnNone.MouseEnter
        RbtnNone.FlatStyle = Windows.Forms.FlatStyle.Standard
    End Sub
    ''' <summary>
    ''' Hover and leave both set Transparent, so the label and button look the same in either state.
    ''' </summary>
    Private Sub Label1_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles lblDropDown.MouseHover
        BtnHeading.BackColor = System.Drawing.Color.Transparent
        lblDropDown.BackColor = System.Drawing.Color.Transparent
    End Sub
    Private Sub Label1_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles lblDropDown.MouseLeave
        BtnHeading.BackColor = System.Drawing.Color.Transparent
        lblDropDown.BackColor = System.Drawing.Color.Transparent
    End Sub
    ''' <summary>
    ''' The control is sized to MinimumSize while the panel is hidden and to MaximumSize while it is
    ''' shown. The designer's two size limits must therefore fit the collapsed and expanded layouts.
    ''' </summary>
    Public Sub ChangeSize()
        If Not Panel2.Visible Then
            Me.Size = Me.MinimumSize
        Else
            Me.Size = Me.MaximumSize
        End If
    End Sub
    ''' <summary>
    ''' Moving focus here lets the Leave handler fire once focus moves elsewhere, which collapses an
    ''' open panel.
    ''' </summary>
    Private Sub SearchResults_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles BtnHeading.MouseEnter, lblDropDown.MouseEnter
        BtnHeading.Focus()
    End Sub
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Replaces each Panel2 child's background image with a DPI-scaled copy. Each call rescales the
    ''' current images, so calling it twice at 1.5 DPI scaling enlarges them by 2.25. A child with
    ''' no background image ends up with Nothing, because ScaleImage fails on it.
    ''' </summary>
    Public Sub ScaleControls()
        For Each cntrl As Windows.Forms.Control In Panel2.Controls
            cntrl.BackgroundImage = ScaleImage(cntrl.BackgroundImage)
        Next
    End Sub
    ''' <summary>
    ''' Losing focus collapses the picker, so an open panel never stays expanded after the user
    ''' moves to another control.
    ''' </summary>
    Private Sub SearchResults_Leave(sender As Object, e As EventArgs) Handles Me.Leave
        Panel2.Visible = False
        ChangeSize()
        BtnHeading.FlatStyle = Windows.Forms.FlatStyle.Standard
    End Sub
End Class
