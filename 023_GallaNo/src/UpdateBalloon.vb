' Runs a dialog where the user picks a balloon shape for four groups of radio buttons and sets two
' update options. The constructor copies four starting shapes from the passed settings object into
' private fields. LoadControl hands them to the four balloon controls on Load, and OK reads the
' checked buttons back into those fields and saves both check box states to My.Settings.
' SetResourceManager has to be called before the first instance is built, since the constructor
' localizes the controls through the shared resource manager. Checking ChkUseCurntBalloonType
' clears every shape, and unchecking it refills empty groups from the settings object.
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

Public Class UpdateBalloon
#Region "Declarations"
    ''' <summary>
    ''' Starting shape for the CompBalloonCtrl group, copied from the settings in the constructor.
    ''' OK overwrites it only when one of that group's radio buttons is checked, so with every
    ''' button cleared it keeps the settings value.
    ''' </summary>
    Private BalloonStyle As HyDrawCAD2021_Utility.Settings.EnumBalloonType
    ''' <summary>
    ''' The subsystem, accessory and hose fields follow the same rule: copied from the settings
    ''' first, then overwritten only by a checked button in their own group.
    ''' </summary>
    Private SubsystemBalloonStyle As HyDrawCAD2021_Utility.Settings.EnumBalloonType
    Private AccessoryBalloonStyle As HyDrawCAD2021_Utility.Settings.EnumBalloonType
    Private HoseBalloonStyle As HyDrawCAD2021_Utility.Settings.EnumBalloonType
    ''' <summary>
    ''' Kept after construction because the check box handler refills empty radio groups from this
    ''' object's four balloon types, not from the style fields.
    ''' </summary>
    Private oHyDwSetting As HyDrawCAD2021_Utility.Settings
    ''' <summary>
    ''' Shared by every instance. It stays Nothing until SetResourceManager is called, and the
    ''' constructor calls a method on it, so building a form before the setter runs ends in a
    ''' NullReferenceException.
    ''' </summary>
    Private Shared m_ResManager As RenneRo.ResManager
#End Region


