Imports Autodesk.AutoCAD.DatabaseServices
Imports HyDrawCAD2021_Utility

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FPartsList
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkSystemAccessories As CheckBox
    Friend WithEvents chkComponents As CheckBox
    Friend WithEvents chkCompAccessories As CheckBox
    Friend WithEvents ChkHoses As CheckBox

    Private partsListTable As DataTable
    Private selectedColumns As Columns()

    'to store current format of the table,whether standard or alternate
    Private CurrentFormat As Formats
    Private oSymbolProperty As HyDrawCAD_InsertSymbol.SymbolProperty
    Private selType As SelectionType
    Private isGroupIdentical As Boolean

    ''' <summary>
    ''' Shared, so this one reference is common to every FPartsList in the AppDomain, not one per
    ''' form.
    ''' </summary>
    Private Shared myInstance As FPartsList


    '********** Variable Declarations *********'
    Dim AlignmentHashTable As Hashtable
    Dim textHeight As Double
    ' To store the widths from the dialog box
    Dim oArrayofWidth() As Double
    Dim numberingOptions As Settings.EnumNamingStyle

    'Partslist Settings
    Dim oPartsList As ListSettings
    Dim DrawingUnit As Settings.EnumDrawingLengthUnit
    ''' <summary>
    ''' ObjectIds are valid only while their drawing database stays open, so these must not be kept
    ''' past it.
    ''' </summary>
    Dim SelectedSymbolsId As ObjectIdCollection
    ''' <summary>
    ''' Shared, so all forms of this type use the same resource manager.
    ''' </summary>
    Private Shared resManager As RenneRo.ResManager
    'Utility settings object

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components stays Nothing when the designer adds no container-owned parts. Disposing is
        ' False when called from the finalizer, and managed objects must not be touched then.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs even when components is Nothing, so the form's own handle and
        ' controls are always released.
        MyBase.Dispose(disposing)
    End Sub
End Class
