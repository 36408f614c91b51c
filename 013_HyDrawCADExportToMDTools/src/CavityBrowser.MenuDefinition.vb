' Declares the stamp and O-ring menu items of the cavity browser control as WithEvents fields, so
' any method with a Handles clause naming one of them is wired to that item's events.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.LayerManager
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Security
Imports Microsoft.Win32
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports HyDrawCAD2021UtilityLib
Imports System.Net.Mail
Imports HyDrawSystem.Exception
Imports HyDrawSystem.Message
Imports HyDrawSystem.DataInterface
Imports Autodesk.AutoCAD.Interop



Partial Public Class CavityBrowser
	Inherits System.Windows.Forms.UserControl

	#Region " Menu Definition"
	''' <summary>
	''' Each field is Nothing until assigned, and assigning a new item moves the Handles-bound
	''' handlers from the old item to the new one.
	''' </summary>
	Private WithEvents mnu_EditStamp As System.Windows.Forms.ToolStripMenuItem
	Private WithEvents mnu_DeleteStamp As System.Windows.Forms.ToolStripMenuItem
	Private WithEvents mnu_AlignStamp As System.Windows.Forms.ToolStripMenuItem
	Private WithEvents mnu_EditOring As System.Windows.Forms.ToolStripMenuItem
	Private WithEvents mnu_DeleteOring As System.Windows.Forms.ToolStripMenuItem

	#End Region
End Class