#Region "Set Language"

    ''' <summary>
    ''' Replaces the shared resource manager for all instances created afterwards. Forms that were
    ''' already constructed keep the labels they were given.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As RenneRo.ResManager)
        m_ResManager = oResourceManager
    End Sub

#End Region


#Region "Initialization"

    ''' <summary>
    ''' The style fields are filled after InitializeComponent, so the controls exist but don't show
    ''' the shapes yet. The shapes only reach them in LoadControl when the form loads.
    ''' </summary>
    Public Sub New(ByVal HyDwSetting As HyDrawCAD2021_Utility.Settings)

        ' This call is required by the designer.
        InitializeComponent()

        oHyDwSetting = HyDwSetting

        BalloonStyle = oHyDwSetting.BalloonType
        AccessoryBalloonStyle = oHyDwSetting.AccessoryBalloonType
        SubsystemBalloonStyle = oHyDwSetting.SubSystemBalloonType
        HoseBalloonStyle = oHyDwSetting.HoseBalloonType

        ' Relabels the controls through the shared resource manager, passing the control
        ' collection and the form caption. It has to follow InitializeComponent because the
        ' controls must already exist.
        m_ResManager.UpdateFromResourceFile(Me.Controls, Me.Text)

    End Sub

#End Region

#Region "Control Events"

    ''' <summary>
    ''' Closes without writing My.Settings or changing the style fields, so nothing chosen in the
    ''' dialog is kept.
    ''' </summary>
    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

    Private Sub butOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOk.Click
        ' The check box states are stored before anything else, so they are kept on OK even when
        ' no shape is selected in a group.
        My.Settings.UseUpdateCurrentBalloon = ChkUseCurntBalloonType.Checked
        My.Settings.IncludeUpdateChildItems = ChkIncludeChild.Checked
        ' DialogResult is set before the radio buttons are read. The style fields below are only
        ' filled on this path, never on Cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        ' The Circle button maps to EnumBalloonType.kCircle. The four blocks have identical branch
        ' order, so a new shape needs a branch in each block, in LoadControl and in the check box
        ' handler.
        If CompBalloonCtrl.RbtnCircle.Checked = True Then
            BalloonStyle = EnumBalloonType.kCircle
        ElseIf CompBalloonCtrl.RbtnOval.Checked = True Then
            BalloonStyle = EnumBalloonType.kOval
        ElseIf CompBalloonCtrl.RbtnRectangle.Checked = True Then
            BalloonStyle = EnumBalloonType.kRectangle
        ElseIf CompBalloonCtrl.RbtnRoundedRectangle.Checked = True Then
            BalloonStyle = EnumBalloonType.kRoundedRectangle
        ElseIf CompBalloonCtrl.RbtnHexagon.Checked = True Then
            BalloonStyle = EnumBalloonType.kHexagon
        ElseIf CompBalloonCtrl.RbtnNone.Checked = True Then
            BalloonStyle = EnumBalloonType.kNone
        End If

        ' If ChkUseCurntBalloonType cleared this group, no branch matches and
        ' SubsystemBalloonStyle keeps the value copied from the settings. Example:
        ' SubSystemBalloonType is kOval and all six buttons are cleared, so the field stays kOval.
        If SubSystemBalloonCtrl.RbtnCircle.Checked = True Then
            SubsystemBalloonStyle = EnumBalloonType.kCircle
        ElseIf SubSystemBalloonCtrl.RbtnOval.Checked = True Then
            SubsystemBalloonStyle = EnumBalloonType.kOval
        ElseIf SubSystemBalloonCtrl.RbtnRectangle.Checked = True Then
            SubsystemBalloonStyle = EnumBalloonType.kRectangle
        ElseIf SubSystemBalloonCtrl.RbtnRoundedRectangle.Checked = True Then
            SubsystemBalloonStyle = EnumBalloonType.kRoundedRectangle
        ElseIf SubSystemBalloonCtrl.RbtnHexagon.Checked = True Then
            SubsystemBalloonStyle = EnumBalloonType.kHexagon
        ElseIf SubSystemBalloonCtrl.RbtnNone.Checked = True Then
            SubsystemBalloonStyle = EnumBalloonType.kNone
        End If

        If AccessoryBalloonCtrl.RbtnCircle.Checked = True Then
            AccessoryBalloonStyle = EnumBalloonType.kCircle
        ElseIf AccessoryBalloonCtrl.RbtnOval.Checked = True Then
            AccessoryBalloonStyle = EnumBalloonType.kOval
        ElseIf AccessoryBalloonCtrl.RbtnRectangle.Checked = True Then
            AccessoryBalloonStyle = EnumBalloonType.kRectangle
        ElseIf AccessoryBalloonCtrl.RbtnRoundedRectangle.Checked = True Then
            AccessoryBalloonStyle = EnumBalloonType.kRoundedRectangle
        ElseIf AccessoryBalloonCtrl.RbtnHexagon.Checked = True Then
            AccessoryBalloonStyle = EnumBalloonType.kHexagon
        ElseIf AccessoryBalloonCtrl.RbtnNone.Checked = True Then
            AccessoryBalloonStyle = EnumBalloonType.kNone
        End If

        If HoseBalloonCtrl.RbtnCircle.Checked = True Then
            HoseBalloonStyle = EnumBalloonType.kCircle
        ElseIf HoseBalloonCtrl.RbtnOval.Checked = True Then
            HoseBalloonStyle = EnumBalloonType.kOval
        ElseIf HoseBalloonCtrl.RbtnRectangle.Checked = True Then
            HoseBalloonStyle = EnumBalloonType.kRectangle
        ElseIf HoseBalloonCtrl.RbtnRoundedRectangle.Checked = True Then
            HoseBalloonStyle = EnumBalloonType.kRoundedRectangle
        ElseIf HoseBalloonCtrl.RbtnHexagon.Checked = True Then
            HoseBalloonStyle = EnumBalloonType.kHexagon
        ElseIf HoseBalloonCtrl.RbtnNone.Checked = True Then
            HoseBalloonStyle = EnumBalloonType.kNone
        End If

        ' Closing raises FormClosed, which disposes the form and its controls, so every radio
        ' button must be read before this line.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Disposes the form as soon as it closes, whether through OK or Cancel. The instance can't be
    ''' shown again and its controls can't be read afterwards.
    ''' </summary>
    Private Sub UpdateBalloon_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Dispose()
    End Sub

    Private Sub UpdateBalloon_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadControl()
    End Sub


    ''' <summary>
    ''' Puts the saved options and the starting shapes into the controls. It is called once from
    ''' Load, after the constructor has filled the style fields.
    ''' </summary>
    Private Sub LoadControl()
        ' The check boxes are set first, so any CheckedChanged they raise runs its clearing or
        ' refilling logic before the StateChanged calls below.
        ChkUseCurntBalloonType.Checked = My.Settings.UseUpdateCurrentBalloon
        ChkIncludeChild.Checked = My.Settings.IncludeUpdateChildItems

        ' Each stored shape is passed to its group's StateChanged. A value outside the six listed
        ' shapes matches no branch, and the group is left as the designer built it.
        If BalloonStyle = EnumBalloonType.kCircle Then
            CompBalloonCtrl.StateChanged(EnumBalloonType.kCircle)
        ElseIf BalloonStyle = EnumBalloonType.kHexagon Then
            CompBalloonCtrl.StateChanged(EnumBalloonType.kHexagon)
        ElseIf BalloonStyle = EnumBalloonType.kNone Then
            CompBalloonCtrl.StateChanged(EnumBalloonType.kNone)
        ElseIf BalloonStyle = EnumBalloonType.kOval Then
            CompBalloonCtrl.StateChanged(EnumBalloonType.kOval)
        ElseIf BalloonStyle = EnumBalloonType.kRectangle Then
            CompBalloonCtrl.StateChanged(EnumBalloonType.kRectangle)
        ElseIf BalloonStyle = EnumBalloonType.kRoundedRectangle Then
            CompBalloonCtrl.StateChanged(EnumBalloonType.kRoundedRectangle)
        End If

        ' Only CompBalloonCtrl and AccessoryBalloonCtrl are brought to the front.
        ' SubSystemBalloonCtrl and HoseBalloonCtrl only get ScaleControls.
        CompBalloonCtrl.BringToFront()
        CompBalloonCtrl.ScaleControls()

        If AccessoryBalloonStyle = EnumBalloonType.kCircle Then
            AccessoryBalloonCtrl.StateChanged(EnumBalloonType.kCircle)
        ElseIf AccessoryBalloonStyle = EnumBalloonType.kHexagon Then
            AccessoryBalloonCtrl.StateChanged(EnumBalloonType.kHexagon)
        ElseIf AccessoryBalloonStyle = EnumBalloonType.kNone Then
            AccessoryBalloonCtrl.StateChanged(EnumBalloonType.kNone)
        ElseIf AccessoryBalloonStyle = EnumBalloonType.kOval Then
            AccessoryBalloonCtrl.StateChanged(EnumBalloonType.kOval)
        ElseIf AccessoryBalloonStyle = EnumBalloonType.kRectangle Then
            AccessoryBalloonCtrl.StateChanged(EnumBalloonType.kRectangle)
        ElseIf AccessoryBalloonStyle = EnumBalloonType.kRoundedRectangle Then
            AccessoryBalloonCtrl.StateChanged(EnumBalloonType.kRoundedRectangle)
        End If

        AccessoryBalloonCtrl.BringToFront()
        AccessoryBalloonCtrl.ScaleControls()

        If SubsystemBalloonStyle = EnumBalloonType.kCircle Then
            SubSystemBalloonCtrl.StateChanged(EnumBalloonType.kCircle)
        ElseIf SubsystemBalloonStyle = EnumBalloonType.kHexagon Then
            SubSystemBalloonCtrl.StateChanged(EnumBalloonType.kHexagon)
        ElseIf SubsystemBalloonStyle = EnumBalloonType.kNone Then
            SubSystemBalloonCtrl.StateChanged(EnumBalloonType.kNone)
        ElseIf SubsystemBalloonStyle = EnumBalloonType.kOval Then
            SubSystemBalloonCtrl.StateChanged(EnumBalloonType.kOval)
        ElseIf SubsystemBalloonStyle = EnumBalloonType.kRectangle Then
            SubSystemBalloonCtrl.StateChanged(EnumBalloonType.kRectangle)
        ElseIf SubsystemBalloonStyle = EnumBalloonType.kRoundedRectangle Then
            SubSystemBalloonCtrl.StateChanged(EnumBalloonType.kRoundedRectangle)
        End If

        SubSystemBalloonCtrl.ScaleControls()

        If HoseBalloonStyle = EnumBalloonType.kCircle Then
            HoseBalloonCtrl.StateChanged(EnumBalloonType.kCircle)
        ElseIf HoseBalloonStyle = EnumBalloonType.kHexagon Then
            HoseBalloonCtrl.StateChanged(EnumBalloonType.kHexagon)
        ElseIf HoseBalloonStyle = EnumBalloonType.kNone Then
            HoseBalloonCtrl.StateChanged(EnumBalloonType.kNone)
        ElseIf HoseBalloonStyle = EnumBalloonType.kOval Then
            HoseBalloonCtrl.StateChanged(EnumBalloonType.kOval)
        ElseIf HoseBalloonStyle = EnumBalloonType.kRectangle Then
            HoseBalloonCtrl.StateChanged(EnumBalloonType.kRectangle)
        ElseIf HoseBalloonStyle = EnumBalloonType.kRoundedRectangle Then
            HoseBalloonCtrl.StateChanged(EnumBalloonType.kRoundedRectangle)
        End If

        HoseBalloonCtrl.ScaleControls()
    End Sub

    ''' <summary>
    ''' Handles both check boxes, so toggling ChkIncludeChild reruns the same logic based on
    ''' whatever state ChkUseCurntBalloonType is in at that moment.
    ''' </summary>
    Private Sub ChkUseCurntBalloonType_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkUseCurntBalloonType.CheckedChanged, ChkIncludeChild.CheckedChanged
        ' Clearing all 24 buttons leaves every group empty, so OK then keeps the constructor's
        ' value in all four style fields.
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
            ' A group is refilled only when none of its six buttons is checked. A group that still
            ' has a selection keeps what the user picked.
            If CompBalloonCtrl.RbtnCircle.Checked = False And CompBalloonCtrl.RbtnOval.Checked = False And CompBalloonCtrl.RbtnRectangle.Checked = False And CompBalloonCtrl.RbtnRoundedRectangle.Checked = False And CompBalloonCtrl.RbtnHexagon.Checked = False And CompBalloonCtrl.RbtnNone.Checked = False Then
                ' The refill reads oHyDwSetting, not BalloonStyle, so it always shows the settings
                ' value for this group.
                Select Case oHyDwSetting.BalloonType
                    Case EnumBalloonType.kCircle
                        CompBalloonCtrl.RbtnCircle.Checked = True
                    Case EnumBalloonType.kOval
                        CompBalloonCtrl.RbtnOval.Checked = True
                    Case EnumBalloonType.kRectangle
                        CompBalloonCtrl.RbtnRectangle.Checked = True
                    Case EnumBalloonType.kRoundedRectangle
                        CompBalloonCtrl.RbtnRoundedRectangle.Checked = True
                    Case EnumBalloonType.kHexagon
                        CompBalloonCtrl.RbtnHexagon.Checked = True
                    Case EnumBalloonType.kNone
                        CompBalloonCtrl.RbtnNone.Checked = True
                    ' A settings value outside the six shapes falls back to the circle button.
                    ' Example: an unrecognized BalloonType shows Circle after unchecking, and a
                    ' following OK then stores kCircle in BalloonStyle.
                    Case Else
                        CompBalloonCtrl.RbtnCircle.Checked = True
                End Select

            End If

            If SubSystemBalloonCtrl.RbtnCircle.Checked = False And SubSystemBalloonCtrl.RbtnOval.Checked = False And SubSystemBalloonCtrl.RbtnRectangle.Checked = False And SubSystemBalloonCtrl.RbtnRoundedRectangle.Checked = False And SubSystemBalloonCtrl.RbtnHexagon.Checked = False And SubSystemBalloonCtrl.RbtnNone.Checked = False Then
                Select Case oHyDwSetting.SubSystemBalloonType
                    Case EnumBalloonType.kCircle
                        SubSystemBalloonCtrl.RbtnCircle.Checked = True
                    Case EnumBalloonType.kOval
                        SubSystemBalloonCtrl.RbtnOval.Checked = True
                    Case EnumBalloonType.kRectangle
                        SubSystemBalloonCtrl.RbtnRectangle.Checked = True
                    Case EnumBalloonType.kRoundedRectangle
                        SubSystemBalloonCtrl.RbtnRoundedRectangle.Checked = True
                    Case EnumBalloonType.kHexagon
                        SubSystemBalloonCtrl.RbtnHexagon.Checked = True
                    Case EnumBalloonType.kNone
                        SubSystemBalloonCtrl.RbtnNone.Checked = True
                    Case Else
                        SubSystemBalloonCtrl.RbtnCircle.Checked = True
                End Select
            End If

            If AccessoryBalloonCtrl.RbtnCircle.Checked = False And AccessoryBalloonCtrl.RbtnOval.Checked = False And AccessoryBalloonCtrl.RbtnRectangle.Checked = False And AccessoryBalloonCtrl.RbtnRoundedRectangle.Checked = False And AccessoryBalloonCtrl.RbtnHexagon.Checked = False And AccessoryBalloonCtrl.RbtnNone.Checked = False Then
                Select Case oHyDwSetting.AccessoryBalloonType
                    Case EnumBalloonType.kCircle
                        AccessoryBalloonCtrl.RbtnCircle.Checked = True
                    Case EnumBalloonType.kOval
                        AccessoryBalloonCtrl.RbtnOval.Checked = True
                    Case EnumBalloonType.kRectangle
                        AccessoryBalloonCtrl.RbtnRectangle.Checked = True
                    Case EnumBalloonType.kRoundedRectangle
                        AccessoryBalloonCtrl.RbtnRoundedRectangle.Checked = True
                    Case EnumBalloonType.kHexagon
                        AccessoryBalloonCtrl.RbtnHexagon.Checked = True
                    Case EnumBalloonType.kNone
                        AccessoryBalloonCtrl.RbtnNone.Checked = True
                    Case Else
                        AccessoryBalloonCtrl.RbtnCircle.Checked = True
                End Select
            End If


            ' The hose group is handled last. The order of the four blocks doesn't matter, because
            ' each block reads and sets only its own group's buttons.
            If HoseBalloonCtrl.RbtnCircle.Checked = False And HoseBalloonCtrl.RbtnOval.Checked = False And HoseBalloonCtrl.RbtnRectangle.Checked = False And HoseBalloonCtrl.RbtnRoundedRectangle.Checked = False And HoseBalloonCtrl.RbtnHexagon.Checked = False And HoseBalloonCtrl.RbtnNone.Checked = False Then
                Select Case oHyDwSetting.HoseBalloonType
                    Case EnumBalloonType.kCircle
                        HoseBalloonCtrl.RbtnCircle.Checked = True
                    Case EnumBalloonType.kOval
                        HoseBalloonCtrl.RbtnOval.Checked = True
                    Case EnumBalloonType.kRectangle
                        HoseBalloonCtrl.RbtnRectangle.Checked = True
                    Case EnumBalloonType.kRoundedRectangle
                        HoseBalloonCtrl.RbtnRoundedRectangle.Checked = True
                    Case EnumBalloonType.kHexagon
                        HoseBalloonCtrl.RbtnHexagon.Checked = True
                    Case EnumBalloonType.kNone
                        HoseBalloonCtrl.RbtnNone.Checked = True
                    Case Else
                        HoseBalloonCtrl.RbtnCircle.Checked = True
                End Select
            End If

        End If
    End Sub

#End Region

    ''' <summary>
    ''' Placed in Shown rather than Load, so the shared utility gets the form after it has been laid
    ''' out and displayed.
    ''' </summary>
    Private Sub UpdateBalloon_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        HyDrawCAD2021_Utility.CUtility.GetFormLocationAsPerScreen(Me)
    End Sub
End Class
