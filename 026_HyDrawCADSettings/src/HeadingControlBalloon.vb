' Implements a drop-down picker for a balloon heading shape: a button shows the current shape, and
' opening it reveals a panel of radio buttons for circle, oval, rectangle, rounded rectangle,
' hexagon or none. The button's Tag holds the chosen shape name and is the state shared by the two
' main paths: opening the panel reads the Tag to re-check the matching radio, and choosing a shape
' writes the Tag, copies the radio's image onto the button and closes the panel. Each open or
' close goes through ChangeSize, which switches the control between its minimum and maximum sizes
' and moves the drop-down marker. Sizes and images are scaled from a 96 DPI base using the
' horizontal DPI.
Imports System.Resources
Imports RenneRo
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Public Class HeadingControlBalloon
    ''' <summary>
    ''' Supplies the button caption for the None choice, looked up under the key "None".
    ''' </summary>
    Dim oResManager As New ResManager
    Dim LblLocation As Point

    ''' <summary>
    ''' Toggles the panel. On opening, the Tag decides which radio is checked and drawn Standard;
    ''' any Tag other than the five shape names, including Nothing or "None", falls through to
    ''' RbtnNone.
    ''' </summary>
    Private Sub SearchResults_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnHeading.Click
        If Panel2.Visible = False Then
            BtnHeading.FlatStyle = Windows.Forms.FlatStyle.Standard
            Panel2.Visible = True
            Panel2.BringToFront()
            If BtnHeading.Tag = "Circle" Then
                RbtnCircle.Checked = True
                RbtnCircle.FlatStyle = Windows.Forms.FlatStyle.Standard
            ElseIf BtnHeading.Tag = "Oval" Then
                RbtnOval.Checked = True
                RbtnOval.FlatStyle = Windows.Forms.FlatStyle.Standard
            ElseIf BtnHeading.Tag = "Rectangle" Then
                RbtnRectangle.Checked = True
                RbtnRectangle.FlatStyle = Windows.Forms.FlatStyle.Standard
            ElseIf BtnHeading.Tag = "RoundedRectangle" Then
                RbtnRoundedRectangle.Checked = True
                RbtnRoundedRectangle.FlatStyle = Windows.Forms.FlatStyle.Standard
            ElseIf BtnHeading.Tag = "Hexagon" Then
                RbtnHexagon.Checked = True
                RbtnHexagon.FlatStyle = Windows.Forms.FlatStyle.Standard
            Else
                RbtnNone.Checked = True
                RbtnNone.FlatStyle = Windows.Forms.FlatStyle.Standard
            End If
            ' Called after Visible changes, because ChangeSize reads Panel2.Visible to choose the
            ' size.
            ChangeSize()
        Else
            Panel2.Visible = False
            ChangeSize()
            BtnHeading.FlatStyle = Windows.Forms.FlatStyle.Standard
        End If
    End Sub
    ''' <summary>
    ''' Lets outside code select a shape by number: 1 Circle, 2 Oval, 3 Rectangle, 4
    ''' RoundedRectangle, 5 Hexagon, 6 None; other values do nothing. The handlers are called
    ''' directly with Nothing arguments and do not set Checked, so their Popup/Flat restyling runs
    ''' only if that radio is already checked.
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
    ''' Replaces each panel control's background image with a DPI-scaled copy. The shape handlers
    ''' copy BackgroundImage onto BtnHeading, so the button shows the scaled picture from the next
    ''' selection on. Calling this twice scales twice: at 144 DPI a 32-pixel image becomes 48, then
    ''' 72.
    ''' </summary>
    Public Sub ScaleControls()
        For Each Conrol As Control In Panel2.Controls
            Conrol.BackgroundImage = ScaleImage(Conrol.BackgroundImage)
        Next
    End Sub
    ''' <summary>
    ''' Scale is DpiX / 96. At 96 DPI the copy keeps its size; at 144 DPI a 32x32 image becomes
    ''' 48x48, drawn bicubic; at 192 DPI or more (scale 2 and up) nearest-neighbour is used, so
    ''' 32x32 becomes 64x64 with hard pixel edges. Any exception, such as a Nothing image, leaves
    ''' without a Return, so the result is Nothing.
    ''' </summary>
    Private Function ScaleImage(ByVal image As Image) As Image
        Try
            Dim screenGraphics = CreateGraphics()
            Dim scale As Single = screenGraphics.DpiX / 96
            screenGraphics.Dispose()
            Dim newSize = ScaleSize(image.Size, scale)
            Dim destImage = New Bitmap(newSize.Width, newSize.Height)

            Using destGraphics = Graphics.FromImage(destImage)
                destGraphics.InterpolationMode = InterpolationMode.HighQualityBicubic

                If scale >= 2 Then
                    destGraphics.InterpolationMode = InterpolationMode.NearestNeighbor
                End If

                destGraphics.DrawImage(image, New Rectangle(New Point(), newSize))
            End Using

            Return destImage
        Catch ex As Exception
        End Try
    End Function
    Private Function ScaleSize(ByVal size As Size, ByVal scale As Single) As Size
        ' CInt rounds to nearest with ties to even: 25 x 1.25 = 31.25 gives 31, and 30 x 1.25 =
        ' 37.5 gives 38.
        Return New Size(CInt(size.Width * scale), CInt(size.Height * scale))
    End Function
    'Label or panel for dropdown control
    Private Sub Label1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblDropDown.Click
        ' Unlike the button click, opening from here does not re-check the radio matching the Tag,
        ' and it shows the button as Popup while the panel is open.
        If Panel2.Visible = False Then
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
    ''' Runs on a radio Click; a RadioButton with AutoCheck is already checked when Click is raised,
    ''' so the restyle block runs for user clicks. Panel2 is hidden before ChangeSize so the control
    ''' collapses, and the chosen radio ends up Popup while the other five are Flat.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnCircle.Click
        BtnHeading.Image = RbtnCircle.BackgroundImage
        BtnHeading.Text = ""
        BtnHeading.Tag = "Circle"
        Panel2.Visible = False
        Call BtnHeadingSize()
        ChangeSize()
        BtnHeading.FlatStyle = Windows.Forms.FlatStyle.Standard
        If RbtnCircle.Checked = True Then
            RbtnCircle.FlatStyle = Windows.Forms.FlatStyle.Popup
            RbtnOval.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnRectangle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnRoundedRectangle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnHexagon.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnNone.FlatStyle = Windows.Forms.FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnOval.Click
        BtnHeading.Image = RbtnOval.BackgroundImage
        BtnHeading.Text = ""
        BtnHeading.Tag = "Oval"
        Panel2.Visible = False
        Call BtnHeadingSize()
        ChangeSize()
        BtnHeading.FlatStyle = Windows.Forms.FlatStyle.Standard
        If RbtnOval.Checked = True Then
            RbtnCircle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnOval.FlatStyle = Windows.Forms.FlatStyle.Popup
            RbtnRectangle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnRoundedRectangle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnHexagon.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnNone.FlatStyle = Windows.Forms.FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton3_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnRectangle.Click
        BtnHeading.Image = RbtnRectangle.BackgroundImage
        BtnHeading.Text = ""
        BtnHeading.Tag = "Rectangle"
        Panel2.Visible = False
        Call BtnHeadingSize()
        ChangeSize()
        BtnHeading.FlatStyle = Windows.Forms.FlatStyle.Standard
        If RbtnRectangle.Checked = True Then
            RbtnCircle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnOval.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnRectangle.FlatStyle = Windows.Forms.FlatStyle.Popup
            RbtnRoundedRectangle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnHexagon.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnNone.FlatStyle = Windows.Forms.FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton4_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnRoundedRectangle.Click
        BtnHeading.Image = RbtnRoundedRectangle.BackgroundImage
        BtnHeading.Text = ""
        BtnHeading.Tag = "RoundedRectangle"
        Panel2.Visible = False
        Call BtnHeadingSize()
        ChangeSize()
        BtnHeading.FlatStyle = Windows.Forms.FlatStyle.Standard
        If RbtnRoundedRectangle.Checked = True Then
            RbtnCircle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnOval.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnRectangle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnRoundedRectangle.FlatStyle = Windows.Forms.FlatStyle.Popup
            RbtnHexagon.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnNone.FlatStyle = Windows.Forms.FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton5_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnHexagon.Click
        BtnHeading.Image = RbtnHexagon.BackgroundImage
        BtnHeading.Text = ""
        BtnHeading.Tag = "Hexagon"
        Panel2.Visible = False
        Call BtnHeadingSize()
        ChangeSize()
        BtnHeading.FlatStyle = Windows.Forms.FlatStyle.Standard
        If RbtnHexagon.Checked = True Then
            RbtnCircle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnOval.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnRectangle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnRoundedRectangle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnHexagon.FlatStyle = Windows.Forms.FlatStyle.Popup
            RbtnNone.FlatStyle = Windows.Forms.FlatStyle.Flat
        End If
    End Sub
    ''' <summary>
    ''' Only the None choice sets caption text, from the resource key "None"; the other choices
    ''' clear the text and show only the image. BtnHeadingSize then widens the button only if that
    ''' text matches its literal exactly.
    ''' </summary>
    Private Sub RadioButton6_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnNone.Click
        BtnHeading.Image = RbtnNone.BackgroundImage
        BtnHeading.Text = oResManager.GetString("None")
        BtnHeading.Tag = "None"
        Panel2.Visible = False
        Call BtnHeadingSize()
        ChangeSize()
        BtnHeading.FlatStyle = Windows.Forms.FlatStyle.Standard
        If RbtnNone.Checked = True Then
            RbtnCircle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnOval.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnRectangle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnRoundedRectangle.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnHexagon.FlatStyle = Windows.Forms.FlatStyle.Flat
            RbtnNone.FlatStyle = Windows.Forms.FlatStyle.Popup
        End If
    End Sub
    'Code to change the flatstyle for the radio button when mouseleave
    Private Sub RadioButton1_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnCircle.MouseLeave
        ' A checked radio keeps whatever style it has on leave, so it stays highlighted; unchecked
        ' ones return to Flat.
        If Not (RbtnCircle.Checked = True) Then
            RbtnCircle.FlatStyle = Windows.Forms.FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton2_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnOval.MouseLeave
        If Not (RbtnOval.Checked = True) Then
            RbtnOval.FlatStyle = Windows.Forms.FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton3_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnRectangle.MouseLeave
        If Not (RbtnRectangle.Checked = True) Then
            RbtnRectangle.FlatStyle = Windows.Forms.FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton4_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnRoundedRectangle.MouseLeave
        If Not (RbtnRoundedRectangle.Checked = True) Then
            RbtnRoundedRectangle.FlatStyle = Windows.Forms.FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton5_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnHexagon.MouseLeave
        If Not (RbtnHexagon.Checked = True) Then
            RbtnHexagon.FlatStyle = Windows.Forms.FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton6_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnNone.MouseLeave
        If Not (RbtnNone.Checked = True) Then
            RbtnNone.FlatStyle = Windows.Forms.FlatStyle.Flat
        End If
    End Sub
    'code to change the flatstyle for the radio button when mouseenter
    Private Sub RadioButton1_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles RbtnCircle.MouseEnter
        ' Entering sets Standard on any radio, checked or not; the matching leave handler undoes
        ' it only for unchecked ones.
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
    'To change back color when hover the cursur/Mouse turns
    Private Sub Label1_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles lblDropDown.MouseHover
        ' Hover and leave both set the same Transparent colour, so the button and label look the
        ' same in either state.
        BtnHeading.BackColor = Color.Transparent
        lblDropDown.BackColor = Color.Transparent
    End Sub
    Private Sub Label1_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles lblDropDown.MouseLeave
        BtnHeading.BackColor = Color.Transparent
        lblDropDown.BackColor = Color.Transparent
    End Sub
    'Code to change the size of the controls according to the visibility of panel
    Public Sub ChangeSize()
        ' MinimumSize serves as the collapsed size and MaximumSize as the expanded one, so both
        ' must be set for the panel to fit when shown. The marker X is half the button width minus
        ' 5 scaled, and Y is 36 scaled: a 50-pixel-wide button at 96 DPI puts it at (20, 36).
        If Panel2.Visible = False Then
            Me.Size = Me.MinimumSize
        Else
            Me.Size = Me.MaximumSize
        End If
        'to change the location of label this code is mandatory
        DropDownPanel.Location = New System.Drawing.Point(BtnHeading.Width / 2 - ChangeDimValueAccordingToDPI(5, Me), ChangeDimValueAccordingToDPI(36, Me))
    End Sub
    ''' <summary>
    ''' Hovering the button or label moves focus into this control, so when focus later goes
    ''' elsewhere the Leave handler closes the panel.
    ''' </summary>
    Private Sub SearchResults_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles BtnHeading.MouseEnter, lblDropDown.MouseEnter
        BtnHeading.Focus()
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Closes the panel whenever focus leaves the whole control, in the same order as the toggles:
    ''' hide, resize, then restore the button style.
    ''' </summary>
    Private Sub SearchResults_Leave(sender As Object, e As EventArgs) Handles MyBase.Leave
        Panel2.Visible = False
        ChangeSize()
        BtnHeading.FlatStyle = Windows.Forms.FlatStyle.Standard
    End Sub
    ''' <summary>
    ''' Multiplies Value by DpiX / 96 of the given control's graphics: 36 at 120 DPI gives 45. A
    ''' Nothing control returns Value unscaled; an exception before the result is assigned makes the
    ''' function return 0.
    ''' </summary>
    Public Shared Function ChangeDimValueAccordingToDPI(ByVal Value As Double, ByVal CurrentControl As Control) As Double
        Try
            If Not CurrentControl Is Nothing Then
                Dim g As System.Drawing.Graphics = CurrentControl.CreateGraphics
                Dim Scale As Single = g.DpiX / 96
                ChangeDimValueAccordingToDPI = (Value * Scale)
                g.Dispose()
            Else
                ChangeDimValueAccordingToDPI = Value
            End If

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' The Doubles are converted to Integer for Size with rounding: at 120 DPI, 65 becomes 81.25
    ''' and then 81, and 45 becomes 56.25 and then 56.
    ''' </summary>
    Private Sub BtnHeadingSize()
        ' String.Equals is an exact, case-sensitive comparison, so the 65-unit width applies only
        ' when the caption matches this literal; image-only shapes and any other caption get the
        ' 50-unit width.
        If BtnHeading.Text.Equals("Nessuno") Then
            BtnHeading.Size = New System.Drawing.Size(ChangeDimValueAccordingToDPI(65, BtnHeading), ChangeDimValueAccordingToDPI(45, BtnHeading))
        Else
            BtnHeading.Size = New System.Drawing.Size(ChangeDimValueAccordingToDPI(50, BtnHeading), ChangeDimValueAccordingToDPI(45, BtnHeading))
        End If
    End Sub

    Private Sub HeadingControlBalloon_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    Private Sub RbtnCircle_CheckedChanged(sender As Object, e As EventArgs) Handles RbtnCircle.CheckedChanged

    End Sub
End Class
