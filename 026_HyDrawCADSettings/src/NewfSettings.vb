' Declares the designer-managed half of a Windows Forms settings dialog: its disposal logic, the
' Cancel and Help buttons, a tooltip, the settings user controls it hosts, and a few fields for
' unit type, selected tab, initialisation and proxy flags.
Imports HyDrawCAD2021_Utility
Imports HyDrawCAD_DataInterface.Drawing
Imports Tripous.Sys.TStatic
Imports Tripous.Configuration
Imports HyDrawCAD_DataInterface.Settings
Imports HyDrawCAD_HyDrawSystem
Imports Autodesk.AutoCAD.LayerManager

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewfSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False, managed components are not touched; components stays
            ' Nothing if the designer created no container-owned components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Running in Finally means the base form still releases its own resources even if
            ' disposing the component container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnHelp As System.Windows.Forms.Button
    Friend WithEvents ToolTipSettings As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' WithEvents lets handlers declared with Handles attach to these controls' events; each field
    ''' holds a distinct settings control type from HyDrawCAD_Settings.
    ''' </summary>
    Friend WithEvents ErpSettingsCtl1 As HyDrawCAD_Settings.ERPSettingsCtl
    Friend WithEvents DataPathCtl1 As HyDrawCAD_Settings.DataPathCtl
    Friend WithEvents ExtrnalPortCtl1 As HyDrawCAD_Settings.ExtrnalPortCtl
    Friend WithEvents ConnectionAppCtl1 As HyDrawCAD_Settings.ConnectionAppCtl
    Friend WithEvents BallloonCtl1 As HyDrawCAD_Settings.BallloonCtl
    Friend WithEvents ItemIDCtl1 As HyDrawCAD_Settings.ItemIDCtl
    Friend WithEvents UnitsCtl1 As HyDrawCAD_Settings.UnitsCtl
    Friend WithEvents ApplicationCtl1 As HyDrawCAD_Settings.ApplicationCtl
    Friend WithEvents MdToolsLibraryCtl1 As HyDrawCAD_Settings.MDToolsLibraryCtl
    Friend WithEvents SearchCriteriaCtl1 As HyDrawCAD_Settings.SearchCriteriaCtl
    Friend WithEvents DrawingTemplateCtl1 As HyDrawCAD_Settings.DrawingTemplateCtl
    Friend WithEvents PropertyDisplayCtl1 As HyDrawCAD_Settings.PropertyDisplayCtl
    Friend WithEvents InternetSettingCtl1 As HyDrawCAD_Settings.InternetSettingCtl
    Friend WithEvents ConnectionDocCtl1 As HyDrawCAD_Settings.ConnectionDocCtl1
    Friend WithEvents MiscDocClt1 As HyDrawCAD_Settings.MiscDocClt
    Friend WithEvents GaugePortCtl1 As HyDrawCAD_Settings.GaugePortCtl
    Friend WithEvents MiscAppCtl1 As HyDrawCAD_Settings.MiscAppCtl
    Friend WithEvents ListsCtl1 As HyDrawCAD_Settings.ListsCtl

    ''' <summary>
    ''' Dim at class level makes these fields Private; until assigned they hold defaults of the
    ''' enum's zero value, 0 and False.
    ''' </summary>
    Dim AppUnitType As HyDrawCAD2021_Utility.Settings.EnumUnitType
    Dim selectedTabIndex As Integer
    Dim isInitialise As Boolean
    Dim IsProxyConn, IsProxyAuth As Boolean

    ''' <summary>
    ''' Holds Nothing until assigned.
    ''' </summary>
    Private _SettingName As String

End Class
