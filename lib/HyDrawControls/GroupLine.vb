''' <summary>
''' A separator for dialogs: the caption at the left in TextColor, then a horizontal line in
''' LineColor through the middle of the control, from the end of the caption to the right edge.
''' </summary>
Public Class GroupLine
    Inherits UserControl

    Private mvarCaption As String = String.Empty
    Private mvarTextColor As Color = SystemColors.ControlText
    Private mvarLineColor As Color = SystemColors.ControlDark

    Public Sub New()
        MyBase.New()
        SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
    End Sub

    ''' <summary>
    ''' The title drawn before the line; empty gives a plain line over the whole width.
    ''' </summary>
    Public Property Caption() As String
        Get
            Return mvarCaption
        End Get
        Set(ByVal value As String)
            mvarCaption = If(value, String.Empty)
            Invalidate()
        End Set
    End Property

    Public Property TextColor() As Color
        Get
            Return mvarTextColor
        End Get
        Set(ByVal value As Color)
            mvarTextColor = value
            Invalidate()
        End Set
    End Property

    Public Property LineColor() As Color
        Get
            Return mvarLineColor
        End Get
        Set(ByVal value As Color)
            mvarLineColor = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim LineStart As Integer = 0
        If mvarCaption <> String.Empty Then
            Dim TextSize As Size = TextRenderer.MeasureText(e.Graphics, mvarCaption, Font)
            TextRenderer.DrawText(e.Graphics, mvarCaption, Font, New Point(0, (Height - TextSize.Height) \ 2), mvarTextColor)
            LineStart = TextSize.Width
        End If
        If LineStart < Width Then
            Dim MiddleY As Integer = Height \ 2
            Using LinePen As New Pen(mvarLineColor)
                e.Graphics.DrawLine(LinePen, LineStart, MiddleY, Width, MiddleY)
            End Using
        End If
    End Sub

End Class
