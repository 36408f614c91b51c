' Supplies a DataGridView column whose default cell template is a new ColorPickerCell, and it
' refuses any other cell type as a template.
Namespace ColorPickerCombo

    ''' <summary>
    ''' Declare a column containing ColorPickerCells ( to be used as a CellTemplate )
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ColorPickerColumn : Inherits DataGridViewColumn

        Public Sub New()
            MyBase.New(New ColorPickerCell())
        End Sub

        Public Overrides Property CellTemplate() As DataGridViewCell
            Get
                Return MyBase.CellTemplate
            End Get
            Set(ByVal value As DataGridViewCell)
                ' Nothing is accepted, and so are ColorPickerCell and any subclass of it; any
                ' other cell type throws before the base template is changed.
                If value IsNot Nothing AndAlso Not GetType(ColorPickerCell).IsAssignableFrom(value.[GetType]()) Then
                    Throw New InvalidCastException("Must be a ColorPicker")
                End If
                MyBase.CellTemplate = value
            End Set
        End Property
    End Class

End Namespace
