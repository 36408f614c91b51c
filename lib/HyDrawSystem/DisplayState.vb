''' <summary>
''' Whether a display property's text is shown in the drawing. Hidden is 0 and Visible is 1, so
''' CInt of a state is the value of a check box cell.
''' </summary>
Public Enum DisplayState
    Hidden = 0
    Visible = 1
End Enum
