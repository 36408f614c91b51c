''' <summary>
''' A settings panel for connection drawing options that reads stored values from oConfig into its
''' controls and writes check box changes into a Settings object it owns. LoadConnectionDocData
''' fills the controls. Because it sets Checked properties, the CheckedChanged handlers run during
''' loading, pushing those same values into outil and setting the enabled state of dependent fields.
''' The text box handlers only check the jumper and dot sizes after editing and return focus on bad
''' input. SetDistanceBetweenLines picks inch or millimetre values and limits from IsImperial, so
''' IsImperial must be set before loading.
''' </summary>
Public Class ConnectionDocCtl1
    ''' <summary>
    ''' Receives the circuit type, grid square and auto insert flags; this class never reads them
    ''' back.
    ''' </summary>
    Dim outil As New HyDrawCAD2021_Utility.Settings
    ''' <summary>
    ''' Chooses the inch or millimetre branch in SetDistanceBetweenLines and is only read there.
    ''' </summary>
    Public IsImperial As Boolean
    ''' <summary>
    ''' Each of the three handlers below copies its box's state straight into the matching outil
    ''' property, so the setting follows every toggle, including those made by
    ''' LoadConnectionDocData.
    ''' </summary>
    Private Sub chkCircuitType_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkCircuitType.CheckedChanged
        If chkCircuitType.Checked = True Then
            outil.CircuitType = True
        Else
            outil.CircuitType = False
        End If
    End Sub

    Private Sub chkGridSquare_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkGridSquare.CheckedChanged
        If chkGridSquare.Checked = True Then
            outil.GridSquare = True
        Else
            outil.GridSquare = False
        End If
    End Sub

    Private Sub chkAutoInsert_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAutoInsert.CheckedChanged
        If chkAutoInsert.Checked = True Then
            outil.AutoInsert = True
        Else
            outil.AutoInsert = False
        End If
    End Sub

    ''' <summary>
    ''' Only changes the UI: when checked, the jumper size box is disabled and the no-jumper image
    ''' replaces the jumper image. Nothing is written to outil here.
    ''' </summary>
    Private Sub ChkNoJumper_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ChkNoJumper.CheckedChanged
        If ChkNoJumper.Checked = True Then
            TxtJumperSize.Enabled = False
            ImageLjump.Visible = False
            ImageNjump.Visible = True
        Else
            TxtJumperSize.Enabled = True
            ImageLjump.Visible = True
            ImageNjump.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Checks run in order and stop at the first failure: "  " trims to empty and gives the blank
    ''' message, "abc" fails IsNumeric, and "0" or "-1" pass as numbers but fail the
    ''' greater-than-zero test. On any failure a message box is shown and focus goes back to the
    ''' box.
    ''' </summary>
    Private Sub TxtJumperSize_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TxtJumperSize.Validated
        If String.IsNullOrEmpty(Trim(TxtJumperSize.Text)) Then
            MsgBox(resManager.GetString("JumperSizeCannotBeBlank"), MsgBoxStyle.OkOnly, msgCaption)
            TxtJumperSize.Focus()
        ElseIf Not IsNumeric(TxtJumperSize.Text) Then
            MsgBox(resManager.GetString("JumperSizeShouldBeNumericValue"), MsgBoxStyle.OkOnly, msgCaption)
            TxtJumperSize.Focus()
        ElseIf CDbl(TxtJumperSize.Text) <= 0 Then
            MsgBox(resManager.GetString("JumperSizeShouldBeGreaterThanZero"), MsgBoxStyle.OkOnly, msgCaption)
            TxtJumperSize.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same three checks in the same order as the jumper size, using the dot size messages.
    ''' </summary>
    Private Sub TxtDotSize_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TxtDotSize.Validated
        If String.IsNullOrEmpty(Trim(TxtDotSize.Text)) Then
            MsgBox(resManager.GetString("DotSizeCannotBeBlank"), MsgBoxStyle.OkOnly, msgCaption)
            TxtDotSize.Focus()
        ElseIf Not IsNumeric(TxtDotSize.Text) Then
            MsgBox(resManager.GetString("DotSizeShouldBeNumericValue"), MsgBoxStyle.OkOnly, msgCaption)
            TxtDotSize.Focus()
        ElseIf CDbl(TxtDotSize.Text) <= 0 Then
            MsgBox(resManager.GetString("DotSizeShouldBeGreaterThanZero"), MsgBoxStyle.OkOnly, msgCaption)
            TxtDotSize.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Fills the jumper size, dot size and line spacing controls from the unit-specific oConfig
    ''' fields, so changing IsImperial and calling this again replaces the shown values with the
    ''' other unit's stored ones.
    ''' </summary>
    Public Sub SetDistanceBetweenLines()
        If IsImperial Then
            TxtJumperSize.Text = oConfig.JumperRadiusIN
            TxtDotSize.Text = oConfig.ConnectorSizeIN
            Distancebwlines.Maximum = 1
            Distancebwlines.Minimum = 0.1
            ' Value must be set after Minimum and Maximum. NumericUpDown throws if it is outside
            ' the range, so a stored value outside 0.1–1 inch or 4–24 mm is kept within it here.
            Distancebwlines.Value = Math.Max(Distancebwlines.Minimum, Math.Min(Distancebwlines.Maximum, CDec(oConfig.DistanceBwLinesIN)))
            Distancebwlines.Increment = 0.0787
            Distancebwlines.DecimalPlaces = 4
        Else
            TxtJumperSize.Text = oConfig.JumperRadiusMM
            TxtDotSize.Text = oConfig.ConnectorSizeMM
            Distancebwlines.Maximum = 24
            Distancebwlines.Minimum = 4
            ' For example, a stored 30 mm becomes Min(24, 30) = 24 and then Max(4, 24) = 24, while
            ' a stored 2 mm becomes 4.
            Distancebwlines.Value = Math.Max(Distancebwlines.Minimum, Math.Min(Distancebwlines.Maximum, CDec(oConfig.DistanceBwLinesMM)))
            Distancebwlines.Increment = 2
            Distancebwlines.DecimalPlaces = 2
        End If
    End Sub
    Public Sub LoadConnectionDocData()
        Try
            'recommended velocity
            TxtPressureLineVelocity.Text = oConfig.PressureLineVelocity
            TxtReturnLineVelocity.Text = oConfig.ReturnLineVelocity
            lblVelocityUnit1.Text = HyDrawCAD2021_Utility.CUtility.GetVelocityUnit(oConfig.DrawingUnit)
            lblVelocityUnit2.Text = lblVelocityUnit1.Text
            'check boxes
            chkCircuitType.Checked = oConfig.CircuitType
            chkGridSquare.Checked = oConfig.GridSquare
            chkAutoInsert.Checked = oConfig.AutoInsert
            ' The box is stored inverted: JumperOnIntersection True leaves "no jumper" unchecked,
            ' which through ChkNoJumper_CheckedChanged enables the jumper size box.
            If oConfig.JumperOnIntersection Then
                ChkNoJumper.Checked = False
            Else
                ChkNoJumper.Checked = True
            End If
            chkDoubleSideText.Checked = oConfig.DisplayTextBothSide
            TxtMinLength.Text = oConfig.MinConLengthDualDispText

            Call SetDistanceBetweenLines()

            chkDoubleSideText.Text = resManager.GetString("ShowOnBothEndsIfLength")
            GroupLine2.Caption = resManager.GetString("LineIdProperties")
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' The minimum length field and its unit label are editable only while text is shown on both
    ''' ends; disabling them leaves the entered value in the box.
    ''' </summary>
    Private Sub chkDoubleSideText_CheckedChanged(sender As Object, e As EventArgs) Handles chkDoubleSideText.CheckedChanged
        If chkDoubleSideText.Checked Then
            LblMinLengthUnit.Enabled = True
            TxtMinLength.Enabled = True
        Else
            LblMinLengthUnit.Enabled = False
            TxtMinLength.Enabled = False
        End If

    End Sub
End Class
