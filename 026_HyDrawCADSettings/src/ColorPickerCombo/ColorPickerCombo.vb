' Lets a DataGridView column hold and edit colors for rows tied to AutoCAD layers. ColorPickerCell
' stores a System.Drawing.Color and paints it as a swatch plus text. It shows ByLayer when the
' value matches the color of the layer named in the row's ConnectionLayer cell, which is read from
' the active drawing's layer table. When editing starts, the grid creates a ColorPickerControl
' from EditType and InitializeEditingControl loads the cell's color into it. The control hands
' back Color.Name, which ParseFormattedValue turns back into a Color, and it marks the cell dirty
' on losing focus so the grid commits the pick.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Windows.Forms
Imports System.Drawing

Namespace ColorPickerCombo
''' <summary>
''' The cell value is a Color. The editor instance is kept in _ColorPicker once
''' InitializeEditingControl has run, so AddControl needs an edit session to have started first.
''' </summary>
Public Class ColorPickerCell
    Inherits DataGridViewTextBoxCell

    Private _ColorPicker As ColorPickerControl
    ''' <summary>
    ''' Shared by every cell of this class: it holds the layer name of the row most recently put
    ''' into edit mode.
    ''' </summary>
    Public Shared selectedLayerName As String

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Runs after the grid has created the editor from EditType. The row must have a
    ''' ConnectionLayer cell, whose layer decides whether the color is shown as Bylayer.
    ''' </summary>
    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle)

        ' Mono's text box cell puts a text box of its own in place of the editor that the grid made
        ' from EditType, which would leave ctl below Nothing; its DataGridViewCell step only checks.
        If Type.GetType("Mono.Runtime") Is Nothing Then MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        ' The grid's current editing control is the ColorPickerControl built from EditType;
        ' TryCast yields Nothing for any other editor.
        Dim ctl As ColorPickerControl = TryCast(Me.DataGridView.EditingControl, ColorPickerControl)
        _ColorPicker = ctl

        selectedLayerName = Me.DataGridView.Rows(rowIndex).Cells("ConnectionLayer").Value

        ' A value that is missing or is not a Color, such as a BYLAYER string, opens the editor on
        ' Bylayer.
        If Me.Value IsNot Nothing AndAlso Me.Value.GetType() Is GetType(Color) Then
            ctl.Color = Me.Value
            ' Example: with a layer color of 255,0,0 and a stored Color of 255,0,0 at any alpha,
            ' the RGB strings match and the editor shows Bylayer, while a stored 0,0,255 shows its
            ' Name. Or evaluates both sides, so the layer lookup runs even when the text already
            ' reads BYLAYER.
            If (GetOnlyRGBName(ctl.Color) = GetOnlyRGBName(GetColorByLayer(selectedLayerName)) Or ctl.Text.ToString().ToUpperInvariant() = "BYLAYER") Then
                ctl.Text = "Bylayer"
                ctl.Color = ctl.ColorOf(0)
            Else
                ctl.Text = ctl.Color.Name
            End If
        Else
            ctl.Text = "Bylayer"
            _ColorPicker.SelectedText = "Bylayer"
            ctl.Color = ctl.ColorOf(0)
        End If
    End Sub

    Public Overrides ReadOnly Property EditType() As Type
        Get
            Return GetType(ColorPickerControl)
        End Get
    End Property

    Public Overrides ReadOnly Property ValueType() As Type
        Get
            Return GetType(Color)
        End Get
    End Property

    ''' <summary>
    ''' New rows start white, so an unedited new row paints a white swatch labelled White.
    ''' </summary>
    Public Overrides ReadOnly Property DefaultNewRowValue() As Object
        Get
            Return Color.White
        End Get
    End Property

    ''' <summary>
    ''' The base call paints the background and border; the swatch and label are drawn over it only
    ''' when the background part is requested.
    ''' </summary>
    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal elementState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
        ' Clearing the formatted value keeps the base paint from drawing its own text under the
        ' custom label.
        formattedValue = Nothing
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)

        Dim colorBoxRect As New Rectangle()
        Dim textBoxRect As New RectangleF()
        GetDisplayLayout(cellBounds, colorBoxRect, textBoxRect)
        ' Reads the row's layer directly, independent of the shared field that is set during
        ' editing.
        Dim selectedLayerName As String = Me.DataGridView.Rows(rowIndex).Cells("ConnectionLayer").Value
        '/*to paint layer color*/
        If (paintParts And DataGridViewPaintParts.Background) = DataGridViewPaintParts.Background Then
            Dim b As SolidBrush
            Dim rectBrush As SolidBrush
            ' The swatch brush uses the stored Color, or the cell's back color for any other
            ' value.
            If value IsNot Nothing AndAlso value.GetType() Is GetType(Color) Then
                b = New SolidBrush(CType(value, Color))
            Else
                b = New SolidBrush(cellStyle.BackColor)

            End If
            rectBrush = New SolidBrush(GetColorByLayer(selectedLayerName))
            ' A BYLAYER string fills the swatch with the layer's color. Both variables then refer
            ' to one brush, which the identity check before the final Dispose allows for.
            If (value IsNot Nothing AndAlso value.ToString().ToUpperInvariant() = "BYLAYER") Then
                b.Dispose()
                b = rectBrush
                rectBrush = b
            End If
            graphics.FillRectangle(b, colorBoxRect)
            graphics.DrawRectangle(Pens.Black, colorBoxRect)


            If value IsNot Nothing Then
                '/*to Print Text*/
                If value.ToString().ToUpperInvariant() = "BYLAYER" Then
                    graphics.DrawString("ByLayer", cellStyle.Font, Brushes.Black, textBoxRect)

                ElseIf (value.Name.ToString().ToUpperInvariant() = "0") Then
                    graphics.DrawString("ByLayer", cellStyle.Font, Brushes.Black, textBoxRect)

                Else
                    ' Other colors show as R,G,B or as a known color name; see GetRGBName.
                    Dim lclcolor As Color = CType(value, Color)
                    graphics.DrawString(GetRGBName(lclcolor), cellStyle.Font, Brushes.Black, textBoxRect)
                End If
            End If
            b.Dispose()
            If rectBrush IsNot b Then rectBrush.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Unnamed opaque colors have a lowercase hex Name starting with ff. For example,
    ''' FromArgb(255,10,20,30) gives "ff0a141e" and returns "10,20,30", while known colors such as
    ''' Red keep their name.
    ''' </summary>
    Private Function GetRGBName(lclcolor As Color) As String
        If (lclcolor.Name.StartsWith("f")) Then
            Return lclcolor.R & "," & lclcolor.G & "," & lclcolor.B
        Else
            Return lclcolor.Name
        End If
    End Function

    ''' <summary>
    ''' Alpha is dropped, so colors that differ only in transparency compare equal.
    ''' </summary>
    Private Function GetOnlyRGBName(lclcolor As Color) As String
        Return lclcolor.R & "," & lclcolor.G & "," & lclcolor.B
    End Function
    ''' <summary>
    ''' Finds the layer by case-insensitive name in the active document and returns its color. No
    ''' match, a Nothing name or any failure inside the transaction returns the default Color, whose
    ''' RGB string is 0,0,0.
    ''' </summary>
    Private Function GetColorByLayer(LayerName As String) As Color
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim acTrans As Transaction = db.TransactionManager.StartTransaction()
        Dim ReqColor As System.Drawing.Color
        Try
            Dim oLayerTable As LayerTable = acTrans.GetObject(db.LayerTableId, OpenMode.ForRead)
            Dim oLayerTableRecord As LayerTableRecord

            For Each oLayerId As ObjectId In oLayerTable
                oLayerTableRecord = acTrans.GetObject(oLayerId, OpenMode.ForRead)
                If (oLayerTableRecord.Name.ToUpperInvariant() = LayerName.ToUpperInvariant()) Then
                    ReqColor = oLayerTableRecord.Color.ColorValue
                    Exit For
                End If
            Next oLayerId
            ' The transaction only reads, but it is committed on success, aborted on error and
            ' disposed in every case.
            acTrans.Commit()
        Catch ex As System.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
        Return ReqColor
    End Function

    ''' <summary>
    ''' Extracts one byte of a 24-bit RGB integer, where Num 1, 2 and 3 give the low, middle and
    ''' high byte. Example: RGBVal 1193046 (0x123456) with Num 2 gives 1193046 \ 256 = 4660, and
    ''' 4660 And 255 = 52 (0x34). Values at or above 16777216 are reduced by 16777216 on each
    ''' recursive call until they fall in range.
    ''' </summary>
    Private Shared Function GetRGB(ByRef RGBVal As Integer, ByRef Num As Short) As Integer


        If (Num > 0 And Num < 4 _
                    And RGBVal > -1 And RGBVal < 16777216) Then

            Return RGBVal \ (256 ^ (Num - 1)) And 255
        Else

            Return GetRGB((RGBVal - 16777216), Num)
        End If
    End Function


    ''' <summary>
    ''' Turns the editor's text, which is Color.Name, back into a Color.
    ''' </summary>
    Public Overrides Function ParseFormattedValue(ByVal formattedValue As Object, ByVal cellStyle As DataGridViewCellStyle, ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter, ByVal valueTypeConverter As System.ComponentModel.TypeConverter) As Object

        Dim str As String = "0x" + formattedValue.ToString()
        ' Windows converts with ValueType's converter; Mono's grid passes none and takes the
        ' converter of the cell's old value, a string after "BYLAYER", which would keep the text.
        If valueTypeConverter Is Nothing Then valueTypeConverter = System.ComponentModel.TypeDescriptor.GetConverter(ValueType)

        Dim result As Integer
        ' Hex text such as "ff0000ff" gets a 0x prefix so the Color converter reads it as an ARGB
        ' number, here opaque blue. Names like Red fail the hex test and go through the converter
        ' unchanged.
        If Int32.TryParse(formattedValue.ToString(), Globalization.NumberStyles.HexNumber, Nothing, result) Then

            Dim ret As Object = MyBase.ParseFormattedValue("0x" + formattedValue.ToString(), cellStyle, formattedValueTypeConverter, valueTypeConverter)
            Return ret
        End If

        Dim ret_common As Object = MyBase.ParseFormattedValue(formattedValue, cellStyle, formattedValueTypeConverter, valueTypeConverter)
        Return ret_common

    End Function

    ''' <summary>
    ''' Splits the cell into an 18-pixel-wide swatch and a text area to its right. Example: a cell
    ''' at 100,50 sized 120x22 gives a swatch at 102,51 sized 18x17, and text from x 125 to 218 and
    ''' y 53 to 68.
    ''' </summary>
    Protected Overridable Sub GetDisplayLayout(ByVal CellRect As Rectangle, ByRef colorBoxRect As Rectangle, ByRef textBoxRect As RectangleF)
        colorBoxRect.X = CellRect.X + 2
        colorBoxRect.Y = CellRect.Y + 1
        colorBoxRect.Size = New Size(18, CellRect.Height - 5)
        textBoxRect = RectangleF.FromLTRB(colorBoxRect.X + colorBoxRect.Width + 5, colorBoxRect.Y + 2, CellRect.X + CellRect.Width - 2, colorBoxRect.Y + colorBoxRect.Height)
    End Sub

    ''' <summary>
    ''' Passes a color on to the editor; this requires an edit session to have set _ColorPicker.
    ''' </summary>
    Public Sub AddControl(ByVal value As Color)
        _ColorPicker.Addcontrol(value)

    End Sub

    Private Function ctl() As ColorPickerControl
        Return _ColorPicker
    End Function

End Class

''' <summary>
''' Editing control for ColorPickerCell. The combo's Color is the edited value, and its Name is what
''' the grid parses back.
''' </summary>
Class ColorPickerControl
    Inherits AcColorComboBox
    Implements IDataGridViewEditingControl

    Private _dataGridView As DataGridView
    Private valueChanged As Boolean = False
    Private rowIndex As Integer


    Public Sub ApplyCellStyleToEditingControl(objDataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Me.Font = objDataGridViewCellStyle.Font
    End Sub

    Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            Return GetEditingControlFormattedValue(DataGridViewDataErrorContexts.Formatting)
        End Get
        Set(value As Object)
            ' A Color is taken. The cell's formatted text, which Mono's grid hands in as an edit
            ' begins, is left as InitializeEditingControl has shown it.
            If TypeOf value Is Color Then Color = CType(value, Color)
        End Set
    End Property

    ''' <summary>
    ''' The returned name reaches ColorPickerCell.ParseFormattedValue when the edit is committed.
    ''' </summary>
    Public Function GetEditingControlFormattedValue(context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return Color.Name
    End Function

    Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return rowIndex
        End Get
        Set(value As Integer)
            rowIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Arrow, Home, End and page keys stay with the combo so it can move through its list. Other
    ''' keys go to the combo only when the grid does not claim them.
    ''' </summary>
    Public Function EditingControlWantsInputKey(key As Keys, dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey

        Select Case key And Keys.KeyCode
            Case Keys.Left, Keys.Up, Keys.Down, Keys.Right, Keys.Home, Keys.[End], Keys.PageDown, Keys.PageUp
                Return True
            Case Else
                Return Not dataGridViewWantsInputKey
        End Select

    End Function

    ''' <summary>
    ''' Unless ColorIndex reads "0", the current Color is passed to Addcontrol before editing
    ''' begins.
    ''' </summary>
    Public Sub PrepareEditingControlForEdit(selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit

        If Not ColorIndex = "0" Then
            Addcontrol(Color)
        End If

    End Sub

    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange

        Get
            Return False
        End Get

    End Property

    Public Property EditingControlDataGridView() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView


        Get
            Return _dataGridView
        End Get

        Set(value As DataGridView)
            _dataGridView = value
        End Set

    End Property

    Public Property EditingControlValueChanged() As Boolean Implements  _
        IDataGridViewEditingControl.EditingControlValueChanged

        Get
            Return valueChanged
        End Get

        Set(value As Boolean)
            valueChanged = value
        End Set

    End Property

    Public ReadOnly Property EditingPanelCursor() As Cursor Implements  _
        IDataGridViewEditingControl.EditingPanelCursor

        Get
            Return MyBase.Cursor
        End Get

    End Property

    ''' <summary>
    ''' Sets the change flag and marks the grid's current cell dirty, so the grid commits the value
    ''' through ParseFormattedValue when the edit ends.
    ''' </summary>
    Protected Overridable Sub NotifyDataGridViewOfValueChange()

        valueChanged = True
        If _dataGridView IsNot Nothing Then
            _dataGridView.NotifyCurrentCellDirty(True)
        End If

    End Sub

    ''' <summary>
    ''' Losing focus counts as a change even if the selection stayed the same.
    ''' </summary>
    Protected Overrides Sub OnLeave(eventargs As EventArgs)

        MyBase.OnLeave(eventargs)
        NotifyDataGridViewOfValueChange()

    End Sub

End Class
End Namespace
