' Shows and stores the balloon shape choices for four kinds of drawing item (component, accessory,
' subsystem, hose) plus a port-balloon option. It moves each value between the shared settings
' object CommonFunc.oConfig and the child controls on this user control. LoadBalloonTabSettings
' pushes each stored enum into its balloon child control as a 1–6 index and rescales it.
' SaveBalloonTabSettings reads the children's radio buttons back into the same config properties.
' The two work as a pair, so any shape added to the enum needs a branch in both methods.
Imports System.Security.Permissions
Imports HyDrawControls
Imports System.Drawing.Drawing2D

Partial Public Class BallloonCtl
    Inherits System.Windows.Forms.UserControl

#Region "GUI Designed Controls and Variables"

#End Region

#Region "Form Load"

#End Region

#Region "Balloon Settings"


#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Copies the four stored balloon shapes and the port option from CommonFunc.oConfig into the
    ''' controls. Each tab uses the same mapping: circle 1, oval 2, rectangle 3, rounded rectangle
    ''' 4, hexagon 5, none 6. Any other enum value falls back to 1, the same index as circle.
    ''' </summary>
    Public Sub LoadBalloonTabSettings()

        ' Reused for all four tabs; each block reassigns it before branching, so no tab sees
        ' another tab's value.
        Dim bstate As HyDrawCAD2021_Utility.Settings.EnumBalloonType

        ' Any exception ends loading at that point with no message, so a failure on an early tab
        ' leaves the later tabs and the port check box as they were before the call.
        Try
            '[Load 1st Tab Component Balloon Type ]
            'Added an if-else because in future more 4 balloon type will
            'also display on the control,and the order of the balloon in control may change,
            'to consider the scenario,one control(BalloonCtrlComponent) can contain many balloon type.
            bstate = CommonFunc.oConfig.BalloonType
            If bstate = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kCircle Then
                Me.CompBalloonCtrl.StateChanged(1)

            ElseIf bstate = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kOval Then
                Me.CompBalloonCtrl.StateChanged(2)

            ElseIf bstate = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kRectangle Then
                Me.CompBalloonCtrl.StateChanged(3)

            ElseIf bstate = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kRoundedRectangle Then
                Me.CompBalloonCtrl.StateChanged(4)

            ElseIf bstate = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kHexagon Then
                Me.CompBalloonCtrl.StateChanged(5)

            ElseIf bstate = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kNone Then
                Me.CompBalloonCtrl.StateChanged(6)

            Else
                ' Fallback for a stored value that none of the branches above match; it is given
                ' the circle index rather than leaving the control unchanged.
                Me.CompBalloonCtrl.StateChanged(1)

            End If

            'ballon control on view
            Me.CompBalloonCtrl.ScaleControls()

            '[Load 2nd Tab (Accessory) Balloon Type ]
            bstate = CommonFunc.oConfig.AccessoryBalloonType
            ' Uses the same mapping as the component tab. A change to one mapping must be copied
            ' to all four blocks and to the save method, because save reads the shape back from
            ' radio buttons rather than from these indexes.
            If bstate = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kCircle Then
                Me.AccessoryBalloonCtrl.StateChanged(1)

            ElseIf bstate = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kOval Then
                Me.AccessoryBalloonCtrl.StateChanged(2)

            ElseIf bstate = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kRectangle Then
                Me.AccessoryBalloonCtrl.StateChanged(3)

            ElseIf bstate = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kRoundedRectangle Then
                Me.AccessoryBalloonCtrl.StateChanged(4)

            ElseIf bstate = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kHexagon Then
                Me.AccessoryBalloonCtrl.StateChanged(5)

            ElseIf bstate = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kNone Then
                Me.AccessoryBalloonCtrl.StateChanged(6)

            Else
                Me.AccessoryBalloonCtrl.StateChanged(1)

            End If

            'ballon control on view
            Me.AccessoryBalloonCtrl.ScaleControls()


            '[Load 3rd Tab (Subsystem) Balloon Type]
            bstate = CommonFunc.oConfig.SubSystemBalloonType

            If bstate = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kCircle Then
                Me.SubSystemBalloonCtrl.StateChanged(1)

            ElseIf bstate = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kOval Then
                Me.SubSystemBalloonCtrl.StateChanged(2)

            ElseIf bstate = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kRectangle Then
                Me.SubSystemBalloonCtrl.StateChanged(3)

            ElseIf bstate = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kRoundedRectangle Then
                Me.SubSystemBalloonCtrl.StateChanged(4)

            ElseIf bstate = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kHexagon Then
                Me.SubSystemBalloonCtrl.StateChanged(5)

            ElseIf bstate = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kNone Then
                Me.SubSystemBalloonCtrl.StateChanged(6)

            Else
                Me.SubSystemBalloonCtrl.StateChanged(1)

            End If

            'ballon control on view
            Me.SubSystemBalloonCtrl.ScaleControls()

            '[Load 4th Tab(Hoses) Balloon Type]
            bstate = CommonFunc.oConfig.HoseBalloonType

            If bstate = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kCircle Then
                Me.HoseBalloonCtrl.StateChanged(1)

            ElseIf bstate = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kOval Then
                Me.HoseBalloonCtrl.StateChanged(2)

            ElseIf bstate = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kRectangle Then
                Me.HoseBalloonCtrl.StateChanged(3)

            ElseIf bstate = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kRoundedRectangle Then
                Me.HoseBalloonCtrl.StateChanged(4)

            ElseIf bstate = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kHexagon Then
                Me.HoseBalloonCtrl.StateChanged(5)

            ElseIf bstate = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kNone Then
                Me.HoseBalloonCtrl.StateChanged(6)

            Else
                Me.HoseBalloonCtrl.StateChanged(1)

            End If

            'ballon control on view
            Me.HoseBalloonCtrl.ScaleControls()

            'Load balloon on portbaccessory
            If Not CommonFunc.oConfig.Portballoon Then
                ' The check box is the inverse of Portballoon: a stored False shows checked and
                ' True shows unchecked. The save method inverts it again, so an untouched box
                ' keeps the stored value on a load/save round trip.
                Me.ChkPortBalloons.Checked = True
            Else
                Me.ChkPortBalloons.Checked = False
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Writes the radio-button state of each balloon child back into CommonFunc.oConfig. Checks run
    ''' circle, oval, rectangle, rounded rectangle, hexagon, none, so the first checked button wins.
    ''' If none is checked, that config property keeps its previous value. Unlike the load method,
    ''' exceptions here are not caught and reach the caller.
    ''' </summary>
    Private Sub SaveBalloonTabSettings()

        '[1]Save the 1st Tab (Component) Balloon Setting

        'save ballon type to config variable
        If Me.CompBalloonCtrl.RbtnCircle.Checked Then
            CommonFunc.oConfig.BalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kCircle
        ElseIf Me.CompBalloonCtrl.RbtnOval.Checked Then
            CommonFunc.oConfig.BalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kOval
        ElseIf Me.CompBalloonCtrl.RbtnRectangle.Checked Then
            CommonFunc.oConfig.BalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kRectangle
        ElseIf Me.CompBalloonCtrl.RbtnRoundedRectangle.Checked Then
            CommonFunc.oConfig.BalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kRoundedRectangle
        ElseIf Me.CompBalloonCtrl.RbtnHexagon.Checked Then
            CommonFunc.oConfig.BalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kHexagon
        ElseIf Me.CompBalloonCtrl.RbtnNone.Checked Then
            CommonFunc.oConfig.BalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kNone
        End If

        'Save the 3rd Tab (Subsystem) Balloon Setting
        If Me.SubSystemBalloonCtrl.RbtnCircle.Checked Then
            ' Tabs are saved in the order component, subsystem, accessory, hose. Each writes a
            ' separate property, so the order has no effect on the result.
            CommonFunc.oConfig.SubSystemBalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kCircle
        ElseIf Me.SubSystemBalloonCtrl.RbtnOval.Checked Then
            CommonFunc.oConfig.SubSystemBalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kOval
        ElseIf Me.SubSystemBalloonCtrl.RbtnRectangle.Checked Then
            CommonFunc.oConfig.SubSystemBalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kRectangle
        ElseIf Me.SubSystemBalloonCtrl.RbtnRoundedRectangle.Checked Then
            CommonFunc.oConfig.SubSystemBalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kRoundedRectangle
        ElseIf Me.SubSystemBalloonCtrl.RbtnHexagon.Checked Then
            CommonFunc.oConfig.SubSystemBalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kHexagon
        ElseIf Me.SubSystemBalloonCtrl.RbtnNone.Checked Then
            CommonFunc.oConfig.SubSystemBalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kNone
        End If

        'Save the 2nd Tab (Accessory) Balloon Setting
        If Me.AccessoryBalloonCtrl.RbtnCircle.Checked Then
            CommonFunc.oConfig.AccessoryBalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kCircle
        ElseIf Me.AccessoryBalloonCtrl.RbtnOval.Checked Then
            CommonFunc.oConfig.AccessoryBalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kOval
        ElseIf Me.AccessoryBalloonCtrl.RbtnRectangle.Checked Then
            CommonFunc.oConfig.AccessoryBalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kRectangle
        ElseIf Me.AccessoryBalloonCtrl.RbtnRoundedRectangle.Checked Then
            CommonFunc.oConfig.AccessoryBalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kRoundedRectangle
        ElseIf Me.AccessoryBalloonCtrl.RbtnHexagon.Checked Then
            CommonFunc.oConfig.AccessoryBalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kHexagon
        ElseIf Me.AccessoryBalloonCtrl.RbtnNone.Checked Then
            CommonFunc.oConfig.AccessoryBalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kNone
        End If

        '4th tab

        If Me.HoseBalloonCtrl.RbtnCircle.Checked Then
            CommonFunc.oConfig.HoseBalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kCircle
        ElseIf Me.HoseBalloonCtrl.RbtnOval.Checked Then
            CommonFunc.oConfig.HoseBalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kOval
        ElseIf Me.HoseBalloonCtrl.RbtnRectangle.Checked Then
            CommonFunc.oConfig.HoseBalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kRectangle
        ElseIf Me.HoseBalloonCtrl.RbtnRoundedRectangle.Checked Then
            CommonFunc.oConfig.HoseBalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kRoundedRectangle
        ElseIf Me.HoseBalloonCtrl.RbtnHexagon.Checked Then
            CommonFunc.oConfig.HoseBalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kHexagon
        ElseIf Me.HoseBalloonCtrl.RbtnNone.Checked Then
            CommonFunc.oConfig.HoseBalloonType = HyDrawCAD2021_Utility.Settings.EnumBalloonType.kNone
        End If

        'Save ports
        If Me.ChkPortBalloons.Checked Then
            ' A checked box stores Portballoon = False, mirroring the inversion in the load
            ' method; clearing the box stores True.
            CommonFunc.oConfig.Portballoon = False
        Else
            CommonFunc.oConfig.Portballoon = True
        End If
    End Sub

#End Region

End Class
