Imports System.Data.OleDb
Imports Autodesk
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports HyDrawCAD2021_Utility.Settings
Imports Microsoft
Imports System.Data.SqlClient
Imports System.IO.FileInfo
Imports Autodesk.AutoCAD.Windows
Imports HyDrawControls
Imports System.ComponentModel
Imports RenneRo
Imports Autodesk.AutoCAD.EditorInput

''' <summary>
''' Dialog that picks balloon shapes for components, accessories, subsystems and hoses, or keeps the
''' current shapes. It also sets whether child items are included. It closes itself from both
''' buttons and disposes on close, so each showing needs a new instance.
''' </summary>
Public Class UpdateBalloon
#Region "Declarations"
    ''' <summary>
    ''' The four styles start from the settings passed to the constructor. On OK, a group with no
    ''' radio button checked keeps that starting value.
    ''' </summary>
    Private BalloonStyle As HyDrawCAD2021_Utility.Settings.EnumBalloonType
    Private SubsystemBalloonStyle As HyDrawCAD2021_Utility.Settings.EnumBalloonType
    Private AccessoryBalloonStyle As HyDrawCAD2021_Utility.Settings.EnumBalloonType
    Private HoseBalloonStyle As HyDrawCAD2021_Utility.Settings.EnumBalloonType
    Private oHyDwSetting As HyDrawCAD2021_Utility.Settings
    ''' <summary>
    ''' Shared across all instances. SetResourceManager must run before the first New, or the
    ''' constructor fails with a NullReferenceException on m_ResManager.
    ''' </summary>
    Private Shared m_ResManager As RenneRo.ResManager
#End Region


#Region "Set Language"

    Public Shared Sub SetResourceManager(ByVal oResourceManager As RenneRo.ResManager)
        m_ResManager = oResourceManager
    End Sub

#End Region


#Region "Initialization"

    ''' <summary>
    ''' HyDwSetting supplies the starting styles here and, later, the values used to refill empty
    ''' groups when the check box is cleared.
    ''' </summary>
    Public Sub New(ByVal HyDwSetting As HyDrawCAD2021_Utility.Settings)

        ' This call is required by the designer.
        InitializeComponent()

        oHyDwSetting = HyDwSetting

        BalloonStyle = oHyDwSetting.BalloonType
        AccessoryBalloonStyle = oHyDwSetting.AccessoryBalloonType
        SubsystemBalloonStyle = oHyDwSetting.SubSystemBalloonType
        HoseBalloonStyle = oHyDwSetting.HoseBalloonType

        ' Must follow InitializeComponent, because Me.Controls is empty until the designer code
        ' has added the controls.
        m_ResManager.UpdateFromResourceFile(Me.Controls, Me.Text)

    End Sub

#End Region

#Region "Control Events"

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Setting DialogResult before Close lets ShowDialog callers see OK. The Cancel button's
    ''' designer DialogResult gives Cancel on the other path, and the settings below change only on
    ''' OK.
    ''' </summary>
    Private Sub butOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOk.Click
        My.Settings.UseUpdateCurrentBalloon = ChkUseCurntBalloonType.Checked
        My.Settings.IncludeUpdateChildItems = ChkIncludeChild.Checked
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        ' The Circle button maps to EnumBalloonType.Cycle. The four blocks have identical branch
        ' order, so a new shape needs a branch in each block, in LoadControl and in the check box
        ' handler.
        If CompBalloonCtrl.RbtnCircle.Checked = True Then
            BalloonStyle = EnumBalloonType.Cycle
        ElseIf CompBalloonCtrl.RbtnOval.Checked = True Then
            BalloonStyle = EnumBalloonType.Ellipse
        ElseIf CompBalloonCtrl.RbtnRectangle.Checked = True Then
            BalloonStyle = EnumBalloonType.Rect
        ElseIf CompBalloonCtrl.RbtnRoundedRectangle.Checked = True Then
            BalloonStyle = EnumBalloonType.RoundedRect
        ElseIf CompBalloonCtrl.RbtnHexagon.Checked = True Then
            BalloonStyle = EnumBalloonType.Hexagon
        ElseIf CompBalloonCtrl.RbtnNone.Checked = True Then
            BalloonStyle = EnumBalloonType.None
        End If

        If SubSystemBalloonCtrl.RbtnCircle.Checked = True Then
            SubsystemBalloonStyle = EnumBalloonType.Cycle
        ElseIf SubSystemBalloonCtrl.RbtnOval.Checked = True Then
            SubsystemBalloonStyle = EnumBalloonType.Ellipse
        ElseIf SubSystemBalloonCtrl.RbtnRectangle.Checked = True Then
            SubsystemBalloonStyle = EnumBalloonType.Rect
        ElseIf SubSystemBalloonCtrl.RbtnRoundedRectangle.Checked = True Then
            SubsystemBalloonStyle = EnumBalloonType.RoundedRect
        ElseIf SubSystemBalloonCtrl.RbtnHexagon.Checked = True Then
            SubsystemBalloonStyle = EnumBalloonType.Hexagon
        ElseIf SubSystemBalloonCtrl.RbtnNone.Checked = True Then
            SubsystemBalloonStyle = EnumBalloonType.None
        End If

        If AccessoryBalloonCtrl.RbtnCircle.Checked = True Then
            AccessoryBalloonStyle = EnumBalloonType.Cycle
        ElseIf AccessoryBalloonCtrl.RbtnOval.Checked = True Then
            AccessoryBalloonStyle = EnumBalloonType.Ellipse
        ElseIf AccessoryBalloonCtrl.RbtnRectangle.Checked = True Then
            AccessoryBalloonStyle = EnumBalloonType.Rect
        ElseIf AccessoryBalloonCtrl.RbtnRoundedRectangle.Checked = True Then
            AccessoryBalloonStyle = EnumBalloonType.RoundedRect
        ElseIf AccessoryBalloonCtrl.RbtnHexagon.Checked = True Then
            AccessoryBalloonStyle = EnumBalloonType.Hexagon
        ElseIf AccessoryBalloonCtrl.RbtnNone.Checked = True Then
            AccessoryBalloonStyle = EnumBalloonType.None
        End If

        If HoseBalloonCtrl.RbtnCircle.Checked = True Then
            HoseBalloonStyle = EnumBalloonType.Cycle
        ElseIf HoseBalloonCtrl.RbtnOval.Checked = True Then
            HoseBalloonStyle = EnumBalloonType.Ellipse
        ElseIf HoseBalloonCtrl.RbtnRectangle.Checked = True Then
            HoseBalloonStyle = EnumBalloonType.Rect
        ElseIf HoseBalloonCtrl.RbtnRoundedRectangle.Checked = True Then
            HoseBalloonStyle = EnumBalloonType.RoundedRect
        ElseIf HoseBalloonCtrl.RbtnHexagon.Checked = True Then
            HoseBalloonStyle = EnumBalloonType.Hexagon
        ElseIf HoseBalloonCtrl.RbtnNone.Checked = True Then
            HoseBalloonStyle = EnumBalloonType.None
        End If

        ' Closing raises FormClosed, which disposes the form. Nothing on the form can be used
        ' after this line.
        Me.Close()

    End Sub

    Private Sub UpdateBalloon_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Dispose()
    End Sub

    ''' <summary>
    ''' Runs after the constructor, so the styles are already filled from the settings.
    ''' </summary>
    Private Sub UpdateBalloon_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadControl()
    End Sub


    Private Sub LoadControl()
        ' The designer leaves both boxes checked, so assigning True raises no CheckedChanged. Only
        ' a stored False runs the handler here, which then fills any empty groups from the
        ' settings.
        ChkUseCurntBalloonType.Checked = My.Settings.UseUpdateCurrentBalloon
        ChkIncludeChild.Checked = My.Settings.IncludeUpdateChildItems

        ' These calls come after the check boxes are set, so their effect wins over whatever the
        ' CheckedChanged handler did during load. Swapping the two steps changes the initial
        ' state. A style outside these six values leaves the control untouched.
        If BalloonStyle = EnumBalloonType.Cycle Then
            CompBalloonCtrl.StateChanged(EnumBalloonType.Cycle)
        ElseIf BalloonStyle = EnumBalloonType.Hexagon Then
            CompBalloonCtrl.StateChanged(EnumBalloonType.Hexagon)
        ElseIf BalloonStyle = EnumBalloonType.None Then
            CompBalloonCtrl.StateChanged(EnumBalloonType.None)
        ElseIf BalloonStyle = EnumBalloonType.Ellipse Then
            CompBalloonCtrl.StateChanged(EnumBalloonType.Ellipse)
        ElseIf BalloonStyle = EnumBalloonType.Rect Then
            CompBalloonCtrl.StateChanged(EnumBalloonType.Rect)
        ElseIf BalloonStyle = EnumBalloonType.RoundedRect Then
            CompBalloonCtrl.StateChanged(EnumBalloonType.RoundedRect)
        End If

        CompBalloonCtrl.BringToFront()
        CompBalloonCtrl.ScaleControls()

        If AccessoryBalloonStyle = EnumBalloonType.Cycle Then
            AccessoryBalloonCtrl.StateChanged(EnumBalloonType.Cycle)
        ElseIf AccessoryBalloonStyle = EnumBalloonType.Hexagon Then
            AccessoryBalloonCtrl.StateChanged(EnumBalloonType.Hexagon)
        ElseIf AccessoryBalloonStyle = EnumBalloonType.None Then
            AccessoryBalloonCtrl.StateChanged(EnumBalloonType.None)
        ElseIf AccessoryBalloonStyle = EnumBalloonType.Ellipse Then
            AccessoryBalloonCtrl.StateChanged(EnumBalloonType.Ellipse)
        ElseIf AccessoryBalloonStyle = EnumBalloonType.Rect Then
            AccessoryBalloonCtrl.StateChanged(EnumBalloonType.Rect)
        ElseIf AccessoryBalloonStyle = EnumBalloonType.RoundedRect Then
            AccessoryBalloonCtrl.StateChanged(EnumBalloonType.RoundedRect)
        End If

        AccessoryBalloonCtrl.BringToFront()
        AccessoryBalloonCtrl.ScaleControls()

        If SubsystemBalloonStyle = EnumBalloonType.Cycle Then
            SubSystemBalloonCtrl.StateChanged(EnumBalloonType.Cycle)
        ElseIf SubsystemBalloonStyle = EnumBalloonType.Hexagon Then
            SubSystemBalloonCtrl.StateChanged(EnumBalloonType.Hexagon)
        ElseIf SubsystemBalloonStyle = EnumBalloonType.None Then
            SubSystemBalloonCtrl.StateChanged(EnumBalloonType.None)
        ElseIf SubsystemBalloonStyle = EnumBalloonType.Ellipse Then
            SubSystemBalloonCtrl.StateChanged(EnumBalloonType.Ellipse)
        ElseIf SubsystemBalloonStyle = EnumBalloonType.Rect Then
            SubSystemBalloonCtrl.StateChanged(EnumBalloonType.Rect)
        ElseIf SubsystemBalloonStyle = EnumBalloonType.RoundedRect Then
            SubSystemBalloonCtrl.StateChanged(EnumBalloonType.RoundedRect)
        End If

        SubSystemBalloonCtrl.ScaleControls()

        If HoseBalloonStyle = EnumBalloonType.Cycle Then
            HoseBalloonCtrl.StateChanged(EnumBalloonType.Cycle)
        ElseIf HoseBalloonStyle = EnumBalloonType.Hexagon Then
            HoseBalloonCtrl.StateChanged(EnumBalloonType.Hexagon)
        ElseIf HoseBalloonStyle = EnumBalloonType.None Then
            HoseBalloonCtrl.StateChanged(EnumBalloonType.None)
        ElseIf HoseBalloonStyle = EnumBalloonType.Ellipse Then
            HoseBalloonCtrl.StateChanged(EnumBalloonType.Ellipse)
        ElseIf HoseBalloonStyle = EnumBalloonType.Rect Then
            HoseBalloonCtrl.StateChanged(EnumBalloonType.Rect)
        ElseIf HoseBalloonStyle = EnumBalloonType.RoundedRect Then
            HoseBalloonCtrl.StateChanged(EnumBalloonType.RoundedRect)
        End If

        HoseBalloonCtrl.ScaleControls()
    End Sub

    ''' <summary>
    ''' Wired to both check boxes, so toggling "Include child items" also reruns this logic. It is
    ''' safe to repeat: one branch clears everything, and the other only fills groups that have
    ''' nothing selected.
    ''' </summary>
    Private Sub ChkUseCurntBalloonType_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkUseCurntBalloonType.CheckedChanged, ChkIncludeChild.CheckedChanged
        ' With every radio button cleared, butOk_Click matches no branch and the dialog keeps the
        ' starting styles. That is how "use current balloon type" takes effect.
        If ChkUseCurntBalloonType.Checked = True Then
            CompBalloonCtrl.RbtnCircle.Checked = False
            CompBalloonCtrl.RbtnOval.Checked = False
            CompBalloonCtrl.RbtnRectangle.Checked = False
            CompBalloonCtrl.RbtnRoundedRectangle.Checked = False
            CompBalloonCtrl.RbtnHexagon.Checked = False
            CompBalloonCtrl.RbtnNone.Checked = False
            SubSystemBalloonCtrl.RbtnCircle.Checked = False
            SubSystemBalloonCtrl.RbtnOval.Checked = False
            SubSystemBalloonCtrl.RbtnRectangle.Checked = False
            SubSystemBalloonCtrl.RbtnRoundedRectangle.Checked = False
            SubSystemBalloonCtrl.RbtnHexagon.Checked = False
            SubSystemBalloonCtrl.RbtnNone.Checked = False
            AccessoryBalloonCtrl.RbtnCircle.Checked = False
            AccessoryBalloonCtrl.RbtnOval.Checked = False
            AccessoryBalloonCtrl.RbtnRectangle.Checked = False
            AccessoryBalloonCtrl.RbtnRoundedRectangle.Checked = False
            AccessoryBalloonCtrl.RbtnHexagon.Checked = False
            AccessoryBalloonCtrl.RbtnNone.Checked = False
            HoseBalloonCtrl.RbtnCircle.Checked = False
            HoseBalloonCtrl.RbtnOval.Checked = False
            HoseBalloonCtrl.RbtnRectangle.Checked = False
            HoseBalloonCtrl.RbtnRoundedRectangle.Checked = False
            HoseBalloonCtrl.RbtnHexagon.Checked = False
            HoseBalloonCtrl.RbtnNone.Checked = False
        Else
            ' A group that already has a selection keeps it, so a choice made before the box was
            ' checked and unchecked is lost only for groups that were cleared. Empty groups are
            ' refilled from oHyDwSetting, not from this dialog's fields.
            If CompBalloonCtrl.RbtnCircle.Checked = False And CompBalloonCtrl.RbtnOval.Checked = False And CompBalloonCtrl.RbtnRectangle.Checked = False And CompBalloonCtrl.RbtnRoundedRectangle.Checked = False And CompBalloonCtrl.RbtnHexagon.Checked = False And CompBalloonCtrl.RbtnNone.Checked = False Then
                Select Case oHyDwSetting.BalloonType
                    Case EnumBalloonType.Cycle
                        CompBalloonCtrl.RbtnCircle.Checked = True
                    Case EnumBalloonType.Ellipse
                        CompBalloonCtrl.RbtnOval.Checked = True
                    Case EnumBalloonType.Rect
                        CompBalloonCtrl.RbtnRectangle.Checked = True
                    Case EnumBalloonType.RoundedRect
                        CompBalloonCtrl.RbtnRoundedRectangle.Checked = True
                    Case EnumBalloonType.Hexagon
                        CompBalloonCtrl.RbtnHexagon.Checked = True
                    Case EnumBalloonType.None
                        CompBalloonCtrl.RbtnNone.Checked = True
                    ' An enum value not listed above falls back to the circle, so a group never
                    ' stays empty after this branch.
                    Case Else
                        CompBalloonCtrl.RbtnCircle.Checked = True
                End Select

            End If

            If SubSystemBalloonCtrl.RbtnCircle.Checked = False And SubSystemBalloonCtrl.RbtnOval.Checked = False And SubSystemBalloonCtrl.RbtnRectangle.Checked = False And SubSystemBalloonCtrl.RbtnRoundedRectangle.Checked = False And SubSystemBalloonCtrl.RbtnHexagon.Checked = False And SubSystemBalloonCtrl.RbtnNone.Checked = False Then
                Select Case oHyDwSetting.SubSystemBalloonType
                    Case EnumBalloonType.Cycle
                        SubSystemBalloonCtrl.RbtnCircle.Checked = True
                    Case EnumBalloonType.Ellipse
                        SubSystemBalloonCtrl.RbtnOval.Checked = True
                    Case EnumBalloonType.Rect
                        SubSystemBalloonCtrl.RbtnRectangle.Checked = True
                    Case EnumBalloonType.RoundedRect
                        SubSystemBalloonCtrl.RbtnRoundedRectangle.Checked = True
                    Case EnumBalloonType.Hexagon
                        SubSystemBalloonCtrl.RbtnHexagon.Checked = True
                    Case EnumBalloonType.None
                        SubSystemBalloonCtrl.RbtnNone.Checked = True
                    Case Else
                        SubSystemBalloonCtrl.RbtnCircle.Checked = True
                End Select
            End If

            If AccessoryBalloonCtrl.RbtnCircle.Checked = False And AccessoryBalloonCtrl.RbtnOval.Checked = False And AccessoryBalloonCtrl.RbtnRectangle.Checked = False And AccessoryBalloonCtrl.RbtnRoundedRectangle.Checked = False And AccessoryBalloonCtrl.RbtnHexagon.Checked = False And AccessoryBalloonCtrl.RbtnNone.Checked = False Then
                Select Case oHyDwSetting.AccessoryBalloonType
                    Case EnumBalloonType.Cycle
                        AccessoryBalloonCtrl.RbtnCircle.Checked = True
                    Case EnumBalloonType.Ellipse
                        AccessoryBalloonCtrl.RbtnOval.Checked = True
                    Case EnumBalloonType.Rect
                        AccessoryBalloonCtrl.RbtnRectangle.Checked = True
                    Case EnumBalloonType.RoundedRect
                        AccessoryBalloonCtrl.RbtnRoundedRectangle.Checked = True
                    Case EnumBalloonType.Hexagon
                        AccessoryBalloonCtrl.RbtnHexagon.Checked = True
                    Case EnumBalloonType.None
                        AccessoryBalloonCtrl.RbtnNone.Checked = True
                    Case Else
                        AccessoryBalloonCtrl.RbtnCircle.Checked = True
                End Select
            End If


            If HoseBalloonCtrl.RbtnCircle.Checked = False And HoseBalloonCtrl.RbtnOval.Checked = False And HoseBalloonCtrl.RbtnRectangle.Checked = False And HoseBalloonCtrl.RbtnRoundedRectangle.Checked = False And HoseBalloonCtrl.RbtnHexagon.Checked = False And HoseBalloonCtrl.RbtnNone.Checked = False Then
                Select Case oHyDwSetting.HoseBalloonType
                    Case EnumBalloonType.Cycle
                        HoseBalloonCtrl.RbtnCircle.Checked = True
                    Case EnumBalloonType.Ellipse
                        HoseBalloonCtrl.RbtnOval.Checked = True
                    Case EnumBalloonType.Rect
                        HoseBalloonCtrl.RbtnRectangle.Checked = True
                    Case EnumBalloonType.RoundedRect
                        HoseBalloonCtrl.RbtnRoundedRectangle.Checked = True
                    Case EnumBalloonType.Hexagon
                        HoseBalloonCtrl.RbtnHexagon.Checked = True
                    Case EnumBalloonType.None
                        HoseBalloonCtrl.RbtnNone.Checked = True
                    Case Else
                        HoseBalloonCtrl.RbtnCircle.Checked = True
                End Select
            End If

        End If
    End Sub

#End Region

    ''' <summary>
    ''' StartPosition is Manual in the designer, so this call, not Windows, decides where the dialog
    ''' appears.
    ''' </summary>
    Private Sub UpdateBalloon_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub
End Class
