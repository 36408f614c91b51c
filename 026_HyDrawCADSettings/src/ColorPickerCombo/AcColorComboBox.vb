Namespace ColorPickerCombo
''' <summary>
''' Drop-down list of colours, each drawn as a swatch followed by its name. Item 0 is Bylayer, whose
''' colour is Color.FromArgb(0) (Name "0"); then come AutoCAD's seven standard colours, then each
''' colour added with Addcontrol. Color is the colour of the selected item.
''' </summary>
Public Class AcColorComboBox
    Inherits ComboBox

    Private ReadOnly mvarColors As New List(Of Color)

    Public Sub New()
        MyBase.New()
        DropDownStyle = ComboBoxStyle.DropDownList
        DrawMode = DrawMode.OwnerDrawFixed
        mvarColors.Add(Color.FromArgb(0))
        Items.Add("Bylayer")
        For Each StandardColor As Color In {Color.Red, Color.Yellow, Color.Lime, Color.Cyan, Color.Blue, Color.Magenta, Color.White}
            Addcontrol(StandardColor)
        Next
        SelectedIndex = 0
    End Sub

    Public Function ColorOf(ByVal Index As Integer) As Color
        Return mvarColors(Index)
    End Function

    ''' <summary>
    ''' The index of the selected item as text; "0" is Bylayer.
    ''' </summary>
    Public ReadOnly Property ColorIndex As String
        Get
            Return CStr(SelectedIndex)
        End Get
    End Property

    ''' <summary>
    ''' Setting a colour that is not listed adds it (see Addcontrol).
    ''' </summary>
    Public Property Color As Color
        Get
            Return mvarColors(Math.Max(SelectedIndex, 0))
        End Get
        Set(ByVal value As Color)
            Addcontrol(value)
        End Set
    End Property

    ''' <summary>
    ''' Selects the item of the same ARGB value, after adding it at the end when there is none.
    ''' Named colours keep their name; others are shown as "R,G,B".
    ''' </summary>
    Public Sub Addcontrol(ByVal value As Color)
        Dim Index As Integer = mvarColors.FindIndex(Function(c) c.ToArgb = value.ToArgb)
        If Index < 0 Then
            mvarColors.Add(value)
            Index = Items.Add(If(value.IsNamedColor, value.Name, value.R & "," & value.G & "," & value.B))
        End If
        SelectedIndex = Index
    End Sub

    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        e.DrawBackground()
        If e.Index >= 0 Then
            Dim Swatch As New Rectangle(e.Bounds.X + 2, e.Bounds.Y + 2, 18, e.Bounds.Height - 5)
            Using SwatchBrush As New SolidBrush(mvarColors(e.Index))
                e.Graphics.FillRectangle(SwatchBrush, Swatch)
            End Using
            e.Graphics.DrawRectangle(Pens.Black, Swatch)
            TextRenderer.DrawText(e.Graphics, CStr(Items(e.Index)), e.Font, New Point(Swatch.Right + 5, e.Bounds.Y + 1), e.ForeColor)
        End If
        MyBase.OnDrawItem(e)
    End Sub

End Class
End Namespace
