''' <summary>
''' Scales the images that controls show by the screen's DPI, so that they keep their size beside the
''' scaled text on a high-DPI screen (96 DPI is 100 %).
''' </summary>
Public Module HighDpiHelper

    Public Sub AdjustControlImagesDpiScale(ByVal container As Control)
        AdjustControlImagesDpiScale(container.Controls)
    End Sub

    Public Sub AdjustControlImagesDpiScale(ByVal controls As Control.ControlCollection)
        For Each ctrl As Control In controls
            Dim scale As Double = ctrl.DeviceDpi / 96.0
            If scale <> 1.0 Then
                If TypeOf ctrl Is ButtonBase AndAlso CType(ctrl, ButtonBase).Image IsNot Nothing Then
                    CType(ctrl, ButtonBase).Image = ScaleImage(CType(ctrl, ButtonBase).Image, scale)
                ElseIf TypeOf ctrl Is PictureBox AndAlso CType(ctrl, PictureBox).Image IsNot Nothing Then
                    CType(ctrl, PictureBox).Image = ScaleImage(CType(ctrl, PictureBox).Image, scale)
                End If
            End If
            AdjustControlImagesDpiScale(ctrl.Controls)
        Next
    End Sub

    Private Function ScaleImage(ByVal image As Image, ByVal scale As Double) As Image
        Return New Bitmap(image, CInt(image.Width * scale), CInt(image.Height * scale))
    End Function

End Module
