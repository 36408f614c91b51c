Imports RenneRo
Public Class HeadingControlBalloon
    ''' <summary>
    ''' Used only by the None choice, which asks it through GetString for the button caption stored
    ''' under the key "None".
    ''' </summary>
    Dim oResManager As New ResManager
    Dim LblLocation As Point = New Point
    ''' <summary>
    ''' Clicking the heading button toggles the shape panel. On opening it reselects the radio
    ''' button that matches the button's Tag, so the panel shows the current choice. Any Tag other
    ''' than the five shape names, including a Tag that was never set, selects None. Setting Checked
    ''' here does not run the shape handlers, because they are wired to Click, so the button's image
    ''' and Tag stay as they are.
    ''' </summary>
    Private Sub SearchResults_Click(sender As Object, e As EventArgs) Handles BtnHeading.Click
        If Panel2.Visible = False Then
            Me.BtnHeading.FlatStyle = FlatStyle.Standard
            Panel2.Visible = True
            ' Raises the panel above its sibling controls so the expanded list is not drawn
            ' underneath them.
            Panel2.BringToFront()
            If BtnHeading.Tag = "Circle" Then
                Me.RbtnCircle.Checked = True
                Me.RbtnCircle.FlatStyle = FlatStyle.Standard
            ElseIf BtnHeading.Tag = "Oval" Then
                Me.RbtnOval.Checked = True
                Me.RbtnOval.FlatStyle = FlatStyle.Standard
            ElseIf BtnHeading.Tag = "Rectangle" Then
                Me.RbtnRectangle.Checked = True
                Me.RbtnRectangle.FlatStyle = FlatStyle.Standard
            ElseIf BtnHeading.Tag = "RoundedRectangle" Then
                Me.RbtnRoundedRectangle.Checked = True
                Me.RbtnRoundedRectangle.FlatStyle = FlatStyle.Standard
            ElseIf BtnHeading.Tag = "Hexagon" Then
                Me.RbtnHexagon.Checked = True
                Me.RbtnHexagon.FlatStyle = FlatStyle.Standard
            Else
                Me.RbtnNone.Checked = True
                Me.RbtnNone.FlatStyle = FlatStyle.Standard
            End If
            ' Must come after the visibility change, because ChangeSize picks the control size
            ' from Panel2.Visible.
            ChangeSize()
        Else
            Panel2.Visible = False
            ChangeSize()
            BtnHeading.FlatStyle = FlatStyle.Standard
        End If
    End Sub
    ''' <summary>
    ''' Maps 1 to 6 onto Circle, Oval, Rectangle, RoundedRectangle, Hexagon and None, and runs that
    ''' choice's handler as if it had been clicked. Any other index does nothing, and nothing is
    ''' returned. The handlers ignore sender and e, so passing Nothing is harmless. The radio
    ''' styling inside each handler only runs if that radio is already checked, while the image and
    ''' Tag are always updated.
    ''' </summary>
    Public Function StateChanged(Index As Integer)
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
    ''' The drop-down label toggles the panel like the heading button, but it opens with a Popup
    ''' button style and does not resync the radio selection from Tag.
    ''' </summary>
    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles lblDropDown.Click
        If Panel2.Visible = False Then
            Me.BtnHeading.FlatStyle = FlatStyle.Popup
            Panel2.Visible = True
            ChangeSize()
        Else
            Panel2.Visible = False
            ChangeSize()
            BtnHeading.FlatStyle = FlatStyle.Standard
        End If
    End Sub

    ''' <summary>
    ''' Each shape handler copies the radio's background image onto the heading button and clears
    ''' its text. It then records the shape name in Tag, which the heading click reads later to
    ''' reselect it, and collapses the panel.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RbtnCircle.Click
        BtnHeading.Image = RbtnCircle.BackgroundImage
        BtnHeading.Text = ""
        BtnHeading.Tag = "Circle"
        Panel2.Visible = False
        ChangeSize()
        BtnHeading.FlatStyle = FlatStyle.Standard
        ' Only restyles when this radio is checked. The checked one gets Popup and the other five
        ' go Flat, so exactly one looks selected.
        If RbtnCircle.Checked = True Then
            RbtnCircle.FlatStyle = FlatStyle.Popup
            RbtnOval.FlatStyle = FlatStyle.Flat
            RbtnRectangle.FlatStyle = FlatStyle.Flat
            RbtnRoundedRectangle.FlatStyle = FlatStyle.Flat
            RbtnHexagon.FlatStyle = FlatStyle.Flat
            RbtnNone.FlatStyle = FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RbtnOval.Click
        BtnHeading.Image = RbtnOval.BackgroundImage
        BtnHeading.Text = ""
        BtnHeading.Tag = "Oval"
        Panel2.Visible = False
        ChangeSize()
        BtnHeading.FlatStyle = FlatStyle.Standard
        If RbtnOval.Checked = True Then
            RbtnCircle.FlatStyle = FlatStyle.Flat
            RbtnOval.FlatStyle = FlatStyle.Popup
            RbtnRectangle.FlatStyle = FlatStyle.Flat
            RbtnRoundedRectangle.FlatStyle = FlatStyle.Flat
            RbtnHexagon.FlatStyle = FlatStyle.Flat
            RbtnNone.FlatStyle = FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RbtnRectangle.Click
        BtnHeading.Image = RbtnRectangle.BackgroundImage
        BtnHeading.Text = ""
        BtnHeading.Tag = "Rectangle"
        Panel2.Visible = False
        ChangeSize()
        BtnHeading.FlatStyle = FlatStyle.Standard
        If RbtnRectangle.Checked = True Then
            RbtnCircle.FlatStyle = FlatStyle.Flat
            RbtnOval.FlatStyle = FlatStyle.Flat
            RbtnRectangle.FlatStyle = FlatStyle.Popup
            RbtnRoundedRectangle.FlatStyle = FlatStyle.Flat
            RbtnHexagon.FlatStyle = FlatStyle.Flat
            RbtnNone.FlatStyle = FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton4_CheckedChanged(sender As Object, e As EventArgs) Handles RbtnRoundedRectangle.Click
        BtnHeading.Image = RbtnRoundedRectangle.BackgroundImage
        BtnHeading.Text = ""
        BtnHeading.Tag = "RoundedRectangle"
        Panel2.Visible = False
        ChangeSize()
        BtnHeading.FlatStyle = FlatStyle.Standard
        If RbtnRoundedRectangle.Checked = True Then
            RbtnCircle.FlatStyle = FlatStyle.Flat
            RbtnOval.FlatStyle = FlatStyle.Flat
            RbtnRectangle.FlatStyle = FlatStyle.Flat
            RbtnRoundedRectangle.FlatStyle = FlatStyle.Popup
            RbtnHexagon.FlatStyle = FlatStyle.Flat
            RbtnNone.FlatStyle = FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton5_CheckedChanged(sender As Object, e As EventArgs) Handles RbtnHexagon.Click
        BtnHeading.Image = RbtnHexagon.BackgroundImage
        BtnHeading.Text = ""
        BtnHeading.Tag = "Hexagon"
        Panel2.Visible = False
        ChangeSize()
        BtnHeading.FlatStyle = FlatStyle.Standard
        If RbtnHexagon.Checked = True Then
            RbtnCircle.FlatStyle = FlatStyle.Flat
            RbtnOval.FlatStyle = FlatStyle.Flat
            RbtnRectangle.FlatStyle = FlatStyle.Flat
            RbtnRoundedRectangle.FlatStyle = FlatStyle.Flat
            RbtnHexagon.FlatStyle = FlatStyle.Popup
            RbtnNone.FlatStyle = FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton6_CheckedChanged(sender As Object, e As EventArgs) Handles RbtnNone.Click
        BtnHeading.Image = RbtnNone.BackgroundImage
        ' Unlike the shape choices, None also puts a caption on the button.
        BtnHeading.Text = oResManager.GetString("None")
        BtnHeading.Tag = "None"
        Panel2.Visible = False
        ChangeSize()
        BtnHeading.FlatStyle = FlatStyle.Standard
        If RbtnNone.Checked = True Then
            RbtnCircle.FlatStyle = FlatStyle.Flat
            RbtnOval.FlatStyle = FlatStyle.Flat
            RbtnRectangle.FlatStyle = FlatStyle.Flat
            RbtnRoundedRectangle.FlatStyle = FlatStyle.Flat
            RbtnHexagon.FlatStyle = FlatStyle.Flat
            RbtnNone.FlatStyle = FlatStyle.Popup
        End If
    End Sub
    ''' <summary>
    ''' Each MouseLeave handler reverts an unchecked radio to Flat, undoing the hover highlight. A
    ''' checked radio keeps its current style. If it was hovered, it stays Standard rather than
    ''' returning to Popup.
    ''' </summary>
    Private Sub RadioButton1_MouseLeave(sender As Object, e As EventArgs) Handles RbtnCircle.MouseLeave
        If RbtnCircle.Checked = False Then
            RbtnCircle.FlatStyle = FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton2_MouseLeave(sender As Object, e As EventArgs) Handles RbtnOval.MouseLeave
        If RbtnOval.Checked = False Then
            RbtnOval.FlatStyle = FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton3_MouseLeave(sender As Object, e As EventArgs) Handles RbtnRectangle.MouseLeave
        If RbtnRectangle.Checked = False Then
            RbtnRectangle.FlatStyle = FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton4_MouseLeave(sender As Object, e As EventArgs) Handles RbtnRoundedRectangle.MouseLeave
        If RbtnRoundedRectangle.Checked = False Then
            RbtnRoundedRectangle.FlatStyle = FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton5_MouseLeave(sender As Object, e As EventArgs) Handles RbtnHexagon.MouseLeave
        If RbtnHexagon.Checked = False Then
            RbtnHexagon.FlatStyle = FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton6_MouseLeave(sender As Object, e As EventArgs) Handles RbtnNone.MouseLeave
        If RbtnNone.Checked = False Then
            RbtnNone.FlatStyle = FlatStyle.Flat
        End If
    End Sub
    ''' <summary>
    ''' Each MouseEnter handler sets Standard as a hover highlight, whether or not that radio is
    ''' checked.
    ''' </summary>
    Private Sub RadioButton1_MouseEnter(sender As Object, e As EventArgs) Handles RbtnCircle.MouseEnter
        RbtnCircle.FlatStyle = FlatStyle.Standard
    End Sub
    Private Sub RadioButton2_MouseEnter(sender As Object, e As EventArgs) Handles RbtnOval.MouseEnter
        RbtnOval.FlatStyle = FlatStyle.Standard
    End Sub
    Private Sub RadioButton3_MouseEnter(sender As Object, e As EventArgs) Handles RbtnRectangle.MouseEnter
        RbtnRectangle.FlatStyle = FlatStyle.Standard
    End Sub
    Private Sub RadioButton4_MouseEnter(sender As Object, e As EventArgs) Handles RbtnRoundedRectangle.MouseEnter
        RbtnRoundedRectangle.FlatStyle = FlatStyle.Standard
    End Sub
    Private Sub RadioButton5_MouseEnter(sender As Object, e As EventArgs) Handles RbtnHexagon.MouseEnter
        RbtnHexagon.FlatStyle = FlatStyle.Standard
    End Sub
    Private Sub RadioButton6_MouseEnter(sender As Object, e As EventArgs) Handles RbtnNone.MouseEnter
        RbtnNone.FlatStyle = FlatStyle.Standard
    End Sub
    ''' <summary>
    ''' Hover and leave both set the same transparent backgrounds, so the label and button colors do
    ''' not change between the two states.
    ''' </summary>
    Private Sub Label1_MouseHover(sender As Object, e As EventArgs) Handles lblDropDown.MouseHover
        BtnHeading.BackColor = Color.Transparent
        lblDropDown.BackColor = Color.Transparent
    End Sub
    Private Sub Label1_MouseLeave(sender As Object, e As EventArgs) Handles lblDropDown.MouseLeave
        BtnHeading.BackColor = Color.Transparent
        lblDropDown.BackColor = Color.Transparent
    End Sub
    ''' <summary>
    ''' The designer's MinimumSize and MaximumSize define the collapsed and expanded sizes. Every
    ''' open or close path calls this after changing Panel2.Visible.
    ''' </summary>
    Public Sub ChangeSize()
        If Panel2.Visible = False Then
            Me.Size = Me.MinimumSize
        Else
            Me.Size = Me.MaximumSize
        End If

    End Sub
    ''' <summary>
    ''' Replaces each panel child's background image with a DPI-scaled copy. Each call scales
    ''' whatever image is current, so calling it twice applies the factor twice. If scaling fails,
    ''' ScaleImage yields Nothing and that child's background image is cleared.
    ''' </summary>
    Private Sub ScaleControls()

        For Each ctrl As Control In Panel2.Controls
            ctrl.BackgroundImage = ScaleImage(ctrl.BackgroundImage)
        Next
    End Sub
    Private Function ScaleImage(image As Image) As Image
        Try
            ' Get the ratio between the DPI that the image has been designed for and the current system DPI
            Dim Graphics As Graphics = Me.CreateGraphics
            ' 96 DPI is the baseline. For example, 144 DPI gives a factor of 1.5, so a 32 by 32
            ' image becomes 48 by 48. The graphics object is disposed right away because it is
            ' only needed for this reading.
            Dim scalingFactor As Single = Graphics.DpiX / 96
            Graphics.Dispose()
            Dim scaledSize = ScaleSize(image.Size, scalingFactor)
            Dim scaledImage As Bitmap = New Bitmap(scaledSize.Width, scaledSize.Height)

            ' Scale the image
            Using g = Graphics.FromImage(scaledImage)
                Dim interpolationMode = Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
                ' At a factor of 2 or more, for example 192 DPI, nearest-neighbor keeps hard pixel
                ' edges when pixels are multiplied. Below that, bicubic smooths the fractional
                ' resize.
                If (scalingFactor >= 2) Then
                    interpolationMode = Drawing.Drawing2D.InterpolationMode.NearestNeighbor
                End If

                g.InterpolationMode = interpolationMode
                ' Draws the whole source image stretched into a rectangle of the scaled size,
                ' starting at the origin of the new bitmap.
                g.DrawImage(image, New Rectangle(New Point(), scaledSize))
            End Using
            ' Any exception, such as a control with no background image, is swallowed, and the
            ' function then returns Nothing.
            Return scaledImage
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' CInt rounds to the nearest integer with ties going to even. For example, widths of 10 and 14
    ''' at a factor of 1.25 give 12.5 and 17.5, which become 12 and 18.
    ''' </summary>
    Private Function ScaleSize(size As Size, scale As Single) As Size
        Return New Size(CInt(size.Width * scale), CInt(size.Height * scale))
    End Function
    ''' <summary>
    ''' Moving the mouse over the button or the label puts keyboard focus on the button. Focus has
    ''' to be inside this control for the Leave handler below to fire when the user moves elsewhere.
    ''' </summary>
    Private Sub SearchResults_MouseEnter(sender As Object, e As EventArgs) Handles lblDropDown.MouseEnter, BtnHeading.MouseEnter
        BtnHeading.Focus()
    End Sub
    ''' <summary>
    ''' When focus leaves the whole control, the panel is closed and shrunk, and the button style is
    ''' reset, so an open list never lingers.
    ''' </summary>
    Private Sub SearchResults_Leave(sender As Object, e As EventArgs) Handles Me.Leave
        Panel2.Visible = False
        ChangeSize()
        BtnHeading.FlatStyle = FlatStyle.Standard
    End Sub
End Class
