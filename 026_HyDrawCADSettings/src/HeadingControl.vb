' Implements a drop-down picker for the heading position. BtnHeading shows the current choice, and
' clicking it or lblDropDown toggles Panel2, which holds three radio buttons. Choosing one copies
' its background image onto BtnHeading, stores "Above", "Below" or "NoHeader" in BtnHeading.Tag,
' and collapses the panel. Every change to Panel2 visibility is followed by ChangeSize, which
' resizes the control to match. FlatStyle.Popup marks the open button and the hovered or checked
' radio button.
Imports System.Drawing.Drawing2D
Public Class HeadingControl

    ''' <summary>
    ''' Opening re-syncs the checked radio button to the stored Tag. Setting Checked in code does
    ''' not raise the Click events the radio handlers listen to, so this does not collapse the panel
    ''' again.
    ''' </summary>
    Private Sub SearchResults_Click(sender As Object, e As EventArgs) Handles BtnHeading.Click
        If Not Panel2.Visible Then
            BtnHeading.FlatStyle = FlatStyle.Popup
            Me.Panel2.Visible = True
            ' Tag stays Nothing until a radio button is clicked, so the first opening checks
            ' RbtnHeaderUp, matching the button's initial image.
            If BtnHeading.Tag Is Nothing OrElse BtnHeading.Tag = "Above" Then
                Me.RbtnHeaderUp.Checked = True
                Me.RbtnHeaderUp.FlatStyle = FlatStyle.Popup
            ElseIf BtnHeading.Tag = "Below" Then
                Me.RbtnHeaderDown.Checked = True
                Me.RbtnHeaderDown.FlatStyle = FlatStyle.Popup
            Else
                Me.RbtnNoHeader.Checked = True
                Me.RbtnNoHeader.FlatStyle = FlatStyle.Popup
            End If
            ChangeSize()
        Else
            Me.Panel2.Visible = False
            ChangeSize()
            BtnHeading.FlatStyle = FlatStyle.Standard
        End If
    End Sub

    ''' <summary>
    ''' Replaces each Panel2 child's BackgroundImage with a DPI-scaled copy. Each call scales the
    ''' current image again, so at 144 DPI two calls give 2.25 times the original size. The radio
    ''' handlers copy these images onto BtnHeading.
    ''' </summary>
    Public Sub ScaleControls()
        For Each ctl As Control In Me.Panel2.Controls
            ctl.BackgroundImage = ScaleImage(ctl.BackgroundImage)
        Next
    End Sub
    ''' <summary>
    ''' The factor is screen DPI over 96. For example, at 144 DPI the factor is 1.5 and a 32x32
    ''' image becomes 48x48 with bicubic smoothing. From factor 2 upward, nearest-neighbour keeps
    ''' hard pixel edges. If anything throws, such as a control with no background image, the empty
    ''' Catch makes the function return Nothing.
    ''' </summary>
    Private Function ScaleImage(image As Image) As Image
        Try
            ' A Graphics object from the control is needed only to read the DPI, so it is disposed
            ' at once.
            Dim g = Me.CreateGraphics()
            Dim factor = g.DpiX / 96
            g.Dispose()
            Dim size = Me.ScaleSize(image.Size, factor)
            Dim bmp As New Bitmap(size.Width, size.Height)
            Using gr = Graphics.FromImage(bmp)
                Dim method As InterpolationMode = InterpolationMode.HighQualityBicubic
                If factor >= 2 Then
                    method = InterpolationMode.NearestNeighbor
                End If
                gr.InterpolationMode = method
                gr.DrawImage(image, New Rectangle(New Point(), size))
            End Using
            ' The new bitmap is handed to the caller, which stores it as the control's image.
            Return bmp
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' CInt rounds to nearest, with halves going to even. For example, 22 * 1.25 = 27.5 becomes 28.
    ''' </summary>
    Private Function ScaleSize(ByVal size As Size, ByVal scale As Single) As Size
        Return New Size(CInt((size.Width * scale)), CInt((size.Height * scale)))
    End Function

    ''' <summary>
    ''' Same toggle as BtnHeading, but this one does not re-sync the radio selection to Tag.
    ''' </summary>
    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles lblDropDown.Click
        If Not Panel2.Visible Then
            BtnHeading.FlatStyle = FlatStyle.Popup
            Me.Panel2.Visible = True
            ChangeSize()
        Else
            Me.Panel2.Visible = False
            ChangeSize()
            BtnHeading.FlatStyle = FlatStyle.Standard
        End If
    End Sub

    ''' <summary>
    ''' Bound to Click despite its name. It selects "Above", collapses the panel, and highlights
    ''' only this button when it is checked.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RbtnHeaderUp.Click
        Me.BtnHeading.Image = RbtnHeaderUp.BackgroundImage
        Me.BtnHeading.Tag = "Above"
        Me.Panel2.Visible = False
        ChangeSize()
        BtnHeading.FlatStyle = FlatStyle.Standard
        If Me.RbtnHeaderUp.Checked Then
            Me.RbtnHeaderUp.FlatStyle = FlatStyle.Popup
            Me.RbtnHeaderDown.FlatStyle = FlatStyle.Flat
            Me.RbtnNoHeader.FlatStyle = FlatStyle.Flat
        End If
    End Sub
    ''' <summary>
    ''' Same as above for "Below".
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RbtnHeaderDown.Click
        Me.BtnHeading.Image = RbtnHeaderDown.BackgroundImage
        Me.BtnHeading.Tag = "Below"
        Me.Panel2.Visible = False
        ChangeSize()
        BtnHeading.FlatStyle = FlatStyle.Standard
        If Me.RbtnHeaderDown.Checked Then
            Me.RbtnHeaderUp.FlatStyle = FlatStyle.Flat
            Me.RbtnHeaderDown.FlatStyle = FlatStyle.Popup
            Me.RbtnNoHeader.FlatStyle = FlatStyle.Flat
        End If
    End Sub

    ''' <summary>
    ''' Same as above for "NoHeader".
    ''' </summary>
    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RbtnNoHeader.Click
        Me.BtnHeading.Image = RbtnNoHeader.BackgroundImage
        Me.BtnHeading.Tag = "NoHeader"
        Me.Panel2.Visible = False
        ChangeSize()
        BtnHeading.FlatStyle = FlatStyle.Standard
        If Me.RbtnNoHeader.Checked Then
            Me.RbtnHeaderUp.FlatStyle = FlatStyle.Flat
            Me.RbtnHeaderDown.FlatStyle = FlatStyle.Flat
            Me.RbtnNoHeader.FlatStyle = FlatStyle.Popup
        End If
    End Sub

    ''' <summary>
    ''' Only an unchecked button loses its hover highlight, so the checked one stays marked.
    ''' </summary>
    Private Sub RadioButton1_MouseLeave(sender As Object, e As EventArgs) Handles RbtnHeaderUp.MouseLeave
        If Not RbtnHeaderUp.Checked Then
            RbtnHeaderUp.FlatStyle = FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton2_MouseLeave(sender As Object, e As EventArgs) Handles RbtnHeaderDown.MouseLeave
        If Not RbtnHeaderDown.Checked Then
            RbtnHeaderDown.FlatStyle = FlatStyle.Flat
        End If
    End Sub
    Private Sub RadioButton3_MouseLeave(sender As Object, e As EventArgs) Handles RbtnNoHeader.MouseLeave
        If Not RbtnNoHeader.Checked Then
            RbtnNoHeader.FlatStyle = FlatStyle.Flat
        End If
    End Sub

    Private Sub RadioButton1_MouseEnter(sender As Object, e As EventArgs) Handles RbtnHeaderUp.MouseEnter
        RbtnHeaderUp.FlatStyle = FlatStyle.Popup
    End Sub
    Private Sub RadioButton2_MouseEnter(sender As Object, e As EventArgs) Handles RbtnHeaderDown.MouseEnter
        RbtnHeaderDown.FlatStyle = FlatStyle.Popup
    End Sub
    Private Sub RadioButton3_MouseEnter(sender As Object, e As EventArgs) Handles RbtnNoHeader.MouseEnter
        RbtnNoHeader.FlatStyle = FlatStyle.Popup
    End Sub

    ''' <summary>
    ''' Hover turns both parts transparent; MouseLeave restores the panel colour.
    ''' </summary>
    Private Sub Label1_MouseHover(sender As Object, e As EventArgs) Handles lblDropDown.MouseHover
        BtnHeading.BackColor = Color.Transparent
        lblDropDown.BackColor = Color.Transparent
    End Sub

    Private Sub Label1_MouseLeave(sender As Object, e As EventArgs) Handles lblDropDown.MouseLeave
        BtnHeading.BackColor = Panel2.BackColor
        lblDropDown.BackColor = Panel2.BackColor
    End Sub


    ''' <summary>
    ''' MinimumSize is the collapsed size and MaximumSize the expanded one, so MaximumSize must
    ''' leave room for Panel2.
    ''' </summary>
    Public Sub ChangeSize()
        If Not Me.Panel2.Visible Then
            Me.Size = MinimumSize
        Else
            Me.Size = MaximumSize
        End If
    End Sub

    ''' <summary>
    ''' Focusing BtnHeading on hover makes the control active, so the Leave handler can collapse the
    ''' panel once focus moves elsewhere.
    ''' </summary>
    Private Sub SearchResults_MouseEnter(sender As Object, e As EventArgs) Handles lblDropDown.MouseEnter, BtnHeading.MouseEnter
        BtnHeading.Focus()
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Collapses the panel whenever focus leaves the control, whether or not it was open.
    ''' </summary>
    Private Sub SearchResults_Leave(sender As Object, e As EventArgs) Handles Me.Leave
        Me.Panel2.Visible = False
        ChangeSize()
        BtnHeading.FlatStyle = FlatStyle.Standard
    End Sub

End Class
