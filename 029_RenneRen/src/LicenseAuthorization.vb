' Windows Forms partial class whose shown part declares the licensing dialog's controls: server
' address and port boxes, panels for an authorization file, a license key and mail details, a
' borrow date picker and button, and a support link. It also declares the state fields that the
' form's other members share. Dispose frees the designer component container before the base
' form's own cleanup.
Imports RenneRen.FlexNet
Imports RenneRo
Imports HyDrawControls

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class LicenseAuthorization
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure MyBase.Dispose still runs if disposing the components
        ' throws.
        Try
            ' Components are released only on an explicit Dispose call, not when the finalizer
            ' runs.
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents LabelServerPort As System.Windows.Forms.Label
    Friend WithEvents TextBoxServerPort As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxServerIPAddress As System.Windows.Forms.TextBox
    Friend WithEvents PanelAutorizeFile As System.Windows.Forms.Panel
    Friend WithEvents PanelLicenseKey As System.Windows.Forms.Panel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents DateTimePickerBorrow As System.Windows.Forms.DateTimePicker
    Friend WithEvents BtnBorrow As System.Windows.Forms.Button
    Friend WithEvents GroupLine2 As HyDrawControls.GroupLine
    Friend WithEvents GroupLine1 As HyDrawControls.GroupLine
    Friend WithEvents LblSupport As LinkLabel
    Friend WithEvents PanelMail As Panel
    Friend WithEvents PanelInfoMail As Panel
    Friend WithEvents PanelAddressMail As Panel
    Friend WithEvents PanelMailName As Panel
    Friend WithEvents SplitContainer1 As SplitContainer
#End Region

    Private Const MaxLocSels As Short = 10
    Public DaysLeft As Short
    Public ErrorMessage As String
    Private LockSelTextChanging As Boolean
    Public IsRunHyDraw As Boolean
    Private FileMode As MLicenseCheck.ActivityModes
    Private licType As LicenseType
    Private FulFillmentID As String
    Private IsTrusted As LicenseStatus
    Private mIsLicenseChecked As Boolean
    Private ActivationUtilityInst As RenneRen.FlexNet.ActivationUtility
    ''' <summary>
    ''' Because this field is Shared, every instance of the form uses one ResManager.
    ''' </summary>
    Private Shared resManager As RenneRo.ResManager
    Private oLicenseCheck As CLicenseCheck
    Public LicenseKey As String
    Private IsApply As Boolean
    ' Closing reports Cancel unless the trial is run or a server licence was applied.
    Private IsCLose As Boolean = True
    ''' <summary>
    ''' Code outside the form can read and set this public field, like DaysLeft, ErrorMessage and
    ''' LicenseKey.
    ''' </summary>
    Public LicenseTransferred As Boolean

End Class
