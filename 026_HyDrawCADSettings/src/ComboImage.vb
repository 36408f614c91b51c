''' <summary>
''' Pairs a display text with an optional image as one item. The shorter constructors chain to the
''' full one, so any omitted value stays Nothing.
''' </summary>
Friend Class ComboImage
    Public Property Text() As String
    Public Property Image() As System.Drawing.Image

    Public Sub New()
        Me.New(Nothing, Nothing)
    End Sub 'New

    Public Sub New(Text As String)
        Me.New(Text, Nothing)
    End Sub 'New

    Public Sub New(Text As String, Image As System.Drawing.Image)
        Me.Text = Text
        Me.Image = Image
    End Sub 'New
End Class
