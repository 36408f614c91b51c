' Builds the form that works on a set of drawing symbol ids with the given settings. GetInstance
' creates it only while the shared instance field is empty, and the constructor localizes its
' controls through the shared resource manager that SetResourceManager assigns.
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports HyDrawCAD_ObjectsManager
Imports HyDrawCAD_CommonFunction.HyDrawCAD.ComponentManager
Imports HyDrawCAD_DataInterface.HyDrawCAD.DataInterface

Imports HyDrawCAD_CommonFunction
Imports Autodesk.AutoCAD.Runtime
Imports RenneRo
Imports AcadDb = Autodesk.AutoCAD.DatabaseServices

Partial Public Class FGenerateItem
    Inherits System.Windows.Forms.Form

    Public Shared Sub SetResourceManager(oResourceManager As RenneRo.ResManager)
        resManager = oResourceManager
    End Sub

    Public Sub New(ByVal SymbolsId As AcadDb.ObjectIdCollection, mvrHyDwSetting As HyDrawCAD2021_Utility.Settings)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        SymbolObjIds = SymbolsId
        oHyDwSetting = mvrHyDwSetting
        ' Uses the shared resManager, so SetResourceManager has to be called before the first form
        ' is built.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    End Sub

    Public Shared Function GetInstance(ByVal SymbolsId As AcadDb.ObjectIdCollection, mvrHyDwSetting As HyDrawCAD2021_Utility.Settings) As FGenerateItem
        If myInstance Is Nothing Then
            Try
                myInstance = New FGenerateItem(SymbolsId, mvrHyDwSetting)

                Return myInstance
            Catch ex As Exception
                Throw
            End Try
        Else
            ' A second call returns Nothing rather than the existing form, so callers must check
            ' for Nothing.
            Return Nothing
        End If
    End Function

    Private Sub CommandCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandCancel.Click
        Me.Close()
    End Sub

End Class
