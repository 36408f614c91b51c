' Shows and checks the miscellaneous drawing settings in a localized form. The constructor
' translates control texts and tooltips and loads the message caption. LoadMiscellaneousSettings
' copies values from the shared oConfig object into the controls, and the Leave handlers check the
' text-size boxes when the user moves away from them. Loading the envelope settings also makes
' sure the envelope layer exists in the active drawing through CheckLayerExist, which builds the
' layer colour from the stored OLE colour integer with GetRGB. The envelope colour is kept as the
' BackColor of its button, which ChangeColor edits through a colour dialog.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices 

Public Class MiscDocClt

    Private resManager As RenneRo.ResManager

    Private msgCaption As String

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        resManager = New RenneRo.ResManager

        'Localize Form Text
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        'Localize Form Controls Tooltip
        resManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTipSettings)

        ' The caption can only be read after resManager has been created, and every message box in
        ' the form uses it as its title.
        msgCaption = resManager.GetString("HyDrawOptions")
    End Sub

    ''' <summary>
    ''' Rejects a blank item number text size, or one above 10, when focus leaves the box. It shows
    ''' a localized message and puts focus back, so the user must correct the value before moving
    ''' on.
    ''' </summary>
    Private Sub NumericItemID_Leave(sender As Object, e As EventArgs) Handles NumericItemID.Leave

        Try
            If String.IsNullOrEmpty(Trim(NumericItemID.Text)) = True Then
                MsgBox(resManager.GetString("TextSizeCanNotBeBlank"), MsgBoxStyle.OkOnly, msgCaption)
                NumericItemID.Focus()
                Exit Sub
            End If

            ' The trimmed string is compared with 10 by late conversion to Double, so "12.5" fails
            ' and "7" passes. Text that cannot be converted raises InvalidCastException, which the
            ' empty Catch swallows, so focus leaves with no message.
            If Trim(NumericItemID.Text) > 10 Then
                MsgBox(resManager.GetString("TextSizeShouldNotBeMoreThanTen"), MsgBoxStyle.OkOnly, msgCaption)
                NumericItemID.Focus()
                Exit Sub
            End If

        Catch txtExc As InvalidCastException

        End Try
    End Sub

    ''' <summary>
    ''' Runs the same blank and above-10 checks as NumericItemID_Leave, here for the display
    ''' property text size.
    ''' </summary>
    Private Sub NumericDisplayProp_Leave(sender As Object, e As EventArgs) Handles NumericDisplayProp.Leave

        Try
            If String.IsNullOrEmpty(Trim(NumericDisplayProp.Text)) = True Then
                MsgBox(resManager.GetString("TextSizeCanNotBeBlank"), MsgBoxStyle.OkOnly, msgCaption)
                NumericDisplayProp.Focus()
                Exit Sub
            End If

            If Trim(NumericDisplayProp.Text) > 10 Then
                MsgBox(resManager.GetString("TextSizeShouldNotBeMoreThanTen"), MsgBoxStyle.OkOnly, msgCaption)
                NumericDisplayProp.Focus()
                Exit Sub
            End If


        Catch txtExc As InvalidCastException

        End Try
    End Sub

    Private Sub ButtEnvelopeColor_Click(sender As Object, e As EventArgs) Handles ButtEnvelopeColor.Click

        ChangeColor(ButtEnvelopeColor)

    End Sub

    ''' <summary>
    ''' The button's BackColor holds the chosen colour. The dialog opens on that colour, and the
    ''' colour is replaced only when the user confirms with OK, so Cancel leaves it unchanged.
    ''' </summary>
    Private Sub ChangeColor(ByVal buttonCtrl As Button)
        ColorDialog1.Color = buttonCtrl.BackColor
        If ColorDialog1.ShowDialog(buttonCtrl) = Windows.Forms.DialogResult.OK Then
            buttonCtrl.BackColor = ColorDialog1.Color
        End If
    End Sub

    ''' <summary>
    ''' Also rejects zero or negative sizes, so the solenoid text size must lie in (0, 10]. The zero
    ''' check runs before the upper bound, so -1 gets the zero message.
    ''' </summary>
    Private Sub NumericSolTextProp_Leave(sender As Object, e As EventArgs) Handles NumericSolTextProp.Leave
        Try
            If String.IsNullOrEmpty(Trim(NumericSolTextProp.Text)) = True Then
                MsgBox(resManager.GetString("TextSizeCanNotBeBlank"), MsgBoxStyle.OkOnly, msgCaption)
                NumericSolTextProp.Focus()
                Exit Sub
            End If

            If Trim(NumericSolTextProp.Text) <= 0 Then
                MsgBox(resManager.GetString("TextSizeCanNotBeZero"), MsgBoxStyle.OkOnly, msgCaption)
                NumericSolTextProp.Focus()
                Exit Sub
            End If

            If Trim(NumericSolTextProp.Text) > 10 Then
                MsgBox(resManager.GetString("TextSizeShouldNotBeMoreThanTen"), MsgBoxStyle.OkOnly, msgCaption)
                NumericSolTextProp.Focus()
                Exit Sub
            End If

        Catch txtExc As InvalidCastException

        End Try
    End Sub

    ''' <summary>
    ''' Fills the controls from oConfig so they show the stored settings. If any step throws, the
    ''' remaining assignments are skipped and the exception text is shown in a message box.
    ''' </summary>
    Public Sub LoadMiscellaneousSettings()
        Try

            ' EnvelopeLineColor is an OLE colour integer, and GetRGB later splits the same value
            ' into bytes to colour the layer.
            ButtEnvelopeColor.BackColor = System.Drawing.ColorTranslator.FromOle(oConfig.EnvelopeLineColor)

            ' A stored value that is not in the list is added first, so setting Text then shows it
            ' as one of the list's items.
            If ComEnvelopeLineType.Items.Contains(oConfig.EnvelopeLineType) = False Then
                ComEnvelopeLineType.Items.Add(oConfig.EnvelopeLineType)
            End If
            ComEnvelopeLineType.Text = oConfig.EnvelopeLineType

            If ComEnvelopeLayer.Items.Contains(oConfig.EnvelopeLineLayer) = False Then
                ComEnvelopeLayer.Items.Add(oConfig.EnvelopeLineLayer)
            End If

            ComEnvelopeLayer.Text = oConfig.EnvelopeLineLayer
            TxtEnvelopeLineTypeScale.Text = oConfig.EnvelopeLineTypeScale
            ComboEnvLweight.SelectedIndex = GetLineWeightindex(oConfig.EnvelopeLineWeight, True)
            CheckLayerExist(oConfig.EnvelopeLineLayer, oConfig.EnvelopeLineColor, oConfig.EnvelopeLineWeight)

            ' The check box shows the opposite of ChangeSymbolColor.
            chkChangeSymbolColor.Checked = Not oConfig.ChangeSymbolColor

            ' Any unit other than kImperial is treated as metric, which loads the MM sizes and the
            ' mm captions.
            If oConfig.DrawingUnit = HyDrawCAD2021_Utility.Settings.EnumUnitType.kImperial Then
                NumericItemID.Value = oConfig.ItemNoTextSizeIN
                NumericDisplayProp.Value = oConfig.DisplayTextSizeIN
                NumericSolTextProp.Value = oConfig.SolenoidTextSizeIN

                LblUnitCaption1.Text = "inch"
                LblUnitCaption2.Text = "inch"
                LblUnitCaption4.Text = "inch"
                LblEnvelopeUnit.Text = "inch"

            Else
                NumericItemID.Value = oConfig.ItemNoTextSizeMM
                NumericDisplayProp.Value = oConfig.DisplayTextSizeMM
                NumericSolTextProp.Value = oConfig.SolenoidTextSizeMM

                LblUnitCaption1.Text = "mm"
                LblUnitCaption2.Text = "mm"
                LblUnitCaption4.Text = "mm"
                LblEnvelopeUnit.Text = "mm"
            End If

            If oConfig.SolinoidNamingStyle = HyDrawCAD2021_Utility.Settings.EnumSolenoidNamingStyle.kus Then
                RadUs.Checked = True
            Else
                RadEurope.Checked = True
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, msgCaption)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the layer in the active drawing's database when no layer of that name exists, with
    ''' names compared case-insensitively. An existing layer is left unchanged, and PORT_SYM and
    ''' DEFPOINTS are never created here. Any exception aborts the transaction, so no partial layer
    ''' is added.
    ''' </summary>
    Private Sub CheckLayerExist(ByVal LayerName As String, ByVal LayerColor As Integer, ByVal LayerWeight As Double)
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction()
            Try
                If LayerName.ToUpper = "PORT_SYM" Or LayerName.ToUpper = "DEFPOINTS" Then
                    Exit Sub
                End If

                Dim newR, newG, newB As Byte
                Dim NewRGB As Autodesk.AutoCAD.Colors.Color
                Dim LayerExist As Boolean = False

                Dim acLyrTbl As LayerTable
                acLyrTbl = acTrans.GetObject(acDoc.Database.LayerTableId, OpenMode.ForRead)

                ' Specify layer name 
                Dim acLyrTblRec As LayerTableRecord
                Dim acLyrTblID As ObjectId

                ' Check the layer name exists 
                For Each acLyrTblID In acLyrTbl
                    acLyrTblRec = acTrans.GetObject(acLyrTblID, OpenMode.ForRead)
                    If acLyrTblRec.Name.ToUpper = LayerName.ToUpper Then
                        LayerExist = True
                        Exit For
                    End If
                Next

                If LayerExist = False Then
                    ' The table was opened for read while scanning and must be upgraded to write
                    ' before Add.
                    acLyrTbl.UpgradeOpen()
                    ' Bytes 1, 2 and 3 of the OLE value are red, green and blue. For example, 255
                    ' gives (255, 0, 0).
                    newR = GetRGB(LayerColor, 1)
                    newG = GetRGB(LayerColor, 2)
                    newB = GetRGB(LayerColor, 3)

                    NewRGB = Autodesk.AutoCAD.Colors.Color.FromRgb(newR, newG, newB)

                    ' Create a new layer 
                    acLyrTblRec = New LayerTableRecord()

                    ' Assign the layer properties 
                    acLyrTblRec.Name = LayerName
                    acLyrTblRec.Color = NewRGB
                    acLyrTblRec.LineWeight = LayerWeight

                    ' Add the new layer to the layer table 
                    acLyrTbl.Add(acLyrTblRec)
                    ' Registers the new record with the transaction so that it is saved when the
                    ' transaction commits.
                    acTrans.AddNewlyCreatedDBObject(acLyrTblRec, True)

                End If

                acTrans.Commit()

            Catch ex As Exception
                acTrans.Abort()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Returns byte Num of a colour integer, counting from 1 at the lowest byte. For RGBVal 65280
    ''' and Num 2, 65280 \ 256 = 255, and 255 And 255 = 255.
    ''' </summary>
    Private Function GetRGB(ByRef RGBVal As Integer, ByRef Num As Short) As Integer
        If Num > 0 And Num < 4 And RGBVal > -1 And RGBVal < 16777216 Then
            Return (RGBVal \ 256 ^ (Num - 1)) And 255
        ElseIf RGBVal < 0 Then
            ' A negative value is an OLE system colour, such as the button's default background;
            ' its RGB is taken as the button shows it.
            Return GetRGB(System.Drawing.ColorTranslator.ToWin32(System.Drawing.ColorTranslator.FromOle(RGBVal)), Num)
        Else
            ' Values at or above 16777216 are reduced by 16777216 and tried again, so 16777471
            ' becomes 255.
            Return GetRGB(RGBVal - 16777216, Num)
        End If
    End Function
End Class
